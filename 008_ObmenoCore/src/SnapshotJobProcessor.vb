' Creates a SnapshotVMProcessor for each VM using only the source session, and does no job-level
' work before or after processing.
Namespace Obmeno.Core
Public Class SnapshotJobProcessor
    Inherits BaseExportJobProcessor

    Protected Overrides Function InternalCreateVMProcessor(oVMInfo As Obmeno.Core.Jobs.VMInfo) As BaseVMExportProcessor
        Return New SnapshotVMProcessor(m_oJob, oVMInfo, m_oSession, m_oSSHClient, _cancellationTokenSource.Token)
    End Function


    Protected Overrides Sub PerformPreJobProcessingTasks()
        'Do nothing.
    End Sub

    Protected Overrides Sub PerformPostJobProcessingTasks()
        'Do nothing
    End Sub

End Class
End Namespace
