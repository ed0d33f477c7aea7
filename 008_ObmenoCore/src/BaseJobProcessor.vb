' Runs one configured job against a XenServer source and reports its progress. CreateProcessor
' picks a concrete subclass from the job settings. ProcessJobAsync then drives a fixed sequence:
' it optionally locks the job through a manager, resets the status, logs versions and license
' details, and runs the "before" tasks. It then opens the XenAPI session and SSH client, awaits
' the subclass's InternalProcessJobAsync, and in Finally disconnects, runs the "after" tasks,
' records the last-run results and unlocks, before emailing and raising Complete. Every log line
' goes through AddLog into the shared m_oStatus, which also keeps the highest status level seen.
' Per-VM events fold into overall rate and progress.
Imports System.Threading
Imports XenAPI
Imports Renci.SshNet
Imports Obmeno.Core.Jobs
Imports Ionic.Zip
Imports Melvevan.Libraries.VelviTia
Imports MinoTro2
Imports MinoTro2.Lib
Imports MinoTro2.Lib.Models
Imports Microsoft.Win32

Namespace Obmeno.Core

    ''' <summary>
    ''' Serves as an asbtract class to common enpoint properties and methods.
    ''' </summary>
    Public MustInherit Class BaseJobProcessor
        Implements IDisposable

#Region "MustImpelemnt"

        ''' <summary>
        ''' Subclass hook for the job-specific work. It is awaited only after the license check, the
        ''' "before" tasks and Connect have all succeeded, so the session and the SSH client are
        ''' connected when it runs.
        ''' </summary>
        Protected MustOverride Function InternalProcessJobAsync() As Task

        ''' <summary>
        ''' Raised by both RaiseUpdate overloads, and also after every per-VM progress or completion
        ''' call, always carrying m_oStatus.
        ''' </summary>
        Public Event Update(status As ProcessorStatus)

        ''' <summary>
        ''' Raised by RaiseStarted after the status is cleared and the stopwatch restarted.
        ''' </summary>
        Public Event Started(status As ProcessorStatus)

        ''' <summary>
        ''' Raised last in ProcessJobAsync, after the disconnect, the "after" tasks and the email
        ''' attempt.
        ''' </summary>
        Public Event Complete(status As ProcessorStatus)

        ''' <summary>
        ''' Raised after the VM status is marked running and appended to m_lstVMStatus.
        ''' </summary>
        Public Event VMStarted(jobUniqueId As String, vmStatus As VMStatus)

        Public Event VMComplete(jobUniqueId As String, vmStatus As VMStatus)

        ''' <summary>
        ''' Each VMProgress is followed by an Update that carries the recomputed overall rate and
        ''' progress.
        ''' </summary>
        Public Event VMProgress(jobUniqueId As String, vmStatus As VMStatus)

#End Region

