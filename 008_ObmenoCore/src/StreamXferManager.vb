Imports XenAPI
Imports Melvevan.Libraries.VelviTia
Imports Renci.SshNet
Imports System.Timers
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Obmeno.Core
''' <summary>
''' Moves VM and VDI data between XenServer hosts, local streams and files on a host, either by
''' pumping HTTP streams through this process or by running curl over SSH. Each transfer creates a
''' XenAPI task and appends its task_id to the URL. It then reports progress through the events and
''' returns the completed task. Transfers share the session, task and command fields, so one
''' instance runs one transfer at a time.
''' </summary>
Public Class StreamXferManager
    'Export API calls allow exporting a VDI in VHD format, or entire VM in XVA format.
    'Import API calls allow importing a VHD into a given VDI or create an XVA container.
    'Export URL calls require no authentication.  However, a specific VDI and VM reference must be supplied.
    'Import URL calls require authentication via session ID or username/password.  However, a VDI OpaqueRef is
    ' returned from the call which can then be used in a VHD import query.
    Public Event StreamProgress(stats As ProgressStatistic)
    Public Event LogInfo(sMessage As String)
    Public Event LogWarning(sMessage As String)
    Public Event LogError(sMessage As String)
    Public Event LogFailure(sMessage As String)


    ' Stores CancellationToken
    Private _canellationToken As CancellationToken
    ''' <summary>
    ''' Task on the source host, or the only task for single-sided transfers. The constructor's
    ''' cancel callback and the progress estimates read it.
    ''' </summary>
    Private m_oTaskRef As XenRef(Of Task)
    ''' <summary>
    ''' Destination task for URL-to-URL transfers. Its status is the one returned to the caller.
    ''' </summary>
    Private m_oDestTaskRef As XenRef(Of Task)
    Private m_oTransferCmd As SshCommand

    ''' <summary>
    ''' Two-second poll timer used by the curl methods. Each curl method replaces it and disposes it
    ''' at the end.
    ''' </summary>
    Protected m_oTmrProgress As System.Timers.Timer

    Private m_oSession As XenAPI.Session
    Private m_oDestSession As XenAPI.Session

    Private Const EXPORT_VHD_URL As String = "http://{0}:{1}/export_raw_vdi?session_id={2}&vdi={3}&format=vhd"
    Private Const EXPORT_DELTA_VHD_URL As String = "http://{0}:{1}/export_raw_vdi?session_id={2}&vdi={3}&base={4}&format=vhd"
    Private Const EXPORT_URL As String = "http://{0}:{1}/export?session_id={2}&uuid={3}"

    Private m_hAbortEvent As New AutoResetEvent(False)


    'Setup Cancellation
    Public Sub New(canellationToken As CancellationToken)
        _canellationToken = canellationToken


        ' Runs on cancellation. It cancels whichever XenAPI tasks and SSH command currently exist
        ' and stops the poll timer, so a blocked EndExecute or stream copy can return. Errors from
        ' cancelling the SSH command are ignored so the remaining steps still run.
        _canellationToken.Register(
            Sub()
                If m_oTaskRef IsNot Nothing Then
                    Task.cancel(m_oSession, m_oTaskRef)
                End If

                If m_oDestTaskRef IsNot Nothing Then
                    Task.cancel(m_oDestSession, m_oDestTaskRef)
                End If

                If m_oTransferCmd IsNot Nothing Then
                    Try
                        m_oTransferCmd.CancelAsync()
                    Catch ex As Exception
                    End Try
                End If

                If m_oTmrProgress IsNot Nothing Then
                    m_oTmrProgress.Stop()
                End If

                If m_hAbortEvent IsNot Nothing Then
                    m_hAbortEvent.Set()
                End If

            End Sub)

    End Sub

    Public ReadOnly Property Aborted As Boolean
        Get
            Return _canellationToken.IsCancellationRequested
        End Get
    End Property


    ''' <summary>
    ''' With no base VDI this builds a full VHD export. With a base it builds a delta export that
    ''' passes the base by uuid, while the target VDI is passed by opaque ref.
    ''' </summary>
    Public Shared Function GetExportVHDURL(sServerAddress As String, iServerPort As Integer, sSessionUUID As String, ByVal oVDIRef As XenRef(Of VDI), oBaseVDI As VDI) As String
        Dim sURL As String
        If oBaseVDI Is Nothing Then
            sURL = String.Format(EXPORT_VHD_URL, sServerAddress, iServerPort, sSessionUUID, oVDIRef.opaque_ref)
        Else
            sURL = String.Format(EXPORT_DELTA_VHD_URL, sServerAddress, iServerPort, sSessionUUID, oVDIRef.opaque_ref, oBaseVDI.uuid)
        End If

        Return sURL
    End Function

    'Escapes a value for use inside single quotes in a shell command
    Private Shared Function EscapeShellArg(sValue As String) As String
        If sValue Is Nothing Then Return sValue
        Return sValue.Replace("'", "'\''")
    End Function

    'Hides session ids before text is written to the log
    Private Shared Function MaskSessionId(sText As String) As String
        If String.IsNullOrEmpty(sText) Then Return sText
        Return Regex.Replace(sText, "session_id=[^&'""\s]*", "session_id=****")
    End Function

    ''' <summary>
    ''' Wraps a ProgressStatistic whose Started, ProgressChanged and Finished callbacks are
    ''' forwarded as LogInfo and StreamProgress events. Speed is estimated from the current bytes
    ''' per second.
    ''' </summary>
    Protected Function CreateProgressStats(fLengthGetter As ProgressStatistic.StreamLengthGetter_Delegate, bStartStats As Boolean) As ProgressStatistic
        Dim oStats As New ProgressStatistic(fLengthGetter)
        oStats.UsedEstimatingMethod = ProgressStatistic.EstimatingMethod.CurrentBytesPerSecond

        AddHandler oStats.Started, Sub(sender As Object, e As ProgressEventArgs)
                                       RaiseEvent LogInfo("Transfer Started")
                                       RaiseEvent StreamProgress(e.ProgressStatistic)
                                   End Sub

        AddHandler oStats.Finished, Sub(sender As Object, e As ProgressEventArgs)
                                        RaiseEvent LogInfo(String.Format("Transfer complete. Rate {0: N0} Bytes/Second", General.ReduceBytes(oStats.AverageBytesPerSecond, "0.00")))
                                    End Sub

        AddHandler oStats.ProgressChanged, Sub(sender As Object, e As ProgressEventArgs)
                                               RaiseEvent StreamProgress(e.ProgressStatistic)
                                           End Sub

        ' When asked, this reports a zero-byte change at once so the statistic begins before any
        ' data arrives. The curl upload methods pass False and let the first timer tick do this
        ' instead.
        If bStartStats Then oStats.ProgressChange(0, 0, Nothing)

        Return oStats
    End Function

    ''' <summary>
    ''' Maps the final task status to a log level. A status of cancelling is not logged at all.
    ''' </summary>
    Private Sub AddTaskResult(oTask As XenAPI.Task)
        Dim sMessage As String = "XenServer Task result : " & oTask.status.ToString.ToUpper

        Select Case oTask.status

            Case task_status_type.pending, task_status_type.cancelled
                RaiseEvent LogWarning(sMessage)

            Case task_status_type.failure
                RaiseEvent LogError(sMessage)

            Case task_status_type.success
                RaiseEvent LogInfo(sMessage)

            Case task_status_type.cancelling


        End Select


    End Sub

    'Gets results from our generated CURL commands
    Private Sub PostCommandResults(oCmd As Renci.SshNet.SshCommand)

        ' Nonzero exits other than 141 and 56 are treated as errors. Only the last stderr line
        ' starting with "curl" is logged, so a failure with no such line produces no log entry.
        Select Case oCmd.ExitStatus

            Case 0 '0 is success
                If Not String.IsNullOrEmpty(oCmd.Result) Then RaiseEvent LogInfo("Command Result is : " & oCmd.Result)
            Case 141
                RaiseEvent LogWarning("Command finished with Exit Code = " & oCmd.ExitStatus)
            Case 56 'If source machine powers down the SSH session terminates with this code.
                RaiseEvent LogWarning("Command finished with Exit Code = " & oCmd.ExitStatus & ". This is expected, but your VM should be checked manually.")
            Case Else

                Dim sLines As String() = oCmd.Error.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
                Dim oLines As IEnumerable(Of String) = From s As String In sLines
                                                        Where s.StartsWith("curl")


                If oLines.Count > 0 Then
                    RaiseEvent LogError(oLines.Last)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' The destination PUT stream is opened before the source GET. The data then passes through
    ''' this process via ExportStream. Both URLs must already hold a query string, because task_id
    ''' is added with "&amp;". The destination task is returned because it reflects whether the
    ''' import finished.
    ''' </summary>
    Public Function ManagedTransferURLToURL(oSession As XenAPI.Session, oDestinationSession As XenAPI.Session, sExportURL As String, sImportURL As String) As XenAPI.Task

        Dim oTask As Task = Nothing

        m_oSession = oSession
        m_oDestSession = oDestinationSession

        m_oTaskRef = XenAPI.Task.create(m_oSession, "Non-Direct URL to URL Transfer (Source)", "")
        sExportURL &= "&task_id=" & m_oTaskRef.opaque_ref

        m_oDestTaskRef = XenAPI.Task.create(oDestinationSession, "Non-Direct URL to URL Transfer (Destination)", "")
        sImportURL &= "&task_id=" & m_oDestTaskRef.opaque_ref

        RaiseEvent LogInfo("Exporting from " & MaskSessionId(sExportURL))
        RaiseEvent LogInfo("Importing to " & MaskSessionId(sImportURL))

        Using oImportStr = HTTP.PUT(New Uri(sImportURL), Nothing, Long.MaxValue, 20000)
            Using oRemoteStr As Stream = HTTP.GET(New Uri(sExportURL), Nothing, -1)

                ExportStream(oRemoteStr, oImportStr)
            End Using
        End Using

        ' The stream copy logs its own failures and does not rethrow them. The task record is
        ' therefore fetched even after an error or abort.
        oTask = GetCompletedTask(oDestinationSession, m_oDestTaskRef)

        ' Cancellation overrides the fetched status locally, so the log and the caller see
        ' cancelled whatever the server reported.
        If Aborted Then oTask.status = task_status_type.cancelled

        AddTaskResult(oTask)


        Return oTask
    End Function

    ''' <summary>
    ''' The total is taken from the local stream's Length, so a stream without a length fails here.
    ''' That exception is logged like a copy failure. Copy errors become LogError when cancelled and
    ''' LogFailure otherwise, and they are not rethrown.
    ''' </summary>
    Private Sub ImportStream(oImportStr As Stream, oLocalStr As Stream)
        Dim oStats As ProgressStatistic = Nothing
        Try
            oStats = CreateProgressStats(Nothing, True)
            oStats.TotalBytesToTranfer = oLocalStr.Length

            ' The copy stops once the cancellation token is set. Each callback reports the running
            ' byte count as both total and current progress.
            HTTP.CopyStream(oLocalStr, oImportStr, Sub(bytes As Long) oStats.ProgressChange(bytes, bytes, Nothing), Function() _canellationToken.IsCancellationRequested)

        Catch ex As Exception
            If Aborted Then
                RaiseEvent LogError(ex.Message)
            Else
                RaiseEvent LogFailure(ex.Message)
            End If
        Finally
            oStats.Finish()
        End Try

    End Sub

    ''' <summary>
    ''' This mirrors ExportStreamFromURL for uploads. The same task created here is polled for the
    ''' result, and the URL must already carry a query string.
    ''' </summary>
    Public Function ImportStreamToURL(oSession As Session, sURL As String, oLocalStr As Stream) As Task
        Dim oTask As Task = Nothing

        m_oSession = oSession
        m_oTaskRef = Task.create(m_oSession, "Stream to URL Transfer (Destination)", "")
        sURL &= "&task_id=" & m_oTaskRef.opaque_ref

        RaiseEvent LogInfo("Importing to " & MaskSessionId(sURL))

        Using oImportStr = HTTP.PUT(New Uri(sURL), Nothing, Long.MaxValue, 20000)
            ImportStream(oImportStr, oLocalStr)
        End Using

        oTask = GetCompletedTask(m_oSession, m_oTaskRef)

        If Aborted Then oTask.status = task_status_type.cancelled

        AddTaskResult(oTask)

        Return oTask
    End Function


    ''' <summary>
    ''' The total size is unknown, so it is estimated from the source task's progress fraction. For
    ''' example, 3 GiB copied at progress 0.6 gives an estimate of 5 GiB. m_oSession and m_oTaskRef
    ''' must be set before the call, because the timer reads them.
    ''' </summary>
    Private Sub ExportStream(oRemoteStr As Stream, oLocalStr As Stream)
        Dim rate As Double
        Dim oStats As ProgressStatistic = Nothing

        Dim oElapsedTmr As New System.Timers.Timer(20000)

        Try

            'Create a timer to parse rate from our task status
            oElapsedTmr.Enabled = True
            ' Polls every 20 seconds. Until the first poll, rate stays 0 and no total is
            ' estimated.
            AddHandler oElapsedTmr.Elapsed, Sub(a0, a1) rate = Task.get_progress(m_oSession, m_oTaskRef)

            oStats = CreateProgressStats(Nothing, True)

            HTTP.CopyStream(oRemoteStr, oLocalStr, Sub(bytes As Long)
                                                       Dim dNullableLength As Nullable(Of Long)
                                                       If rate > 0 Then
                                                           dNullableLength = CLng(bytes / rate)
                                                       End If
                                                       oStats.ProgressChange(bytes, bytes, dNullableLength)

                                                   End Sub, Function() _canellationToken.IsCancellationRequested)

        Catch ex As Exception
            If Aborted Then
                RaiseEvent LogError(ex.Message)
            Else
                RaiseEvent LogFailure(ex.Message)
            End If
        Finally
            oElapsedTmr.Enabled = False
            If oStats IsNot Nothing Then oStats.Finish()
        End Try


    End Sub

    ''' <summary>
    ''' Creates the source task before the GET so XenServer ties the export's progress to it.
    ''' ExportStream relies on that task for its size estimate.
    ''' </summary>
    Public Function ExportStreamFromURL(oSession As Session, sURL As String, oLocalStr As Stream) As Task

        m_oSession = oSession
        ' Create a Task to track progress on XenServer.

        m_oTaskRef = Task.create(m_oSession, "URL to Stream Transfer (Source)", "")
        sURL &= "&task_id=" & m_oTaskRef.opaque_ref

        RaiseEvent LogInfo("Exporting from " & MaskSessionId(sURL))

        Using oRemoteStr As Stream = HTTP.GET(New Uri(sURL), Nothing, -1)
            ExportStream(oRemoteStr, oLocalStr)
        End Using

        Dim oTask As Task = GetCompletedTask(m_oSession, m_oTaskRef)

        If Aborted Then oTask.status = task_status_type.cancelled

        AddTaskResult(oTask)

        Return oTask

    End Function


    'Parses STDERR output from CURL commands and can increment expected bytes
    Private Sub ParseCURLProgress(stats As ProgressStatistic, srReader As StreamReader, bEstimateTotalBytes As Boolean, iBytesCol As Integer)
        Dim lCurBytes As Long
        Dim dCurRate As Double
        Dim dNullableLength As Nullable(Of Long)

        Try

            If srReader IsNot Nothing AndAlso Not srReader.EndOfStream Then
                Dim sLastLine As String = srReader.ReadLineAsync.Result
                If Debugger.IsAttached Then RaiseEvent LogInfo(sLastLine)

                ParseCURLOutput(sLastLine, iBytesCol, lCurBytes, dCurRate)

                If bEstimateTotalBytes Then
                    ' When estimating, the source task's progress gives the total. For example,
                    ' 400 MiB received at progress 0.25 gives 1600 MiB.
                    Dim oTask As Task = Task.get_record(m_oSession, m_oTaskRef)
                    If oTask.progress > 0 Then dNullableLength = CLng(lCurBytes / oTask.progress)
                End If

            End If


            stats.ProgressChange(lCurBytes, lCurBytes, dNullableLength)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only lines splitting into exactly 12 fields are parsed, as curl's progress meter rows are.
    ''' The byte count is read from the caller's column and the rate from the last field. A k, M or
    ''' G suffix scales the number by 1024, 1048576 or 1073741824, so "460M" becomes 482344960
    ''' bytes. An unparsable field leaves that output unchanged.
    ''' </summary>
    Private Sub ParseCURLOutput(sLastLine As String, iBytesCol As Integer, ByRef bytes As Long, ByRef rate As Double)


        If Not String.IsNullOrEmpty(sLastLine) Then

            Dim oOutput() As String = Regex.Split(sLastLine.Trim, "\s+")
            If oOutput.Count = 12 Then
                Dim ByteUnitType As Long
                Try
                    Dim sBytes As String = oOutput(iBytesCol)
                    If sBytes.EndsWith("k") Then
                        sBytes = sBytes.Replace("k", "")
                        ByteUnitType = 1024
                    ElseIf sBytes.EndsWith("M") Then
                        sBytes = sBytes.Replace("M", "")
                        ByteUnitType = 1048576
                    ElseIf sBytes.EndsWith("G") Then
                        sBytes = sBytes.Replace("G", "")
                        ByteUnitType = 1073741824
                    Else
                        ByteUnitType = 1
                    End If

                    bytes = CLng(CDbl(sBytes) * ByteUnitType)

                Catch ex As Exception

                End Try

                Try
                    Dim sRate As String = oOutput(11)
                    If sRate.EndsWith("k") Then
                        sRate = sRate.Replace("k", "")
                        ByteUnitType = 1024
                    ElseIf sRate.EndsWith("M") Then
                        sRate = sRate.Replace("M", "")
                        ByteUnitType = 1048576
                    ElseIf sRate.EndsWith("G") Then
                        sRate = sRate.Replace("G", "")
                        ByteUnitType = 1073741824
                    Else
                        ByteUnitType = 1
                    End If
                    rate = CDbl(sRate) * ByteUnitType

                Catch ex As Exception

                End Try


            End If


        End If


    End Sub

    ''' <summary>
    ''' Runs curl on the remote host so data flows straight from source to destination. The second
    ''' curl reads stdin (-T -) and is silent, so stderr carries only the first curl's progress,
    ''' which is parsed from column 1 with a size estimate. The empty Transfer-Encoding header stops
    ''' curl from sending chunked encoding for the piped upload.
    ''' </summary>
    Public Function CurlURLToURL(oSession As Session, oDestinationSession As Session, oSSHCLient As SshClient, sExportURL As String, sImportURL As String) As Task
        m_oSession = oSession
        m_oDestSession = oDestinationSession

        m_oTaskRef = Task.create(m_oSession, "Direct URL to URL Transfer  (Source)", "")
        sExportURL &= "&task_id=" & m_oTaskRef.opaque_ref

        m_oDestTaskRef = Task.create(oDestinationSession, "Direct URL to URL Transfer (Destination)", "")
        sImportURL &= "&task_id=" & m_oDestTaskRef.opaque_ref

        Dim oStats As ProgressStatistic = CreateProgressStats(Nothing, False)

        'Need to assign a timer that monitors the log files
        m_oTmrProgress = New System.Timers.Timer(2000)
        Dim oSROutputReader As StreamReader = Nothing

        ' The lambda captures the reader variable. Assigning it after BeginExecute is still seen
        ' by later ticks.
        AddHandler m_oTmrProgress.Elapsed, Sub(a0, a1) ParseCURLProgress(oStats, oSROutputReader, True, 1)

        'There is a tricky bit here. When parsing the output kBytes gets an appended K
        'Therefore we have to strip that off before doing the math
        'We could know the size of the temp file BUT we would have to parse the output from QEMU-IMG OR estimate the export by compression factor
        'We are overloading the STDERR readout and parsing it for progress
        Dim sCommand As String = "curl -H 'Transfer-Encoding:' -k '{0}' | curl -s -H 'Transfer-Encoding:' -k -T - '{1}'"
        sCommand = String.Format(sCommand, EscapeShellArg(sExportURL), EscapeShellArg(sImportURL))


        m_oTransferCmd = oSSHCLient.CreateCommand(sCommand)

        RaiseEvent LogInfo("Server to Server migration Command is : " & MaskSessionId(sCommand))


        'by using the Async version we allow this thread to loop and not block
        Dim oAsync = m_oTransferCmd.BeginExecute(Sub() m_oTmrProgress.Enabled = False)
        oSROutputReader = New StreamReader(m_oTransferCmd.ExtendedOutputStream)


        ' The command gets two seconds to start producing output before polling begins.
        Thread.Sleep(2000)
        m_oTmrProgress.Start()


        ' Blocks until curl exits or the cancel callback cancels it. Cleanup then runs in order
        ' before the exit code is inspected.
        m_oTransferCmd.EndExecute(oAsync)
        m_oTmrProgress.Stop()
        m_oTmrProgress.Dispose()
        oSROutputReader.Dispose()
        oStats.Finish()

        PostCommandResults(m_oTransferCmd)
        m_oTransferCmd.Dispose()

        Dim oTask As Task = GetCompletedTask(oDestinationSession, m_oDestTaskRef)

        If Aborted Then oTask.status = task_status_type.cancelled

        AddTaskResult(oTask)

        Return oTask

    End Function

    ''' <summary>
    ''' The file's size on the host is known in advance, so progress is read from column 5 without
    ''' estimating a total. The remote-side steps follow CurlURLToURL.
    ''' </summary>
    Public Function CurlFileToURL(oSession As Session, oSSHCLient As SshClient, sURL As String, sFile As String) As Task
        m_oSession = oSession
        m_oTaskRef = Task.create(m_oSession, "Unmanaged File to URL (Destination)", "")
        sURL &= "&task_id=" & m_oTaskRef.opaque_ref

        Dim oStats As ProgressStatistic = CreateProgressStats(Nothing, False)
        oStats.TotalBytesToTranfer = SSHClientExtensions.GetSSHFileSize(oSSHCLient, sFile)

        'Need to assign a timer that monitors the log files
        m_oTmrProgress = New System.Timers.Timer(2000)
        Dim oSROutputReader As StreamReader = Nothing

        AddHandler m_oTmrProgress.Elapsed, Sub(a0, a1) ParseCURLProgress(oStats, oSROutputReader, False, 5)

        Dim sCommand As String = "curl -H 'Transfer-Encoding:' -k -T '{0}' '{1}'"
        m_oTransferCmd = oSSHCLient.CreateCommand(String.Format(sCommand, EscapeShellArg(sFile), EscapeShellArg(sURL)))

        RaiseEvent LogInfo("Import Command is : " & MaskSessionId(m_oTransferCmd.CommandText))

        'by using the Async version we allow this thread to loop and not block
        Dim oAsync = m_oTransferCmd.BeginExecute(Sub() m_oTmrProgress.Enabled = False)

        oSROutputReader = New StreamReader(m_oTransferCmd.ExtendedOutputStream)

        Thread.Sleep(2000)
        m_oTmrProgress.Start()


        m_oTransferCmd.EndExecute(oAsync)
        m_oTmrProgress.Stop()
        m_oTmrProgress.Dispose()
        oSROutputReader.Dispose()
        oStats.Finish()

        PostCommandResults(m_oTransferCmd)
        m_oTransferCmd.Dispose()

        Dim oTask As Task = GetCompletedTask(m_oSession, m_oTaskRef)

        If Aborted Then oTask.status = task_status_type.cancelled

        AddTaskResult(oTask)

        Return oTask

    End Function

    ''' <summary>
    ''' A compression level of 0 or more pipes curl through gzip, so level 6 gives "gzip -c6
    ''' --rsyncable". Any negative level writes the raw download with curl -o. Every poll tick first
    ''' checks the value returned by fSpaceCheck.
    ''' </summary>
    Public Function CurlFileFromURL(oSession As Session, oSSHClient As SshClient, sURL As String, sFile As String, iCompressionLevel As Integer, fSpaceCheck As Func(Of Long)) As Task


        Dim sCommandWithCompression As String = "curl '{0}' | gzip -c{2} --rsyncable > '{1}'"
        Dim sCommandNoCompression As String = "curl -o '{1}' '{0}'"

        Dim oSROutputReader As StreamReader = Nothing

        m_oSession = oSession

        m_oTaskRef = Task.create(m_oSession, "Unmanaged URL to File (Source)", "")
        sURL &= "&task_id=" & m_oTaskRef.opaque_ref

        Dim oStats As ProgressStatistic = CreateProgressStats(Nothing, True)

        'Need to assign a timer that monitors the log files
        m_oTmrProgress = New System.Timers.Timer(2000)
        Dim oSpaceError As Exception = Nothing

        AddHandler m_oTmrProgress.Elapsed, Sub(a0, a1)
                                               Dim lFreeSpacePercentage As Long = fSpaceCheck()
                                               ' A value above 90, such as 93, records the error,
                                               ' stops polling and cancels the command. Otherwise
                                               ' the tick parses progress with a size estimate from
                                               ' column 1.
                                               If lFreeSpacePercentage > 90 Then
                                                   Dim sMessages As New StringBuilder

                                                   sMessages.AppendLine("Root Partition on XenServer is at : " & lFreeSpacePercentage & "%")
                                                   sMessages.AppendLine("The Backup was stopped because the free space on the XenServer Root partition dropped below 90%. This may indicate a failed mount point and processing was aborted to prevent server failure.")
                                                   oSpaceError = New ApplicationException(sMessages.ToString)
                                                   m_oTmrProgress.Stop()
                                                   m_oTransferCmd.CancelAsync()
                                               Else
                                                   ParseCURLProgress(oStats, oSROutputReader, True, 1)
                                               End If

                                           End Sub


        Dim sCommand As String
        If iCompressionLevel > -1 Then
            sCommand = String.Format(sCommandWithCompression, EscapeShellArg(sURL), EscapeShellArg(sFile), iCompressionLevel)
        Else
            sCommand = String.Format(sCommandNoCompression, EscapeShellArg(sURL), EscapeShellArg(sFile))
        End If

        m_oTransferCmd = oSSHClient.CreateCommand(sCommand)



        RaiseEvent LogInfo("Export Command is : " & MaskSessionId(sCommand))

        'by using the the Begin/End Execute versions we allow this thread to loop and not block
        Dim oAsync = m_oTransferCmd.BeginExecute(Sub() m_oTmrProgress.Enabled = False)

        oSROutputReader = New StreamReader(m_oTransferCmd.ExtendedOutputStream)

        Thread.Sleep(2000)
        m_oTmrProgress.Start()


        m_oTransferCmd.EndExecute(oAsync)
        m_oTmrProgress.Stop()
        m_oTmrProgress.Dispose()
        oSROutputReader.Dispose()
        oStats.Finish()

        'Check SSHCommand result
        PostCommandResults(m_oTransferCmd)
        m_oTransferCmd.Dispose()
        ' The space error is rethrown only after the timer, reader, stats and command are
        ' disposed, so an aborted export leaves nothing running. It replaces the task lookup and
        ' the return value.
        If oSpaceError IsNot Nothing Then Throw oSpaceError

        Dim oTask As Task = GetCompletedTask(m_oSession, m_oTaskRef)

        If Aborted Then oTask.status = task_status_type.cancelled

        AddTaskResult(oTask)

        Return oTask
    End Function
End Class
End Namespace
