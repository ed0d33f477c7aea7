' Runs one backup, restore, migration or snapshot job through a subclass and records the outcome
' on the job. ProcessJob starts timing, resets the abort state, logs versions and any bandwidth
' limit, and runs the job's 'Before' processes. It then calls InternalConnect and
' InternalProcessJob. In its Finally block it disconnects, runs the 'After' processes, writes
' duration, log and status back to the job and raises Complete. Subclasses report per-VM work
' through the Raise methods, which build a run-history entry that is added to the job when the VM
' completes. Each log line goes to DebugHelper and to an in-memory processing log that becomes the
' job's LastRunMessage.
Imports System.Reflection
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.ErrorHandling

Public MustInherit Class JobProcessor
    Implements IDisposable

#Region "Properties"
    'This boolean flag can be set to indicate whether the current processing should abort
    Private m_bAbort As Boolean
    'Used internally to log an uncompleted item in a Backup or Differential
    Private m_oRunItem As BaseJob.RunHistoryItem
    'This event will be used to indicate whether Abort has been set to true
    Protected m_AbortEvent As Threading.AutoResetEvent
    'Stores the duration for the job
    Protected m_tsRunTime As TimeSpan
    'Job that will be processed
    Protected m_oJob As BaseJob
    'Stopwatch that contains the execution time
    Protected m_swJob As Stopwatch
    'Stopwatch that contains the VM longest execution time
    Protected m_swVM As Stopwatch
    'Name or IP Address of the currently processing Machine
    Protected m_sMachine As String = "N/A"
    'Contains the Processing Log that can be used in different instances.
    Protected m_sbProcessingLog As New Text.StringBuilder
#End Region

#Region "Constants"
    ' 20 MB. If for any reason a writer is left in a 'not closed' state, not all data might be flushed, therefore the in-memory stream
    ' is flushed every x bytes to minimize loss of data due to insufficient closing of the files.
    Public Const FLUSH_INTERVAL As Long = 20 * 1024 * 1024
#End Region

#Region "Delegates"
    Public Event Started(ByVal sender As JobProcessor)
    Public Event Progress(ByVal sender As JobProcessor, ByVal dPerc As Double)
    Public Event Update(ByVal sender As JobProcessor, ByVal sMachine As String, ByVal sMsg As String)
    Public Event Complete(ByVal sender As JobProcessor, ByVal bSuccess As Boolean)
    Public Event VMStarted(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String)
    Public Event VMComplete(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String, ByVal bSuccess As Boolean)
    Public Event VMProgressBasic(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String, ByVal e As BaseJobProgressEventArgs)
    ''' <summary>
    ''' ndXenServerPercentage is nullable, so listeners must handle reports that carry only the byte
    ''' statistics.
    ''' </summary>
    Public Event VMProgress(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String, ByVal e As ProgressStatistic, ByVal ndXenServerPercentage As Nullable(Of Double))
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' The returned value alone decides success. It runs only after InternalConnect returns without
    ''' throwing.
    ''' </summary>
    Protected MustOverride Function InternalProcessJob() As Boolean
    Protected MustOverride Sub InternalConnect()
    ''' <summary>
    ''' Called from ProcessJob's Finally block even when InternalConnect threw, so implementations
    ''' must cope with a connection that was never opened.
    ''' </summary>
    Protected MustOverride Sub InternalDisconnect()
    ''' <summary>
    ''' Called once, from Dispose(True), before the abort event is disposed.
    ''' </summary>
    Protected MustOverride Sub InternalDispose()
#End Region

#Region "Logging SubRoutines"
    Protected Sub AddInfo(ByVal sMsg As String)
        AddLog("INFO", sMsg)
    End Sub

    Protected Sub AddWarning(ByVal sMsg As String)
        AddLog("WARNING", sMsg)
    End Sub

    ''' <summary>
    ''' Writes two FATAL lines, the message and then the stack trace. Only the level and machine
    ''' columns are padded.
    ''' </summary>
    Protected Sub AddException(ByVal ex As Exception)
        AddLog("FATAL", ex.Message)
        AddLog("FATAL", ex.StackTrace)
    End Sub

    Protected Sub AddError(ByVal sMsg As String)
        AddLog("ERROR", sMsg)
    End Sub

    ''' <summary>
    ''' The DebugHelper copy has no time column. The processing-log copy starts with a 12-wide
    ''' HH:mm:ss column, for example "14:03:07    INFO      N/A
    ''' message".
    ''' </summary>
    Private Sub AddLog(ByVal sLevel As String, ByVal sMsg As String)
        Dim sFinalMsg As String = Columnize(sLevel, 10) & Columnize(m_sMachine, 35) & sMsg
        DebugHelper.LogMessage(sFinalMsg)
        m_sbProcessingLog.AppendLine(Columnize(Format(Now(), "HH:mm:ss"), 12) & Columnize(sLevel, 10) & Columnize(m_sMachine, 35) & sMsg)
    End Sub

    ''' <summary>
    ''' Cuts the text to iMaxWidth - 1 characters and then pads it to iMaxWidth, so every column
    ''' ends with at least one space. For example, "WARNING" at width 10 stays 7 characters and
    ''' gains 3 spaces, while a 40-character machine name at width 35 keeps 34 characters plus one
    ''' space. A Nothing input throws on Substring.
    ''' </summary>
    Private Function Columnize(ByVal sInput As String, ByVal iMaxWidth As Integer) As String
        Columnize = sInput
        Columnize = Columnize.Substring(0, Math.Min(Columnize.Length, iMaxWidth - 1))
        Columnize = Columnize.PadRight(iMaxWidth)
    End Function
