' Shared base for processing one virtual machine on a Xen host, through a XenAPI session or an SSH
' client running xe commands. Derived classes supply ActionVerb and drive a fixed order:
' RaiseVMStarted opens the run-history item and starts timing, RaiseVMAction and RaiseVMProgress
' update the shared VMStatus and raise VMProgress, and RaiseVMComplete stops timing and adds the
' item to the job's RunHistory. Every log call goes through AddLog, which appends to the VMStatus
' processing log and raises RelayStatus. The StreamXferManager built in the constructor reports
' through these same log and progress methods, and the removal and power-state helpers log through
' them too.
Imports System.Threading
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Extensions
Imports Obmeno.Core.Jobs

Namespace Obmeno.Core
''' <summary>
''' RaiseVMStarted reads MachineName and VMUUID from m_oVMStatus, so a derived class should fill
''' them in before calling it; they also appear in every log line written after that.
''' </summary>
Public MustInherit Class BaseVMProcessor

#Region "Public/Internal Elements"
    Public Const MAX_TRIES As Integer = 3
    Public Const FLUSH_INTERVAL As Long = 20971520

#End Region

#Region "Protected Elements"


    Protected m_oSession As XenAPI.Session
    Protected m_oSSHClient As Renci.SshNet.SshClient

    Protected m_oJob As ObmenoJob
    Protected m_oStreamManager As StreamXferManager

    ''' <summary>
    ''' Chooses what RunSSHCommand does when a command exits with a non-zero status: throw with the
    ''' command's error text, log it at error or warning level, or ignore it.
    ''' </summary>
    Protected Enum FailedCommandAction
        [Exception]
        [LogError]
        [LogWarning]
        [DoNothing]
    End Enum

    Protected MustOverride ReadOnly Property ActionVerb As String
    Protected m_tsRunTime As TimeSpan
    ''' <summary>
    ''' Created in the constructor and shared by all logging and progress methods; the same instance
    ''' is passed in every event, so handlers see later changes to it.
    ''' </summary>
    Protected m_oVMStatus As VMStatus

#End Region

#Region "Private Elements"

    ''' <summary>
    ''' The same token is given to the StreamXferManager, so cancelling it affects transfers and
    ''' also makes Aborted return True.
    ''' </summary>
    Private _cancellationToken As CancellationToken
    ''' <summary>
    ''' Stays Nothing until RaiseVMStarted runs, so RaiseVMProgress and RaiseVMComplete skip
    ''' run-history updates if no start was raised.
    ''' </summary>
    Private m_oRunItem As RunHistoryItem
    ''' <summary>
    ''' Start resumes rather than resets a Stopwatch, so a second start/complete cycle on the same
    ''' instance adds to the time already measured.
    ''' </summary>
    Private m_swVM As Diagnostics.Stopwatch

#End Region

#Region "Events"

    'Relay general status back to the MainEngine's Status Label
    Public Event RelayStatus(ByVal eStatus As Globals.StatusEnum)

    'Add a log when a machine's processing begins
    Public Event VMStarted(ByVal jobUniqueId As String, ByVal vmStatus As VMStatus)

    'Add a log when a machine's processing is completed
    Public Event VMComplete(ByVal jobUniqueId As String, ByVal vmStatus As VMStatus)

    'Update the processing log for a machine in the source/backup/target tree
    Public Event VMProgress(ByVal jobUniqueId As String, ByVal vmStatus As VMStatus)

#End Region

#Region "Constructor(s) / Destructor"

    Sub New(ByVal oJob As ObmenoJob, oSession As XenAPI.Session, oSSHClient As Renci.SshNet.SshClient, ByVal cancellationToken As CancellationToken)
        Me.m_oJob = oJob
        Me.m_oSession = oSession
        Me.m_oSSHClient = oSSHClient
        Me._cancellationToken = cancellationToken

        'reset our stats
        Me.m_oVMStatus = New VMStatus
        Me.m_swVM = New Stopwatch

        'Setup the stream manager object and provide event wiring
        Me.m_oStreamManager = New StreamXferManager(_cancellationToken)
        ' These handlers route transfer reports into this class, so stream progress updates
        ' m_oVMStatus and raises VMProgress, and a LogFailure report is recorded with Fatal status
        ' through LogException.
        AddHandler Me.m_oStreamManager.StreamProgress, Sub(s As ProgressStatistic) RaiseVMProgress(s)
        AddHandler Me.m_oStreamManager.LogInfo, Sub(s As String) LogInfo(s)
        AddHandler Me.m_oStreamManager.LogWarning, Sub(s As String) LogWarning(s)
        AddHandler Me.m_oStreamManager.LogError, Sub(s As String) LogError(s)
        AddHandler Me.m_oStreamManager.LogFailure, Sub(s As String) LogException(s)
    End Sub

