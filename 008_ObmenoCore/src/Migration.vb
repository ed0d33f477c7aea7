' Defines serializable job settings for moving a machine to another server. BaseMigrationJob holds
' the destination's connection details, its post-move actions and a list mapping source to
' destination networks. The two XenServer classes add nothing to their base classes.
Namespace Obmeno.Core
<Serializable()>
Public Class XenServerMigrationJob
    Inherits BaseMigrationJob
End Class

<Serializable()>
Public Class XenServerRestoreJob
    Inherits BaseRestoreJob

End Class

'This concept is not yet fully thought through, so this class will remain outside a barrier class until completed.
<Serializable()>
Public MustInherit Class BaseMigrationJob
    Inherits BaseExportBasedJob

    Public Property WorkingLocation As String


    Public Property DestinationServerAddress As String
    ''' <summary>
    ''' Defaults are SSH on 22, plain HTTP on 80 and HTTPS on 443, with root as both user names.
    ''' </summary>
    Public Property DestinationSSHPort As Integer = 22
    Public Property DestinationPort As Integer = 80
    Public Property DestinationSecurePort As Integer = 443
    Public Property DestinationSecureConnection As Boolean


    Public Property DestinationUserName As String = "root"
    Public Property DestinationPassword As String
    Public Property DestinationSSHUserName As String = "root"
    Public Property DestinationSSHPassword As String
    ''' <summary>
    ''' Nullable, so Nothing marks a retention count that was never set.
    ''' </summary>
    Public Property RetentionCount As Integer? = Nothing
    Public Property ShutdownSourceMachine As Boolean = False
    Public Property DeleteSourceMachine As Boolean = False
    Public Property StartDestinationMachine As Boolean = False
    Public Property StorageId As String
    Public Property WithRestore As Boolean = False
    Public Property ScheduleUser As String
    Public Property SchedulePassword As String

    ''' <summary>
    ''' Created with the job, so NetworkMap is never Nothing on a new instance.
    ''' </summary>
    Public Property NetworkMap As New List(Of NetworkMapping)

    Sub New()
        'Oh hack
        Me.DisplayName = "Migrate_" & DateTime.Now.ToString("HHmm-ddMMyy")
    End Sub

    ''' <summary>
    ''' Must be serializable too, since NetworkMap is part of the serializable job.
    ''' </summary>
    <Serializable()>
    Public Class NetworkMapping

        Public Property SrcNetworkUUID As String
        Public Property DestNetworkUUID As String
    End Class
End Class
End Namespace