#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' Picks the concrete processor from the job's runtime type and returns Nothing for any other
    ''' job type. The parameter here is the argument, not the instance field.
    ''' </summary>
    Public Shared Function CreateProcessor(m_oJob As BaseJob) As JobProcessor
        CreateProcessor = Nothing
        If TypeOf m_oJob Is BaseBackupJob Then
            With CType(m_oJob, BaseBackupJob)
                ' A snapshot-only job gets the snapshot processor whatever its location type.
                If .SnapshotOnly Then
                    CreateProcessor = New XenServerSnapshotJobProcessor
                Else
                    Select Case (.LocationType)
                        Case BaseBackupJob.eLocationType.ObmenoManaged
                            If Not .PerformDifferentialBackup Then
                                CreateProcessor = New XenServerStandardBackupJobProcessor
                            Else
                                CreateProcessor = New XenServerDifferentialBackupJobProcessor
                            End If
                        ' Every location other than ObmenoManaged is handled over SSH.
                        Case Else
                            CreateProcessor = New XenServerSSHBackupProcessor
                    End Select
                End If
            End With
        ElseIf TypeOf m_oJob Is BaseRestoreJob Then
            With CType(m_oJob, BaseRestoreJob)
                ' Only LocalFileSystem restores use the local restore processor. Every other
                ' restore location goes over SSH.
                If .LocationType = BaseRestoreJob.eRestoreLocationType.LocalFileSystem Then
                    CreateProcessor = New XenServerRestoreJobProcessor
                Else
                    CreateProcessor = New XenServerSSHRestoreJobProcessor
                End If
            End With
        ElseIf TypeOf m_oJob Is BaseMigrationJob Then
            CreateProcessor = New XenServerMigrationJobProcessor
        End If
    End Function

#End Region

