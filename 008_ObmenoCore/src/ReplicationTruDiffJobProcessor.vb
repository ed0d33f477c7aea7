' Reuses the migration destination-session handling, but takes the destination server from the
' job's Replication settings. Each VM gets a TrueDiffReplicationVMProcessor worker.
Namespace Obmeno.Core
Public Class ReplicationTruDiffJobProcessor
    Inherits MigrationJobProcessor

    ''' <summary>
    ''' Disconnect is inherited, so this session is logged out and cleared the same way as in a
    ''' migration.
    ''' </summary>
    Protected Overrides Sub ExtendedConnect()
        If m_oDestSession Is Nothing Then
            m_oDestSession = New XenAPI.Session(m_oJob.Replication.DestinationServer.ServerAddress, m_oJob.Replication.DestinationServer.Port)
        End If
        m_oDestSession.login_with_password(m_oJob.Replication.DestinationServer.UserName, m_oJob.Replication.DestinationServer.Password)
    End Sub

    Protected Overrides Function InternalCreateVMProcessor(oVMInfo As Obmeno.Core.Jobs.VMInfo) As BaseVMExportProcessor
        Return New TrueDiffReplicationVMProcessor(m_oJob, oVMInfo, m_oSession, m_oDestSession, m_oSSHClient, _cancellationTokenSource.Token)
    End Function


End Class
End Namespace
