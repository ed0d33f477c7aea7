' Provides the shared base for job processors that work against a XenServer host through both its
' XenAPI session and an SSH shell. CreateProcessor picks a concrete subclass from the job
' settings. ProcessJob then drives a fixed sequence: lock the job, reset status, log a header, run
' the 'Before' processes, connect, call the subclass's InternalProcessJob, and finally disconnect,
' run the 'After' processes, record LastRun, unlock, email and raise Complete. The log, progress
' and per-VM run-history helpers all write to one shared ProcessorStatus object, which is also
' passed to every event.
Imports Renci.SshNet
Imports Renci.SshNet.Common

Imports Obmeno.Core.Jobs
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Common
Imports System.Reflection
Imports XenAPI
Imports System.IO
Namespace Obmeno.Core
''' <summary>
''' Subclasses supply InternalProcessJob and may override the connect, disconnect, abort and dispose
''' hooks. The protected helpers assume InternalConnect has already populated m_oSession and
''' m_oSSHClient.
''' </summary>
Public MustInherit Class BaseProcessor
    Implements IDisposable

    ''' <summary>
    ''' Chooses what RunSSHCommand does when a command exits with a non-zero status. DoNothing has
    ''' no case there, so the command is simply returned.
    ''' </summary>
    Protected Enum FailedCommandAction
        [Exception]
        LogError
        LogWarning
        DoNothing
    End Enum
    ''' <summary>
    ''' Number of connection attempts made by GetImportHTTPStream and GetExportHTTPStream before
    ''' they give up.
    ''' </summary>
    Public Const MAX_TRIES As Integer = 3

    '-------------------------------------------------------------------------------------------------------
    Protected m_oSession As XenAPI.Session
    ''' <summary>
    ''' Set by InternalConnect and reset to Nothing by InternalDisconnect, together with m_oSession.
    ''' The single-client RunSSHCommand overload uses this client.
    ''' </summary>
    Protected m_oSSHClient As Renci.SshNet.SshClient
    ''' <summary>
    ''' Read and written through the Abort property. ExecuteTasks checks it to decide whether to
    ''' skip launching processes.
    ''' </summary>
    Private m_bAbort As Boolean
    ''' <summary>
    ''' The history entry for the VM currently being processed. RaiseVMStarted creates it,
    ''' RaiseVMProgress updates its size, and RaiseVMComplete adds it to the job's RunHistory.
    ''' </summary>
    Private m_oRunItem As RunHistoryItem
    '-------------------------------------------------------------------------------------------------------
    Protected m_oStatus As ProcessorStatus
    ''' <summary>
    ''' Remains Nothing until Abort is first set to False, which ProcessJob does on every run.
    ''' Setting Abort to True then signals it.
    ''' </summary>
    Protected m_AbortEvent As Threading.AutoResetEvent
    Protected m_tsRunTime As TimeSpan
    Protected m_oJob As ObmenoJob
    Protected m_swJob As Stopwatch
    Protected m_swVM As Stopwatch
    ''' <summary>
    ''' Fills the 35-column machine field of every log line. It keeps the "N/A" default unless a
    ''' subclass assigns it.
    ''' </summary>
    Protected m_sMachine As String = "N/A"
    '-------------------------------------------------------------------------------------------------------
    Public Const FLUSH_INTERVAL As Long = 20971520L

#Region "Events"
    ''' <summary>
    ''' Handlers receive the line without the timestamp column that is added to the stored
    ''' processing log.
    ''' </summary>
    Public Event AddLogMessage(sMsg As String)
    Public Event Started(sender As BaseProcessor, oStatus As ProcessorStatus)
    Public Event Progress(sender As BaseProcessor, oStatus As ProcessorStatus)
    Public Event Update(sender As BaseProcessor, oStatus As ProcessorStatus)
    Public Event Complete(sender As BaseProcessor, oStatus As ProcessorStatus)
    Public Event VMStarted(sender As BaseProcessor, oStatus As ProcessorStatus)
    Public Event VMComplete(sender As BaseProcessor, oStatus As ProcessorStatus)
    Public Event VMProgress(sender As BaseProcessor, oStatus As ProcessorStatus)
#End Region

    ''' <summary>
    ''' The status object is created once here, and each run clears and reuses it instead of
    ''' replacing it.
    ''' </summary>
    Public Sub New()
        m_oStatus = New ProcessorStatus()
    End Sub

    Protected Sub AddInfo(sMsg As String)
        AddLog("INFO", sMsg)
    End Sub
    Protected Sub AddWarning(sMsg As String)
        AddLog("WARNING", sMsg)
    End Sub
    Protected Sub AddException(sMsg As String)
        AddLog("FATAL", sMsg)
    End Sub
    ''' <summary>
    ''' Newlines are replaced with " | " so that a multi-line exception text, including its stack
    ''' trace, becomes a single log line.
    ''' </summary>
    Protected Sub AddException(ex As Exception)
        AddLog("FATAL", ex.ToString.Replace(Environment.NewLine, " | "))
    End Sub
    Protected Sub AddError(sMsg As String)
        AddLog("ERROR", sMsg)
    End Sub

    ''' <summary>
    ''' Each line is built from fixed-width columns: a 12-column time, a 10-column level and a
    ''' 35-column machine name, followed by the message. It is appended to the job log and, when a
    ''' VM status exists, also to that VM's log. The VM log is what RaiseVMComplete compresses into
    ''' the run-history item.
    ''' </summary>
    Private Sub AddLog(sLevel As String, sMsg As String)
        RaiseEvent AddLogMessage(Columnize(sLevel, 10) & Columnize(m_sMachine, 35) & sMsg)

        ' Locking on the job log's builder makes appends from different threads happen one at a
        ' time, so lines are never interleaved.
        SyncLock m_oStatus.ProcessingLog
            Dim s As String = Columnize(DateTime.Now.ToString("HH:mm:ss"), 12) & Columnize(sLevel, 10) & Columnize(m_sMachine, 35) & sMsg
            m_oStatus.ProcessingLog.AppendLine(s)
            If m_oStatus.VM IsNot Nothing Then
                m_oStatus.VM.ProcessingLog.AppendLine(s)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Truncates the text to width-1 characters and then pads it to the full width, which leaves at
    ''' least one trailing space between columns. For example, ("WARNING", 10) gives the 7 letters
    ''' plus 3 spaces, and a 40-character name with width 35 keeps 34 characters plus 1 space. The
    ''' input must not be Nothing.
    ''' </summary>
    Private Function Columnize(sInput As String, iMaxWidth As Integer) As String
        Columnize = sInput

        Columnize = Columnize.Substring(0, Math.Min(Columnize.Length, iMaxWidth - 1))
        Columnize = Columnize.PadRight(iMaxWidth)
    End Function

    ''' <summary>
    ''' Returns Nothing for any job type other than Backup, Migration or Restore. The caller
    ''' receives a processor without a job attached; the job is given later through ProcessJob or
    ''' ProcessJobAsync.
    ''' </summary>
    Public Shared Function CreateProcessor(oJob As ObmenoJob) As BaseProcessor
        CreateProcessor = Nothing

        ServerTools.ForceInit()

        ' For backups, SnapshotOnly takes precedence over the location. Only a StandardFile
        ' location can use the differential processor; every other location type uses SSH.
        Select Case oJob.JobType
            Case ObmenoJob.JobTypeEnum.Backup
                If oJob.Backup.SnapshotOnly Then
                    CreateProcessor = New SnapshotProcessor
                Else
                    Select Case oJob.Backup.LocationType
                        Case BackupSettings.eLocationType.StandardFile
                            If oJob.Backup.PerformDifferentialBackup Then
                                CreateProcessor = New DifferentialBackupProcessor()
                            Else
                                CreateProcessor = New StandardBackupProcessor()
                            End If

                        Case Else
                            CreateProcessor = New SSHBackupProcessor()

                    End Select
                End If
            Case ObmenoJob.JobTypeEnum.Migration
                CreateProcessor = New MigrationProcessor
            Case ObmenoJob.JobTypeEnum.Restore
                Select Case oJob.Restore.LocationType
                    Case BackupSettings.eLocationType.StandardFile
                        CreateProcessor = New StandardRestoreProcessor()
                    ' Every restore location other than StandardFile uses the SSH restore
                    ' processor.
                    Case Else
                        CreateProcessor = New SSHRestoreProcessor()
                End Select

        End Select
    End Function
    Protected Sub RaiseStarted()
        'Initialize the status object to the state of this instance

        m_oStatus.Clear()
        RaiseEvent Started(Me, m_oStatus)
    End Sub

    ''' <summary>
    ''' The value is a fraction; RaiseComplete sets it to 1 to mean finished.
    ''' </summary>
    Protected Sub RaiseProgress(dPerc As Double)
        m_oStatus.Progress = dPerc

        RaiseEvent Progress(Me, m_oStatus)
    End Sub
    ''' <summary>
    ''' With the default bWithProcessingLog True, the message is also logged as INFO. The Abort
    ''' setter passes False so that its own message is not logged twice.
    ''' </summary>
    Protected Sub RaiseUpdate(sMsg As String, Optional bWithProcessingLog As Boolean = True)
        m_oStatus.LastMessage = sMsg

        If bWithProcessingLog Then AddInfo(sMsg)
        RaiseEvent Update(Me, m_oStatus)

    End Sub

    ''' <summary>
    ''' Additionally records which file a restore is reading from, so that Update handlers can show
    ''' it alongside the message.
    ''' </summary>
    Protected Sub RaiseUpdate(sFile As String, sMsg As String, Optional bWithProcessingLog As Boolean = True)
        m_oStatus.RestoringFrom = sFile
        m_oStatus.LastMessage = sMsg

        If bWithProcessingLog Then AddInfo(sMsg)
        RaiseEvent Update(Me, m_oStatus)

    End Sub

    ''' <summary>
    ''' Forces both the job progress and the VM progress to 1 whatever they were before, so the
    ''' final Complete event always reports a finished state, whether the run succeeded or failed.
    ''' </summary>
    Protected Sub RaiseComplete(bSuccess As Boolean)

        m_oStatus.Success = bSuccess
        m_oStatus.Progress = 1
        m_oStatus.VM.Progress = 1
        RaiseEvent Complete(Me, m_oStatus)

    End Sub

    ''' <summary>
    ''' Must come before RaiseVMComplete for the same VM, because the history entry created here is
    ''' the one that RaiseVMComplete finalizes and stores.
    ''' </summary>
    Protected Sub RaiseVMStarted(sUUID As String, sName As String)
        m_oStatus.VM.Clear()
        m_oStatus.VM.CurrentMachine = sName
        m_oRunItem = New RunHistoryItem(sUUID, sName)

        RaiseEvent VMStarted(Me, m_oStatus)
    End Sub

    Protected Sub RaiseVMComplete(sUUID As String, tsDuration As TimeSpan, bSuccess As Boolean)
        m_oStatus.VM.CurrentMachine = ""
        m_oStatus.VM.Progress = 1
        m_oStatus.VM.Success = bSuccess

        ' The entry is not cleared after it is added, so calling this again without a new
        ' RaiseVMStarted would add the same entry a second time.
        If m_oRunItem IsNot Nothing Then
            m_oRunItem.Success = bSuccess
            m_oRunItem.Duration = tsDuration
            m_oRunItem.Log = m_oStatus.VM.GetCompressedLog()
            m_oJob.RunHistory.Add(m_oRunItem)
        End If
        RaiseEvent VMComplete(Me, m_oStatus)
    End Sub

    ''' <summary>
    ''' Copies the transfer statistics into the VM status. Success is reset to Nothing while the
    ''' transfer is still under way.
    ''' </summary>
    Protected Sub RaiseVMProgress(sName As String, e As Melvevan.Libraries.VelviTia.Common.ProgressStatistic)
        m_oStatus.VM.AverageRate = e.AverageBytesPerSecond
        m_oStatus.VM.BytesRead = e.BytesRead
        m_oStatus.VM.BytesWritten = e.BytesWritten
        m_oStatus.VM.CurrentMachine = sName
        m_oStatus.VM.Duration = e.Duration
        m_oStatus.VM.EstimatedDuration = e.EstimatedDuration
        m_oStatus.VM.Progress = e.Progress
        m_oStatus.VM.Rate = e.CurrentBytesPerSecond
        m_oStatus.VM.Success = Nothing

        ' The history size follows bytes read from the source, not bytes written.
        If m_oRunItem IsNot Nothing Then
            m_oRunItem.Size = e.BytesRead
        End If

        RaiseEvent VMProgress(Me, m_oStatus)
    End Sub

    ''' <summary>
    ''' Called from the Abort setter after the abort event has been signalled. Subclasses override
    ''' it to interrupt work in progress.
    ''' </summary>
    Protected Overridable Sub InternalAbort()
        'Nothing to do
    End Sub

    ''' <summary>
    ''' Opens both channels: an authenticated XenAPI session and an SSH client from ServerTools,
    ''' connected immediately. If the SSH step fails, m_oSession is already set, and
    ''' InternalDisconnect will still log it out.
    ''' </summary>
    Protected Overridable Sub InternalConnect()
        m_oSession = New XenAPI.Session(m_oJob.SourceServer.ServerAddress, m_oJob.SourceServer.Port)
        m_oSession.login_with_password(m_oJob.SourceServer.UserName, m_oJob.SourceServer.Password)

        m_oSSHClient = ServerTools.GetSSHClient(m_oJob.SourceServer)
        m_oSSHClient.Connect()

    End Sub

    ''' <summary>
    ''' Each channel is handled separately and checked for Nothing, so this works after a partial
    ''' connect or after an earlier disconnect. Dispose calls it as well.
    ''' </summary>
    Protected Overridable Sub InternalDisconnect()
        If m_oSession IsNot Nothing Then
            AddInfo("Logging out of XenServer API Session")
            m_oSession.logout()
            m_oSession = Nothing
        End If

        If m_oSSHClient IsNot Nothing Then
            AddInfo("Logging out of XenServer SSH Session")
            If m_oSSHClient.IsConnected Then m_oSSHClient.Disconnect()
            m_oSSHClient = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Assigns the job before the task starts, so the Job property is valid as soon as this
    ''' returns. Failures inside the run are logged by ProcessJob rather than faulting the task.
    ''' </summary>
    Public Function ProcessJobAsync(oJob As ObmenoJob, oJobManager As Core.BackupJobManager) As Threading.Tasks.Task
        m_oJob = oJob
        Return Threading.Tasks.Task.Factory.StartNew(Sub() ProcessJob(oJobManager))
    End Function

    Public Sub ProcessJob(oJob As ObmenoJob, oJobManager As BackupJobManager)
        m_oJob = oJob
        ProcessJob(oJobManager)
    End Sub
    ''' <summary>
    ''' bSuccess is True only if InternalProcessJob returns True. Any exception leaves it False, and
    ''' the Finally block still records LastRun, runs the 'After' processes, emails and raises
    ''' Complete.
    ''' </summary>
    Private Sub ProcessJob(oJobManager As BackupJobManager)
        Dim bSuccess As Boolean
        Dim bLockedByThisRun As Boolean = False

        Try
            ' If the job is already locked, the throw happens before bLockedByThisRun is set. The
            ' Finally block then leaves the other run's lock and saved state untouched.
            If oJobManager IsNot Nothing Then
                If oJobManager.GetJobState(m_oJob).HasFlag(BackupJobManager.JobStateEnum.Locked) Then Throw New InvalidOperationException("The Job cannot be run as it was already in the Locked State")
                oJobManager.LockJob(m_oJob)
                bLockedByThisRun = True
            End If

            m_oStatus.JobUniqueId = m_oJob.UniqueID

            RaiseStarted()
            m_swJob = Stopwatch.StartNew

            m_oJob.LastRun.ExecutionDate = DateTime.Now()

            ' Clears any earlier abort and creates a fresh abort event, so an abort requested
            ' before this point does not carry into the run.
            Abort = False

            AddInfo("------------------------------------------------")

            Dim oAsmName As AssemblyName

            oAsmName = Assembly.GetEntryAssembly.GetName
            AddInfo(oAsmName.Name & " Version : " & oAsmName.Version.ToString)

            oAsmName = Assembly.GetExecutingAssembly.GetName
            AddInfo(oAsmName.Name & " Version : " & oAsmName.Version.ToString)

            AddInfo("Execution started at : " & DateTime.Now)

            If m_oJob.Transfer.MaximumBytesPerSecond.HasValue Then
                AddWarning("Bandwidth is limited to : " & General.ReduceBytes(m_oJob.Transfer.MaximumBytesPerSecond.Value) & "/s")
            End If
            AddInfo("------------------------------------------------")

            ' The 'Before' processes run before the connection is made. A failure to launch one is
            ' written to the debug log only and does not stop the job.
            ExecuteTasks(True)

            RaiseUpdate("Connecting...")

            ' The subclass work depends on the session and SSH client opened here.
            InternalConnect()


            '----------------------------------------------------------------------------------------------
            bSuccess = InternalProcessJob()
            '----------------------------------------------------------------------------------------------

        Catch ex As Exception
            ' Only the message is logged, not the stack trace, and the exception goes no further.
            AddError(ex.Message)

        Finally
            ' This cleanup runs whatever happened, including a lock failure, so it must tolerate a
            ' run that never connected.
            RaiseUpdate("Disconnecting...")
            InternalDisconnect()
            ExecuteTasks(False)

            ' m_swJob is Nothing when the run failed before the stopwatch started, for example on
            ' a locked job, so the duration becomes zero.
            m_oJob.LastRun.Duration = If(m_swJob Is Nothing, TimeSpan.Zero, m_swJob.Elapsed)
            m_oJob.LastRun.Message = m_oStatus.GetCompressedLog()
            m_oJob.LastRun.Status = If(bSuccess, "Success", "Failed. See Log.")

            ' A job is saved only when this run took the lock. A run without a job manager saves
            ' nothing.
            If oJobManager IsNot Nothing AndAlso bLockedByThisRun Then
                oJobManager.UnlockJob(m_oJob)
                oJobManager.SaveJob(m_oJob)
            End If

            ' Must come after LastRun is filled in, because the email subject uses LastRun.Status
            ' and the body is the decompressed LastRun.Message.
            SendEmail(m_oJob, bSuccess)

            RaiseComplete(bSuccess)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the completion email using the job's SMTP settings, with the stored password decrypted
    ''' just before the send. A sending failure is written to the debug log only and does not change
    ''' the job status.
    ''' </summary>
    Private Sub SendEmail(oJob As ObmenoJob, bSuccess As Boolean)
        Try
            Dim bSend As Boolean
            ' Emailing off means no email. A failed run always sends one. A successful run sends
            ' only when EmailOnlyOnErrors is off.
            If m_oJob.Email.SendEmail Then
                If bSuccess Then
                    If Not m_oJob.Email.EmailOnlyOnErrors Then bSend = True
                Else
                    bSend = True
                End If
            End If

            If bSend Then
                Dim eP As Net.Mail.MailPriority
                ' Failed runs are sent with high priority. The subject reads, for example, "Obmeno
                ' FAILED. SEE LOG. The job [X] has completed with status [Failed. See Log.]".
                If bSuccess Then eP = Net.Mail.MailPriority.Normal Else eP = Net.Mail.MailPriority.High
                General.SendEmail(General.DeCompressString(oJob.LastRun.Message, True), "", oJob.Email.PrimaryEmailAddress, oJob.Email.SecondaryEmailAddress, oJob.Email.EmailFromAddress, "Obmeno " & oJob.LastRun.Status.ToUpper & ". The job [" & oJob.DisplayName & "] has completed with status [" & oJob.LastRun.Status & "]", oJob.Email.SMTPServer, oJob.Email.EmailPort, oJob.Email.EmailUserName, Encryption.Utils.Decrypt(oJob.Email.EmailPassword), oJob.Email.UseSSL, eP)
                Dim s = "The completion email was sent"
                Melvevan.Libraries.VelviTia.ErrorHandling.DebugHelper.LogMessage(s)
            End If
        Catch ex As Exception
            Dim s = "FAILED: The completion email could not be sent: " & ex.Message
            Melvevan.Libraries.VelviTia.ErrorHandling.DebugHelper.LogMessage(s)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the job's 'Before' (True) or 'After' (False) processes. Because Abort is reset at the
    ''' start of ProcessJob, the abort check mainly skips the 'After' processes when the user
    ''' aborted the run.
    ''' </summary>
    Private Sub ExecuteTasks(bIsPreTasks As Boolean)
        If m_bAbort Then
            RaiseUpdate("Processes are not being launched because the Sweep was aborted by the user.")
            Exit Sub
        End If

        Dim asList As List(Of String) = m_oJob.GetTasks(bIsPreTasks)

        If bIsPreTasks Then
            RaiseUpdate("Executing 'Before' Processes")
        Else
            RaiseUpdate("Executing 'After' Processes")
        End If

        Dim sParts() As String
        Dim sCmd As String = ""

        ' Each entry is split on '*' into program, arguments, working directory and wait flag. For
        ' example, "tool.exe*-q*C:\Work*True" starts tool.exe, waits for it and logs its exit
        ' code. An error in one entry is logged and the loop moves on to the next.
        For Each sItem In asList
            Try

                sParts = sItem.Split("*"c)
                sCmd = sParts(0)

                Dim p As New Process()
                p.StartInfo.FileName = sCmd
                p.StartInfo.Arguments = sParts(1)
                p.StartInfo.WorkingDirectory = sParts(2)

                p.Start()

                ' The comparison ignores case, and any value other than "true" starts the process
                ' without waiting for it.
                If sParts(3).ToLower = "true" Then
                    p.WaitForExit()
                    RaiseUpdate("Process " & sCmd & " Exited with code = " & p.ExitCode)
                Else

                    RaiseUpdate("Process " & sCmd & " No Exit code available. Not waiting for Exit")
                End If

            Catch ex As Exception
                ' sCmd still holds the program name if the failure happened after the split.
                Dim s As String = "Launching [" & sCmd & "] caused " & ex.Message
                Melvevan.Libraries.VelviTia.ErrorHandling.DebugHelper.LogMessage(s)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The SSH-specific user name and password replace the API credentials only when they are
    ''' non-empty, so each can be overridden on its own. The client is returned unconnected.
    ''' </summary>
    Protected Function GetSSHClient() As SshClient
        Dim sLogin As String = m_oJob.SourceServer.UserName
        Dim sPassword As String = m_oJob.SourceServer.Password

        If Not String.IsNullOrEmpty(m_oJob.SourceServer.SSHUserName) Then sLogin = m_oJob.SourceServer.SSHUserName
        If Not String.IsNullOrEmpty(m_oJob.SourceServer.SSHPassword) Then sPassword = m_oJob.SourceServer.SSHPassword

        GetSSHClient = New SshClient(m_oJob.SourceServer.ServerAddress, m_oJob.SourceServer.SSHPort, sLogin, sPassword)
    End Function

#Region "Properties"
    '''------------------------------------------------------------------------------------------------------------------
    Public ReadOnly Property Job As ObmenoJob
        Get
            Return m_oJob
        End Get
    End Property

    ''' <summary>
    ''' Setting True logs the request, signals the abort event and calls InternalAbort. Setting
    ''' False re-arms the event. An AutoResetEvent releases a single waiter for each Set.
    ''' </summary>
    Public Property Abort As Boolean
        Get
            Return m_bAbort
        End Get
        Set(value As Boolean)
            m_bAbort = value

            If m_bAbort Then
                RaiseUpdate("Aborting. Please Wait...", False)

                AddError("USER REQUESTED ABORT @ " & Date.Now.ToShortDateString & " " & Date.Now.ToShortTimeString)

                ' The event is Nothing if Abort was never set to False, which is possible when
                ' abort is requested before any ProcessJob call.
                If m_AbortEvent IsNot Nothing Then m_AbortEvent.Set()

                InternalAbort()
            Else
                m_AbortEvent = New Threading.AutoResetEvent(False)
            End If
        End Set
    End Property

    '''------------------------------------------------------------------------------------------------------------------
    Public ReadOnly Property Status As ProcessorStatus
        Get
            Return m_oStatus
        End Get
    End Property
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' By default, disposing only disconnects both channels. Subclasses override this to release
    ''' their own resources too.
    ''' </summary>
    Protected Overridable Sub InternalDispose()
        InternalDisconnect()
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Once the flag is set, later calls do nothing. Cleanup happens only on an explicit
        ' Dispose(True), not from a finalizer.
        If Not Me.disposedValue Then
            If disposing Then
                InternalDispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Subclasses must supply these two properties. This class does not read them itself.
    ''' </summary>
    Protected MustOverride ReadOnly Property HasFallbackProcessing As Boolean
    Protected MustOverride ReadOnly Property ActionVerb As String

    ''' <summary>
    ''' Called by ProcessJob after InternalConnect and inside its Try. The Boolean returned becomes
    ''' the job's Success/Failed status.
    ''' </summary>
    Protected MustOverride Function InternalProcessJob() As Boolean

    ''' <summary>
    ''' Returns an upload stream for importing into the given storage, trying up to MAX_TRIES times.
    ''' Failed attempts before the last are logged, followed by a 2-second pause. A failure on the
    ''' last attempt is rethrown, so the method either returns a stream or throws.
    ''' </summary>
    Protected Function GetImportHTTPStream(oSession As Session, oTaskOpaqueRef As Object, sStorageUUID As String, bRestore As Boolean) As System.IO.Stream
        GetImportHTTPStream = Nothing

        Dim sTgt As String
        Dim iAttemptCount As Integer = 1

        Const MESSAGE = "Connecting to import stream at [{0}]. Attempt {1} of {2}"

        ' The URL is built once from the session and task, and the same URL is used for every
        ' attempt.
        sTgt = ServerTools.GetImportHTTPStreamURL(oSession.Url, oSession.uuid, oTaskOpaqueRef, sStorageUUID, bRestore)

        AddInfo(String.Format(MESSAGE, oSession.Url, iAttemptCount, MAX_TRIES))

        While (GetImportHTTPStream Is Nothing) AndAlso (iAttemptCount <= MAX_TRIES)

            AddInfo(String.Format(MESSAGE, oSession.Url, iAttemptCount, MAX_TRIES))
            Try
                Const XML_TIME_OUT = 50000 'to handle the long timeout required for delta backups
                ' Long.MaxValue is passed as the content length, because the size of the upload is
                ' not known when the stream is opened.
                GetImportHTTPStream = XenAPI.HTTP.PUT(New System.Uri(sTgt), Nothing, Long.MaxValue, XML_TIME_OUT)

            Catch ex As Exception
                If iAttemptCount < MAX_TRIES Then
                    AddError("Failed to connect to the required server. Details : " + ex.Message)
                Else
                    ' On the third failure the exception propagates immediately, and the sleep
                    ' below is skipped.
                    Throw ex
                End If
                Threading.Thread.Sleep(2000)
            End Try
            iAttemptCount += 1
        End While

        Return GetImportHTTPStream

    End Function

    ''' <summary>
    ''' Returns a download stream for exporting the given VM or snapshot, trying up to MAX_TRIES
    ''' times with a 2-second pause after each failure. Unlike the import version it never rethrows
    ''' a connection error; after all attempts fail it throws an ApplicationException instead.
    ''' </summary>
    Protected Function GetExportHTTPStream(oSession As Session, oTaskOpaqueRef As Object, sUUID As String) As System.IO.Stream
        Dim sHost As String
        Dim iAttemptCount As Integer = 1
        Const MESSAGE = "Connecting to export stream at [{0}]. Attempt {1} of {2}"

        Dim oStream As System.IO.Stream = Nothing, asHosts As New List(Of String)

        iAttemptCount = 1

        ' The job's CompressBeforeTransmit setting is passed into the URL, so the host's
        ' compression choice is fixed before the first attempt.
        sHost = ServerTools.GetExportHTTPStreamURL(oSession.Url, oSession.uuid, oTaskOpaqueRef, sUUID, m_oJob.VMs.CompressBeforeTransmit)

        Do While oStream Is Nothing AndAlso iAttemptCount <= MAX_TRIES

            AddInfo(String.Format(MESSAGE, oSession.Url, iAttemptCount, MAX_TRIES))


            Try
                ' -1 is passed as the length argument, since the export size is not known in
                ' advance.
                oStream = XenAPI.HTTP.GET(New Uri(sHost), Nothing, -1)
                Exit Do
            Catch ex As Exception
                If iAttemptCount < MAX_TRIES Then
                    AddError("Failed to connect to the required Server. Details : " + ex.Message)
                End If
                Threading.Thread.Sleep(2000)
            End Try

            iAttemptCount += 1

        Loop

        ' Reached only when every attempt threw, because a successful GET leaves the loop at once.
        If oStream Is Nothing Then
            Throw New ApplicationException("No servers could be found to form a connection. See previous errors for details.")
        End If

        Return oStream

    End Function

    ''' <summary>
    ''' Uses the shared client from InternalConnect, so it can only be used while the processor is
    ''' connected.
    ''' </summary>
    Protected Function RunSSHCommand(eFailAction As FailedCommandAction, sCmd As String, ParamArray asParams() As String) As SshCommand
        RunSSHCommand = RunSSHCommand(m_oSSHClient, eFailAction, sCmd, asParams)
    End Function
    Protected Function RunSSHCommand(oSSHClient As SshClient, eFailAction As FailedCommandAction, sCmd As String, ParamArray asParams() As String) As SshCommand

        ' The command text goes through String.Format with the parameters. Any literal brace in a
        ' command must therefore be doubled, for example "{{print $1}}".
        RunSSHCommand = oSSHClient.CreateCommand(String.Format(sCmd, asParams))

        RunSSHCommand.Execute()

        ' Runs synchronously. The command object is always returned unless eFailAction is
        ' Exception, so callers can still read its Result and ExitStatus after a logged failure.
        If RunSSHCommand.ExitStatus <> 0 Then
            Select Case eFailAction
                Case FailedCommandAction.Exception
                    Throw New Exception(RunSSHCommand.Error)
                Case FailedCommandAction.LogError
                    AddError("Error running : " & RunSSHCommand.CommandText)
                    AddError(RunSSHCommand.Error)
                Case FailedCommandAction.LogWarning
                    AddWarning("Error running : " & RunSSHCommand.CommandText)
                    AddWarning(RunSSHCommand.Error)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Finds the pending XenAPI task whose name contains the given UUID. It returns a reference
    ''' only when exactly one task matches; no match, or two or more matches, give Nothing.
    ''' </summary>
    Protected Function FindTaskRef(sUUID As String) As XenAPI.XenRef(Of XenAPI.Task)
        FindTaskRef = Nothing

        Dim rg = From t In XenAPI.Task.get_all_records(m_oSession).Values.AsQueryable Where t.name_label.Contains(sUUID) AndAlso t.status = task_status_type.pending
        If rg.Count = 1 Then
            FindTaskRef = XenAPI.Task.get_by_uuid(m_oSession, rg(0).uuid)
        End If
    End Function
    ''' <summary>
    ''' With bDeleteIt, a VM with this name is force shut down and removed, without throwing, and
    ''' Nothing is returned. Otherwise it is renamed, for example "Web01" becomes "[Existing]
    ''' Web01", and the reference found under the new name is returned. Nothing is returned when no
    ''' VM has the name.
    ''' </summary>
    Protected Function ManagePreExistingMachine(oClient As SshClient, oSession As Session, sVMName As String, bDeleteIt As Boolean) As XenAPI.XenRef(Of VM)
        ManagePreExistingMachine = Nothing
        RaiseUpdate("Looking for existing Machine with name : " & sVMName)

        ManagePreExistingMachine = FindVMRef(oSession, sVMName)


        If (ManagePreExistingMachine IsNot Nothing) Then
            If bDeleteIt Then
                RaiseUpdate("Removing Pre-existing Machine...")
                KillVMAndStorage(oClient, oSession, ManagePreExistingMachine, True, False)
                ManagePreExistingMachine = Nothing
            Else
                Dim s As String = "[Existing] " & sVMName
                VM.set_name_label(oSession, ManagePreExistingMachine, s)
                ' The reference is looked up again by the new label, so the result reflects the
                ' rename. If another VM already had that label, the first match is returned.
                ManagePreExistingMachine = FindVMRef(oSession, s)
                AddInfo("Existing machine [" & sVMName & "] was renamed to [" & s & "].")
            End If
        Else
            AddInfo("No existing machine was found.")
        End If
    End Function

    ''' <summary>
    ''' XenAPI name labels need not be unique. The first match is returned, or Nothing when there is
    ''' none.
    ''' </summary>
    Public Shared Function FindVMRef(oSession As Session, sName As String) As XenAPI.XenRef(Of VM)
        Dim refs As List(Of XenAPI.XenRef(Of XenAPI.VM)) = VM.get_by_name_label(oSession, sName)
        Return refs.FirstOrDefault
    End Function

    ''' <summary>
    ''' Polls the task every 5 ms with no timeout until it leaves the pending state, and then
    ''' destroys it. The task cannot be queried through this reference after the method returns.
    ''' </summary>
    Protected Sub WaitForTask(oSession As Session, oTaskRef As XenRef(Of XenAPI.Task))
        While XenAPI.Task.get_status(oSession, oTaskRef) = task_status_type.pending
            Threading.Thread.Sleep(5)
        End While
        XenAPI.Task.destroy(oSession, oTaskRef)
    End Sub

    ''' <summary>
    ''' Removes the VM or snapshot described by the info object, using its UUID and snapshot flag.
    ''' </summary>
    Protected Sub KillVMAndStorage(oClient As SshClient, oVMOrSnapInfo As VMOrSnapshotInfo, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        KillVMAndStorage(oClient, oVMOrSnapInfo.UUID, oVMOrSnapInfo.IsSnapshot, bShutDownFirst, bThrowOnError)
    End Sub

    ''' <summary>
    ''' Fetches the VM record to get the UUID and the snapshot flag that the removal commands need.
    ''' </summary>
    Protected Sub KillVMAndStorage(oClient As SshClient, oSession As Session, oVMRef As String, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        Dim oVM As XenAPI.VM = VM.get_record(oSession, oVMRef)

        KillVMAndStorage(oClient, oVM.uuid, oVM.is_a_snapshot, bShutDownFirst, bThrowOnError)
    End Sub
    ''' <summary>
    ''' Removes a VM or snapshot with xe commands over SSH. A failed forced shutdown is only a
    ''' warning, but a failed uninstall is logged and thrown again when bThrowOnError is set. The
    ''' closing INFO line is logged even after an error.
    ''' </summary>
    Protected Sub KillVMAndStorage(oClient As SshClient, sUUID As String, bIsSnapShot As Boolean, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        Dim oCmd As SshCommand
        Dim bDisconnectAtTheEndOfThisFunc As Boolean
        Try
            ' The client is disconnected at the end only if this method connected it, so a
            ' connection the caller opened stays open.
            If Not oClient.IsConnected Then
                oClient.Connect()
                bDisconnectAtTheEndOfThisFunc = True
            End If

            ' Snapshots are uninstalled directly. bShutDownFirst applies only to VMs.
            If bIsSnapShot Then
                oCmd = oClient.RunCommand(String.Format("xe snapshot-uninstall uuid={0} force=true", sUUID))
            Else
                If bShutDownFirst Then 'Shutdown
                    oCmd = oClient.RunCommand(String.Format("xe vm-shutdown uuid={0} force=true", sUUID))
                    If oCmd.ExitStatus <> 0 Then
                        AddWarning(oCmd.Error)
                    End If
                End If

                'Uninstall
                oCmd = oClient.RunCommand(String.Format("xe vm-uninstall uuid={0} force=true", sUUID))
            End If

            If oCmd.ExitStatus <> 0 Then
                Throw New ApplicationException(oCmd.Error)
            End If

        Catch ex As Exception
            AddError("Error while removing VM/Snapshot : " & ex.Message)
            If bThrowOnError Then
                Throw ex
            End If
        Finally
            If bDisconnectAtTheEndOfThisFunc AndAlso oClient IsNot Nothing AndAlso oClient.IsConnected Then
                oClient.Disconnect()
            End If
            AddInfo("Remove VM/Snapshop Complete")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True if the VM started, or if XenAPI reports VM_BAD_POWER_STATE with "running" as
    ''' its last detail. Other XenAPI failures return False after a warning. Other exceptions return
    ''' False after an error log, or are thrown again when bThrowOnError is set.
    ''' </summary>
    Protected Function SafeStart(oSession As Session, _VMRef As String, bThrowOnError As Boolean) As Boolean
        AddInfo("Starting Machine...")
        Try
            VM.start(oSession, _VMRef, False, False)
            SafeStart = True
        Catch ex As Failure
            AddWarning(ex.Message)
            SafeStart = ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "running" ' Already running
        Catch ex As Exception
            ' When the exception is thrown again, the error log below is skipped.
            If bThrowOnError Then
                Throw ex
            End If
            AddError(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same result rules as SafeStart, but resumes a suspended VM instead of starting a
    ''' halted one.
    ''' </summary>
    Protected Function SafeResume(oSession As Session, _VMRef As String, bThrowOnError As Boolean) As Boolean
        AddInfo("Resuming Machine...")
        Try
            VM.resume(oSession, _VMRef, False, False)
            SafeResume = True
        Catch ex As Failure
            AddWarning(ex.Message)
            SafeResume = ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "running" ' Already running
        Catch ex As Exception
            If bThrowOnError Then
                Throw ex
            End If
            AddError(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same result rules as SafeStart for unpausing. A VM that is already running
    ''' counts as success.
    ''' </summary>
    Protected Function SafeUnpause(oSession As Session, _VMRef As String, bThrowOnError As Boolean) As Boolean
        AddInfo("Un-Pausing Machine...")
        Try
            VM.unpause(oSession, _VMRef)
            SafeUnpause = True
        Catch ex As Failure
            AddWarning(ex.Message)
            SafeUnpause = ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "running" ' Already running
        Catch ex As Exception
            If bThrowOnError Then
                Throw ex
            End If
            AddError(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True after a clean shutdown or when the VM is already halted. A VM without PV
    ''' drivers is shut down by force only when bAllowForce is set. Any other XenAPI failure returns
    ''' False without a log entry, and exceptions that are not XenAPI failures are not caught here.
    ''' </summary>
    Protected Function SafeShutdown(oSession As Session, _VMRef As String, Optional bAllowForce As Boolean = False) As Boolean
        AddInfo("Shutting Down Machine...")
        Try
            VM.clean_shutdown(oSession, _VMRef)
            SafeShutdown = True
        Catch ex As Failure
            If ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" Then
                AddWarning(ex.Message)
                If ex.ErrorDescription.Last = "halted" Then
                    SafeShutdown = True
                End If
            ElseIf ex.ErrorDescription(0) = "VM_MISSING_PV_DRIVERS" Then
                AddWarning(ex.Message)
                If bAllowForce Then
                    AddWarning("Forcing Shut Down...")
                    Try
                        ' The asynchronous call returns once the shutdown is requested, so True
                        ' here does not mean the VM has already halted.
                        VM.async_hard_shutdown(oSession, _VMRef)
                        SafeShutdown = True
                    Catch ex2 As Exception
                        AddWarning(ex2.Message)
                    End Try
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True on success, or when the failure says the VM is already suspended. Every XenAPI
    ''' failure is logged as a warning, even one that counts as success.
    ''' </summary>
    Protected Function SafeSuspend(oSession As Session, _VMRef As String) As Boolean
        AddInfo("Suspending Machine...")
        Try
            VM.suspend(oSession, _VMRef)
            SafeSuspend = True
        Catch ex As Failure
            If ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "suspended" Then
                SafeSuspend = True
            End If
            AddWarning(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True on success, or when XenAPI reports VM_BAD_POWER_STATE ending in "halted". Every
    ''' XenAPI failure is logged as a warning.
    ''' </summary>
    Protected Function SafePause(oSession As Session, _VMRef As String) As Boolean
        AddInfo("Pausing Machine...")
        Try
            VM.pause(oSession, _VMRef)
            SafePause = True
        Catch ex As Failure
            If ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "halted" Then
                SafePause = True
            End If
            AddWarning(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Interprets the exit status of a migration pipe command: 0 logs its output, the two
    ''' pipe-closure codes become warnings, and any other code is reported through the command's
    ''' error output.
    ''' </summary>
    Protected Sub PostCommandResults(oCmd As SshCommand)
        Select Case oCmd.ExitStatus

            ' A zero exit with empty output logs nothing.
            Case 0
                If Not String.IsNullOrEmpty(oCmd.Result) Then
                    AddInfo("Server to Server migration Result is : " + oCmd.Result)
                End If

            Case 141 'In this case the Pipe to SQL is broken when SQL Closes it shouldn't be considered an error. In one case I found this actually turned out to be successful. so be sure to check manually
                AddWarning("Migrate command finished with Exit Code = " & oCmd.ExitStatus)
                Exit Sub

            Case 56 'This basically means the SQL end (to which the stream was being piped ) was closed prematurely.
                AddWarning("This is expected, but your VM should be checked manually. Migrate command finished with Exit Code = " & oCmd.ExitStatus)
                Exit Sub
            Case Else

                ' Keeps only the stderr lines that begin with "curl" and logs the last of them.
                ' For example, with stderr "curl: (7) Failed to connect", that line is logged. If
                ' no line starts with "curl", nothing is logged.
                Dim oErrors As IEnumerable(Of String) = oCmd.Error.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(s) s.StartsWith("curl"))

                'Log the final error so that it is shown to the user.
                If oErrors.Count > 0 Then
                    AddError(oErrors.Last)
                End If

        End Select

    End Sub

#End Region
End Class
End Namespace