#End Region

#Region "Protected Functions"


#Region "Event Logging/Relaying"

    Protected Sub LogInfo(sMsg As String)
        AddLog(Globals.StatusEnum.Success, sMsg)
    End Sub

    Protected Sub LogWarning(sMsg As String)
        AddLog(Globals.StatusEnum.Warning, sMsg)
    End Sub

    Protected Sub LogException(sMsg As String)
        AddLog(Globals.StatusEnum.Fatal, sMsg)
    End Sub

    ''' <summary>
    ''' Line breaks in the exception text become " | " so a message plus stack trace stays one log
    ''' entry; for example, text "A" newline "B" is logged as "A | B".
    ''' </summary>
    Protected Sub LogException(ex As Exception)
        AddLog(Globals.StatusEnum.Fatal, ex.ToString().Replace(Environment.NewLine, " | "))
    End Sub


    Protected Sub LogError(sMsg As String)
        AddLog(Globals.StatusEnum.[Error], sMsg)
    End Sub

    ''' <summary>
    ''' All log methods end here, so every entry both raises RelayStatus and, when a status object
    ''' exists, is written to the processing log and can raise OverallStatus.
    ''' </summary>
    Private Sub AddLog(eStatus As Globals.StatusEnum, sMsg As String)
        Dim eStatusName As String = [Enum].GetName(GetType(Globals.StatusEnum), eStatus)

        'Raise the status even so the UI can react accordingly (only highest level goes through here)
        RaiseEvent RelayStatus(eStatus)

        ' RelayStatus is raised above even when m_oVMStatus is Nothing; only the log text and
        ' status tracking depend on it.
        If m_oVMStatus IsNot Nothing Then
            Dim sLog As String
            ' Each entry is the time, the status name and the machine name, passed through
            ' Columnize with widths 12, 10 and 35, followed by the message.
            sLog = DateTime.Now.ToString("HH:mm:ss").Columnize(12) &
                   eStatusName.Columnize(10) &
                   m_oVMStatus.MachineName.Columnize(35) &
                   sMsg

            'Update the information for the target Root VM.
            m_oVMStatus.ProcessingLog.AppendLine(sLog)

            'Track the highest level of log entry warranted (for UI purposes)
            If eStatus > m_oVMStatus.OverallStatus Then
                ' Compares enum values, so OverallStatus only ever rises; a later entry with a
                ' lower value leaves the higher one in place.
                m_oVMStatus.OverallStatus = eStatus
            End If
        End If

    End Sub


    ''' <summary>
    ''' Sets the status message and raises VMProgress without touching any byte or progress
    ''' counters; pass False to update the display without adding a log line.
    ''' </summary>
    Protected Sub RaiseVMAction(sMsg As String, Optional bWithProcessingLog As Boolean = True)
        m_oVMStatus.LastMessage = sMsg
        If bWithProcessingLog Then LogInfo(sMsg)
        RaiseEvent VMProgress(m_oJob.UniqueID, m_oVMStatus)
    End Sub

    ''' <summary>
    ''' The banner lines are logged before the run item is created and the stopwatch started, so
    ''' they land in the processing log but are not counted in the measured duration.
    ''' </summary>
    Protected Sub RaiseVMStarted(sDestination As String)
        LogInfo("* Starting " & ActionVerb & " of " & m_oVMStatus.MachineName &
                 " from [" & m_oJob.SourceServer.ServerAddress & ":" & m_oJob.SourceServer.Port &
                  "] to " & sDestination & ".")
        LogInfo("===================================================================================")
        LogInfo(String.Format("= Starting {0} of {1}", ActionVerb, m_oVMStatus.MachineName))

        ' The run item holds the UUID and name as they are at start; RaiseVMProgress later fills
        ' in Size and RaiseVMComplete the remaining fields.
        Me.m_oRunItem = New RunHistoryItem(m_oVMStatus.VMUUID, m_oVMStatus.MachineName)

        Me.m_swVM.Start()
        RaiseEvent VMStarted(m_oJob.UniqueID, m_oVMStatus)
    End Sub

    ''' <summary>
    ''' VMComplete is raised even when m_oVMStatus is Nothing, so listeners always get the
    ''' completion event.
    ''' </summary>
    Protected Sub RaiseVMComplete()
        If m_oVMStatus IsNot Nothing Then
            Me.m_swVM.Stop()
            LogInfo("===================================================================================")
            LogInfo(String.Format("= Completed {0} of {1}. Duration {2}", ActionVerb, m_oVMStatus.MachineName, General.ReduceTime(Me.m_swVM.Elapsed)))
            m_oVMStatus.LastMessage = "Complete"
            m_oVMStatus.Progress = 1.0

            ' GetCompressedLog is called after the completion lines are logged, so the stored
            ' history includes them along with the final OverallStatus and elapsed time.
            If Me.m_oRunItem IsNot Nothing Then
                Me.m_oRunItem.OverallStatus = m_oVMStatus.OverallStatus
                Me.m_oRunItem.Duration = Me.m_swVM.Elapsed
                Me.m_oRunItem.Log = m_oVMStatus.GetCompressedLog()
                Me.m_oJob.RunHistory.Add(Me.m_oRunItem)
            End If


        End If
        RaiseEvent VMComplete(m_oJob.UniqueID, m_oVMStatus)
    End Sub


    ''' <summary>
    ''' Copies every figure from the transfer statistic into the shared status before raising
    ''' VMProgress, so listeners always see one consistent snapshot.
    ''' </summary>
    Protected Sub RaiseVMProgress(e As ProgressStatistic)
        m_oVMStatus.AverageRate = e.AverageBytesPerSecond
        m_oVMStatus.BytesRead = e.BytesRead
        m_oVMStatus.BytesWritten = e.BytesWritten
        m_oVMStatus.Duration = e.Duration
        m_oVMStatus.EstimatedDuration = e.EstimatedDuration
        m_oVMStatus.Progress = e.Progress
        m_oVMStatus.Rate = e.CurrentBytesPerSecond

        'Set to Nothing to avoid any claim of success/error during 
        'the operation. We want the status stights to assume progress 
        'until the operation is complete for a given VM.
        m_oVMStatus.Success = Nothing

        If Me.m_oRunItem IsNot Nothing Then
            ' Each report overwrites Size, so the run item keeps the BytesRead of the last report
            ' received.
            Me.m_oRunItem.Size = e.BytesRead
        End If

        RaiseEvent VMProgress(m_oJob.UniqueID, m_oVMStatus)
    End Sub


