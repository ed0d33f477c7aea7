' Shared restore flow for VM restore processors: RestoreMachine brackets the subclass's
' InternalRestoreMachine with VM started and complete events. PerformRestoreFinalization turns a
' successful XenAPI import task into a VM that has the job's restored name and is not a template.
' Subclasses upload the image and call the finalization step once their import task reports
' success.
Imports LiteDB
Imports Renci.SshNet
Imports XenAPI
Imports Obmeno.Core.Jobs.ObmenoJob

Namespace Obmeno.Core
Public MustInherit Class BaseVMRestoreProcessor : Inherits BaseVMProcessor

    Public Const RESTORED_PREFIX As String = "Restored#"

    Public Sub New(oJob As Jobs.ObmenoJob,
                   oSession As Session,
                   oSSHClient As SshClient,
                   cancellationToken As Threading.CancellationToken)

        MyBase.New(oJob, oSession, oSSHClient, cancellationToken)
        ' Resets the per-VM status so that progress is reported against the restore source's file
        ' name, not its full path.
        Me.m_oVMStatus.Clear("DummyRestoreId", IO.Path.GetFileName(Me.m_oJob.Restore.ObmenoFile))
    End Sub

    Public Function RestoreMachine(sObmenoFile As String) As XenRef(Of VM)

        RaiseVMStarted(Me.m_oJob.SourceServer.ServerAddress)
        Dim xVM = InternalRestoreMachine(sObmenoFile)
        RaiseVMComplete()
        Return xVM
    End Function

    Protected Function PerformRestoreFinalization(oImportTask As XenAPI.Task, sObmenoFile As String) As XenRef(Of VM)

        RaiseVMAction("Restore complete", True)
        LogInfo("Completed restore of [" & sObmenoFile & "]")

        LogInfo("Looking for restored Machine")
        ' The import task's result holds the new VM's opaque reference. An empty result leaves
        ' nothing to rename, so the restore is treated as failed.
        Dim sRestoredMachineRef As String = oImportTask.GetResultOpaqueRef()
        If String.IsNullOrEmpty(sRestoredMachineRef) Then
            Throw New ApplicationException("The newly created machine could not be located. The import may have failed.")
        End If

        VM.set_name_description(m_oSession, sRestoredMachineRef, "Restored by Obmeno on " & Date.Now.ToLongDateString())
        VM.set_name_label(m_oSession, sRestoredMachineRef, m_oJob.Restore.RestoredVMName)
        VM.set_is_a_template(m_oSession, sRestoredMachineRef, False)
        Return New XenRef(Of VM)(sRestoredMachineRef)
    End Function

    Protected MustOverride Function InternalRestoreMachine(sObmenoFile As String) As XenRef(Of VM)

End Class
End Namespace