#Region "Members"

        ''' <summary>
        ''' Created lazily in Connect and set back to Nothing in Disconnect, so a later Connect
        ''' builds a fresh session.
        ''' </summary>
        Protected m_oSession As Session

        ''' <summary>
        ''' SSH client for the same source server; it is created, connected and released alongside
        ''' m_oSession.
        ''' </summary>
        Protected m_oSSHClient As SshClient
        Protected m_oJob As ObmenoJob
        ''' <summary>
        ''' Started in ProcessJobAsync and restarted in RaiseStarted. The early start gives Finally
        ''' a stopwatch to read even when the run fails before RaiseStarted, such as on an already
        ''' locked job.
        ''' </summary>
        Protected m_swJob As Stopwatch
        ''' <summary>
        ''' Shared by logging, events and last-run recording. Its ProcessingLog also serves as the
        ''' lock object for AddLog.
        ''' </summary>
        Protected m_oStatus As New ProcessorStatus
        ''' <summary>
        ''' Holds every VM started during the run; nothing removes entries, so the progress sums
        ''' include finished VMs.
        ''' </summary>
        Protected m_lstVMStatus As New List(Of VMStatus)

        ''' <summary>
        ''' Cancelled only through the Aborted setter; subclasses can observe its token to stop
        ''' their work.
        ''' </summary>
        Protected _cancellationTokenSource As New CancellationTokenSource()

#End Region

#Region "Constructor"

        Public Sub New()

            ' The callback runs once, when Cancel is called. It sets the message without logging
            ' it, then logs the abort at Error level, which can lift OverallStatus to Error
            ' through AssessOverallStatus.
            Me._cancellationTokenSource.Token.Register(
                Sub()
                    RaiseUpdate("Aborting. Please Wait...", False)
                    LogError("USER REQUESTED ABORT @ " & DateTime.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString())
                End Sub
            )

        End Sub

#End Region

#Region "Logging"

        ''' <summary>
        ''' Successful steps are recorded at the Success level.
        ''' </summary>
        Protected Sub LogInfo(sMsg As String)
            AddLog(Globals.StatusEnum.Success, sMsg)
        End Sub

        Protected Sub LogWarning(sMsg As String)
            AddLog(Globals.StatusEnum.Warning, sMsg)
        End Sub

        ''' <summary>
        ''' Both LogException overloads record at Fatal. The Exception overload flattens line breaks
        ''' to " | " so a stack trace stays on one log line.
        ''' </summary>
        Protected Sub LogException(sMsg As String)
            AddLog(Globals.StatusEnum.Fatal, sMsg)
        End Sub

        Protected Sub LogException(ex As Exception)
            AddLog(Globals.StatusEnum.Fatal, ex.ToString.Replace(Environment.NewLine, " | "))
        End Sub

        Protected Sub LogError(sMsg As String)
            AddLog(Globals.StatusEnum.Error, sMsg)
        End Sub

        ''' <summary>
        ''' Builds each line from the time, the status name and a blank third field, passed through
        ''' Columnize with widths 12, 10 and 35, followed by the message. The append and the status
        ''' update share one lock, so concurrent callers cannot interleave lines or race on
        ''' OverallStatus.
        ''' </summary>
        Protected Sub AddLog(ByVal eStatus As Globals.StatusEnum, sMsg As String)

            Dim sStatus As String = System.Enum.GetName(GetType(Globals.StatusEnum), eStatus)

            SyncLock (m_oStatus.ProcessingLog)
                Dim sMessage As String = Extensions.CommonExtensions.Columnize(DateTime.Now.ToString("HH:mm:ss"), 12) _
                    & Extensions.CommonExtensions.Columnize(sStatus, 10) _
                    & Extensions.CommonExtensions.Columnize("", 35) _
                    & sMsg
                m_oStatus.ProcessingLog.AppendLine(sMessage)
                AssessOverallStatus(eStatus)
            End SyncLock

        End Sub

        ''' <summary>
        ''' Keeps the highest status value logged so far, using the enum's numeric order, so the
        ''' overall status never falls during a run; only the Clear in RaiseStarted resets it.
        ''' </summary>
        Protected Sub AssessOverallStatus(eStatus As Globals.StatusEnum)
            If eStatus > m_oStatus.OverallStatus Then
                m_oStatus.OverallStatus = eStatus
            End If
        End Sub

#End Region

