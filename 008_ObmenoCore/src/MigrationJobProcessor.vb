' Keeps a second XenAPI session to the migration destination next to the inherited source session
' and passes both to each MigrationVMProcessor. The destination session is opened in
' ExtendedConnect and closed in ExtendedDisconnect. No work is done before or after the job.
Namespace Obmeno.Core
Public Class MigrationJobProcessor
    Inherits BaseExportJobProcessor

    ''' <summary>
    ''' Protected so that subclasses can point it at another destination server.
    ''' </summary>
    Protected m_oDestSession As XenAPI.Session

    Protected Overrides Function InternalCreateVMProcessor(oVMInfo As Obmeno.Core.Jobs.VMInfo) As BaseVMExportProcessor
        Return New MigrationVMProcessor(m_oJob, oVMInfo, m_oSession, m_oDestSession, m_oSSHClient, _cancellationTokenSource.Token)
    End Function


    ''' <summary>
    ''' The session object is created once and reused, and login runs on every connect.
    ''' </summary>
    Protected Overrides Sub ExtendedConnect()
        If m_oDestSession Is Nothing Then
            m_oDestSession = New XenAPI.Session(m_oJob.Migrate.DestinationServer.ServerAddress, m_oJob.Migrate.DestinationServer.Port)
        End If
        m_oDestSession.login_with_password(m_oJob.Migrate.DestinationServer.UserName, m_oJob.Migrate.DestinationServer.Password)
    End Sub

    ''' <summary>
    ''' Setting the field to Nothing after logout makes the next connect build a new session.
    ''' </summary>
    Protected Overrides Sub ExtendedDisconnect()
        If Not m_oDestSession Is Nothing Then
            m_oDestSession.logout()
            m_oDestSession = Nothing
        End If
    End Sub


    Protected Overrides Sub PerformPreJobProcessingTasks()
        'Do nothing.
    End Sub

    Protected Overrides Sub PerformPostJobProcessingTasks()
        'Do nothing
    End Sub

End Class
End Namespace
