#If Not NET40 Then

Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Reflection
Imports System.Text
Imports System.Security.Cryptography
Imports Melvevan.Libraries.VelviTia.Encryption
Imports Melvevan.Libraries.VelviTia.ErrorHandling
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Melvevan.Libraries.VelviTia.NetworkComms
Imports Melvevan.Libraries.VelviTia.API
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Melvevan.Libraries.VelviTia.Extensions
Namespace Melvevan.Libraries.VelviTia.Licensing
    ''' <summary>
    ''' Licensing support that talks to a licensing web service over HTTP and keeps a per-machine
    ''' license file on disk. LicensingManager builds an HttpClient, optionally through a proxy, and
    ''' every service call goes through CallAPI, which blocks on the request and either turns the
    ''' JSON reply into the requested type or throws an ApplicationException carrying the server's
    ''' error details. Locally, a machine authorization code is hashed from a hardware identifier,
    ''' the machine name and the product code. That code names the license file and is checked
    ''' against the file's contents. GetLicenseInformation reads the file line by line, checks its
    ''' hashes and expiry date, and reports the outcome through a LicenseInfo. cLicenseInformation
    ''' is a separate holder of license details with two expiry helpers.
    ''' </summary>
    Public Class cLicenseInformation
        Public ExpiryDate As Date
        Public Message As String
        Public IsValid As Boolean
        Public FullName As String
        Public Company As String
        Public Email As String
        Public SerialNumber As String
        Public MAC As String
        Public LicensesUsed As Integer
        Public LicensesAssigned As Integer
        Public ProductCode As String

        ''' <summary>
        ''' True when the expiry falls before the moment iDays from now; for example, with
        ''' ExpiryDate 10 days away, iDays = 30 gives True and iDays = 5 gives False. A negative
        ''' iDays looks into the past.
        ''' </summary>
        Default Public ReadOnly Property ExpiresInDays(ByVal iDays As Integer) As Boolean
            Get
                If Date.Now.AddDays(iDays) > ExpiryDate Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property DaysToExpiry() As Integer
            Get
                ' Convert.ToInt32 rounds the fractional day count to the nearest whole number, so
                ' 2.6 days gives 3. The result goes negative once ExpiryDate has passed.
                Return Convert.ToInt32(ExpiryDate.Subtract(Date.Now).TotalDays)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Wraps the licensing service's HTTP routes and the shared helpers that read and write the
    ''' local license file. Host, port and proxy are fixed at construction, apart from ProxyInfo,
    ''' which can be replaced later; every request is built from them.
    ''' </summary>
    Public Class LicensingManager
        ' Padded line length now fixed to 400 characters,
        ' this will result in approx, 13k licensing file.
        Private Const PADDED_LINE_LENGTH As Integer = 400

        ''' <summary>
        ''' Optional proxy settings; when Nothing, GetClient connects directly.
        ''' </summary>
        Private m_oProxyInfo As ProxyInfo

        ''' <summary>
        ''' Default host, used unless a constructor or the LicensingURL setting supplies another.
        ''' </summary>
        Private m_sHost As String = "licensing.example"

        Private m_iPort As Integer = 80

        ''' <summary>
        ''' First path segment of every service route; CallAPI and RouteURI both prepend it.
        ''' </summary>
        Protected ReadOnly Property RoutePrefix As String = "licensing"

        Public Sub New(sHost As String, iPort As Integer, oProxyInfo As ProxyInfo)
            m_sHost = sHost
            m_iPort = iPort
            m_oProxyInfo = oProxyInfo
        End Sub

        Public Sub New(oProxyInfo As ProxyInfo)
            ' Runs the parameterless constructor first, so the LicensingURL setting is applied
            ' before the proxy is stored.
            Me.New()
            m_oProxyInfo = oProxyInfo
        End Sub

        ''' <summary>
        ''' The program's appSettings "LicensingURL", when set, names the licensing server.
        ''' </summary>
        Public Sub New()
            Dim sURL As String = System.Configuration.ConfigurationManager.AppSettings("LicensingURL")
            If Not String.IsNullOrEmpty(sURL) Then
                Dim oURI As New Uri(sURL)
                m_sHost = oURI.Host
                m_iPort = oURI.Port
            End If
        End Sub

        Public Property ProxyInfo As ProxyInfo
            Get
                Return m_oProxyInfo
            End Get
            Set(value As ProxyInfo)
                m_oProxyInfo = value
            End Set
        End Property

        Public ReadOnly Property Host As String
            Get
                Return m_sHost
            End Get
        End Property

        Public ReadOnly Property Port As Integer
            Get
                Return m_iPort
            End Get
        End Property

        Public ReadOnly Property BaseURI As String
            Get
                ' The scheme is always http, whatever scheme the configured LicensingURL used.
                Return String.Format("http://{0}:{1}/", m_sHost, m_iPort.ToString())
            End Get
        End Property

        Public ReadOnly Property RouteURI As String
            Get
                Return String.Format("http://{0}:{1}/{2}/", m_sHost, m_iPort.ToString(), RoutePrefix)
            End Get
        End Property

        Protected Function CallAPI(Of TResult)(sMethod As String) As TResult

            Dim oClient = GetClient()

            Try
                ' Waiting on .Result blocks the calling thread, and failures arrive wrapped in an
                ' AggregateException, which the Catch below unwraps.
                Dim response = oClient.GetAsync(RoutePrefix & "/" & sMethod).Result  ' Blocking call!
                Dim oContent As String = response.Content.ReadAsStringAsync().Result


                If response.IsSuccessStatusCode Then
                    ' A successful status is not enough; the body must be declared as
                    ' application/json before it is deserialized.
                    If response.Content.Headers.ContentType.MediaType = "application/json" Then
                        Return JsonConvert.DeserializeObject(Of TResult)(oContent)
                    Else
                        Throw New ApplicationException("The call you made was successful but did not return a JSON Formatted response.")
                    End If
                Else
                    Dim oSB As New StringBuilder()
                    ' The error body is expected to be a JSON object with Message, ExceptionType
                    ' and ExceptionMessage members, which are copied into the exception text.
                    Dim oErr As JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(oContent)
                    oSB.AppendLine("Code    : " & response.StatusCode)
                    oSB.AppendLine("Reason  : " & response.ReasonPhrase)
                    oSB.AppendLine("Detail : " & oErr.GetValue("Message").ToString)
                    oSB.AppendLine("Type    : " & oErr.GetValue("ExceptionType").ToString)
                    oSB.AppendLine("Detail : " & oErr.GetValue("ExceptionMessage").ToString)

                    Throw New ApplicationException(oSB.ToString())
                End If
            Catch ex As AggregateException
                Dim oSB As New StringBuilder()
                Dim oInner As Exception = ex.InnerException
                ' Walks the whole inner-exception chain so that the message lists every nested
                ' cause, one per line, and keeps the original as the inner exception.
                Do While oInner IsNot Nothing
                    oSB.AppendLine(oInner.Message)
                    oInner = oInner.InnerException
                Loop

                Throw New ApplicationException(oSB.ToString(), ex)
            End Try
        End Function

        ''' <summary>
        ''' Builds a new HttpClient on each call, with BaseAddress set to BaseURI and an Accept
        ''' header asking for JSON.
        ''' </summary>
        Private Function GetClient() As HttpClient

            Dim oClient As HttpClient

            If m_oProxyInfo Is Nothing Then
                oClient = New HttpClient()
            Else
                Dim httpClientHandler As New HttpClientHandler()

                ' The proxy is always addressed over http, with credentials built from the stored
                ' user name, password and domain.
                Dim oProxyUrl As String = String.Format("http://{0}:{1}", m_oProxyInfo.Host, m_oProxyInfo.Port)

                httpClientHandler.Proxy = New WebProxy(oProxyUrl)
                httpClientHandler.Proxy.Credentials = New NetworkCredential(m_oProxyInfo.UserName, m_oProxyInfo.Password, m_oProxyInfo.Domain)

                httpClientHandler.UseProxy = True

                oClient = New HttpClient(httpClientHandler)

            End If

            oClient.BaseAddress = New Uri(BaseURI)
            oClient.DefaultRequestHeaders.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))

            Return oClient

        End Function

        Public Function GetLicenseInfo(sSerialNumber As String) As List(Of LicenseInfo)
            Return CallAPI(Of List(Of LicenseInfo))("licenseinfo/?ser=" & sSerialNumber)
        End Function

        Public Function GetLicenseInfo(sSerialNumber As String, sProductCode As String) As GenericResult(Of LicenseInfo)
            Return CallAPI(Of GenericResult(Of LicenseInfo))("licenseinfo/?ser=" & sSerialNumber & "&pc=" & sProductCode)
        End Function

        Public Function DeactivateLicense(sSerialNumber As String, sProductCode As String) As GenericResult(Of String)

            ' The machine code is computed locally and sent with the request, so the server can
            ' tie the activation or deactivation to this machine.
            Dim sMAC As String = cLicensing.MachineAuthorizationCode(sProductCode)

            Return CallAPI(Of GenericResult(Of String))("deactivatelicense/?ser=" & sSerialNumber & "&pc=" & sProductCode & "&mac=" & sMAC)

        End Function

        Public Function ActivateLicense(sSerialNumber As String, sProductCode As String) As GenericResult(Of Byte())

            Dim sMAC As String = cLicensing.MachineAuthorizationCode(sProductCode)

            ' On success the returned GenericResult carries bytes; SaveLicenseData writes a byte
            ' array to the license file for the same product code.
            Return CallAPI(Of GenericResult(Of Byte()))("activatelicense/?ser=" & sSerialNumber & "&pc=" & sProductCode & "&mac=" & sMAC)

        End Function

        Public Function ResetActivations(sSerialNumber As String, sProductCode As String) As GenericResult(Of LicenseInfo)
            Return CallAPI(Of GenericResult(Of LicenseInfo))("resetlicense/?ser=" & sSerialNumber & "&pc=" & sProductCode)
        End Function

        Public Function UpddateUsage(sSerialNumber As String, sProductCode As String, sVersion As String) As GenericResult(Of String)
            Return CallAPI(Of GenericResult(Of String))("updateusage/?ser=" & sSerialNumber & "&pc=" & sProductCode & "&ver=" & sVersion)
        End Function

        Public Shared Function NoLicenseMessage(iId As Integer) As String
            Return "No Licenses were found for the requested License Id [" & iId & "]"
        End Function

        Public Shared Function NoLicenseMessage(sSerialNumber As String, sProductCode As String) As String
            Return "No Licenses were found for the requested Serial Number [" & sSerialNumber & "] and Product [" & sProductCode & "]"
        End Function

        Public Shared Function NoLicenseMessage(sSerialNumber As String) As String
            Return "No Licenses were found for the requested Serial Number [" & sSerialNumber & "]"
        End Function

        ''' <summary>
        ''' The target path comes from GetFullLicenseFileName, so the file belongs to the current
        ''' machine and product code. Any earlier file is deleted before the new bytes are written.
        ''' </summary>
        Public Shared Sub SaveLicenseData(sProductCode As String, byData As Byte())


            Dim sLicenseFileName As String = GetFullLicenseFileName(sProductCode)

            If (File.Exists(sLicenseFileName)) Then
                File.Delete(sLicenseFileName)
            End If
            File.WriteAllBytes(sLicenseFileName, byData)

        End Sub

        ''' <summary>
        ''' Removes this machine's license file for the product if it exists. The result is True
        ''' whenever no exception escapes.
        ''' </summary>
        Public Shared Function DeleteLicense(sProductCode As String) As Boolean

            Dim bSuccess As Boolean = True

            Dim sLicenseFileName As String = GetFullLicenseFileName(sProductCode)

            If (File.Exists(sLicenseFileName)) Then
                File.Delete(sLicenseFileName)
            End If
            Return bSuccess

        End Function

        ''' <summary>
        ''' Hashes the hardware identifier, machine name and product code together. If any of the
        ''' three changes, the code changes, and so does the license file name derived from it.
        ''' </summary>
        Public Shared Function MachineAuthorizationCode(sProductCode As String) As String
            Return CreateSHAHash(GetUUID() & Environment.MachineName & sProductCode)
        End Function

        Public Shared Function GetLicensePath() As String
            '
            ' Licensing information stored in the global Application Data area...
            '
            Dim sAppData As String
            Dim sAppName As String
            Dim sCompanyName As String

            ' Product and company names from the version information become the folder names under
            ' the application data root.
            Dim oVI As FileVersionInfo = cDebugInfo.GetVersionInfo()
            sAppName = oVI.ProductName
            sCompanyName = oVI.CompanyName
            oVI = Nothing

            ' When the OS version string mentions "unix", the per-user local application data
            ' folder is used; otherwise the machine-wide common application data folder is used.
            If Environment.OSVersion.VersionString.ToLower.Contains("unix") Then
                sAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Else
                sAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            End If
            sAppData = Path.Combine(sAppData, sCompanyName, sAppName)
            ' The trailing separator gives a path of the form root/Company/Product/.
            sAppData &= Path.DirectorySeparatorChar

            If Not Directory.Exists(sAppData) Then Directory.CreateDirectory(sAppData)

            Return sAppData

        End Function

        ''' <summary>
        ''' Produces "lic." followed by the machine authorization code. GetLicenseInformation later
        ''' recovers the code as this name's extension.
        ''' </summary>
        Public Shared Function GetLicenseFileName(sProductCode As String) As String
            '
            ' Note - There is very little protection offered by the simple fact that the license
            ' file is named as the hashed MAC - it does stop "casual observers" though.
            ' Adding in an additional layer of security in addition to this "obfuscation" would be
            ' prudent, such as setting the file to "Hidden" in addition to making it part of your install
            ' package that installs it as a read-only file - if any modifications to the license files are
            ' attempted we can simply void the license...
            '
            Return "lic." & MachineAuthorizationCode(sProductCode)
        End Function

        Public Shared Function GetFullLicenseFileName(sProductCode As String) As String
            Return Path.Combine(GetLicensePath(), GetLicenseFileName(sProductCode))
        End Function

        ''' <summary>
        ''' Reads this machine's license file for the product and reports the outcome through a
        ''' LicenseInfo. IsValid is set only when every check passes; in every other case
        ''' StatusMessage explains why.
        ''' </summary>
        Public Shared Function GetLicenseInformation(sProductCode As String) As LicenseInfo

            Dim sLicenseFileName As String

            Dim sFullName As String = "Unknown"
            Dim sCompany As String = "Unknown"
            Dim sEmail As String = "Unknown"

            Dim sProductCodeEnc As String

            Dim sMacEnc As String
            Dim sMacFromFile As String = ""
            Dim sSerialNumber As String = ""

            Dim sExpiryCheck As String
            Dim sExpiryEnc As String

            Dim dExpiry As Date
            Dim sDetails As String

            Dim oLicInfo As New LicenseInfo()

            Try
                ' Builds the same path that GetFullLicenseFileName returns.
                sLicenseFileName = Path.Combine(GetLicensePath(), GetLicenseFileName(sProductCode))

                If (File.Exists(sLicenseFileName)) Then
                    'Read license details back...
                    Using oSR As StreamReader = New StreamReader(sLicenseFileName)


                        '
                        ' ProductCode check...
                        '
                        sProductCodeEnc = ExtractPaddedString(oSR.ReadLine)
                        '
                        ' Full System ID
                        '
                        sMacEnc = ExtractPaddedString(oSR.ReadLine)

                        '
                        ' Name & Email details
                        '

                        sDetails = ExtractPaddedString(oSR.ReadLine)
                        ' Three lines are read into sDetails and overwritten, which skips them so
                        ' that the expiry lines below are read from the right positions.
                        sDetails = ExtractPaddedString(oSR.ReadLine)
                        sDetails = ExtractPaddedString(oSR.ReadLine)

                        '
                        ' Expiry Check
                        '
                        sExpiryCheck = ExtractPaddedString(oSR.ReadLine)

                        ' Expiry Date
                        sExpiryEnc = ExtractPaddedString(oSR.ReadLine)

                        ' Read previous Machine Authorization Code (if present)
                        If Not oSR.EndOfStream Then
                            ' The lines after the expiry date are optional and are read only while
                            ' data remains, so shorter files keep the "Unknown" and empty
                            ' defaults.
                            sMacFromFile = ExtractPaddedString(oSR.ReadLine)
                        End If

                        'read back full name/company/eMail if present

                        If (Not oSR.EndOfStream) Then
                            sFullName = ExtractPaddedString(oSR.ReadLine)
                        End If

                        If (Not oSR.EndOfStream) Then
                            sCompany = ExtractPaddedString(oSR.ReadLine)
                        End If

                        If Not oSR.EndOfStream Then
                            sEmail = ExtractPaddedString(oSR.ReadLine)
                        End If

                        If Not oSR.EndOfStream Then
                            sSerialNumber = ExtractPaddedString(oSR.ReadLine)
                        End If

                        '
                        ' Check product code, Machine Authorization Code and expiry date all match
                        '
                        If sProductCodeEnc = CreateSHAHash(sProductCode) AndAlso sMacEnc = CreateSHAHash(MachineAuthorizationCode(sProductCode)) AndAlso sExpiryCheck = CreateSHAHash(sExpiryEnc) Then
                            dExpiry = Date.FromOADate(Convert.ToDouble(sExpiryEnc))
                            oLicInfo.ExpiryDate = dExpiry
                            ' Compares with today's date at midnight, so a license stays valid
                            ' through its whole expiry day.
                            If dExpiry >= DateTime.Now.Date Then
                                oLicInfo.IsValid = True
                                oLicInfo.FullName = sFullName
                                oLicInfo.Company = sCompany
                                oLicInfo.Email = sEmail
                                oLicInfo.SerialNumber = sSerialNumber
                                ' The file name is "lic." plus the code, so the extension without
                                ' its dot is the machine authorization code.
                                oLicInfo.MachineAuthorizationCode = Path.GetExtension(sLicenseFileName).Replace(".", "")
                                oLicInfo.ProductCode = sProductCode
                            Else
                                ' ExpiryDate is read through .Value here because it was assigned
                                ' just above.
                                oLicInfo.StatusMessage = "Your license Expired On " & CStr(oLicInfo.ExpiryDate.Value.ToLongDateString) & ". If you have renewed your serial number Or aquired a New one you can simply reactivate it now, otherwise contact Melvevan support for help."
                            End If
                        Else
                            oLicInfo.StatusMessage = "The details In your License File Do Not match those you used To License the Product."
                        End If
                    End Using
                Else
                    oLicInfo.StatusMessage = "A License File could Not be found, this product Is Not Licensed."
                End If
            Catch ex As Exception
                ' Any failure while reading or parsing lands here. This includes a missing line,
                ' where ReadLine returns Nothing and ExtractPaddedString throws, and an expiry
                ' value that is not a number.
                oLicInfo.StatusMessage = "A License File was found, but it appeared To be invalid."
            End Try

            Return oLicInfo

        End Function

        ''' <summary>
        ''' A null or empty key is treated as "". Characters are encoded as ASCII, so any non-ASCII
        ''' character becomes "?" before hashing.
        ''' </summary>
        Private Shared Function CreateSHAHash(ByVal strKey As String) As String
            ' First ensure some form of string has been passed...
            If String.IsNullOrEmpty(strKey) Then
                strKey = ""
            End If

            ' Create the buffer...
            Dim byteKey(strKey.Length) As Byte
            Dim strReturn As String = ""
            Dim index As Integer

            ' Create an ASCII encoder...
            Dim objAscii As New ASCIIEncoding()

            ' Return the key as a clean byte array...
            objAscii.GetBytes(strKey, 0, strKey.Length, byteKey, 0)

            ' Now create the SHA1 provider and hash the provided key...
            Dim objSha As New SHA1CryptoServiceProvider()
            ' SHA-1 produces 20 bytes.
            Dim MACDataHashed() As Byte = objSha.ComputeHash(byteKey)

            ' Return our newly scrambled key as a string.
            Dim oSB As StringBuilder = New StringBuilder()
            For index = 0 To MACDataHashed.Length - 1
                ' Each byte is written as uppercase hex with format "x", so 0x0A becomes "A" and
                ' 0xFF becomes "FF".
                oSB.Append(MACDataHashed(index).ToString("x").ToUpper)
            Next
            strReturn = oSB.ToString

            Return strReturn

        End Function
        ''' <summary>
        ''' Hashes a string, and adds it into a line padded out to PADDED_LINE_LENGTH
        ''' characters
        ''' </summary>
        ''' <param name="sString">The string to be hashed</param>
        ''' <returns></returns>
        Private Shared Function MakeEncryptedPaddedString(ByVal sString As String) As String
            Return MakePaddedString(CreateSHAHash(sString))
        End Function

        ''' <summary>
        ''' Appends "|" and then random uppercase letters until the line is PADDED_LINE_LENGTH
        ''' characters long. A string of 399 characters or more only gets the "|" added.
        ''' </summary>
        Private Shared Function MakePaddedString(ByVal sString As String) As String
            Dim sPaddedString As String
            Dim rnd As New Random()
            'Pad the string
            sPaddedString = sString & "|"
            While sPaddedString.Length < PADDED_LINE_LENGTH
                sPaddedString &= Convert.ToChar(rnd.Next(65, 90))
            End While
            Return sPaddedString
        End Function

        Private Shared Function ExtractPaddedString(ByVal sInfo As String) As String
            'Grab just the data portion from any padded string...
            Dim sData As String = ""
            ' Returns the text before the first "|". A line that has no "|", or starts with one,
            ' gives "". A Nothing line throws, which GetLicenseInformation catches.
            Dim iEndPos As Integer = sInfo.IndexOf("|")
            If iEndPos > 0 Then
                sData = sInfo.Substring(0, iEndPos)
            End If
            Return sData
        End Function

        ''' <summary>
        ''' Returns a hardware-derived identifier that feeds MachineAuthorizationCode.
        ''' </summary>
        Public Shared Function GetUUID() As String
            Dim sOut As String = ""
            If General.IsLinux() Then
                Dim p As New System.Diagnostics.Process()
                Dim sResults As String

                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardOutput = True

                p.StartInfo.FileName = "/bin/bash"
                ' Lists the root directory ordered by change time, takes the last line and prints
                ' its fields 6 to 8. The output is passed through Utils.Encrypt before it is
                ' returned.
                p.StartInfo.Arguments = "-c ""ls -alct /|tail -1|awk '{print $6, $7, $8}'"""

                p.Start()
                sResults = p.StandardOutput.ReadToEnd()

                sOut = Utils.Encrypt(sResults)
            Else

                ' Queries WMI for the system product UUID. If several objects are returned, the
                ' last one wins; if none are returned, the result stays "".
                Dim oWMI As New System.Management.ManagementObjectSearcher("SELECT UUID FROM Win32_ComputerSystemProduct")

                For Each oGI As System.Management.ManagementObject In oWMI.Get()
                    sOut = oGI("UUID").ToString()
                Next

            End If

            Return sOut
        End Function

    End Class
End Namespace

#End If
