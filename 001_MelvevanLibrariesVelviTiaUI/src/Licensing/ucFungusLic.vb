' Shows and manages the license of one product, given by ProductCode, through a LicensingManager
' created in the constructor. The activate link sends the serial number to the manager's
' ActivateLicense, and the deactivate link sends it to DeactivateLicense. After an activation
' attempt, RefreshUIState reads the stored license back and sets Licenced, whose setter updates
' the link caption, its Tag and the expiry text. AuthorizationSuccessful is raised after a
' successful activation and also after a successful deactivation. Proxy settings chosen in a
' dialog are cached in the control and handed to the manager.
Imports Melvevan.Libraries.VelviTia.Licensing
Imports Melvevan.Libraries.VelviTia.Licensing.cLicensing

Namespace Licensing
Public Class ucFungusLic
    ''' <summary>
    ''' Kept after the proxy box is unchecked, so the dialog opens pre-filled when it is checked
    ''' again.
    ''' </summary>
    Dim m_oCachedProxyInfo As ProxyInfo

    Private m_oLicMan As LicensingManager

    Dim m_sFungusLicServer As String = "http://www.licensing.example/LicenseInterface.asmx"
    Dim m_sProductCode As String
    Public Event AuthorizationSuccessful()
    Dim m_bCountedProduct As Boolean = True
    Dim m_bLicensed As Boolean
    Dim m_dtExpiry As Date


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        m_oLicMan = New LicensingManager()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "UI Events"
    Private Sub lnkPurchase_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPurchase.LinkClicked
        Process.Start(WebURL & "/products/")

    End Sub

    Private Sub lnkAuth_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAuth.LinkClicked
        Dim oResult As MsgBoxResult = MsgBoxResult.Yes
        Dim strErrDesc As String = ""
        ' oResult starts as Yes, so only a licensed control can stop here, and only if the user
        ' answers No.
        If Licenced = True Then

            ' The user is asked only when expiry is more than a month away: today 1 Jan with
            ' expiry 15 Feb gives 1 Feb < 15 Feb and asks, while expiry 20 Jan goes straight on.
            If Now.Date.AddMonths(1) < m_dtExpiry Then
                oResult = MsgBox("Your License appears to be still Valid. Are you sure you wish to aquire a new License?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirm Relicense")
            End If

        Else
            oResult = MsgBoxResult.Yes
        End If

        If oResult = MsgBoxResult.Yes Then
            ' Setting Licenced here formats whatever m_dtExpiry held before; RefreshUIState then
            ' reloads the stored license and sets both again.
            If m_oLicMan.ActivateLicense(txtSerialNo.Text, ProductCode).Success Then
                Licenced = True

                cLicensingUIHelper.ShowThankyou()
                RaiseEvent AuthorizationSuccessful()

            Else
                Licenced = False

                cLicensingUIHelper.ShowInccorrectInfo("Licensing was not successful. Reason : " & strErrDesc)

            End If

            ' On failure the user can see two dialogs: the failure message above, then the
            ' invalid-license warning from RefreshUIState.
            RefreshUIState()
        End If

    End Sub

    Private Sub lnkDeactivate_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeactivate.LinkClicked

        Dim strSerialNumber As String
        ' Deactivation uses the product code held in the stored license info rather than the
        ' ProductCode property.
        Dim oInfo As LicenseInfo = LicensingManager.GetLicenseInformation(ProductCode)
        strSerialNumber = oInfo.SerialNumber

        If strSerialNumber = "" Then
            strSerialNumber = InputBox("We could not automatically determine the Serial Number to deactivate. Please enter it below : ", "Deactivation")
        End If

        ' Both a blank and a cancelled InputBox leave the serial empty, so nothing is deactivated.
        If strSerialNumber <> "" Then

            If m_oLicMan.DeactivateLicense(strSerialNumber, oInfo.ProductCode).Success Then
                ' Only the expiry is cleared here; Licenced keeps its value and the link caption
                ' is unchanged.
                m_dtExpiry = Date.MinValue
                txtExpiry.Text = ""

                RaiseEvent AuthorizationSuccessful()
            End If
        End If

    End Sub

#End Region

    Sub RefreshUIState()

        ' Called after each activation attempt, and also from outside the control, since the
        ' member has no Private modifier.
        Dim oInfo As LicenseInfo = LicensingManager.GetLicenseInformation(ProductCode)
        If oInfo.IsValid Then
            ' m_dtExpiry must be set before Licenced is assigned, because the setter formats it
            ' into txtExpiry.
            m_dtExpiry = oInfo.ExpiryDate.Value
            txtSerialNo.Text = oInfo.SerialNumber


            Licenced = True
        Else
            Licenced = False
            MessageBox.Show(oInfo.StatusMessage, "Invalid License", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End If
    End Sub


    Public Property ProductCode As String
        Get
            Return m_sProductCode

        End Get
        Set(value As String)
            m_sProductCode = value
        End Set
    End Property

    Public Property Licenced As Boolean
        Get
            Return m_bLicensed

        End Get
        Set(value As Boolean)
            m_bLicensed = value
            ' lnkAuth.Tag mirrors the licensed state alongside the caption.
            If m_bLicensed Then
                lnkAuth.Text = "Update License"
                lnkAuth.Tag = True
                txtExpiry.Text = Format(m_dtExpiry, "dddd, dd MMMM yyyy")
            Else
                lnkAuth.Text = "Activate License"
                lnkAuth.Tag = False
                txtExpiry.Text = ""
            End If

        End Set
    End Property


    Public WriteOnly Property ShowSerialNumber As Boolean
        Set(value As Boolean)
            If value Then
                txtSerialNo.PasswordChar = ""
            Else
                txtSerialNo.PasswordChar = "*"
            End If

        End Set
    End Property

    Public WriteOnly Property FungusLicServer As String
        Set(value As String)
            m_sFungusLicServer = value
        End Set
    End Property

    Public Property IsCountedProduct As Boolean
        Get
            Return m_bCountedProduct

        End Get
        Set(value As Boolean)
            m_bCountedProduct = value
        End Set
    End Property


    ''' <summary>
    ''' Only OK in the proxy dialog applies the settings. Cancelling leaves the box checked while
    ''' the manager keeps its earlier proxy.
    ''' </summary>
    Private Sub chkUseProxy_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUseProxy.CheckedChanged

        If chkUseProxy.Checked Then
            If chkUseProxy.Checked Then
                Using oProxy As New frmProxy()
                    oProxy.ProxyInfo = m_oCachedProxyInfo
                    Select Case oProxy.ShowDialog()
                        Case Windows.Forms.DialogResult.OK
                            m_oCachedProxyInfo = oProxy.ProxyInfo
                            m_oLicMan.ProxyInfo = m_oCachedProxyInfo
                    End Select
                End Using
            End If
        Else
            'Get rid of proxy
            m_oLicMan.ProxyInfo = Nothing

        End If

    End Sub
End Class
End Namespace