#End Region

    Public ReadOnly Property Aborted As Boolean
        Get
            Return _cancellationToken.IsCancellationRequested
        End Get
    End Property

    Public ReadOnly Property Status As VMStatus
        Get
            Return m_oVMStatus
        End Get
    End Property

    ''' <summary>
    ''' Runs on the shared m_oSSHClient; neither overload connects the client, so it must already be
    ''' connected.
    ''' </summary>
    Protected Function RunSSHCommand(eFailAction As FailedCommandAction, sCmd As String, ParamArray asParams() As String) As Renci.SshNet.SshCommand
        Return RunSSHCommand(m_oSSHClient, eFailAction, sCmd, asParams)
    End Function

    Protected Function RunSSHCommand(oSSHClient As Renci.SshNet.SshClient, eFailAction As FailedCommandAction, sCmd As String, ParamArray asParams() As String) As Renci.SshNet.SshCommand

        ' sCmd is a composite format string filled from asParams, so literal braces in a command
        ' must be written doubled, as {{ and }}.
        Dim oCmd = oSSHClient.CreateCommand(String.Format(sCmd, asParams))
        oCmd.Execute()

        'If there is an error, apply the failed command action specified
        If oCmd.ExitStatus <> 0 Then

            ' Only a non-zero exit status reaches this Select. Every action except Exception still
            ' returns the command, so callers can read ExitStatus, Result and Error themselves.
            Select Case eFailAction
                Case FailedCommandAction.DoNothing
                    'NOP
                Case FailedCommandAction.Exception
                    Throw New Exception(oCmd.Error)
                Case FailedCommandAction.LogError
                    LogError("Error running : " & oCmd.CommandText)
                    LogError(oCmd.Error)
                Case FailedCommandAction.LogWarning
                    LogWarning("Error running : " & oCmd.CommandText)
                    LogWarning(oCmd.Error)
                Case Else
                    'NOP

            End Select
        End If

        Return oCmd

    End Function


    ''' <summary>
    ''' Walks the VM's VBDs in API order and calls fAction once per VBD that has a VDI reference;
    ''' VBDs whose reference is null or empty are skipped.
    ''' </summary>
    Protected Sub ForEachVDI(oSession As XenAPI.Session, sVMRef As String, fAction As System.Action(Of XenAPI.VBD, XenAPI.VDI))
        For Each oVBDRef In XenAPI.VM.get_VBDs(oSession, sVMRef)

            Dim oVBD = XenAPI.VBD.get_record(oSession, oVBDRef)

            If XenAPI.Helper.IsNullOrEmptyOpaqueRef(oVBD.VDI) = False Then

                Dim oVDI = XenAPI.VDI.get_record(oSession, oVBD.VDI)
                ' The reference is copied onto the record so fAction can pass the VDI object to
                ' further API calls.
                oVDI.opaque_ref = oVBD.VDI
                fAction.Invoke(oVBD, oVDI)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing when no machine with the name exists or when it was deleted, otherwise the
    ''' reference of the renamed machine. Only the first name match is handled; for example, with
    ''' bDeleteIt False a match for "Web01" becomes "[Existing] Web01".
    ''' </summary>
    Protected Function ManagePreExistingMachine(ByVal oSession As XenAPI.Session, sVMName As String, bDeleteIt As Boolean) As XenAPI.XenRef(Of XenAPI.VM)
        Dim foundVM As XenAPI.XenRef(Of XenAPI.VM) = Nothing
        Dim sNewVMName As String = Nothing

        RaiseVMAction("Looking for existing Machine with name : " & sVMName)
        foundVM = FindVMRef(oSession, sVMName)
        If foundVM IsNot Nothing Then

            If bDeleteIt Then
                'Delete It
                RaiseVMAction("Removing Pre-existing Machine...")
                ' Shuts the machine down first and only logs errors, so a failed removal still
                ' lets the caller continue.
                KillVMAndStorage(oSession, foundVM, True, False)
                foundVM = Nothing
            Else
                'Rename it
                sNewVMName = "[Existing] " & sVMName
                XenAPI.VM.set_name_label(oSession, foundVM, sNewVMName)

                'Search for the renamed VM
                foundVM = FindVMRef(oSession, sNewVMName)
                LogInfo("Existing machine [" & sVMName & "] was renamed to [" & sNewVMName & "].")
            End If
        Else
            'Nothing to do
            LogInfo("No existing machine was found.")
        End If

        Return foundVM

    End Function

    ''' <summary>
    ''' Loads every VM record and matches the "import_task" entry in other_config against the task
    ''' reference. The first match is returned, or Nothing if no VM carries that task.
    ''' </summary>
    Public Shared Function FindVMRefCreatedByTask(oSession As XenAPI.Session, sCreationTaskRef As String) As XenAPI.XenRef(Of XenAPI.VM)

        Dim foundVM As XenAPI.XenRef(Of XenAPI.VM) = Nothing

        Dim dicVMs = XenAPI.VM.get_all_records(oSession)
        Dim vmQuery = From vm In dicVMs
                      Where vm.Value.other_config.ContainsKey("import_task")
                      Select New With {.Ref = vm.Key, .ImportTaskRef = vm.Value.other_config("import_task")}

        Dim taskVM = vmQuery.FirstOrDefault(Function(item) item.ImportTaskRef = sCreationTaskRef)
        If taskVM IsNot Nothing Then
            foundVM = taskVM.Ref
        End If

        Return foundVM

    End Function

    ''' <summary>
    ''' Name labels need not be unique, so the result is whichever match get_by_name_label lists
    ''' first, or Nothing when the list is empty.
    ''' </summary>
    Public Shared Function FindVMRef(ByVal oSession As XenAPI.Session, sName As String) As XenAPI.XenRef(Of XenAPI.VM)
        Dim foundVMs As Collections.Generic.List(Of XenAPI.XenRef(Of XenAPI.VM)) = XenAPI.VM.get_by_name_label(oSession, sName)

        Return foundVMs.FirstOrDefault

    End Function

    ''' <summary>
    ''' Does nothing when the task is Nothing or no VM records that task; otherwise the imported VM
    ''' and its disks are removed and errors are only logged.
    ''' </summary>
    Protected Sub CleanUpFailedRestore(ByVal oSession As XenAPI.Session, oTask As XenAPI.Task)
        If oTask Is Nothing = False Then

            'Does a VM Exist that was associated with this import task?
            Dim oVMRef = FindVMRefCreatedByTask(oSession, oTask.opaque_ref)
            If oVMRef IsNot Nothing Then

                'This machine and it's storage will be destroyed.
                KillVMAndStorage(oSession, oVMRef, True, False)

            End If
        End If
    End Sub


#Region "Machine Management"

#Region "VM Deletion"

    ''' <summary>
    ''' Every XenAPI overload ends in the string-reference version; this one uses the stored Ref,
    ''' and the next looks the reference up by the record's UUID.
    ''' </summary>
    Protected Sub KillVMAndStorage(ByVal oSession As XenAPI.Session, oVMOrSnapInfo As VMOrSnapshotInfo, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        KillVMAndStorage(oSession, oVMOrSnapInfo.Ref, bShutDownFirst, bThrowOnError)
    End Sub

    Protected Sub KillVMAndStorage(ByVal oSession As XenAPI.Session, oVM As XenAPI.VM, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        Dim _VMRef As XenAPI.XenRef(Of XenAPI.VM) = XenAPI.VM.get_by_uuid(oSession, oVM.uuid)

        'Hand it off to the core KillVM functionality.
        KillVMAndStorage(oSession, _VMRef, bShutDownFirst, bThrowOnError)

    End Sub

    ''' <summary>
    ''' Reads the name and the template and snapshot flags before destroying anything, so the log
    ''' messages can still name the machine after it is gone.
    ''' </summary>
    Protected Sub KillVMAndStorage(ByVal oSession As XenAPI.Session, sVMRef As String, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        Dim sVMName As String = ""
        Dim sType As String = ""

        Try

            'Get Info about our machine before it gets whacked
            sVMName = XenAPI.VM.get_name_label(oSession, sVMRef)
            Dim bIsTemplate As Boolean = XenAPI.VM.get_is_a_template(oSession, sVMRef)
            Dim bIsSnapShot As Boolean = XenAPI.VM.get_is_a_snapshot(oSession, sVMRef)

            ' The snapshot flag decides first: template and not snapshot gives "Template", any
            ' snapshot gives "Snapshot", and neither flag gives "VM".
            If bIsTemplate = False AndAlso bIsSnapShot = False Then
                sType = "VM"
            ElseIf bIsTemplate AndAlso bIsSnapShot = False Then
                sType = "Template"
            Else
                sType = "Snapshot"
            End If


            'If we have a running VM, then shut it down
            If bIsSnapShot = False AndAlso bShutDownFirst Then
                ' Snapshots are never shut down; for other machines SafeShutdown may force a hard
                ' shutdown if the clean one fails.
                SafeShutdown(oSession, sVMRef, True)
            End If


            'If there is any storage attached to this VM and the VM gets nuked
            'this disk will be destroyed, and not simply detatched. (BAD!)
            'Therefor we check and destroy the record manually.
            Dim oDisks = (
                From vbd In XenAPI.VM.get_VBDs(oSession, sVMRef)
                Select oVBD = XenAPI.VBD.get_record(oSession, vbd)
                Where oVBD.type = XenAPI.vbd_type.Disk
                Select oVBD.VDI).ToList

            'Blow away the VM
            XenAPI.VM.destroy(oSession, sVMRef)

            'Blow away any lingering disk on seperate VDI volumes (if any)
            For Each vdi In oDisks
                ' Only VBDs of type Disk were collected, before the VM was destroyed while the VBD
                ' records still existed. A failure on one VDI is swallowed so the loop still tries
                ' the rest.
                Try
                    XenAPI.VDI.destroy(oSession, vdi)
                Catch ex As Exception
                    'NOP
                End Try
            Next

        Catch ex As Exception
            ' sVMName and sType stay empty if the failure happened before they were read, so the
            ' message may lack them.
            LogError("Error while removing " & sType & " [" & sVMName & "] : " & ex.Message)

            If bThrowOnError Then
                Throw ex 'rethrow
            End If

        Finally
            LogInfo("Remove " & sType & " [" & sVMName & "] Complete")
        End Try
    End Sub

    ''' <summary>
    ''' Every SSH overload ends in the UUID version below, carrying over whether the target is a
    ''' snapshot.
    ''' </summary>
    Protected Sub KillVMAndStorage(ByVal oClient As Renci.SshNet.SshClient, oVMOrSnapInfo As VMOrSnapshotInfo, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        KillVMAndStorage(oClient, oVMOrSnapInfo.UUID, oVMOrSnapInfo.IsSnapshot, bShutDownFirst, bThrowOnError)
    End Sub

    Protected Sub KillVMAndStorage(ByVal oClient As Renci.SshNet.SshClient, oSession As XenAPI.Session, oVMRef As String, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        Dim oVM = XenAPI.VM.get_record(oSession, oVMRef)
        KillVMAndStorage(oClient, oVM.uuid, oVM.is_a_snapshot, bShutDownFirst, bThrowOnError)
    End Sub

    Protected Sub KillVMAndStorage(ByVal oClient As Renci.SshNet.SshClient, sUUID As String, bIsSnapShot As Boolean, bShutDownFirst As Boolean, bThrowOnError As Boolean)
        Dim oCmd As Renci.SshNet.SshCommand
        Dim bDidConnect As Boolean
        ' Wraps the UUID in single quotes and turns each embedded quote into '\'' so the shell
        ' passes it as one word; for example, ab'c becomes 'ab'\''c', and Nothing becomes ''.
        Dim sQuotedUUID As String = "'" & If(sUUID, "").Replace("'", "'\''") & "'"
        Try

            'Connection is typically shared/pooled, runnign multiple commands
            'on the same connection is possible but can also cause some problems
            'if attempting to do so simultaneously. Stick with a single command 
            'per connection where possible and assign a new connection instance if
            'orchestrating multiple calls from a single thread
            If oClient.IsConnected = False Then
                oClient.Connect()
                ' Records that this call opened the connection, so Finally disconnects only then
                ' and leaves a caller's open connection as it was.
                bDidConnect = True
            End If


            ' A snapshot is removed with one snapshot-uninstall. A VM may first get a forced
            ' vm-shutdown, whose failure is only a warning, and then a vm-uninstall.
            If bIsSnapShot Then
                'Use our SSH connection to run the command line removal of the VM and storage
                oCmd = oClient.RunCommand(String.Format("xe snapshot-uninstall uuid={0} force=true", sQuotedUUID))
            Else

                'Use SSH to run the command line shutdown (if needed)
                If bShutDownFirst Then
                    'Run a shutdown command first via SSH
                    oCmd = oClient.RunCommand(String.Format("xe vm-shutdown uuid={0} force=true", sQuotedUUID))
                    If oCmd.ExitStatus <> 0 Then
                        'Don't throw, this is a warning at most
                        LogWarning(oCmd.Error)
                    End If
                End If


                'Use our SSH connection to run the command line removal of the VM and storage
                oCmd = oClient.RunCommand(String.Format("xe vm-uninstall uuid={0} force=true", sQuotedUUID))
            End If


            ' Only the last command's exit status is checked here; a non-zero status becomes an
            ' exception, which the Catch logs and rethrows only if bThrowOnError is set.
            If oCmd.ExitStatus <> 0 Then
                Throw New ApplicationException(oCmd.Error)
            End If

        Catch ex As Exception
            LogError("Error while removing VM/Snapshot : " & ex.Message)
            If bThrowOnError Then
                Throw ex 'rethrow
            End If

        Finally
            If bDidConnect AndAlso oClient Is Nothing = False AndAlso oClient.IsConnected Then
                oClient.Disconnect()
            End If
            LogInfo("Remove VM/Snapshop Complete")
        End Try
    End Sub

#End Region

#Region "Status Management (Start / Stop / Suspend / Resume / Pause)"

    ''' <summary>
    ''' Starts the VM not paused and without force. Returns True on success, or when XenAPI reports
    ''' VM_BAD_POWER_STATE with "running" as its last detail. Any other Failure is logged as a
    ''' warning and returns False; other exceptions are rethrown or logged, and then the function
    ''' returns False.
    ''' </summary>
    Protected Function SafeStart(ByVal oSession As XenAPI.Session, _VMRef As String, bThrowOnError As Boolean) As Boolean
        LogInfo("Starting Machine...")
        Try
            'Start the VM, by definition it should never auto-start itself.
            XenAPI.VM.start(oSession, _VMRef, False, False)
            Return True

        Catch ex As XenAPI.Failure
            LogWarning(ex.Message)
            ' ErrorDescription(0) is the failure code and the last element the reported power
            ' state, so a VM that is already running counts as started.
            Return ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "running" ' Already running
        Catch ex As Exception
            If bThrowOnError Then
                Throw ex 'rethrow
            End If
            LogError(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same rules as SafeStart, using resume without starting paused or forcing; a VM
    ''' already running counts as success.
    ''' </summary>
    Protected Function SafeResume(ByVal oSession As XenAPI.Session, _VMRef As String, bThrowOnError As Boolean) As Boolean
        LogInfo("Resuming Machine...")
        Try

            XenAPI.VM.resume(oSession, _VMRef, False, False)
            Return True

        Catch ex As XenAPI.Failure
            LogWarning(ex.Message)
            Return ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "running" ' Already running
        Catch ex As Exception
            If bThrowOnError Then
                Throw ex 'rethrow
            End If
            LogError(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same rules as SafeStart, using unpause; a VM already running counts as success.
    ''' </summary>
    Protected Function SafeUnpause(ByVal oSession As XenAPI.Session, _VMRef As String, bThrowOnError As Boolean) As Boolean
        LogInfo("Un-Pausing Machine...")
        Try

            XenAPI.VM.unpause(oSession, _VMRef)
            Return True
        Catch ex As XenAPI.Failure
            LogWarning(ex.Message)
            Return ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "running" ' Already running
        Catch ex As Exception
            If bThrowOnError Then
                Throw ex 'rethrow
            End If
            LogError(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Tries a clean shutdown first. A VM_BAD_POWER_STATE failure with "halted" returns True, and
    ''' any other power-state failure returns False without forcing. Other Failures try
    ''' hard_shutdown when bAllowForce is set. Non-Failure exceptions are not caught and reach the
    ''' caller.
    ''' </summary>
    Protected Function SafeShutdown(ByVal oSession As XenAPI.Session, _VMRef As String, Optional bAllowForce As Boolean = False) As Boolean
        LogInfo("Shutting Down Machine...")
        Try

            XenAPI.VM.clean_shutdown(oSession, _VMRef)
            Return True

        Catch ex As XenAPI.Failure

            If ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" Then
                LogWarning(ex.Message)
                If ex.ErrorDescription.Last = "halted" Then
                    Return True ' It's already shutdown
                End If
            Else
                LogWarning(ex.Message)
                If bAllowForce Then
                    LogWarning("Forcing Shut Down...")
                    Try
                        XenAPI.VM.hard_shutdown(oSession, _VMRef)
                        Return True
                    Catch ex2 As Exception
                        LogError(ex2.Message)
                    End Try
                End If

            End If
        End Try

    End Function


    ''' <summary>
    ''' On a Failure, assigning to the function name and leaving the Catch returns True only when
    ''' the VM is already suspended; otherwise the result is False. Only XenAPI.Failure is caught.
    ''' </summary>
    Protected Function SafeSuspend(ByVal oSession As XenAPI.Session, _VMRef As String) As Boolean
        LogInfo("Suspending Machine...")
        Try

            XenAPI.VM.suspend(oSession, _VMRef)
            Return True

        Catch ex As XenAPI.Failure
            If ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "suspended" Then
                SafeSuspend = True ' It's already suspended
            End If
            LogWarning(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as SafeSuspend, except the power state tested in the failure is "halted".
    ''' </summary>
    Protected Function SafePause(ByVal oSession As XenAPI.Session, _VMRef As String) As Boolean
        LogInfo("Pausing Machine...")
        Try

            XenAPI.VM.pause(oSession, _VMRef)
            Return True

        Catch ex As XenAPI.Failure
            If ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "halted" Then
                SafePause = True ' It's already shutdown
            End If
            LogWarning(ex.Message)
        End Try

    End Function

#End Region

#End Region

#End Region

#Region "Private Functions"

#End Region
End Class
End Namespace
