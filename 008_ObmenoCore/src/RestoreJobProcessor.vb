' Runs a restore job. It picks a VM restore processor from the job's location type and file
' extension, relays that processor's events, runs the restore on a background task, and appends
' the processor's log to the job status. A local .x2m or .x2d file uses the differential
' processor, any other local file uses the standard processor, and any non-local location uses the
' SSH processor.
Imports System.Threading
Imports System.Threading.Tasks
Imports LiteDB
Imports Newtonsoft.Json
Imports Renci.SshNet
Imports XenAPI
Imports Obmeno.Core.Jobs.ObmenoJob

Namespace Obmeno.Core

Public Class RestoreJobProcessor : Inherits BaseJobProcessor

    ''' <summary>
    ''' Holds the processor for the current run so that its processing log can be copied once the
    ''' restore finishes.
    ''' </summary>
    Private _activeVMProcessor As BaseVMRestoreProcessor

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Processing"

    Protected Overrides Async Function InternalProcessJobAsync() As System.Threading.Tasks.Task

        RaiseUpdate(IO.Path.GetFileName(m_oJob.Restore.ObmenoFile), "Starting Restore Process...", False)
        LogInfo("")
        LogInfo("************************************************************************************************************************")
        LogInfo("* Starting Restore process to [" & m_oJob.SourceServer.ServerAddress & ":" & m_oJob.SourceServer.Port & "]")

        LogInfo("= Restoring Virtual Machine")
        LogInfo("= ----------------------------------------------------------")

        _activeVMProcessor = CreateVMProcessor()

        ' RestoreMachine makes blocking XenAPI and SSH calls, so it runs on the thread pool while
        ' this method awaits; its returned reference is stored as the restored VM.
        m_oStatus.RestoredVMRef = Await System.Threading.Tasks.Task.Run(Function() _activeVMProcessor.RestoreMachine(m_oJob.Restore.ObmenoFile))

        m_oStatus.ProcessingLog.Append(_activeVMProcessor.Status.ProcessingLog)

        If Not String.IsNullOrEmpty(m_oStatus.RestoredVMRef) Then
            Dim sRestoreUUID = VM.get_uuid(m_oSession, m_oStatus.RestoredVMRef)
        End If

        LogInfo("* Complete Restore process. Duration (seconds) : " & m_swJob.Elapsed.TotalSeconds)
        LogInfo("************************************************************************************************************************")

        RaiseUpdate("Complete", False)
    End Function

    Private Function CreateVMProcessor() As BaseVMRestoreProcessor

        Dim oNewProcessor As BaseVMRestoreProcessor = Nothing

        ServerTools.ForceInit()

        Select Case m_oJob.JobType
            Case JobTypeEnum.Backup, JobTypeEnum.Migration, JobTypeEnum.Replicate
                ' Non-restore job types are rejected before any processor is built.
                Throw New ApplicationException("The BaseRestoreJobProcessor should not be trying to use NON-Restore type Jobs.")
            Case JobTypeEnum.Restore
                Select Case m_oJob.Restore.LocationType
                    Case LocationEnum.Local

                        Dim sExt = IO.Path.GetExtension(m_oJob.Restore.ObmenoFile)
                        Select Case sExt
                            Case ".x2m", ".x2d"
                                oNewProcessor = New DifferentialRestoreVMProcessor(m_oJob, m_oSession, m_oSSHClient, _cancellationTokenSource.Token)
                            Case Else
                                oNewProcessor = New StandardRestoreVMProcessor(m_oJob, m_oSession, m_oSSHClient, _cancellationTokenSource.Token)
                        End Select
                    Case Else
                        oNewProcessor = New SSHRestoreVMProcessor(m_oJob, m_oSession, m_oSSHClient, _cancellationTokenSource.Token)

                End Select
        End Select

        ' Relays the processor's events to this job's listeners, and passes each relayed status
        ' into the overall status assessment.
        AddHandler oNewProcessor.VMStarted, Sub(s, e) RaiseVMStarted(s, e)
        AddHandler oNewProcessor.VMProgress, Sub(s, e) RaiseVMProgress(s, e)
        AddHandler oNewProcessor.VMComplete, Sub(s, e) RaiseVMComplete(s, e)
        AddHandler oNewProcessor.RelayStatus, Sub(status As Globals.StatusEnum)
                                                  AssessOverallStatus(status)
                                              End Sub

        Return oNewProcessor
    End Function


#End Region

End Class
End Namespace