#Region "Event Throwers"

        Protected Sub RaiseStarted()
            ' Restarting here measures LastRun.Duration from the start of the run proper, not from
            ' the lock check.
            m_swJob = Stopwatch.StartNew()
            m_oStatus.Clear()
            RaiseEvent Started(m_oStatus)
        End Sub

        Protected Sub RaiseComplete()

            RaiseEvent Complete(m_oStatus)
        End Sub

        ''' <summary>
        ''' Sets LastMessage and also logs it at Success level, unless bWithProcessingLog is False,
        ''' as the abort callback passes so that its own Error line is the only record.
        ''' </summary>
        Protected Sub RaiseUpdate(sMsg As String, Optional bWithProcessingLog As Boolean = True)
            m_oStatus.LastMessage = sMsg
            If bWithProcessingLog Then
                LogInfo(sMsg)
            End If
            RaiseEvent Update(m_oStatus)
        End Sub

        ''' <summary>
        ''' Same as the other overload, and also stores the file being restored from.
        ''' </summary>
        Protected Sub RaiseUpdate(sFile As String, sMsg As String, Optional bWithProcessingLog As Boolean = True)
            m_oStatus.RestoringFrom = sFile
            m_oStatus.LastMessage = sMsg
            If bWithProcessingLog Then
                LogInfo(sMsg)
            End If
            RaiseEvent Update(m_oStatus)
        End Sub

#End Region

#Region "VM Progress"

        ''' <summary>
        ''' A VM reported before this call is missing from m_lstVMStatus, so its rate and progress
        ''' are left out of the overall figures.
        ''' </summary>
        Protected Sub RaiseVMStarted(jobUniqueId As String, vmStatus As VMStatus)
            vmStatus.IsRunning = True
            m_lstVMStatus.Add(vmStatus)
            RaiseEvent VMStarted(jobUniqueId, vmStatus)
        End Sub

        Protected Sub RaiseVMProgress(jobUniqueId As String, vmStatus As VMStatus)
            ' Rate sums AverageRate over running VMs only. Progress sums Progress over all listed
            ' VMs and divides by TotalVMs. For example, with TotalVMs 4 and two VMs at 100 and 50,
            ' progress is 150 / 4 = 37.5.
            m_oStatus.OverallRate = (From x In m_lstVMStatus Where x.IsRunning = True Select x.AverageRate).Sum()
            m_oStatus.OverallProgress = (From x In m_lstVMStatus Select x.Progress).Sum() / m_oStatus.TotalVMs
            RaiseEvent VMProgress(jobUniqueId, vmStatus)
            RaiseEvent Update(m_oStatus)
        End Sub

        Protected Sub RaiseVMComplete(jobUniqueId As String, vmStatus As VMStatus)
            ' IsRunning is cleared before recomputing, so this VM's rate drops out of OverallRate
            ' while its progress still counts.
            vmStatus.IsRunning = False
            m_oStatus.OverallRate = (From x In m_lstVMStatus Where x.IsRunning = True Select x.AverageRate).Sum()
            m_oStatus.OverallProgress = (From x In m_lstVMStatus Select x.Progress).Sum() / m_oStatus.TotalVMs
            RaiseEvent VMComplete(jobUniqueId, vmStatus)
            RaiseEvent Update(m_oStatus)
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property Job() As ObmenoJob
            Get
                Return Me.m_oJob
            End Get
        End Property

        ''' <summary>
        ''' Setting False does nothing, and a cancelled token source cannot be reset, so an aborted
        ''' processor stays aborted.
        ''' </summary>
        Public Property Aborted As Boolean
            Get
                Return _cancellationTokenSource.IsCancellationRequested
            End Get
            Set(value As Boolean)
                If value Then
                    _cancellationTokenSource.Cancel()
                End If
            End Set
        End Property

        Public ReadOnly Property Status As ProcessorStatus
            Get
                Return m_oStatus
            End Get
        End Property

        ''' <summary>
        ''' Returns the live list that the VM methods keep appending to.
        ''' </summary>
        Public ReadOnly Property VMStatuses As List(Of VMStatus)
            Get
                Return Me.m_lstVMStatus
            End Get
        End Property

#End Region

