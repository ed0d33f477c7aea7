' Supplies DeDuplicationBackupVMProcessor as each VM's worker, handing it the job, session, SSH
' client and cancellation token.
Namespace Obmeno.Core
Public Class DeDuplicationBackupJobProcessor
    Inherits Obmeno.Core.BaseBackupJobProcessor

    Protected Overrides Function InternalCreateVMProcessor(oVMInfo As Obmeno.Core.Jobs.VMInfo) As BaseVMExportProcessor
        Return New DeDuplicationBackupVMProcessor(m_oJob, oVMInfo, m_oSession, m_oSSHClient, _cancellationTokenSource.Token)
    End Function

End Class
End Namespace
