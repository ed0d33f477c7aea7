' A user control that activates, updates and deactivates a product license through cLicensing, and
' shows the result in its links and text boxes. Activating runs ActivateLicense. On success it
' marks the control licensed, shows a thank-you and raises AuthorizationSuccessful, then calls
' RefreshUIState to reload the stored license. RefreshUIState assigns the expiry before setting
' Licenced, because the Licenced setter formats m_dtExpiry into the expiry box. Set ProductCode
' before using any of these, since each one builds its cLicensing object from it.
Namespace Melvevan.Libraries.VelviTia.Licensing
Public Class ucFungusLic
    Private m_sFungusLicServer As String = "http://licensing.example/LicenseInterface.asmx"
    Private m_sProductCode As String
    Event AuthorizationSuccessful()

    ''' <summary>
    ''' Passed to ActivateLicense as the counted-product flag. It starts as True until
    ''' IsCountedProduct changes it.
    ''' </summary>
    Private m_bCountedProduct As Boolean = True
    Private m_bLicensed As Boolean
    ''' <summary>
    ''' Read by the Licenced setter for display, so it must be assigned before Licenced is set to
    ''' True.
    ''' </summary>
    Private m_dtExpiry As Date

    Private Sub lnkPurchase_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPurchase.LinkClicked
        System.Diagnostics.Process.Start(cLicensing.WebURL & "/products/")
    End Sub

    Private Sub lnkAuth_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAuth.LinkClicked
        Dim answer As MsgBoxResult
        Dim sLastError As String = ""

        If Licenced Then
            Dim dateNow As Date = Now
            ' A confirmation is asked for only when the expiry is more than a month away. For
            ' example, an expiry six weeks ahead makes today plus one month earlier than the
            ' expiry, so the prompt appears. An expiry two weeks ahead skips the prompt and
            ' proceeds as Yes.
            If dateNow.Date.AddMonths(1) < m_dtExpiry Then
                answer = MsgBox("Your License appears to be still Valid. Are you sure you wish to aquire a new License?", MsgBoxStyle.Question + _
                                                    MsgBoxStyle.YesNo, "Confirm Relicense")
            Else
                answer = MsgBoxResult.Yes
            End If
        Else
            answer = MsgBoxResult.Yes
        End If

        If answer = MsgBoxResult.Yes Then
            Dim objLic As New cLicensing(ProductCode)
            ' sLastError is passed in here and later shown as the failure reason.
            Dim bSuccess As Boolean = objLic.ActivateLicense(txtSerialNo.Text, m_bCountedProduct, chkUseProxy.Checked, sLastError)

            If bSuccess Then
                Me.Licenced = True
                objLic.ShowThankyou()
                RaiseEvent AuthorizationSuccessful()
            Else
                Licenced = False
                objLic.ShowInccorrectInfo("Licensing was not successful. Reason : " & sLastError)
            End If
            ' Runs after both success and failure, so the serial and expiry come from stored
            ' license info. It may also show LastLicenseError.
            RefreshUIState()
        End If
    End Sub

    Private Sub lnkDeactivate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeactivate.LinkClicked
        Dim objLic As New cLicensing(ProductCode)
        Dim sError As String = ""
        Dim liLic As cLicenseInformation = objLic.GetLicenseInfo

        Dim sSerialNo As String = liLic.SerialNumber
        ' The user is asked only when the stored info has no serial number. An empty entry or a
        ' cancel leaves "" and skips deactivation.
        If sSerialNo = "" Then sSerialNo = InputBox("We could not automatically determine the Serial Number to deactivate. Please enter it below : ", "Deactivation")

        If sSerialNo <> "" Then
            Dim bSuccess As Boolean = objLic.DeactivateLicense(sSerialNo, chkUseProxy.Checked, sError)

            If bSuccess Then
                ' Only the expiry is cleared here. The Licenced state and the lnkAuth text stay as
                ' they were.
                m_dtExpiry = Nothing
                txtExpiry.Text = ""
                RaiseEvent AuthorizationSuccessful()
            End If
        End If
    End Sub

    Public Sub RefreshUIState()
        Dim objLic As New cLicensing(m_sProductCode)
        Dim liLic As cLicenseInformation = objLic.GetLicenseInfo

        If liLic.IsValid Then
            m_dtExpiry = liLic.ExpiryDate
            txtSerialNo.Text = liLic.SerialNumber
            Me.Licenced = True
        Else
            Licenced = False
            ' The message box appears only when cLicensing reports a non-empty error.
            If objLic.LastLicenseError <> "" Then MsgBox(objLic.LastLicenseError, MsgBoxStyle.Critical, "Licensing Error")
        End If
    End Sub

    Property ProductCode() As String
        Get
            Return m_sProductCode
        End Get
        Set(ByVal Value As String)
            m_sProductCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also updates the UI. lnkAuth.Tag holds the same Boolean, and the link text
    ''' switches between update and activate.
    ''' </summary>
    Overloads Property Licenced() As Boolean
        Get
            Return Me.m_bLicensed
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bLicensed = Value

            If m_bLicensed Then
                lnkAuth.Text = "Update License"
                lnkAuth.Tag = True
                ' Formats with the full day and month names, taken from the current m_dtExpiry.
                txtExpiry.Text = Format(Me.m_dtExpiry, "dddd, dd MMMM yyyy")
            Else
                lnkAuth.Text = "Activate License"
                lnkAuth.Tag = False
                txtExpiry.Text = ""
            End If
        End Set
    End Property
    WriteOnly Property ShowSerialNumber() As Boolean
        Set(ByVal value As Boolean)
            If value = True Then
                ' Nothing converted to Char is the null character, which turns off masking so the
                ' serial is readable.
                txtSerialNo.PasswordChar = Nothing
            Else
                txtSerialNo.PasswordChar = "*"c
            End If
        End Set
    End Property

    WriteOnly Property FungusLicServer() As String
        Set(ByVal Value As String)
            m_sFungusLicServer = Value
        End Set
    End Property

    ''' <summary>
    ''' Only consulted when activating. It is not used when deactivating.
    ''' </summary>
    Public Property IsCountedProduct() As Boolean
        Get
            Return m_bCountedProduct
        End Get
        Set(ByVal value As Boolean)
            m_bCountedProduct = value
        End Set
    End Property
End Class
End Namespace
