' Declares abstract, serializable settings shared by backup jobs: the output destination (location
' type, path, sub-path and credentials), how many backups and differentials to keep, compression
' level, and flags for snapshot-only, per-machine separation and differential runs. These sit on
' top of the machine selection and pre-snapshot options inherited from BaseExportBasedJob. Each
' property is a plain backing-field pair with no validation, so the code that runs a job
' interprets the values.
Imports Melvevan.Libraries.VelviTia

<Serializable()> _
Public MustInherit Class BaseBackupJob
    Inherits BaseExportBasedJob
    Public Enum eLocationType
        ObmenoManaged
        ServerCIFS
        ServerNFS
        SR
        ServerMount
    End Enum
    ''' <summary>
    ''' New jobs default to ObmenoManaged.
    ''' </summary>
    Private _LocationType As eLocationType = eLocationType.ObmenoManaged
    Public Property [LocationType]() As eLocationType
        Get
            Return _LocationType
        End Get
        Set(ByVal value As eLocationType)
            _LocationType = value
        End Set
    End Property
    Private _BackupLocation As String
    Public Property [BackupLocation]() As String
        Get
            Return _BackupLocation
        End Get
        Set(ByVal value As String)
            _BackupLocation = value
        End Set
    End Property
    Private _BackupSubLocation As String
    Public Property [BackupSubLocation]() As String
        Get
            Return _BackupSubLocation
        End Get
        Set(ByVal value As String)
            _BackupSubLocation = value
        End Set
    End Property
    Private _LocationUserName As String
    Public Property [LocationUserName]() As String
        Get
            Return _LocationUserName
        End Get
        Set(ByVal value As String)
            _LocationUserName = value
        End Set
    End Property
    ''' <summary>
    ''' Kept in the field exactly as set; nothing in this class transforms it.
    ''' </summary>
    Private _LocationPassword As String
    Public Property [LocationPassword]() As String
        Get
            Return _LocationPassword
        End Get
        Set(ByVal value As String)
            _LocationPassword = value
        End Set
    End Property
    ''' <summary>
    ''' Nullable, so a job can hold Nothing here as well as a count; new jobs start at 2.
    ''' </summary>
    Private _RetentionCount As Integer? = 2
    Public Property [RetentionCount]() As Integer?
        Get
            Return _RetentionCount
        End Get
        Set(ByVal value As Integer?)
            _RetentionCount = value
        End Set
    End Property
    Private _ApplyRetentionFirst As Boolean
    Public Property [ApplyRetentionFirst]() As Boolean
        Get
            Return _ApplyRetentionFirst
        End Get
        Set(ByVal value As Boolean)
            _ApplyRetentionFirst = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 2 and, like RetentionCount, may be Nothing.
    ''' </summary>
    Private _MaximumNoOfDifferentials As Integer? = 2
    Public Property [MaximumNoOfDifferentials]() As Integer?
        Get
            Return _MaximumNoOfDifferentials
        End Get
        Set(ByVal value As Integer?)
            _MaximumNoOfDifferentials = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 6, and the setter does no range check, so any Integer is accepted.
    ''' </summary>
    Private _CompressionLevel As Integer = 6
    Public Property [CompressionLevel]() As Integer
        Get
            Return _CompressionLevel
        End Get
        Set(ByVal value As Integer)
            _CompressionLevel = value
        End Set
    End Property
    Private _SnapshotOnly As Boolean = False
    Public Property [SnapshotOnly]() As Boolean
        Get
            Return _SnapshotOnly
        End Get
        Set(ByVal value As Boolean)
            _SnapshotOnly = value
        End Set
    End Property

    ''' <summary>
    ''' True by default, unlike the other flags in this class.
    ''' </summary>
    Private _SeparateFilesByMachine As Boolean = True
    Public Property [SeparateFilesByMachine]() As Boolean
        Get
            Return _SeparateFilesByMachine
        End Get
        Set(ByVal value As Boolean)
            _SeparateFilesByMachine = value
        End Set
    End Property

    Private _PerformDifferentialBackup As Boolean = False
    Public Property [PerformDifferentialBackup]() As Boolean
        Get
            Return _PerformDifferentialBackup
        End Get
        Set(ByVal value As Boolean)
            _PerformDifferentialBackup = value
        End Set
    End Property

    Private _SchedulePassword As String
    Public Property [SchedulePassword]() As String
        Get
            Return _SchedulePassword
        End Get
        Set(ByVal value As String)
            _SchedulePassword = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a raw Long; LastBackupSizeString derives its text from this value each time it is
    ''' read.
    ''' </summary>
    Private _LastBackupSize As Long
    Public Property [LastBackupSize]() As Long
        Get
            Return _LastBackupSize
        End Get
        Set(ByVal value As Long)
            _LastBackupSize = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only and computed, with no backing field of its own.
    ''' </summary>
    Public ReadOnly Property [LastBackupSizeString]() As String
        Get
            Return General.ReduceBytes(Me.LastBackupSize)
        End Get
    End Property

    ''' <summary>
    ''' The default name is Backup_ followed by the 24-hour hour and minute, a dash, then the day,
    ''' month and two-digit year from the local clock. Two jobs created in the same minute therefore
    ''' get the same name, since no suffix is added here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.DisplayName = "Backup_" & Now.ToString("HHmm-ddMMyy")
    End Sub
End Class
