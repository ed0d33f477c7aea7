' Defines one configured job: its connection, email, transfer, VM, schedule, and pre and post task
' settings, plus its run history. The constructor builds the shared sub-objects for every job and
' only the settings block that matches the job type. The other two blocks stay Nothing, and
' ScheduleSettings relies on that to find the schedule. Task lists are stored as one
' semicolon-joined string and are split again when read.
Namespace Obmeno.Core.Jobs
Public Class ObmenoJob

    Private m_eJobType As JobTypeEnum

    Public Property Group As String = "Default"

    Public Property DisplayName As String
    Public Property Description As String
    Public Property UniqueID As String

    Public Property PreTasks As String = ""
    Public Property PostTasks As String = ""

    'Connection settings
    Public Property SourceServer As ServerDetails
    Public Property LastRun As LastRun
    Public Property Email As EmailDetails

    'Transfer options
    Public Property Transfer As TransferOptions

    'Source VMs
    Public Property VMs As VMSettings

    'Job type settings
    Public Property Backup As BackupSettings
    Public Property Migrate As MigrationSettings
    Public Property Restore As RestoreSettings

    'Logging
    Public Property RunHistory As List(Of RunHistoryItem)

    ''' <summary>
    ''' Each new job gets a fresh GUID. The default name is the type prefix plus the current time
    ''' formatted as hour-minute then day-month-two-digit-year.
    ''' </summary>
    Public Sub New(eType As JobTypeEnum)
        m_eJobType = eType

        UniqueID = Guid.NewGuid().ToString()
        SourceServer = New ServerDetails()
        Me.LastRun = New LastRun()
        Email = New EmailDetails()
        Transfer = New TransferOptions()

        RunHistory = New List(Of RunHistoryItem)

        'Create the appropriate type settings
        Select Case eType
            Case JobTypeEnum.Backup
                VMs = New VMSettings()
                Backup = New BackupSettings()
                DisplayName = "Backup_" & DateTime.Now.ToString("HHmm-ddMMyy")

            Case JobTypeEnum.Migration
                VMs = New VMSettings()
                Migrate = New MigrationSettings()
                DisplayName = "Migrate_" & DateTime.Now.ToString("HHmm-ddMMyy")

            ' Restore jobs get no VMSettings, so VMs stays Nothing for them.
            Case JobTypeEnum.Restore
                Restore = New RestoreSettings()
                DisplayName = "Restore_" & DateTime.Now.ToString("HHmm-ddMMyy")
        End Select
    End Sub

    ''' <summary>
    ''' Pass True to wipe the history. False only creates a list when none is there, for example
    ''' after loading a job with no stored history.
    ''' </summary>
    Public Sub InitRunHistory(bClear As Boolean)
        If bClear OrElse RunHistory Is Nothing Then
            RunHistory = New List(Of RunHistoryItem)
        End If
    End Sub

    ''' <summary>
    ''' Reads and writes go to whichever of Backup or Migrate exists, with Backup checked first. For
    ''' a restore job the getter returns Nothing and the setter does nothing.
    ''' </summary>
    Public Property ScheduleSettings As ScheduleSettings
        Get
            If Backup IsNot Nothing Then
                Return Backup.Schedule
            ElseIf Migrate IsNot Nothing Then
                Return Migrate.Schedule
            Else
                Return Nothing
            End If
        End Get
        Set(value As ScheduleSettings)
            If Backup IsNot Nothing Then
                Backup.Schedule = value
            ElseIf Migrate IsNot Nothing Then
                Migrate.Schedule = value
            End If
        End Set
    End Property

    Public Property JobType As JobTypeEnum
        Get
            Return m_eJobType
        End Get
        Set(value As JobTypeEnum)
            m_eJobType = value
        End Set
    End Property

    Public Enum JobTypeEnum
        Backup
        Migration
        Restore
    End Enum

    ''' <summary>
    ''' For example, {"a","b"} becomes "a;b", and an empty list becomes "". Entries that contain ';'
    ''' will not split back the same way.
    ''' </summary>
    Public Sub SetTasks(lstTasks As List(Of String), bIsPreTask As Boolean)
        If bIsPreTask Then
            PreTasks = String.Join(";", lstTasks.ToArray())
        Else
            PostTasks = String.Join(";", lstTasks.ToArray())
        End If
    End Sub

    Public Function GetTasks(bIsPreTask As Boolean) As List(Of String)
        Dim lst = New List(Of String)

        If bIsPreTask Then
            ' Skips the empty string, because Split on "" would give one empty entry instead of an
            ' empty list.
            If PreTasks <> "" Then
                lst.AddRange(PreTasks.Split(";"c))
            End If
        Else
            If PostTasks <> "" Then
                lst.AddRange(PostTasks.Split(";"c))
            End If
        End If

        Return lst
    End Function
End Class
End Namespace
