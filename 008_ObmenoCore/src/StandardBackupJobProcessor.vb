' Creates a StandardBackupVMProcessor for each VM, passing the job, session, SSH client and
' cancellation token.
Namespace Obmeno.Core
Public Class StandardBackupJobProcessor
    Inherits BaseBackupJobProcessor

    Protected Overrides Function InternalCreateVMProcessor(oVMInfo As Obmeno.Core.Jobs.VMInfo) As BaseVMExportProcessor
        Return New StandardBackupVMProcessor(m_oJob, oVMInfo, m_oSession, m_oSSHClient, _cancellationTokenSource.Token)
    End Function


End Class
End Namespace