#Region "Connections"

        ''' <summary>
        ''' Called at the end of Connect, once the session and SSH client are up, for subclasses
        ''' that need extra connections.
        ''' </summary>
        Protected Overridable Sub ExtendedConnect()
            'By implementer 
        End Sub

        ''' <summary>
        ''' An existing session object is reused but logged into again on every call. The SSH client
        ''' is built once with a five-minute keep-alive and connected only when it is not already
        ''' connected. Any exception reaches the catch in ProcessJobAsync, which then skips
        ''' InternalProcessJobAsync.
        ''' </summary>
        Private Sub Connect()

            If m_oSession Is Nothing Then
                m_oSession = New Session(Me.m_oJob.SourceServer.ServerAddress, Me.m_oJob.SourceServer.Port)
            End If
            m_oSession.login_with_password(Me.m_oJob.SourceServer.UserName, Me.m_oJob.SourceServer.Password)

            If m_oSSHClient Is Nothing Then
                m_oSSHClient = ServerTools.GetSSHClient(Me.m_oJob.SourceServer)
                m_oSSHClient.KeepAliveInterval = TimeSpan.FromMinutes(5)
            End If
            If Not m_oSSHClient.IsConnected Then
                m_oSSHClient.Connect
            End If

            ExtendedConnect()

        End Sub

        ''' <summary>
        ''' Called at the end of Disconnect, even when no session or SSH client was ever created.
        ''' </summary>
        Protected Overridable Sub ExtendedDisconnect()
            'By implementer 
        End Sub

        ''' <summary>
        ''' Each teardown step swallows its own exceptions, so a failed logout neither blocks the
        ''' SSH cleanup nor escapes the Finally block. Clearing the fields makes a second call from
        ''' Dispose do nothing but call ExtendedDisconnect.
        ''' </summary>
        Private Sub Disconnect()

            If Not (m_oSession Is Nothing) Then
                LogInfo("Logging out of XenServer API Session")
                Try
                    m_oSession.logout()
                Catch
                End Try
                m_oSession = Nothing
            End If

            If Not (m_oSSHClient Is Nothing) Then
                LogInfo("Logging out of XenServer SSH Session")
                Try
                    If m_oSSHClient.IsConnected Then
                        m_oSSHClient.Disconnect
                    End If
                    m_oSSHClient.Dispose()
                Catch
                End Try
                m_oSSHClient = Nothing
            End If

            ExtendedDisconnect()

        End Sub

#End Region

