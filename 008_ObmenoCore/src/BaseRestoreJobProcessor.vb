Imports XenAPI

Namespace Obmeno.Core
    Public MustInherit Class BaseRestoreJobProcessor
        Inherits BaseProcessor
        Public Const RESTORED_PREFIX As String = "Restored#"

        ''' <summary>
        ''' A reference to the restore Task that is monitored to ascertain progress
        ''' </summary>
        ''' <remarks></remarks>
        Protected m_oTaskRef As XenRef(Of Task)

        ''' <summary>
        ''' Called once with bPreferredRun True, and again with False only when the first run
        ''' returns Nothing, no abort was requested and HasFallbackProcessing is True. Returning
        ''' Nothing means no usable machine was produced.
        ''' </summary>
        Protected MustOverride Function RestoreMachine(ByVal sObmenoFile As String, ByVal bPreferredRun As Boolean, ByVal oSW As Stopwatch) As XenRef(Of VM)

        ''' <summary>
        ''' Safely raises the event without worrying about calling code
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks>useless but needed in order to be callable by the caller</remarks>
        Protected Sub RaiseVMProgress(ByVal e As ProgressStatistic)
            ' Forwards the statistic with an empty machine identifier.
            RaiseVMProgress("", e)
        End Sub
        ''' <summary>
        ''' Creates a uniformly configured ProgressStatistic object
        ''' </summary>
        ''' <param name="fLengthGetter"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function CreateProgressStats(fLengthGetter As ProgressStatistic.StreamLengthGetter_Delegate) As ProgressStatistic

            '# Create the object
            Dim progress As New ProgressStatistic(fLengthGetter) With {
                .UsedEstimatingMethod = ProgressStatistic.EstimatingMethod.CurrentBytesPerSecond
            }

            '# Attach the handlers
            AddHandler progress.Started, Sub(ByVal sender As Object, ByVal e As ProgressEventArgs)
                                             ' Start and every change are both forwarded, so
                                             ' listeners see the initial state before any bytes
                                             ' move.
                                             RaiseVMProgress(e.ProgressStatistic)
                                         End Sub
            ' Completion is only logged; no further progress event is raised here.
            AddHandler progress.Finished, Sub(ByVal sender As Object, ByVal e As ProgressEventArgs)
                                              AddInfo(String.Format("Upload complete. Finished at {0} with {1:N0} Bytes/Second", e.ProgressStatistic.FinishingTime, e.ProgressStatistic.AverageBytesPerSecond))
                                          End Sub
            AddHandler progress.ProgressChanged, Sub(ByVal sender As Object, ByVal e As ProgressEventArgs)
                                                     RaiseVMProgress(e.ProgressStatistic)
                                                 End Sub

            '# Use the object
            Return progress

        End Function


        ''' <summary>
        ''' This runs the master restore process
        ''' </summary>
        ''' <returns>True if the restored machine could be identified</returns>
        ''' <remarks></remarks>
        Protected Overrides Function InternalProcessJob() As Boolean

            '# Begin the Pipe
            RaiseUpdate(System.IO.Path.GetFileName(m_oJob.Restore.ObmenoFile), "Starting Restore Process...")

            AddInfo("")
            AddInfo("************************************************************************************************************************")
            AddInfo("* Starting Restore process to [" & m_oJob.SourceServer.ServerAddress & ":" & m_oJob.SourceServer.Port & "]")
            RaiseVMStarted("", System.IO.Path.GetFileName(m_oJob.Restore.ObmenoFile))

            '# This is the quick and dirty method
            '# Perform the 'preferred method' first
            AddInfo("= Attempting preferred processing Run")
            AddInfo("= ----------------------------------------------------------")
            ' Both runs share the job stopwatch, so the reported duration includes any fallback
            ' attempt.
            m_oStatus.RestoredVMRef = RestoreMachine(m_oJob.Restore.ObmenoFile, True, m_swJob)

            '# If the job has not been aborted AND the preferred data did not return AND the processor has a fallback operation,
            '# then the restore was unsuccessfully - Xen Says the import() method is likely to choke on Dynamic memory data so 
            '# we will flip the Run Setting and do it the old way.
            If Not Abort AndAlso m_oStatus.RestoredVMRef Is Nothing AndAlso HasFallbackProcessing Then

                AddInfo("= Attempting alternate processing Run")
                AddInfo("= ----------------------------------------------------------")
                m_oStatus.RestoredVMRef = RestoreMachine(m_oJob.Restore.ObmenoFile, False, m_swJob)

            End If

            '# The machine was restored and started, let's get the UUID to claim victory...
            Dim sRestoredMachineID As String
            Dim bSuccess As Boolean

            ' Success rests only on a non-empty machine reference; sRestoredMachineID stays
            ' Nothing and bSuccess False when neither run produced one.
            If Not String.IsNullOrEmpty(m_oStatus.RestoredVMRef) Then
                sRestoredMachineID = XenAPI.VM.get_uuid(m_oSession, m_oStatus.RestoredVMRef)
                bSuccess = True
            End If

            '# Progress Report
            RaiseProgress(1.0F)

            AddInfo("* Complete Restore process. Duration (seconds) : " & m_swJob.Elapsed.TotalSeconds)
            AddInfo("************************************************************************************************************************")

            '# Pipe Complete
            RaiseUpdate("Complete")
            ' Raised on failure as well, with a Nothing identifier and bSuccess False.
            RaiseVMComplete(sRestoredMachineID, m_swJob.Elapsed, bSuccess)

            Return bSuccess
        End Function

        ''' <summary>
        ''' Expects a task that finished with success status. Throws when the task carries no result
        ''' reference, which sends the caller into its clean-up path.
        ''' </summary>
        Protected Function PerformRestoreFinalization(ByVal oImportTask As Task, ByVal sObmenoFile As String, ByVal sVMName As String) As XenRef(Of VM)

            '# Finalize the task and find the new machine
            RaiseUpdate("Restore complete", True)
            AddInfo("Completed restore of [" & sObmenoFile & "]")
            AddInfo("Looking for restored Machine with name : " & sVMName)

            Dim restored_vm As String = oImportTask.GetResultOpaqueRef()

            '# Found it?
            If String.IsNullOrEmpty(restored_vm) Then
                Throw New ApplicationException("The newly created machine " & sVMName & " could not be located. The import may have failed.")
            End If

            '# Update the restored machine with some good info
            VM.set_name_description(m_oSession, restored_vm, String.Concat("Restored by Obmeno on ", Date.Now.ToLongDateString))
            ' The label becomes sVMName, the name FindVMRef looks for when a later restore
            ' replaces or removes this machine.
            VM.set_name_label(m_oSession, restored_vm, sVMName)

            Return New XenRef(Of VM)(restored_vm)

        End Function

    End Class
End Namespace