#Region "Raise Methods"
    Protected Sub RaiseStarted()
        RaiseEvent Started(Me)
    End Sub

    Protected Sub RaiseProgress(ByVal dPerc As Double)
        RaiseEvent Progress(Me, dPerc)
    End Sub

    ''' <summary>
    ''' By default the message is also logged as INFO. Pass False to notify listeners without
    ''' growing the processing log.
    ''' </summary>
    Protected Sub RaiseUpdate(ByVal sMsg As String, Optional ByVal bWithProcessingLog As Boolean = True)
        ' If show messages is true then append the message to the log
        If bWithProcessingLog Then
            AddInfo(sMsg)
        End If

        RaiseEvent Update(Me, m_sMachine, sMsg)
    End Sub

    Protected Sub RaiseComplete(ByVal bSuccess As Boolean)
        RaiseEvent Complete(Me, bSuccess)
    End Sub

    ''' <summary>
    ''' Starts a fresh history entry for this VM, dropping any entry that was never completed.
    ''' </summary>
    Protected Sub RaiseVMStarted(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String)
        m_oRunItem = New BaseJob.RunHistoryItem(sUUID, sName)
        RaiseEvent VMStarted(sender, sUUID, sName)
    End Sub

    Protected Sub RaiseVMComplete(ByVal sender As JobProcessor, ByVal sUUID As String, ByVal sName As String,
                                  ByVal tsDuration As TimeSpan, ByVal bSuccess As Boolean)
        ' Without a preceding RaiseVMStarted nothing is recorded, but the event is still raised.
        If Not IsNothing(m_oRunItem) Then
            m_oRunItem.Success = bSuccess
            m_oRunItem.Duration = tsDuration
            m_oJob.RunHistory.Add(m_oRunItem)
        End If
        RaiseEvent VMComplete(sender, sUUID, sName, bSuccess)
    End Sub

    Protected Sub RaiseVMProgress(ByVal sUUID As String, ByVal sName As String, ByVal e As ProgressStatistic,
                                  ByVal ndXenServerPercentage As Nullable(Of Double))

        If Not IsNothing(m_oRunItem) Then
            ' Overwrites rather than adds, so the last reported BytesRead becomes the entry's
            ' size.
            m_oRunItem.Size = e.BytesRead
        End If
        RaiseEvent VMProgress(Me, sUUID, sName, e, ndXenServerPercentage)
    End Sub

    Protected Sub RaiseVMProgressBasic(ByVal sUUID As String, ByVal sName As String, ByVal e As BaseJobProgressEventArgs)
        If Not IsNothing(m_oRunItem) Then
            ' Same as above, using TransferredSize from the basic progress arguments.
            m_oRunItem.Size = e.TransferredSize
        End If
        RaiseEvent VMProgressBasic(Me, sUUID, sName, e)
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns at once. The job runs on a BackgroundWorker thread, so every event, including
    ''' Complete, is raised on that thread and UI handlers must marshal back themselves.
    ''' </summary>
    Public Sub ProcessJobAsync(ByVal oJob As BaseJob)
        Dim oBW = New ComponentModel.BackgroundWorker
        m_oJob = oJob
        AddHandler oBW.DoWork, AddressOf oBW_DoWork
        oBW.RunWorkerAsync()
    End Sub

    Private Sub oBW_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs)
        ProcessJob()
    End Sub

    Public Sub ProcessJob(ByVal oJob As BaseJob)
        m_oJob = oJob
        ProcessJob()
    End Sub

    Private Sub ProcessJob()
        Dim bSuccess As Boolean
        Try
            'Indicates the start of the sweep
            RaiseStarted()
            'Start a stopwatch to actually time the job
            m_swJob = Stopwatch.StartNew
            ' Set before any work, so LastRun records the attempt even if the run fails.
            m_oJob.LastRun = Now()
            'Reset Abort Flag
            Abort = False
            'Log Provider Version
            AddInfo("------------------------------------------------")
            Dim an As AssemblyName = Assembly.GetEntryAssembly.GetName()
            AddInfo(an.Name & " Version : " & an.Version.ToString())
            an = Assembly.GetExecutingAssembly.GetName()
            AddInfo(an.Name & " Version : " & an.Version.ToString())
            AddInfo("Execution started at : " & Now)

            If m_oJob.MaximumBytesPerSecond.HasValue Then
                AddWarning("Bandwidth is limited to : " & General.ReduceBytes(m_oJob.MaximumBytesPerSecond.Value) & "/s")
            End If
            AddInfo("------------------------------------------------")
            ' Before-processes run before connecting. A failing process is logged and the run
            ' continues.
            ExecuteTasks(True)

            RaiseUpdate("Connecting...")
            InternalConnect()
            bSuccess = InternalProcessJob()
            ' Jumps to the Finally block with bSuccess holding the subclass result.
            Exit Try
        Catch ex As Exception
            ' Only the message is logged, and bSuccess keeps its default False, so the status
            ' becomes "Failed. See Log.".
            AddError(ex.Message)
        Finally
            'Disconnect from everything
            RaiseUpdate("Disconnecting...")
            ' Anything thrown from here on leaves the job's last-run fields unset and Complete
            ' unraised, so InternalDisconnect must not throw.
            InternalDisconnect()
            ExecuteTasks(False)
            'And store the duration
            m_oJob.LastRunDuration = m_swJob.Elapsed
            m_oJob.LastRunMessage = m_sbProcessingLog.ToString
            ' The status is one of two fixed strings chosen by bSuccess.
            m_oJob.LastRunStatus = IIf(bSuccess, "Success", "Failed. See Log.")
            ' Indicates the end of the sweep
            RaiseComplete(bSuccess)

        End Try
    End Sub
    ''' <summary>
    ''' Each task string holds four '*'-separated fields: file, arguments, working directory and a
    ''' wait flag. For example, "run.cmd*-x*work*true" starts run.cmd with -x in "work", waits and
    ''' reports its exit code. With only three fields the process still starts, but reading sArgs(3)
    ''' then throws.
    ''' </summary>
    Private Sub ExecuteTasks(ByVal bIsPreTasks As Boolean)
        Dim sArgs() As String
        Dim sTaskName As String = ""
        ' Once Abort is set, both the Before and After processes are skipped, which includes the
        ' cleanup run in ProcessJob's Finally block.
        If m_bAbort = True Then
            RaiseUpdate("Processes are not being launched because the Sweep was aborted by the user.")
            Exit Sub
        End If

        Dim oTasks As List(Of String) = m_oJob.GetTasks(bIsPreTasks)

        If bIsPreTasks Then
            RaiseUpdate("Executing 'Before' Processes")
        Else
            RaiseUpdate("Executing 'After' Processes")

        End If
        For Each sTask As String In oTasks
            Try
                sArgs = sTask.Split("*"c)
                sTaskName = sArgs(0)
                Using oProc As New Process
                oProc.StartInfo.FileName = sTaskName
                oProc.StartInfo.Arguments = sArgs(1)
                oProc.StartInfo.WorkingDirectory = sArgs(2)
                oProc.Start()
                ' Case-insensitive match on "true". Any other value starts the process without
                ' waiting, and no exit code is reported.
                If sArgs(3).ToLower = "true" Then
                    oProc.WaitForExit()
                    RaiseUpdate("Process " & sTaskName & " Exited with code = " & (oProc.ExitCode))
                Else
                    RaiseUpdate("Process " & sTaskName & " No Exit code available. Not waiting for Exit")
                End If
                End Using
            Catch ex As Exception
                ' Launch failures go only to DebugHelper, not to the processing log, and the loop
                ' moves on to the next task.
                Dim sDetail As String = "Launching [" & sTaskName & "] caused " & ex.Message
                DebugHelper.LogMessage(sDetail)
            End Try

        Next
    End Sub

#End Region

#Region "Public Properties"
    Public ReadOnly Property Job() As BaseJob
        Get
            Return m_oJob
        End Get
    End Property

    ''' <summary>
    ''' Setting True signals the AutoResetEvent so that one waiter in a subclass wakes. Setting
    ''' False replaces the event with a new unsignalled one.
    ''' </summary>
    Public Property Abort() As Boolean
        Get
            Return m_bAbort
        End Get

        Set(ByVal bValue As Boolean)
            m_bAbort = bValue
            If m_bAbort Then DebugHelper.LogMessage("NOTE: Abort has been set to True")
            If bValue Then
                If Not IsNothing(m_AbortEvent) Then
                    m_AbortEvent.Set()
                End If
            Else
                If Not IsNothing(m_AbortEvent) Then m_AbortEvent.Dispose()
                m_AbortEvent = New Threading.AutoResetEvent(False)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns the live builder, so later log lines appear in it and changes made by callers affect
    ''' the stored log.
    ''' </summary>
    Public ReadOnly Property ProcessingLog As Text.StringBuilder
        Get
            Return m_sbProcessingLog
        End Get
    End Property

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls


    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The guard lets InternalDispose and the event disposal run only on the first call with
        ' disposing True.
        If Not Me.disposedValue Then
            If disposing Then
                InternalDispose()
                If Not IsNothing(m_AbortEvent) Then m_AbortEvent.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