#Region "Tasks"

        ''' <summary>
        ''' Tries the allowed product codes in settings order and reports the first valid license,
        ''' then stops. It returns False only when the online check says the license is blocked.
        ''' Missing licenses, invalid licenses and failed online checks still return True, and the
        ''' run continues.
        ''' </summary>
        Private Function CheckLicenseInfo() As Boolean

            Dim bResult As Boolean = True
            Dim lic As InstalledLicense = Nothing

            LogInfo("")
            For Each sProductCode As String In My.Settings.AllowableProductCodes
                lic = LicensingManager.GetLicenseInformation(sProductCode)

                LogInfo("Checking Product : " & sProductCode)
                If lic.IsValid Then
                    ' When DaysToExpiry is Nothing, both comparisons yield Nothing, which If
                    ' treats as False, so the EXPIRED branch is logged. With 10 days left, the
                    ' warning reads "Only 10 Days remaining !".
                    Dim iDaysToExpiry As Integer? = lic.DaysToExpiry
                    If iDaysToExpiry >= 15 Then
                        LogInfo(String.Format("License Status  : {0} Days remaining", iDaysToExpiry))
                    ElseIf iDaysToExpiry < 15 AndAlso iDaysToExpiry > 0 Then
                        LogWarning(String.Format("License Status  : Only {0} Days remaining !", iDaysToExpiry))
                    Else
                        LogError("License Status  : EXPIRED !")
                    End If
                    LogInfo("Licence Type    : " & lic.ProductCode)
                    LogInfo("Serial Number   : " & lic.SerialNumber)
                    LogInfo("Full Name       : " & lic.FullName)
                    LogInfo("Company         : " & lic.Company)
                    LogInfo("Expiry Date     : " & lic.ExpiryDate.Value.ToLongDateString)

                    ' Days counts only whole days, so 4 days 23 hours after the last validation is
                    ' still skipped. A failed lookup only warns and leaves the saved date
                    ' unchanged, so the next run tries again.
                    If DateTime.Now.Subtract(My.Settings.LastLicenseValidation).Days > 4 Then
                        RaiseUpdate("Validating License Details...")
                        Dim mgr As New MinoTro2.Lib.LicensingManager
                        Try
                            Dim oInfo = mgr.GetLicenseInfo(lic.SerialNumber, lic.ProductCode)
                            If oInfo.Value.Blocked Then
                                LogError("This License was BLOCKED. Contact customer support.")
                                bResult = False
                            Else
                                LogInfo("    Success")
                                My.Settings.LastLicenseValidation = DateTime.Now
                                My.Settings.Save()
                            End If
                        Catch ex As Exception
                            LogWarning("   " & ex.Message)
                        End Try
                    Else
                        LogInfo("License Validation not required")
                    End If

                    'We call the license that is valid
                    Exit For
                Else
                    LogInfo("WARNING : " & lic.StatusMessage)
                End If
            Next

            If lic Is Nothing OrElse Not lic.IsValid Then
                LogInfo("No valid license was found. Assuming Free mode!")
            End If

            Return bResult

        End Function

        ''' <summary>
        ''' Each task is one string split on "*" into program, arguments, working directory and a
        ''' wait flag, for example "tool.exe*-v*C:\Work*True". The flag matches "true" in any case,
        ''' and only waited processes report an exit code. Launch errors go to the debug log only,
        ''' so they leave OverallStatus unchanged and the loop moves on.
        ''' </summary>
        Private Sub ExecuteTasks(bIsPreTasks As Boolean)

            Dim sProcess As String = ""
            If Not Me.Aborted Then
                Dim arrTasks As List(Of String) = m_oJob.GetTasks(bIsPreTasks)
                If bIsPreTasks Then
                    RaiseUpdate("Executing 'Before' Processes")
                Else
                    RaiseUpdate("Executing 'After' Processes")
                End If

                For Each item As String In arrTasks

                    Try
                        Dim str() As String = item.Split("*"c)
                        sProcess = str(0)
                        ' Using releases this object's process handle; a program that is not
                        ' waited on keeps running after that.
                        Using psi As Process = New Process
                        psi.StartInfo.FileName = sProcess
                        psi.StartInfo.Arguments = str(1)
                        psi.StartInfo.WorkingDirectory = str(2)
                        psi.Start()
                        If str(3).ToLower = "true" Then
                            psi.WaitForExit() 'All tasks are synchronous since Job will run sequentially
                            RaiseUpdate("Process " & sProcess & " Exited with code = " & psi.ExitCode)
                        Else
                            RaiseUpdate("Process " & sProcess & " No Exit code available. Not waiting for Exit")
                        End If
                        End Using
                    Catch ex As Exception
                        Dim sMsg As String = "Launching [" & sProcess & "] caused " & ex.Message
                        Melvevan.Libraries.VelviTia.ErrorHandling.DebugHelper.LogMessage(sMsg)
                    End Try

                Next

            Else
                RaiseUpdate("Processes are not being launched because the Sweep was aborted by the user.")
            End If

        End Sub

#End Region

