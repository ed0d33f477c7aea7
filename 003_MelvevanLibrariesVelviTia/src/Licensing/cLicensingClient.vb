Namespace Melvevan.Libraries.VelviTia.Licensing
    ''' <summary>
    ''' The licensing client of one product, as the older screens call it (001 ucFungusLic and
    ''' frmLicResponseForm, 004 LicensingHelper). It works through the REST LicensingManager beside
    ''' it: the server only hands out licence files, and whether the product is licensed is always
    ''' decided by the licence-file check of LicensingManager.GetLicenseInformation.
    ''' </summary>
    Public Class cLicensing
        Private m_sProductCode As String
        Private m_oProxyInfo As ProxyInfo

        ''' <summary>
        ''' The vendor's web site (purchase and product pages).
        ''' </summary>
        Public Shared ReadOnly Property WebURL As String = "http://www.vendor.example"

        ''' <summary>
        ''' oProxyInfo is used by the calls made with bUseProxy set.
        ''' </summary>
        Public Sub New(sProductCode As String, Optional oProxyInfo As ProxyInfo = Nothing)
            m_sProductCode = sProductCode
            m_oProxyInfo = oProxyInfo
        End Sub

        Public Shared Function MachineAuthorizationCode(sProductCode As String) As String
            Return LicensingManager.MachineAuthorizationCode(sProductCode)
        End Function

        Public Function MachineAuthorizationCode() As String
            Return MachineAuthorizationCode(m_sProductCode)
        End Function

        ''' <summary>
        ''' True only when a valid licence file for the product is installed on this machine.
        ''' </summary>
        Public Shared Function IsFullProduct(sProductCode As String) As Boolean
            Return LicensingManager.GetLicenseInformation(sProductCode).IsValid
        End Function

        Public Function GetFullLicenseFileName() As String
            Return LicensingManager.GetFullLicenseFileName(m_sProductCode)
        End Function

        Public Function GetLicenseInfo() As cLicenseInformation
            Dim oInfo As LicenseInfo = LicensingManager.GetLicenseInformation(m_sProductCode)
            Return New cLicenseInformation With {
                .ExpiryDate = oInfo.ExpiryDate.GetValueOrDefault(),
                .Message = oInfo.StatusMessage,
                .IsValid = oInfo.IsValid,
                .FullName = oInfo.FullName,
                .Company = oInfo.Company,
                .Email = oInfo.Email,
                .SerialNumber = oInfo.SerialNumber,
                .MAC = oInfo.MachineAuthorizationCode,
                .ProductCode = m_sProductCode}
        End Function

        ''' <summary>
        ''' Asks the server for the licence file of the serial number and installs what it returns.
        ''' The result is the check of the installed file, so a file that does not check out is
        ''' refused like a refusal from the server. The REST server has one activation call, so
        ''' bCounted changes nothing.
        ''' </summary>
        Public Function ActivateLicense(sSerialNumber As String, bCounted As Boolean, bUseProxy As Boolean, ByRef sMsg As String) As Boolean
            Try
                Dim oResult As GenericResult(Of Byte()) = GetManager(bUseProxy).ActivateLicense(sSerialNumber, m_sProductCode)
                If oResult Is Nothing OrElse Not oResult.Success OrElse oResult.Value Is Nothing Then
                    sMsg = If(oResult Is Nothing, "The licensing server gave no answer.", oResult.Message)
                    Return False
                End If

                LicensingManager.SaveLicenseData(m_sProductCode, oResult.Value)
                Dim oInfo As LicenseInfo = LicensingManager.GetLicenseInformation(m_sProductCode)
                sMsg = oInfo.StatusMessage
                Return oInfo.IsValid
            Catch ex As Exception
                sMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The local licence file is removed only when the server accepts the deactivation.
        ''' </summary>
        Public Function DeactivateLicense(sSerialNumber As String, bUseProxy As Boolean, ByRef sMsg As String) As Boolean
            Try
                Dim oResult As GenericResult(Of String) = GetManager(bUseProxy).DeactivateLicense(sSerialNumber, m_sProductCode)
                If oResult Is Nothing Then
                    sMsg = "The licensing server gave no answer."
                    Return False
                End If

                sMsg = oResult.Message
                If oResult.Success Then LicensingManager.DeleteLicense(m_sProductCode)
                Return oResult.Success
            Catch ex As Exception
                sMsg = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reports the version in use in the background; a failure is only logged. The server
        ''' records its own time, so dtDate is not sent.
        ''' </summary>
        Public Sub UpdateUsageAsync(sVersion As String, dtDate As Date, sProductCode As String, sSerialNumber As String)
            Dim oManager As LicensingManager = GetManager(False)
            Task.Run(Sub()
                         Try
                             oManager.UpddateUsage(sSerialNumber, sProductCode, sVersion)
                         Catch ex As Exception
                             ErrorHandling.DebugHelper.LogMessage(ex.Message)
                         End Try
                     End Sub)
        End Sub

        Private Function GetManager(bUseProxy As Boolean) As LicensingManager
            Return New LicensingManager(If(bUseProxy, m_oProxyInfo, Nothing))
        End Function
    End Class
End Namespace
