' Shared helpers with no stored state: control characters, running a process and waiting for it,
' sending SMTP mail, readable byte and time strings, file attribute names, trailing separators on
' paths, application data folders, GZip-plus-Base64 string packing, forgiving type conversion and
' a retry loop. Most members stand alone. GetApplicationPath builds on IsLinux and QualifyPath.
' DeCompressString reverses what CompressString produces (UTF-16 bytes, then GZip, then Base64).
Imports System.Net.Mail
Imports System.Text
Imports System.IO
Imports System.IO.Compression
Imports Melvevan.Libraries.VelviTia.ErrorHandling

Namespace Melvevan.Libraries.VelviTia
Public Class General
Public Shared Function Tab() As Char
Return Convert.ToChar(9)
End Function
Public Shared Function LF() As Char
Return Convert.ToChar(10)
End Function
Public Shared Function CR() As Char
Return Convert.ToChar(13)
End Function
Public Shared Function CRLF() As String
Return CR() & LF()
End Function
''' <summary>
''' Wait for a process to finish execution and handles input and output as requested
''' </summary>
Public Shared Function ShellandWait(ByVal sFile As String, ByVal sArgs As String, Optional ByVal bNoWindow As Boolean = True, Optional ByVal fOutputHandler As DataReceivedEventHandler = Nothing, Optional fErrorHandler As DataReceivedEventHandler = Nothing, Optional bHandleExeptions As Boolean = True) As Integer
Dim iReturn As Integer = -1
Try
Dim myProcess As New Process
myProcess.StartInfo.FileName = sFile
myProcess.StartInfo.Arguments = sArgs
myProcess.StartInfo.CreateNoWindow = bNoWindow
' Redirecting a stream requires UseShellExecute False; when neither handler is given, these start
' options are left untouched.
If fOutputHandler IsNot Nothing Then
myProcess.StartInfo.RedirectStandardOutput = True
myProcess.StartInfo.UseShellExecute = False
AddHandler myProcess.OutputDataReceived, fOutputHandler
End If
If fErrorHandler IsNot Nothing Then
    myProcess.StartInfo.RedirectStandardError = True
    myProcess.StartInfo.UseShellExecute = False
    AddHandler myProcess.ErrorDataReceived, fErrorHandler
End If
myProcess.EnableRaisingEvents = True
myProcess.Start()
' Asynchronous line reading can only begin after Start; lines then reach the handlers on other
' threads while this thread blocks in WaitForExit.
If fOutputHandler IsNot Nothing Then myProcess.BeginOutputReadLine()
If fErrorHandler IsNot Nothing Then myProcess.BeginErrorReadLine()
' There is no timeout: the call returns only when the process ends, and its exit code becomes the
' result.
myProcess.WaitForExit()
iReturn = myProcess.ExitCode
If fOutputHandler IsNot Nothing Then myProcess.CancelOutputRead()
If fErrorHandler IsNot Nothing Then myProcess.CancelErrorRead()
myProcess.Close()
Catch ex As Exception
' With bHandleExeptions the failure is rewrapped as an ApplicationException naming the file and
' the original message; otherwise the original exception is rethrown.
If bHandleExeptions Then
Throw New ApplicationException("Could not start process " & sFile & Environment.NewLine & Environment.NewLine & ex.Message)
Else
Throw ex
End If
End Try
Return iReturn
End Function
''' <summary>
''' Sends an E-mail
''' </summary>
''' <param name="strMessage">Message (body text)</param>
''' <param name="sAttachments">Attachments(,) separated</param>
''' <param name="strToAddress">to Addresses(;) separated</param>
''' <param name="strCCAddress">cc Addresses(;) separated</param>
''' <param name="strFromAddress">From Addresss</param>
''' <param name="strSubject">Subject</param>
''' <param name="sSMTPServer">SMTP Server</param>
''' <param name="iPort">Port</param>
''' <param name="sUserName">User Name</param>
''' <param name="sPassword">Password</param>
''' <param name="bUseSSL">Use SSL</param>
''' <param name="ePriority">Priority</param>
Public Shared Function SendEmail(ByVal strMessage As String, ByVal sAttachments As String, ByVal strToAddress As String, ByVal strCCAddress As String, ByVal strFromAddress As String, ByVal strSubject As String, ByVal sSMTPServer As String, iPort As Integer, sUserName As String, sPassword As String, bUseSSL As Boolean, Optional ByVal ePriority As MailPriority = MailPriority.Normal) As Boolean
Dim bRetVal As Boolean
Dim oMessage As MailMessage = Nothing
Dim strRetVal As String
Dim oEx As Exception
Try
' Semicolon-separated lists become the comma-separated form that MailMessage accepts.
oMessage = New MailMessage(strFromAddress, strToAddress.Replace(";", ","))
With oMessage
If sAttachments <> "" Then
' Attachment paths are split on commas, so a path that itself contains a comma cannot be attached.
Dim saAttachments() As String = sAttachments.Split(",".ToCharArray())
Dim sAttachment As String
For Each sAttachment In saAttachments
.Attachments.Add(New Attachment(sAttachment))
Next
End If
If strCCAddress <> "" Then .CC.Add(strCCAddress.Replace(";", ","))
.Body = strMessage
.Subject = strSubject
.Priority = ePriority
End With
Using smtp As System.Net.Mail.SmtpClient = New SmtpClient(sSMTPServer, iPort)
' Credentials are set only when a user name is given; an empty user name leaves the client's
' default credential settings as they are.
If sUserName <> "" Then
smtp.UseDefaultCredentials = False
smtp.Credentials = New System.Net.NetworkCredential(sUserName, sPassword)
End If
smtp.EnableSsl = bUseSSL
smtp.Send(oMessage)
End Using
' Success returns True; every failure throws instead of returning False.
bRetVal = True
strRetVal = "Mail sent"
Catch ex As Exception
oEx = ex
' The thrown text names recipient and server, then the outer message, then each inner exception
' message appended in turn after the dashed line with no separator between them.
strRetVal = "An error occurred when trying to send the Email to : " + strToAddress + " via " + sSMTPServer + Environment.NewLine + Environment.NewLine + "The following is known about the error : " + Environment.NewLine + Environment.NewLine + oEx.Message + Environment.NewLine + Environment.NewLine + "See the Log Files for more details."
strRetVal &= "-Inner Exceptions---------------------------------------------"
Do While oEx.InnerException IsNot Nothing
strRetVal &= oEx.InnerException.Message
oEx = oEx.InnerException
Loop
Throw New Exception(strRetVal)
Finally
' Disposing the message also releases the attachments' open files, on success and on failure
' alike.
If oMessage IsNot Nothing Then oMessage.Dispose()
End Try
Return bRetVal
End Function
''' <summary>
''' Reduces a bytes count to the most reasonable denomination
''' </summary>
Public Shared Function ReduceBytes(ByVal bytes As Double?) As String
If bytes.HasValue Then
' Thresholds are powers of 1024: 1536 gives "1.50 KB", 1073741824 gives "1.00 GB", larger values
' stay in GB, so 2^40 gives "1024.00 GB"; negative values fall through to B.
If bytes >= 1073741824 Then
Return String.Format("{0:0.00} GB", bytes / 1073741824)
ElseIf bytes >= 1048576 AndAlso bytes < 1073741824 Then
Return String.Format("{0:0.00} MB", bytes / 1048576)
ElseIf bytes >= 1024 AndAlso bytes < 1048576 Then
Return String.Format("{0:0.00} KB", bytes / 1024)
Else
Return String.Format("{0:0.00} B", bytes)
End If
Else
Return "N/A"
End If
End Function
Public Shared Function ReduceBytes(ByVal bytes As Long?) As String
If bytes.HasValue Then
' Same thresholds as the Double? overload; the B branch formats the whole number, so 512 gives
' "512.00 B".
If bytes >= 1073741824 Then
Return String.Format("{0:0.00} GB", CType(bytes, Double?) / 1073741824)
ElseIf bytes >= 1048576 AndAlso bytes < 1073741824 Then
Return String.Format("{0:0.00} MB", CType(bytes, Double?) / 1048576)
ElseIf bytes >= 1024 AndAlso bytes < 1048576 Then
Return String.Format("{0:0.00} KB", CType(bytes, Double?) / 1024)
Else
Return String.Format("{0:0.00} B", bytes)
End If
Else
Return "N/A"
End If
End Function
''' <summary>
''' Reduces a time span to the proper denomination and string representation
''' </summary>
Public Shared Function ReduceTime(ByVal ts As TimeSpan?) As String
Dim sTime As String = ""
If ts.HasValue Then
' TimeSpan.MaxValue is treated like a missing value.
If ts = TimeSpan.MaxValue Then
sTime = "N/A"
Else
' Output starts at the largest non-zero unit and always continues down to seconds, two digits each
' with a trailing space: 1 hour 5 minutes 3 seconds gives "01h 05m 03s ", and anything under a
' second gives "00s ".
If ts.Value.Days > 0 Then
sTime &= String.Format("{0:00}d ", ts.Value.Days)
sTime &= String.Format("{0:00}h ", ts.Value.Hours)
sTime &= String.Format("{0:00}m ", ts.Value.Minutes)
sTime &= String.Format("{0:00}s ", ts.Value.Seconds)
ElseIf ts.Value.Hours > 0 Then
sTime &= String.Format("{0:00}h ", ts.Value.Hours)
sTime &= String.Format("{0:00}m ", ts.Value.Minutes)
sTime &= String.Format("{0:00}s ", ts.Value.Seconds)
ElseIf ts.Value.Minutes > 0 Then
sTime &= String.Format("{0:00}m ", ts.Value.Minutes)
sTime &= String.Format("{0:00}s ", ts.Value.Seconds)
Else
sTime &= String.Format("{0:00}s ", ts.Value.Seconds)
End If
End If
Else
sTime = "N/A"
End If
Return sTime
End Function
''' <summary>
''' Converts enum FileAttributes to its string representation
''' </summary>
Public Shared Function AttributesString(ByVal eAttr As FileAttributes) As String
Dim sAttr As String = ""
' Each set flag adds its name and a comma in this fixed order, so Hidden plus ReadOnly gives
' "Hidden,ReadOnly".
If (eAttr And FileAttributes.Archive) = FileAttributes.Archive Then
sAttr &= FileAttributes.Archive.ToString() & ","
End If
If (eAttr And FileAttributes.Compressed) = FileAttributes.Compressed Then
sAttr &= FileAttributes.Compressed.ToString() & ","
End If
If (eAttr And FileAttributes.Device) = FileAttributes.Device Then
sAttr &= FileAttributes.Device.ToString() & ","
End If
If (eAttr And FileAttributes.Directory) = FileAttributes.Directory Then
sAttr &= FileAttributes.Directory.ToString() & ","
End If
If (eAttr And FileAttributes.Encrypted) = FileAttributes.Encrypted Then
sAttr &= FileAttributes.Encrypted.ToString() & ","
End If
If (eAttr And FileAttributes.Hidden) = FileAttributes.Hidden Then
sAttr &= FileAttributes.Hidden.ToString() & ","
End If
If (eAttr And FileAttributes.Normal) = FileAttributes.Normal Then
sAttr &= FileAttributes.Normal.ToString() & ","
End If
If (eAttr And FileAttributes.NotContentIndexed) = FileAttributes.NotContentIndexed Then
sAttr &= FileAttributes.NotContentIndexed.ToString() & ","
End If
If (eAttr And FileAttributes.Offline) = FileAttributes.Offline Then
sAttr &= FileAttributes.Offline.ToString() & ","
End If
If (eAttr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
sAttr &= FileAttributes.ReadOnly.ToString() & ","
End If
If (eAttr And FileAttributes.ReparsePoint) = FileAttributes.ReparsePoint Then
sAttr &= FileAttributes.ReparsePoint.ToString() & ","
End If
If (eAttr And FileAttributes.SparseFile) = FileAttributes.SparseFile Then
sAttr &= FileAttributes.SparseFile.ToString() & ","
End If
If (eAttr And FileAttributes.System) = FileAttributes.System Then
sAttr &= FileAttributes.System.ToString() & ","
End If
If (eAttr And FileAttributes.Temporary) = FileAttributes.Temporary Then
sAttr &= FileAttributes.Temporary.ToString() & ","
End If
' Drops the trailing comma; when none of the listed flags is set, the result is an empty string.
If sAttr <> "" Then sAttr = sAttr.Remove(sAttr.Length - 1, 1)
Return sAttr
End Function
''' <summary>
''' Forces the object path to end with a \
''' </summary>
Public Shared Function QualifyPath(ByRef sPath As String) As String
' The ByRef argument is only copied, never changed; an empty path stays empty instead of becoming
' a lone separator.
Dim sRetVal As String = sPath
If sRetVal <> "" Then
If Not sRetVal.EndsWith(IO.Path.DirectorySeparatorChar) Then
sRetVal &= IO.Path.DirectorySeparatorChar
End If
End If
Return sRetVal
End Function
''' <summary>
''' Remove any trailing \ from the object path
''' </summary>
Public Shared Function UnQualifyPath(ByRef sPath As String) As String
Dim sRetVal As String = sPath
If sRetVal <> "" Then
' Only one trailing separator is removed, so a path ending in two keeps one.
If sRetVal.EndsWith(IO.Path.DirectorySeparatorChar) Then
sRetVal = sRetVal.Remove(sRetVal.Length - 1, 1)
End If
End If
Return sRetVal
End Function
''' <summary>
''' Forces the object path to end with a /
''' </summary>
Public Shared Function QualifyUNIXPath(ByVal sPath As String) As String
' Surrounding whitespace is trimmed first, which requires sPath to be non-Nothing.
Dim sRetVal As String = sPath.Trim
If sRetVal <> "" Then
If Not sRetVal.EndsWith("/") Then
sRetVal &= "/"
End If
End If
Return sRetVal
End Function
''' <summary>
''' Replaces \ with / in a path
''' </summary>
Public Shared Function UNIXifyPath(ByVal sPath As String) As String
' Where the platform separator already is /, the path comes back unchanged.
Return sPath.Replace(IO.Path.DirectorySeparatorChar, "/")
End Function
Public Shared Function GetApplicationBasePath() As String
Dim sRetVal As String
' Systems that IsLinux reports as Unix use the per-user local data folder; others use the folder
' shared by all users.
If IsLinux() Then
sRetVal = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
Else
sRetVal = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
End If
Return sRetVal
End Function
Public Shared Function GetApplicationPath() As String
Dim sCompany As String
Dim sProduct As String
' Company and product come from the version info that cDebugInfo.GetVersionInfo returns.
Dim oVersData As FileVersionInfo = cDebugInfo.GetVersionInfo
sCompany = oVersData.CompanyName
sProduct = oVersData.ProductName
Return GetApplicationPath(sCompany, sProduct)
End Function
Public Shared Function GetApplicationPath(ByVal sCompany As String, ByVal sProduct As String) As String
Dim sRetVal As String
If IsLinux() Then
sRetVal = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
Else
sRetVal = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
End If
sRetVal = IO.Path.Combine(sRetVal, sCompany)
sRetVal = IO.Path.Combine(sRetVal, sProduct)
' The result always ends with a separator, so file names can be appended directly.
sRetVal = General.QualifyPath(sRetVal)
Return sRetVal
End Function
''' <summary>
''' Is this being executed in a Mono runtime on Linux
''' </summary>
Public Shared Function IsLinux() As Boolean
' Matches any OS whose version string contains "unix" in any letter case, so Unix-like systems
' other than Linux also count.
Return Environment.OSVersion.VersionString.ToLower.Contains("unix")
End Function
''' <summary>
''' Compresses a using GZIP. Handles Unicode encoding.
''' </summary>
Public Shared Function CompressString(ByVal sInput As String) As String
Dim sRetVal As String
Dim oOutput As MemoryStream

Try
oOutput = New MemoryStream()
Using oCompress As New GZipStream(oOutput, CompressionMode.Compress)
' Unicode here is UTF-16, so each character takes at least two bytes before compression.
Dim bInput As Byte() = Encoding.Unicode.GetBytes(sInput)
oCompress.Write(bInput, 0, bInput.Length)
End Using
' ToArray runs only after the GZipStream is disposed, because disposal writes the final compressed
' block and GZip footer; MemoryStream.ToArray still works on the closed stream.
sRetVal = Convert.ToBase64String(oOutput.ToArray)
Catch ex As Exception
Throw
End Try
Return sRetVal
End Function
''' <summary>
''' De-compresses a string from CompressString(). Handles Unicode encoding.
''' </summary>
Public Shared Function DeCompressString(ByVal sCompressedInput As String, Optional ByVal bNoExceptions As Boolean = False) As String
Dim sRetVal As String
Dim oInput As MemoryStream
Dim bTemp As Byte() = New Byte(1024 - 1) {}
Dim iRead As Integer
Try
oInput = New MemoryStream(Convert.FromBase64String(sCompressedInput))
Using oStream As New MemoryStream()
Using doVal As New GZipStream(oInput, CompressionMode.Decompress)
Do
' Reads 1024-byte chunks until Read returns 0 at the end of the compressed data.
iRead = doVal.Read(bTemp, 0, bTemp.Length)
If iRead = 0 Then
Exit Do
End If
oStream.Write(bTemp, 0, iRead)
Loop
End Using
sRetVal = System.Text.Encoding.Unicode.GetString(oStream.ToArray)
End Using
Catch ex As Exception
' With bNoExceptions, input that is not Base64 or not valid GZip comes back unchanged, so plain
' uncompressed text passes through.
If bNoExceptions Then
sRetVal = sCompressedInput
Else
Throw ex
End If
End Try
Return sRetVal
End Function
Public Shared Function SafeCType(Of T)(ByVal oVal As Object, Optional ByVal oDef As T = Nothing) As T
Dim oRetVal As T = oDef
Dim tpOut As Type = Nothing
' Nothing and DBNull both yield oDef, which itself defaults to the type's default value.
If oVal IsNot Nothing AndAlso Not Convert.IsDBNull(oVal) Then
tpOut = Nullable.GetUnderlyingType(GetType(T))
If tpOut Is Nothing Then
' For a non-nullable T, a failed cast quietly yields oDef.
Try
oRetVal = CType(oVal, T)
Catch ex As Exception
'quietly fail to default
End Try
Else
' For a Nullable T the value goes through Convert.ChangeType outside any Try, so failures throw:
' with T = Integer? the string "5" becomes 5, while "abc" raises a FormatException.
Dim oNewVal As Object = Convert.ChangeType(oVal, tpOut)
oRetVal = CType(oNewVal, T)
End If
End If
Return oRetVal
End Function
''' <summary>
''' Executes a function and waits X repeats if it returns false
''' </summary>
Public Shared Function TryWaitRepeat(Of T)(ByVal iRepeats As Integer, ByVal iWaitTime As Integer, ByVal oStateObject As T, ByVal fFunction As Func(Of Integer, T, Boolean), ByVal fOnFailure As Action(Of Integer, T), ByVal fOnWaiting As Action(Of Integer, T)) As Boolean
Dim bRetVal As Boolean
Dim iRepeat As Integer = 1

' Runs fFunction at most iRepeats times, passing the 1-based attempt number; an iRepeats of 0 or
' less makes no call and returns False.
While Not bRetVal AndAlso Not (iRepeat > iRepeats)
bRetVal = fFunction(iRepeat, oStateObject)
If Not bRetVal Then
' After each failure fOnFailure gets the failed attempt number and fOnWaiting the next one, then
' the thread sleeps iWaitTime milliseconds, even after the last attempt: with iRepeats 3 and every
' call failing, fOnWaiting sees 2, 3 and 4, and there are three sleeps.
If fOnFailure IsNot Nothing Then fOnFailure(iRepeat, oStateObject)
iRepeat += 1
If fOnWaiting IsNot Nothing Then fOnWaiting(iRepeat, oStateObject)
System.Threading.Thread.Sleep(iWaitTime)
Else
bRetVal = True
End If
End While
Return bRetVal
End Function
Public Shared Function TryWaitRepeat(Of T)(ByVal iRepeats As Integer, ByVal oStateObject As T, ByVal fFunction As Func(Of Integer, T, Boolean), ByVal fOnFailure As Action(Of Integer, T), ByVal fOnWaiting As Action(Of Integer, T)) As Boolean
' The same retry loop with a fixed wait of 1000 milliseconds.
Return TryWaitRepeat(iRepeats, 1000, oStateObject, fFunction, fOnFailure, fOnWaiting)
End Function
''' <summary>
''' A byte count in its largest unit (as ReduceBytes), the number written in sFormat: 1536 with "0.0" gives "1.5 KB"
''' </summary>
Public Shared Function ReduceBytes(ByVal bytes As Double?, ByVal sFormat As String) As String
If Not bytes.HasValue Then Return "N/A"
Dim aUnits As String() = {"B", "KB", "MB", "GB"}
Dim iUnit As Integer = 0
Dim dValue As Double = bytes.Value
' Divides by 1024 until the value is below 1024 or the unit reaches GB, so 2^40 bytes with "0"
' gives "1024 GB"; negative values stay in B.
While iUnit < aUnits.Length - 1 AndAlso dValue >= 1024
dValue /= 1024
iUnit += 1
End While
' ToString uses the current culture, so the decimal separator follows it.
Return dValue.ToString(sFormat) & " " & aUnits(iUnit)
End Function
''' <summary>
''' The product name of the running program (its entry assembly), "" when there is none
''' </summary>
Public Shared ReadOnly Property ProductName As String
Get
Dim oAssembly As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
' GetEntryAssembly can return Nothing, and then no version info is read.
If oAssembly Is Nothing Then Return ""
Return FileVersionInfo.GetVersionInfo(oAssembly.Location).ProductName
End Get
End Property
End Class
End Namespace