#Region "IDisposable Support"

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Disconnect runs only on an explicit Dispose, not from a finalizer.
            If Not Me.disposedValue Then
                If disposing Then
                    Me.Disconnect()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        ''' <summary>
        ''' A snapshot-only backup takes priority over location. A local location chooses among
        ''' deduplication, true-diff and standard processors, and any other location uses SSH. A
        ''' JobType matched by no case returns Nothing.
        ''' </summary>
        Public Shared Function CreateProcessor(oJob As ObmenoJob) As BaseJobProcessor

            Dim oResult As BaseJobProcessor = Nothing
            ServerTools.ForceInit()

            Select Case oJob.JobType
                Case ObmenoJob.JobTypeEnum.Backup
                    If oJob.Backup.SnapshotOnly Then
                        oResult = New SnapshotJobProcessor()
                    Else
                        Select Case oJob.Backup.LocationType
                            Case BackupSettings.eLocationType.Local
                                If oJob.Backup.PerformDifferentialBackup Then
                                    If oJob.Backup.LegacyDifferentialBackup Then
                                        oResult = New DeDuplicationBackupJobProcessor()
                                    Else
                                        oResult = New TrueDiffBackupJobProcessor()
                                    End If
                                Else
                                    oResult = New StandardBackupJobProcessor()
                                End If
                            Case Else
                                oResult = New SSHBackupJobProcessor()
                        End Select
                    End If
                Case ObmenoJob.JobTypeEnum.Migration
                    oResult = New MigrationJobProcessor()
                Case ObmenoJob.JobTypeEnum.Restore
                    oResult = New RestoreJobProcessor()
                Case ObmenoJob.JobTypeEnum.Replicate
                    oResult = New ReplicationTruDiffJobProcessor()
            End Select

            Return oResult

        End Function

#Region "ProcessJob"

        Public Async Function ProcessJobAsync(oJob As ObmenoJob) As Task
            Me.m_oJob = oJob
            ' Casting Nothing to BackupJobManager picks the private overload, since a bare Nothing
            ' would also match the ObmenoJob overload. With no manager, the job state is never
            ' locked or reset.
            Await ProcessJobAsync(DirectCast(Nothing, BackupJobManager))
        End Function

        Public Async Function ProcessJobAsync(ByVal sUniqueId As String, oJobManager As BackupJobManager) As Task
            Me.m_oJob = oJobManager.GetJob(sUniqueId)
            Await ProcessJobAsync(oJobManager)
        End Function

        ''' <summary>
        ''' The stopwatch starts before the lock check. If the job is already locked, the exception
        ''' is caught with bLockedByThisRun still False, so Finally will not reset a lock held by
        ''' another run. Exceptions are logged at Error and not rethrown, so callers learn the
        ''' outcome only through the status and events.
        ''' </summary>
        Private Async Function ProcessJobAsync(oJobManager As BackupJobManager) As Task

            Dim bLockedByThisRun As Boolean = False
            Try

                Me.m_swJob = Stopwatch.StartNew()
                If oJobManager IsNot Nothing Then
                    If Me.m_oJob.JobState.HasFlag(ObmenoJob.JobStateEnum.Locked) Then
                        Throw New InvalidOperationException("The Job cannot be run as it was already in the Locked State")
                    End If
                    ' Locked and Running are set together. Finally resets them to Normal when this run set them.
                    oJobManager.SetJobState(m_oJob, ObmenoJob.JobStateEnum.Locked Or ObmenoJob.JobStateEnum.Running)
                    bLockedByThisRun = True
                    LogInfo("Job [" & m_oJob.DisplayName & "] has been set to " & m_oJob.JobStateString)
                End If

                m_oStatus.JobUniqueId = Me.m_oJob.UniqueID
                Me.m_oJob.LastRun.ExecutionDate = DateTime.Now
                RaiseStarted()

                LogInfo("------------------------------------------------")
                Dim oName As System.Reflection.AssemblyName = System.Reflection.Assembly.GetEntryAssembly.GetName()
                LogInfo(oName.Name & " Version : " & oName.Version.ToString)
                oName = System.Reflection.Assembly.GetExecutingAssembly.GetName()
                LogInfo(oName.Name & " Version : " & oName.Version.ToString)
                LogInfo("Execution started at : " & DateTime.Now)
                If Me.m_oJob.Transfer.MaximumBytesPerSecond IsNot Nothing Then
                    LogWarning("Bandwidth is limited to : " & General.ReduceBytes(Me.m_oJob.Transfer.MaximumBytesPerSecond.Value, "0.00") & "/s")
                End If
                LogInfo("------------------------------------------------")

                ' A blocked license stops the run before the "before" tasks and the connection,
                ' yet Finally still runs the "after" tasks.
                If Not CheckLicenseInfo() Then
                    Throw New UnauthorizedAccessException("Your License cannot be used. See prveious messages.")
                End If

                'Execute pre tasks
                ExecuteTasks(True)

                RaiseUpdate("Connecting...")
                Connect()
                RaiseUpdate(String.Empty)

                Await InternalProcessJobAsync()

            Catch ex As Exception
                LogError(ex.Message)
            Finally
                ' Disconnect runs before the "after" tasks, and Duration is read after them, so it
                ' includes their run time. Message and Status are captured before the unlock, so
                ' the state-change line never reaches LastRun.Message.
                RaiseUpdate("Disconnecting...")
                Disconnect()
                ExecuteTasks(False)
                Me.m_oJob.LastRun.Duration = Me.m_swJob.Elapsed
                Me.m_oJob.LastRun.Message = Me.m_oStatus.GetCompressedLog
                Me.m_oJob.LastRun.Status = Me.m_oStatus.OverallStatusString
                If oJobManager IsNot Nothing AndAlso bLockedByThisRun Then
                    oJobManager.SetJobState(m_oJob, ObmenoJob.JobStateEnum.Normal)
                    LogInfo("Job [" & m_oJob.DisplayName & "] has been set to " & m_oJob.JobStateString)
                End If
            End Try

            ' The email is sent after Finally so that it uses the final LastRun values; its own
            ' log lines come too late to appear in the mailed message.
            Await SendEmailAsync(Me.m_oJob, Me.m_oStatus.OverallStatus)

            RaiseComplete()

        End Function

        ''' <summary>
        ''' While SendEmail is on, Error and Fatal always send with High priority. Other statuses
        ''' send with Normal priority only when EmailOnlyOnErrors is off. The body is the
        ''' decompressed LastRun.Message, and the subject carries the status in upper case. A send
        ''' failure is logged at Success level and is never rethrown.
        ''' </summary>
        Private Async Function SendEmailAsync(oJob As ObmenoJob, eStatus As Globals.StatusEnum) As Task

            Try
                If oJob.Email.SendEmail Then
                    Dim bSend As Boolean = False
                    'Send regardless
                    Select Case eStatus
                        Case Globals.StatusEnum.Error, Globals.StatusEnum.Fatal
                            bSend = True
                        Case Else
                            If Not oJob.Email.EmailOnlyOnErrors Then
                                bSend = True
                            End If
                    End Select
                    If bSend Then
                        Dim ePriority As System.Net.Mail.MailPriority
                        Select Case eStatus
                            Case Globals.StatusEnum.Error, Globals.StatusEnum.Fatal
                                ePriority = System.Net.Mail.MailPriority.High
                            Case Else
                                ePriority = System.Net.Mail.MailPriority.Normal
                        End Select

                        RaiseUpdate("Sending completion email.")
                        Await General.SendEmailAsync(
                            General.DeCompressString(oJob.LastRun.Message, True),
                            "",
                            oJob.Email.PrimaryEmailAddress,
                            oJob.Email.SecondaryEmailAddress,
                            oJob.Email.EmailFromAddress, "Obmeno " & oJob.LastRun.Status.ToUpper() & ". The job [" & oJob.DisplayName & "] has completed with status [" & oJob.LastRun.Status & "]",
                            oJob.Email.SMTPServer, oJob.Email.EmailPort,
                            oJob.Email.EmailUserName, Encryption.Utils.Decrypt(oJob.Email.EmailPassword), oJob.Email.UseSSL,
                            ePriority)
                        RaiseUpdate("Completion email sent.")
                        Dim sMsg As String = "Completion email sent."
                        ErrorHandling.DebugHelper.LogMessage(sMsg)
                    End If
                End If
            Catch ex As Exception
                LogInfo("FAILED: The completion email could not be sent: " & ex.Message)
                Dim sMsg As String = "FAILED: The completion email could not be sent: " & ex.Message
                ErrorHandling.DebugHelper.LogMessage(sMsg)
            End Try

        End Function

#End Region

    End Class

End Namespace
