' Describes a Backup, Migration or Restore job and the run history it keeps. The constructor
' creates only the settings objects that fit the job type, so ScheduleSettings works out the type
' from which settings are not Nothing. Pre- and post-tasks are kept as single semicolon-joined
' strings that SetTasks and GetTasks turn into and out of lists. ServerDetails stores only
' encrypted passwords, with plaintext views kept out of JSON.
Imports Melvevan
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Encryption
Imports Newtonsoft.Json
Namespace Jobs
Public Class ObmenoJob
    Public Enum JobTypeEnum
        Backup
        Migration
        Restore
    End Enum

    ''' <summary>
    ''' Backup and Migration jobs get VMs plus Backup or Migrate settings, and Restore jobs get only
    ''' Restore settings, so the settings a type does not use stay Nothing. DisplayName appends the
    ''' local time as HHmm-ddMMyy, so two jobs of one type made in the same minute share a name
    ''' while UniqueID still differs.
    ''' </summary>
    Public Sub New(ByVal eType As JobTypeEnum)
        Group = "Default"
        PreTasks = ""
        PostTasks = ""
        StoreHistory = True
        m_eJobType = eType
        UniqueID = Guid.NewGuid.ToString()
        SourceServer = New ServerDetails
        LastRun = New LastRun
        Email = New EmailDetails
        Transfer = New TransferOptions
        RunHistory = New List(Of RunHistoryItem)

        Select Case eType
            Case ObmenoJob.JobTypeEnum.Backup
                VMs = New VMSettings
                Backup = New BackupSettings
                DisplayName = "Backup_" & DateTime.Now.ToString("HHmm-ddMMyy")
            Case ObmenoJob.JobTypeEnum.Migration
                VMs = New VMSettings
                Migrate = New MigrationSettings
                DisplayName = "Migrate_" & DateTime.Now.ToString("HHmm-ddMMyy")
            Case ObmenoJob.JobTypeEnum.Restore
                Restore = New RestoreSettings
                DisplayName = "Restore_" & DateTime.Now.ToString("HHmm-ddMMyy")
        End Select
    End Sub

    ''' <summary>
    ''' Replaces any history with an empty list when bClear is True, or creates one when RunHistory
    ''' is Nothing; otherwise the existing entries are kept.
    ''' </summary>
    Public Sub InitRunHistory(ByVal bClear As Boolean)
        If bClear OrElse RunHistory Is Nothing Then
            RunHistory = New List(Of RunHistoryItem)
        End If
    End Sub

#Region "Properties"
    Property Group As String
    Property DisplayName As String
    Property Description As String
    Property UniqueID As String

    Property PreTasks As String
    Property PostTasks As String

    Property SourceServer As ServerDetails
    Property LastRun As LastRun
    Property Email As EmailDetails
    Property Transfer As TransferOptions

    Property VMs As VMSettings

    Property Backup As BackupSettings
    Property Migrate As MigrationSettings
    Property Restore As RestoreSettings

    Property StorageReclaimation As Boolean
    Property StoreHistory As Boolean

    Property RunHistory As List(Of RunHistoryItem)


#End Region

#Region "Properties"
    'Returns the current schedule
    Public ReadOnly Property ScheduleSettings As ScheduleSettings
        Get
            ' Backup is checked first, so a job holding both settings reports the backup schedule;
            ' a Restore job has neither and gets Nothing.
            If Backup IsNot Nothing Then Return Backup.Schedule
            If Migrate IsNot Nothing Then Return Migrate.Schedule
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Set from the constructor argument; changing JobType later does not create or drop the
    ''' matching settings objects.
    ''' </summary>
    Private m_eJobType As JobTypeEnum
    'Which job it's one? Backup, restore, migration
    Property JobType As JobTypeEnum
        Get
            Return m_eJobType
        End Get
        Set(value As JobTypeEnum)
            m_eJobType = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' A task whose text contains ';' comes back from GetTasks as several tasks; an empty list
    ''' stores an empty string.
    ''' </summary>
    Public Sub SetTasks(ByVal lstTasks As List(Of String), ByVal bIsPreTask As Boolean)
        If bIsPreTask Then
            PreTasks = String.Join(";", lstTasks.ToArray)
        Else
            PostTasks = String.Join(";", lstTasks.ToArray)
        End If
    End Sub

    Public Function GetTasks(ByVal bIsPreTask As Boolean) As List(Of String)
        Dim lstTasks As New List(Of String)
        'We split pre-tasks or post-tasks into a list of strings
        If bIsPreTask Then
            ' Splitting an empty string would yield one empty entry, hence the check; "a;b" gives
            ' two tasks and "a;;b" three, the middle one empty.
            If PreTasks <> "" Then lstTasks.AddRange(PreTasks.Split(";"c))
        Else
            If PostTasks <> "" Then lstTasks.AddRange(PostTasks.Split(";"c))
        End If
        Return lstTasks
    End Function

