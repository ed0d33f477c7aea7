' Plain settings objects for backup, restore, migration and scheduling jobs; they hold values
' only, and the little logic they have sits in property getters and setters. BackupSettings and
' MigrationSettings each create their own ScheduleSettings when constructed, so Schedule is never
' Nothing on a new instance. VMSettings holds the chosen machines, and LastRun records the outcome
' of one run. The Newtonsoft JsonIgnore attribute shows these objects go through Json.NET
' serialization, where the backup location password is written only in its encrypted form.
Imports System.IO
Imports ObmenoCore.Containers
Imports System.Net.Mail
Imports ObmenoCore.CommonCode
Imports ObmenoCore.StorageManagement

Namespace Jobs
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    Public Class EmailDetails
        Public Property SendEmail As Boolean
        Public Property EmailOnlyOnErrors As Boolean
        Public Property SMTPServer As String
        Public Property EmailFromAddress As String
        Public Property EmailUserName As String
        Public Property EmailPassword As String
        Public Property EmailPort As Integer
        Public Property UseSSL As Boolean
        Public Property PrimaryEmailAddress As String
        Public Property SecondaryEmailAddress As String
    End Class

    Public Class BackupSettings

        Public Enum eLocationType
                ObmenoManaged
                ServerCIFS
                ServerNFS
                SR
                ServerMount
        End Enum

        ''' <summary>
        ''' New backups default to an ObmenoManaged location, and the user name and password below
        ''' are kept whichever location type is chosen.
        ''' </summary>
        Public Property LocationType As eLocationType = eLocationType.ObmenoManaged

        Public Property BackupLocation As String
        Public Property BackupSubLocation As String
        Public Property LocationUserName As String

        ''' <summary>
        ''' Excluded from JSON so the plain text is never written out; the value lives only in
        ''' EncryptedLocationPassword, each get decrypts it again and each set replaces the stored
        ''' cipher text.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        Public Property LocationPassword As String
            Get
                Return Melvevan.Libraries.VelviTia.Encryption.Utils.Decrypt(Me.EncryptedLocationPassword, "ENCRYPTION_KEY_PLACEHOLDER")
            End Get
            Set(value As String)
                Me.EncryptedLocationPassword = Melvevan.Libraries.VelviTia.Encryption.Utils.Encrypt(value, "ENCRYPTION_KEY_PLACEHOLDER")
            End Set
        End Property

        ''' <summary>
        ''' This is the serialized form of LocationPassword; assigning it directly skips encryption,
        ''' so it must already hold text produced by the matching Encrypt call.
        ''' </summary>
        Public Property EncryptedLocationPassword As String

        ''' <summary>
        ''' Nullable with a default of 2, so an explicit Nothing can be told apart from the default.
        ''' </summary>
        Public Property RetentionCount As Integer? = 2
        Public Property ApplyRetentionFirst As Boolean
        Public Property MaximumNoOfDifferentials As Integer? = 2
        Public Property CompressionLevel As Integer = -1
        Public Property CompressAtClient As Boolean? = False
        Public Property SnapshotOnly As Boolean = False
        Public Property SeparateFilesByMachine As Boolean = True

        Public Property PerformDifferentialBackup As Boolean = False

        Public Property LastBackupSize As Long
        ''' <summary>
        ''' Computed from LastBackupSize on every read and never stored, so it always matches the
        ''' current byte count.
        ''' </summary>
        Public ReadOnly Property LastBackupSizeString As String
            Get
                Return Melvevan.Libraries.VelviTia.General.ReduceBytes(Me.LastBackupSize)
            End Get
        End Property

        Public Property UseLegacyStreamingMethod As Boolean = True

        ''' <summary>
        ''' Each BackupSettings gets its own ScheduleSettings instance, so schedules are not shared
        ''' between jobs.
        ''' </summary>
        Public Property Schedule As New ScheduleSettings

    End Class

    Public Class RestoreSettings

        Public Enum eRestoreLocationType

            LocalFileSystem
            ServerFileSystem
        End Enum


        Public Property ObmenoFile As String
        ''' <summary>
        ''' An unset or empty folder falls back to the system temp directory; VB treats Nothing = ""
        ''' as true, so both cases reach the fallback.
        ''' </summary>
        Public Property TempFolder As String
            Set(value As String)
                Me.m_sTempFolder = value
            End Set
            Get
                ' GetTempFileName creates an empty file and returns its full path, so each
                ' fallback read leaves one new temp file behind and only its directory is
                ' returned.
                Return If(Me.m_sTempFolder = "", Path.GetDirectoryName(My.Computer.FileSystem.GetTempFileName), Me.m_sTempFolder)
            End Get
        End Property
        Private m_sTempFolder As String
        Public Property LocationType As eRestoreLocationType = eRestoreLocationType.LocalFileSystem

        Public Property WithRestore As Boolean = False

        Public Property StartMachine As Boolean = False

        Public Property StorageId As String

        Public Property UseLegacyStreamingMethod As Boolean = True

    End Class

    Public Class ScheduleSettings

        Public Property TaskDefinition As String
        Public Property ScheduleEnabled As Boolean

        Public Property Paused As Boolean
        Public Property StartingFrom As Date
        Public Property UseRepetition As Boolean
        Public Property RepeatInterval As TimeSpan
        Public Property RepeatDuration As TimeSpan
        Public Property ExecutionLimit As Double

        Public Property ReccuranceInterval As Int16
        Public Property DaysOfWeek As Melvevan.Libraries.VelviTia.Enums.DaysOfWeekEnum
        Public Enum PeriodEnum
            Daily
            Weekly
        End Enum
        Public Property Period As PeriodEnum

        ''' <summary>
        ''' The default is taken from My.User.Name when the object is created, so it names the user
        ''' running the process at that moment.
        ''' </summary>
        Public Property UserName As String = My.User.Name
        Public Property Password As String
    End Class

    Public Class VMSettings

        ''' <summary>
        ''' Values start at 1, so a numeric 0 read from stored data matches no member; the Disks
        ''' default on the property avoids that for new instances.
        ''' </summary>
        Public Enum eSnapshotType
            Disks = 1
            DisksWithQuiesce = 2
            DiskAndMemory = 3
        End Enum

        Public Enum eVMActionBeforeSnapshotting
            None
            ShutDown
            ShutDownWithForce
            Suspend
            Pause
        End Enum

        Public Property SnapshotType As eSnapshotType = eSnapshotType.Disks
        Public Property CompressBeforeTransmit As Boolean
        Public Property VMActionBeforeProcessing As eVMActionBeforeSnapshotting = eVMActionBeforeSnapshotting.None


        Public Property VMActionBeforeSnapshotting As eVMActionBeforeSnapshotting = eVMActionBeforeSnapshotting.None

        Public Property UseDynamicFilter As Boolean
        Public Property DynamicFilter As String

        Public ReadOnly Property MachinesString As String
            Get
                ' Joins display names with semicolons: machines "web01" and "db01" give
                ' "web01;db01", and an empty list gives an empty string.
                Return String.Join(";", Me.IncludedVMs.Select(Function(v) v.DisplayName).ToArray)
            End Get
        End Property

        Public Property IncludedVMs As New List(Of VMInfo)

        ''' <summary>
        ''' Replaces the list instead of clearing it, so a reference obtained earlier keeps its old
        ''' entries.
        ''' </summary>
        Public Sub ClearVMLists()
            Me.IncludedVMs = New List(Of VMInfo)
        End Sub

    End Class

    Public Class LastRun
        Public Property Status As String
        Public Property Message As String
        Public Property ExecutionDate As Date
        Public Property Duration As TimeSpan
        Public ReadOnly Property DurationString As String
            Get
                ' Derived from Duration on each read, in the same way as LastBackupSizeString.
                Return Melvevan.Libraries.VelviTia.General.ReduceTime(Me.Duration)
            End Get
        End Property
    End Class

    Public Class MigrationSettings

        Public Property WorkingLocation As String 'location to generate the XVA file on
        ''' <summary>
        ''' Unlike BackupSettings, there is no default here, so it stays Nothing until set.
        ''' </summary>
        Public Property RetentionCount As Integer?
        Public Property ShutdownSourceMachine As Boolean = False
        Public Property DeleteSourceMachine As Boolean = False
        Public Property StartDestinationMachine As Boolean = False


        Public Property StorageId As String
        Public Property WithRestore As Boolean = False

        ''should only be true if there is a direct network connection
        Public Property UseDirectHTTPMethod As Boolean = True

        ''' <summary>
        ''' DestinationServer and Schedule are created with the object, so callers can set their
        ''' members without a null check.
        ''' </summary>
        Public Property DestinationServer As New ServerDetails
        Public Property Schedule As New ScheduleSettings

        ''' <summary>
        ''' Each entry pairs a source network UUID with the destination network UUID to use; an
        ''' empty list maps nothing.
        ''' </summary>
        Public Property NetworkMap As New List(Of NetworkMapping)

    End Class

    Public Class NetworkMapping
        Public Property SrcNetworkUUID As String
        Public Property DestNetworkUUID As String

    End Class

End Namespace
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
