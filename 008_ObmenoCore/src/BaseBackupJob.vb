' Holds the settings shared by backup jobs built on the export-based job base. Defaults come from
' property initializers, and the constructor stamps a time-based display name.
Imports Newtonsoft.Json
Imports Melvevan.Libraries

Namespace Obmeno.Core

    <Serializable()> Public MustInherit Class BaseBackupJob
        Inherits BaseExportBasedJob

#Region "Properties"

        Public Property LocationType As eLocationType = eLocationType.ObmenoManaged
        Public Property BackupLocation As String
        Public Property BackupSubLocation As String
        Public Property LocationUserName As String
        Public Property LocationPassword As String
        Public Property RetentionCount As Integer? = 2
        Public Property ApplyRetentionFirst As Boolean
        Public Property MaximumNoOfDifferentials As Integer? = 2
        Public Property CompressionLevel As Integer = -1
        Public Property CompressAtClient As Boolean? = False
        Public Property SnapshotOnly As Boolean = False
        Public Property SeparateFilesByMachine As Boolean = True
        Public Property PerformDifferentialBackup As Boolean = False
        Public Property ScheduleUser As String
        Public Property SchedulePassword As String
        Public Property LastBackupSize As Long
#End Region

        Public Sub New()
            ' Uses local time formatted as hours and minutes, then day, month and two-digit year,
            ' so jobs created in the same minute get identical names.
            DisplayName = "Backup_" & DateTime.Now.ToString("HHmm-ddMMyy")
        End Sub

        Public ReadOnly Property LastBackupSizeString As String
            Get
                ' Computed on every read from LastBackupSize, so it never holds separate state
                ' that must be kept in step.
                Return VelviTia.General.ReduceBytes(LastBackupSize)
            End Get
        End Property

        ''' <summary>
        ''' ObmenoManaged is first, so it is also the enum's zero value.
        ''' </summary>
        Public Enum eLocationType
            ObmenoManaged
            ServerCIFS
            ServerNFS
            SR
            ServerMount
        End Enum

    End Class

End Namespace