#End Region

End Class

Public Class RunHistoryItem
    Property UUID As String
    Property DisplayName As String

    Property Success As Boolean
    Property RunDate As DateTime
    Property Size As Long
    Property Duration As TimeSpan
    Property Log As String

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Starts an entry marked unsuccessful, dated now, with zero size and duration.
    ''' </summary>
    Public Sub New(ByVal sUUID As String, ByVal sDisplayName As String)
        UUID = sUUID
        DisplayName = sDisplayName
        Success = False
        RunDate = DateTime.Now
        Duration = TimeSpan.FromSeconds(0)
        Size = 0
    End Sub


    ReadOnly Property DurationString() As String
        Get
            Return Melvevan.Libraries.VelviTia.General.ReduceTime(Duration)
        End Get
    End Property

    ReadOnly Property Rate As Double
        Get
            ' Floating-point division in bytes per second, e.g. 1000 bytes over 4 seconds gives
            ' 250; a zero Duration yields Infinity, or NaN if Size is also zero, instead of
            ' throwing.
            Return Size / Duration.TotalSeconds
        End Get
    End Property

End Class

Public Class TransferOptions
    'Cap in bytes per second
    Property MaximumBytesPerSecond As Long?

End Class

Public Class VMInfo
    Public UUID As String
    Public DisplayName As String
    Public ExcludedVDIs As New List(Of String)
    Public ExcludeBeforeSnapshot As Boolean
End Class

Public Class ServerDetails
    Property ServerAddress As String
    Property AlternateServers As List(Of String)

    Property SSHPort As Integer
    Property Port As Integer
    Property SecurePort As Integer
    Property UseSecureConnection As Boolean

    Property UserName As String
    Property EncryptedPassword As String
    ''' <summary>
    ''' Each read decrypts EncryptedPassword with ENC_KEY and each write replaces it; JsonIgnore
    ''' keeps this plaintext view out of Newtonsoft JSON, so only the encrypted form is serialized.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore> Property Password As String
        Get
            Return Encryption.Utils.Decrypt(EncryptedPassword, ENC_KEY)
        End Get
        Set(value As String)
            EncryptedPassword = Encryption.Utils.Encrypt(value, ENC_KEY)
        End Set
    End Property

    Property SSHUserName As String
    Property EncryptedSSHPassword As String
    ''' <summary>
    ''' Same scheme as Password, backed by EncryptedSSHPassword.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore> Property SSHPassword As String
        Get
            Return Encryption.Utils.Decrypt(EncryptedSSHPassword, ENC_KEY)
        End Get
        Set(value As String)
            EncryptedSSHPassword = Encryption.Utils.Encrypt(value, ENC_KEY)
        End Set
    End Property

    Public Sub New()
        SSHPort = 22
        Port = 80
        SecurePort = 443
        UseSecureConnection = False
        AlternateServers = New List(Of String)
    End Sub

    Function Protocol() As String
        If UseSecureConnection Then Return "https" Else Return "http"
    End Function

    ''' <summary>
    ''' Pairs with Protocol, since both follow UseSecureConnection: with the defaults a secure
    ''' server gives https on 443, otherwise http on 80.
    ''' </summary>
    Function GetPort() As Integer
        If UseSecureConnection Then Return SecurePort Else Return Port
    End Function
End Class

End Namespace
