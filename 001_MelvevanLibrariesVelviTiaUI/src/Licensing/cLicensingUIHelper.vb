#Region "Imports"

Imports Melvevan.Libraries.VelviTia.Licensing

Imports System.Net
Imports System.Windows
#End Region

Namespace Licensing

    ''' <summary>
    ''' This class Implements a bunch of ascociated UI pieces
    ''' </summary>
    ''' <remarks></remarks>
    Public Class cLicensingUIHelper


        ''' <summary>
        ''' Shows the standard licensing thankyou box
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub ShowThankyou()
            MsgBox("Thankyou for Licensing this Product. All features have been unlocked.", MsgBoxStyle.Information, "Thankyou")
        End Sub

        ''' <summary>
        ''' Shows the stadard incorrect information messagebox
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub ShowInccorrectInfo(Optional ByVal sErr As String = "")
            ' The comparison with "" is also True when sErr is Nothing, so a missing or empty
            ' message both fall back to the default text.
            If sErr = "" Then sErr = "The information you entered does not match that of the License, please check your details and try again."
            MsgBox(sErr, MsgBoxStyle.Exclamation, "Invalid License Information")
        End Sub


        ''' <summary>
        ''' Shows the Nag Message Box
        ''' </summary>
        ''' <remarks></remarks>
        Public Overloads Shared Sub NagUser(ByVal sProductName As String, ByVal sWebSite As String, ByVal bIsLicensed As Boolean)
            ' Callers decide the licence state. Passing True shows nothing, so this overload can
            ' be called unconditionally.
            If bIsLicensed = False Then
                MsgBox("This product is not Licensed." & vbNewLine + vbNewLine + _
                       "Some features are disabled or do not function at full capacity and this Nag " & vbNewLine + _
                       "  screen will continue to appear." & vbNewLine + vbNewLine + vbNewLine + vbNewLine + _
                       "To enjoy the unrestricted features of this product, please visit " & vbNewLine + _
                       "  the Melvevan website at " + sWebSite + " and purchase a License.", MsgBoxStyle.Information, sProductName + " is not Licensed")
            End If
        End Sub

        ''' <summary>
        ''' Shows the Nag Message Box
        ''' </summary>
        ''' <remarks></remarks>
        Public Overloads Shared Sub NagUser(ByVal sProductCode As String)
            Dim pLicInfo As LicenseInfo
            ' The licence is looked up on every call. Unlike the other overload, the website text
            ' and the title are fixed here, the title coming from Application.ProductName.
            pLicInfo = LicensingManager.GetLicenseInformation(sProductCode)
            If pLicInfo.IsValid = False Then
                MsgBox("This product is not Licensed." & vbNewLine + vbNewLine + _
                       "Some features are disabled or do not function at full capacity and this Nag screen will continue to appear." & vbNewLine + vbNewLine + vbNewLine + vbNewLine + _
                       "To enjoy the unrestricted features of this product, please visit the Melvevan website at " + "http://www.vendor.example" + " and register a License.", MsgBoxStyle.Information, Application.ProductName + " is not Licensed")
            End If
        End Sub

        ''' <summary>
        ''' Shows the Proxy Dialog and returns a propertly filled out IWebProxy
        ''' </summary>
        ''' <returns>A fully instantiated IWebProxy if successfull, else returns Nothing</returns>
        ''' <remarks></remarks>
        Public Shared Function GetProxy() As IWebProxy
            Dim frmP As New frmProxy
            Dim pProxy As IWebProxy
            If frmP.ShowDialog() = DialogResult.OK Then
                pProxy = New WebProxy(frmP.ProxyServer, frmP.ProxyPort)
                ' Credentials are attached only when a username was entered. With no username, the
                ' password and domain are ignored.
                If (frmP.ProxyUsername <> "") Then
                    pProxy.Credentials = New System.Net.NetworkCredential(frmP.ProxyUsername, frmP.ProxyPassword, frmP.ProxyDomain)
                End If
            End If
            frmP.Dispose()
            ' This is Nothing whenever the dialog closes with anything other than OK, so callers
            ' must check before use.
            Return pProxy
        End Function

    End Class
End Namespace
