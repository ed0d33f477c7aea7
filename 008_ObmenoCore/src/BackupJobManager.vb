' Stores jobs as indented JSON files in a jobs folder under the application path, one file per job
' named by its unique id, and migrates older XML job formats into that store. Reading the Jobs
' property drives migration. It first converts a legacy list file, then each legacy per-job file,
' renaming each source once its converted job is saved, and only then loads every current job
' file. Conversion runs through ConvertJob and its helper converters, and every write of a current
' job goes through InternalSaveJob, which keeps a backup copy while it replaces the file. Import,
' export, lookup, deletion and lock state all derive paths from the same folder and extension, and
' failures during bulk loading are written to an error text file beside the file that failed.
Imports Melvevan.Libraries.VelviTia
Imports System.IO
Imports Newtonsoft.Json
Imports Obmeno.Core.Jobs

Namespace Obmeno.Core
Public Class BackupJobManager

    ''' <summary>
    ''' Folder that holds one .xj2 file per job, plus any legacy .xj files, lock files and error
    ''' files; the constructor creates it.
    ''' </summary>
    Private m_sBackupJobPath As String
    ''' <summary>
    ''' Legacy single file holding a serialized list of old jobs; once converted it is renamed with
    ''' a .v61 suffix so it is not read again.
    ''' </summary>
    Private m_sJobsFile As String
    Private m_sBackupJobsFile As String

    Public Const OBMENO_NEW_JOB_EXT As String = ".xj2"
    Public Const OBMENO_OLD_JOB_EXT As String = ".xj"
    Public Const OBMENO_APP_NAME As String = "Obmeno"
    ''' <summary>
    ''' Shared across all instances, so the jobs folder is logged only by the first construction in
    ''' the process.
    ''' </summary>
    Private Shared m_bFirstInit As Boolean = True

    ''' <summary>
    ''' Declared as flags. GetJobState returns Normal or Locked, or NotFound (zero, the default)
    ''' when the job file is missing.
    ''' </summary>
    <Flags()> _
    Public Enum JobStateEnum
        NotFound = 0
        Normal = 1
        Locked = 2
        Running = 4
    End Enum

    Public Sub New()
        Dim sBasePath As String = GenerateBasePath()
        m_sBackupJobPath = Path.Combine(sBasePath, "jobs")
        m_sJobsFile = Path.Combine(sBasePath, "obmeno-jobs.xml")
        m_sBackupJobsFile = Path.Combine(sBasePath, "backup-obmeno-jobs.xml")
        ' CreateDirectory does nothing when the folder already exists, so every construction can
        ' call it; it ensures later GetFiles calls and saves have a folder to work in.
        Directory.CreateDirectory(m_sBackupJobPath)
        If m_bFirstInit Then
            ErrorHandling.DebugHelper.LogMessage("Jobs folder is : " & m_sBackupJobPath)
            m_bFirstInit = False
        End If
    End Sub

    Private Function GenerateBasePath() As String
        Return General.GetApplicationPath("Melvevan", OBMENO_APP_NAME)
    End Function

    Public ReadOnly Property JobPath As String
        Get
            Return m_sBackupJobPath
        End Get
    End Property

    ''' <summary>
    ''' Each read hits the disk: it runs any pending migration and deserializes every job file.
    ''' Callers such as GetExistingGroups, GetJobs and ImportJSONJob pay that cost on every call and
    ''' get a freshly built list.
    ''' </summary>
    Public ReadOnly Property Jobs As List(Of ObmenoJob)
        Get
            Dim lstJobs As New List(Of ObmenoJob)

            'this should be only called once on start up to convert all the jobs to the new system
            'so it should be harmless
            If IO.File.Exists(m_sJobsFile) Then
                Try
                    ' A Nothing result skips the conversion loop but still lets the file be
                    ' renamed below.
                    Dim oOldJobs As List(Of BaseJob) = Serialization.Utils.Load(Of List(Of BaseJob))(m_sJobsFile, Nothing)
                    If oOldJobs IsNot Nothing Then

                        For Each oJob In oOldJobs
                            Dim oNewJob As ObmenoJob = ConvertJob(oJob)
                            'Yes, I know I'm double converting them, but I want to ensure the json files actually get written
                            If Not SaveJob(oNewJob) Then Throw New IOException("Could not save converted job from: " & m_sJobsFile)
                        Next

                    End If

                    ' File.Move throws if the destination exists, so any earlier .v61 copy is
                    ' deleted first. If anything above throws, the rename is skipped and the list
                    ' file stays, so conversion is retried on the next read; job files already
                    ' saved by then remain.
                    Dim sNewName As String = m_sJobsFile & ".v61"
                    If IO.File.Exists(sNewName) Then IO.File.Delete(sNewName)
                    If IO.File.Exists(m_sJobsFile) Then IO.File.Move(m_sJobsFile, sNewName)

                Catch ex As Exception
                    GenerateErrorFile(ex, m_sJobsFile)
                End Try
            End If

            'convert all old files to new files and then rename them
            For Each sFile As String In Directory.GetFiles(m_sBackupJobPath, "*.xj")
                Try

                    ' The search pattern matches only the legacy extension, and renamed files end
                    ' in .v95 and error files in .txt, so neither is picked up again. A failure
                    ' leaves the source in place with an error file beside it, so it is retried
                    ' next time.
                    Dim oOldJob As BaseJob = GetOldJobByFileName(sFile)
                    Dim oNewJob As ObmenoJob = ConvertJob(oOldJob)
                    If Not SaveJob(oNewJob) Then Throw New IOException("Could not save converted job: " & sFile)
                    'we're done with this job so rename it so we don't try to import it again next time
                    If IO.File.Exists(sFile & ".v95") Then IO.File.Delete(sFile & ".v95")
                    IO.File.Move(sFile, sFile & ".v95")

                Catch ex As Exception
                    GenerateErrorFile(ex, sFile)
                End Try
            Next

            ' Only current-format files are loaded here, including those converted just above, so
            ' a converted job appears in the list returned by the same call.
            For Each sFile As String In Directory.GetFiles(m_sBackupJobPath, "*.xj2")
                Try
                    ' A file that fails to parse is left out of the list instead of stopping the
                    ' load of the remaining files.
                    Dim oJob = GetJobByFileName(sFile)
                    If oJob IsNot Nothing Then
                        lstJobs.Add(oJob)
                    End If

                Catch ex As Exception
                    GenerateErrorFile(ex, sFile)
                End Try
            Next

            Return lstJobs
        End Get
    End Property

    Private Sub GenerateErrorFile(ex As Exception, ByVal sFile As String)
        Dim sFileName As String = sFile & ".error.txt"
        If File.Exists(sFileName) Then File.Delete(sFileName)
        File.WriteAllText(sFileName, ex.ToString)
    End Sub

    Public Function GetExistingGroups() As List(Of String)
        ' Empty or missing groups are skipped, and Distinct compares strings ordinally, so groups
        ' that differ only in case are listed separately.
        Return (From j In Jobs Where Not String.IsNullOrEmpty(j.Group) Select j.Group).Distinct.ToList
    End Function

    Public Function GetJobs(ByVal eType As ObmenoJob.JobTypeEnum) As List(Of ObmenoJob)

        Return (From j In Me.Jobs _
                Where j.JobType = eType _
                Select j).ToList

    End Function

    ''' <summary>
    ''' Each job is written inside sPath under its cleaned display name plus the current extension,
    ''' not under its id, so two jobs whose cleaned names match go to one file, the later replacing
    ''' the earlier.
    ''' </summary>
    Public Sub ExportJobs(lstJobs As IEnumerable(Of ObmenoJob), sPath As String)
        For Each oJob In lstJobs
            Dim sPathName As String = IO.Path.Combine(sPath, Melvevan.Libraries.VelviTia.Files.FileHelpers.CleanFileName(oJob.DisplayName) & OBMENO_NEW_JOB_EXT)
            InternalSaveJob(oJob, sPathName)
        Next
    End Sub

    ''' <summary>
    ''' A name ending with the legacy extension (a case-sensitive test) is read as old XML,
    ''' converted and re-serialized as current-format JSON; any other file is returned as its raw
    ''' text.
    ''' </summary>
    Public Function GetJSONData(ByVal sFileName As String) As String
        Dim sJSONData As String
        If sFileName.EndsWith(OBMENO_OLD_JOB_EXT) Then
            Dim oBaseJob As BaseJob = Serialization.Utils.Load(Of BaseJob)(sFileName, Nothing)
            'this is a old job so convert it before loading
            sJSONData = JsonConvert.SerializeObject(ConvertJob(oBaseJob), Formatting.Indented)
        Else
            sJSONData = IO.File.ReadAllText(sFileName)
        End If

        Return sJSONData
    End Function

    ''' <summary>
    ''' Both import paths end in ImportJSONJob, so importing from a file follows the same id, reset
    ''' and renaming rules.
    ''' </summary>
    Public Function ImportJob(ByVal sFileName As String, Optional ByVal sDisplayName As String = "") As ObmenoJob
        Dim sJSONData As String = GetJSONData(sFileName)
        Return ImportJSONJob(sJSONData, sDisplayName)
    End Function

    Public Function ImportJSONJob(sJSONData As String, Optional ByVal sDisplayName As String = "") As ObmenoJob
        Dim oJob As ObmenoJob = JsonConvert.DeserializeObject(Of ObmenoJob)(sJSONData)
        If oJob IsNot Nothing Then
            ' A fresh id gives the job a new file name, so an import never overwrites an existing
            ' job, even when the source came from this folder.
            oJob.UniqueID = Guid.NewGuid.ToString
            If Not String.IsNullOrEmpty(sDisplayName) Then oJob.DisplayName = sDisplayName
            UpgradeJob(oJob)

            oJob.InitRunHistory(True)
            ' Last-run details are cleared so the imported job carries none of the source job's
            ' last execution.
            oJob.LastRun.ExecutionDate = Date.MinValue
            oJob.LastRun.Duration = New System.TimeSpan
            oJob.LastRun.Message = ""
            oJob.LastRun.Status = Nothing

            'change display name (add suffix) until it is unique
            Dim sNewDisplayName As String = oJob.DisplayName
            ' Example: if "Nightly" and "Nightly [1]" both exist, the loop tries "Nightly [1]" and
            ' then settles on "Nightly [2]". The suffix is always built from the original name, so
            ' suffixes never stack.
            Dim i As Integer = 1
            ' Me.Jobs is read once when the query is built, which also runs any pending migration;
            ' the resulting list is scanned again on each Contains call.
            Dim lstDisplayNames = From j In Me.Jobs Select j.DisplayName
            While lstDisplayNames.Contains(sNewDisplayName)
                sNewDisplayName = String.Format(oJob.DisplayName & " [{0}]", i)
                i += 1
            End While
            oJob.DisplayName = sNewDisplayName

            ' The file is saved before the schedule is synced, so a failed save throws and the
            ' scheduler is not touched.
            If Not SaveJob(oJob) Then Throw New IOException("Could not save imported job: " & oJob.DisplayName)
            ScheduleTaskManager.GetOrRestoreAndSyncSettings(oJob.UniqueID, oJob.ScheduleSettings)
        End If

        Return oJob
    End Function

    ''' <summary>
    ''' A Nothing job skips saving, and the function then returns its default value, False.
    ''' </summary>
    Public Function SaveJob(ByVal oJob As ObmenoJob) As Boolean
        If oJob IsNot Nothing Then
            Dim sJobFile As String = GetJobFile(oJob)
            Return InternalSaveJob(oJob, sJobFile)
        End If
    End Function

    ''' <summary>
    ''' Replaces a job file so that a failed write leaves the previous content. The current file is
    ''' moved aside to ".bak", the new JSON is written, and on any exception the ".bak" is copied
    ''' back over the job file. The Finally removes any ".bak" still left, unless it could not be
    ''' put back. Returns False on failure instead of throwing.
    ''' </summary>
    Private Function InternalSaveJob(oJob As ObmenoJob, sJobFile As String) As Boolean
        Dim sBackupFile As String = sJobFile & ".bak"
        Dim bBackupTaken As Boolean = False
        Dim bKeepBackup As Boolean = False
        ' Assigning to the function name sets the result to False up front, so any path that does
        ' not finish the write returns False.
        InternalSaveJob = False
        Try
            ' File.Move throws when the destination exists, so a stale .bak left by an earlier run
            ' is removed first.
            If File.Exists(sBackupFile) Then File.Delete(sBackupFile)
            If File.Exists(sJobFile) Then
                ' Moving rather than copying leaves no job file until the write completes; the
                ' Catch below puts the old content back if the write fails.
                File.Move(sJobFile, sBackupFile)
                bBackupTaken = True
            End If

            Dim sJSONData As String = JsonConvert.SerializeObject(oJob, Formatting.Indented)
            File.WriteAllText(sJobFile, sJSONData)
            InternalSaveJob = True

        Catch ex As Exception
            If bBackupTaken Then
                Try
                    File.Copy(sBackupFile, sJobFile, True)
                Catch
                    ' If the backup cannot be copied back, it stays on disk as the only remaining
                    ' copy of the old content.
                    bKeepBackup = True
                End Try
            End If
        Finally
            If Not bKeepBackup AndAlso File.Exists(sBackupFile) Then File.Delete(sBackupFile)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the SR location type with ServerMount on every loaded or imported job; jobs without
    ''' backup settings are left unchanged.
    ''' </summary>
    Private Sub UpgradeJob(oJob As ObmenoJob)
        'UPGRADE THE JOB DUE TO CHANGE IN STORAGE CONSTANTS
        If oJob.Backup IsNot Nothing AndAlso oJob.Backup.LocationType = BackupSettings.eLocationType.SR Then
            'change from "sr" to "mount"
            oJob.Backup.LocationType = BackupSettings.eLocationType.ServerMount
        End If
    End Sub

    ''' <summary>
    ''' Reads the file named by the id; a missing file gives Nothing rather than an exception.
    ''' </summary>
    Public Function GetJob(ByVal sUniqueId As String) As ObmenoJob
        Return GetJobByFileName(GetJobFile(sUniqueId))
    End Function


    Private Function GetJobByFileName(ByVal sFileName As String) As ObmenoJob
        GetJobByFileName = Nothing
        If IO.File.Exists(sFileName) Then
            GetJobByFileName = JsonConvert.DeserializeObject(Of ObmenoJob)(IO.File.ReadAllText(sFileName))
            ' Loaded jobs pass through UpgradeJob, so a backup location of SR reaches callers as
            ' ServerMount.
            UpgradeJob(GetJobByFileName)
        End If
    End Function

    Private Function GetJobFile(sUniqueId As String) As String
        ' Builds <jobs folder>\<id>.xj2. Saving, loading, deleting and locking all depend on this
        ' single mapping from id to file.
        Return Path.Combine(m_sBackupJobPath, sUniqueId & OBMENO_NEW_JOB_EXT)
    End Function

    Private Function GetJobFile(oJob As ObmenoJob) As String
        Return GetJobFile(oJob.UniqueID)
    End Function

    Public Function DeleteJob(oJob As ObmenoJob) As Boolean
        Return DeleteJob(oJob.UniqueID)
    End Function

    ''' <summary>
    ''' The schedule is removed only when the job file existed; a missing file returns False and
    ''' leaves any schedule in place.
    ''' </summary>
    Public Function DeleteJob(sUniqueId As String) As Boolean
        Dim sJobFile As String = GetJobFile(sUniqueId)
        If File.Exists(sJobFile) Then
            File.Delete(sJobFile)
            ScheduleTaskManager.RemoveSchedule(sUniqueId)
            Return True
        Else
            Return False
        End If
    End Function

#Region "Old Job Handling - Nearly Obsolete"

    <Obsolete()>
    Private Function GetOldJobFile(sUniqueId As String) As String
        Return Path.Combine(m_sBackupJobPath, sUniqueId & OBMENO_OLD_JOB_EXT)
    End Function

    <Obsolete()>
    Private Function GetOldJobFile(oJob As BaseJob) As String
        Return GetOldJobFile(oJob.UniqueID)
    End Function

    <Obsolete()>
    Private Sub SaveOldJob(oJob As BaseJob)
        If oJob IsNot Nothing Then
            Dim sJobFile As String = GetOldJobFile(oJob)
            InternalSaveOldJob(oJob, sJobFile)
        End If
    End Sub

    <Obsolete()>
    Private Sub DeleteOldJob(oJob As BaseJob)
        If oJob IsNot Nothing Then
            Dim sJobFile As String = GetOldJobFile(oJob)
            If File.Exists(sJobFile) Then File.Delete(sJobFile)
        End If
    End Sub

    <Obsolete()>
    Private Sub DeleteOldJob(sUniqueId As String)
        Dim sJobFile As String = GetOldJobFile(sUniqueId)
        If File.Exists(sJobFile) Then File.Delete(sJobFile)
    End Sub

    ''' <summary>
    ''' Loads an old XML job and applies the old-format upgrade. When ConvertVMLists on an
    ''' export-based job returns True, the job is re-saved in the old format at the path built from
    ''' its id.
    ''' </summary>
    <Obsolete()>
    Private Function GetOldJobByFileName(sFileName As String) As BaseJob
        Dim oBaseJob As BaseJob = Serialization.Utils.Load(Of BaseJob)(sFileName, Nothing)
        UpgradeJob(oBaseJob)

        If TypeOf (oBaseJob) Is BaseExportBasedJob Then
            If DirectCast(oBaseJob, BaseExportBasedJob).ConvertVMLists Then
                SaveOldJob(oBaseJob)
            End If
        End If

        Return oBaseJob
    End Function

    <Obsolete()>
    Private Function GetOldJob(sUniqueId As String) As BaseJob
        Return GetOldJobByFileName(GetOldJobFile(sUniqueId))
    End Function

    <Obsolete()>
    Private Sub InternalSaveOldJob(oJob As BaseJob, sJobFile As String)
        If File.Exists(sJobFile) Then File.Delete(sJobFile)
        Serialization.Utils.Save(sJobFile, oJob, True)
    End Sub

    <Obsolete()>
    Private Function ImportOldJob(ByVal sFileName As String, Optional ByVal sDisplayName As String = "") As BaseJob
        Dim oJob As BaseJob = Serialization.Utils.Load(Of BaseJob)(sFileName, Nothing)
        If oJob IsNot Nothing Then
            oJob.UniqueID = Guid.NewGuid.ToString
            If Not String.IsNullOrEmpty(sDisplayName) Then oJob.DisplayName = sDisplayName
            UpgradeJob(oJob)


            oJob.InitRunHistory(True)
            oJob.LastRun = Date.MinValue
            oJob.LastRunDuration = New System.TimeSpan
            oJob.LastRunMessage = ""
            oJob.LastRunStatus = Nothing

            'change display name (add suffix) until it is unique
            Dim sNewDisplayName As String = oJob.DisplayName
            Dim i As Integer = 1
            Dim lstDisplayNames = From j In Me.Jobs Select j.DisplayName
            While lstDisplayNames.Contains(sNewDisplayName)
                sNewDisplayName = String.Format(oJob.DisplayName & " [{0}]", i)
                i += 1
            End While
            oJob.DisplayName = sNewDisplayName

            SaveOldJob(oJob)
        End If

        Return oJob
    End Function

    <Obsolete()>
    Private Sub ExportJobs(lstJobs As IEnumerable(Of BaseJob), sPath As String)
        For Each oJob In lstJobs
            Dim sPathName As String = IO.Path.Combine(sPath, Melvevan.Libraries.VelviTia.Files.FileHelpers.CleanFileName(oJob.DisplayName) & OBMENO_OLD_JOB_EXT)
            InternalSaveOldJob(oJob, sPathName)
        Next
    End Sub

    ''' <summary>
    ''' Applies defaults to each old job loaded. Run history is initialized, an empty group becomes
    ''' "Default", and a backup job with no CompressAtClient value takes one from its compression
    ''' level: level 0 gives False, level 3 gives True.
    ''' </summary>
    Private Sub UpgradeJob(oJob As BaseJob)
        If oJob IsNot Nothing Then oJob.InitRunHistory(False)
        If oJob IsNot Nothing AndAlso String.IsNullOrEmpty(oJob.Group) Then oJob.Group = "Default"

        If TypeOf (oJob) Is BaseBackupJob Then
            With DirectCast(oJob, BaseBackupJob)
                If Not .CompressAtClient.HasValue Then .CompressAtClient = .CompressionLevel > 0
            End With
        End If

        ' A last-run message whose first character is a digit is passed through
        ' General.CompressString, and the result is stored back.
        If oJob IsNot Nothing AndAlso Not String.IsNullOrEmpty(oJob.LastRunMessage) AndAlso Char.IsDigit(oJob.LastRunMessage.First) Then
            oJob.LastRunMessage = General.CompressString(oJob.LastRunMessage)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' When the job is missing, the If is skipped and the function returns the enum default,
    ''' NotFound (0).
    ''' </summary>
    Public Function GetJobState(sUniquId As String) As JobStateEnum
        Dim oJob As ObmenoJob = GetJob(sUniquId)
        If oJob IsNot Nothing Then
            Return GetJobState(oJob)
        End If
    End Function

    Public Function GetJobState(oJob As ObmenoJob) As JobStateEnum
        ' The lock file is the job file with its extension swapped, so <id>.xj2 becomes <id>.lck;
        ' only whether it exists matters here, not what it contains.
        Dim sLockFile As String = Path.ChangeExtension(GetJobFile(oJob), "lck")
        If File.Exists(sLockFile) Then
            Return JobStateEnum.Locked
        Else
            Return JobStateEnum.Normal
        End If
    End Function

    ''' <summary>
    ''' Overwrites any existing lock file with the current time, machine name and user name, one per
    ''' line. A write failure throws instead of returning False.
    ''' </summary>
    Public Function LockJob(oJob As ObmenoJob) As Boolean
        Dim sLockFile As String = Path.ChangeExtension(GetJobFile(oJob), "lck")
        Using sw As New StreamWriter(sLockFile, False, System.Text.Encoding.Default)
            sw.WriteLine(Date.Now)
            sw.WriteLine(System.Environment.MachineName)
            sw.WriteLine(System.Environment.UserName)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' When no lock file exists the delete is skipped, so unlocking a job that is not locked still
    ''' returns True.
    ''' </summary>
    Public Function UnlockJob(oJob As ObmenoJob) As Boolean
        Dim sLockFile As String = Path.ChangeExtension(GetJobFile(oJob), "lck")
        If File.Exists(sLockFile) Then File.Delete(sLockFile)
        Return True
    End Function

#Region "Conversion from Obmeno 6.1 to Obmeno 9.5"

    ''' <summary>
    ''' Only one port is carried over: the secure port when the old job used a secure connection,
    ''' otherwise the plain port.
    ''' </summary>
    Private Sub ConvertBaseServer(oNewServer As ServerDetails, oJob As BaseJob)
        oNewServer.ServerAddress = oJob.ServerAddress
        If oJob.UseSecureConnection Then
            oNewServer.Port = oJob.SecurePort
        Else
            oNewServer.Port = oJob.Port
        End If
        oNewServer.UserName = oJob.UserName
        oNewServer.Password = oJob.Password

        oNewServer.SSHPassword = oJob.SSHPassword
        oNewServer.SSHPort = oJob.SSHPort
        oNewServer.SSHUserName = oJob.SSHUserName
    End Sub

    Private Sub ConvertSourceServer(oNewJob As ObmenoJob, oJob As BaseJob)
        ConvertBaseServer(oNewJob.SourceServer, oJob)
    End Sub

    Private Sub ConvertBackupSettings(oNewJob As ObmenoJob, oJob As BaseBackupJob)

        ' SR and ServerMount both map to ServerMount; any other old location type leaves the new
        ' job's location type at its initial value.
        Select Case oJob.LocationType
            Case BaseBackupJob.eLocationType.ServerCIFS
                oNewJob.Backup.LocationType = BackupSettings.eLocationType.ServerCIFS
            Case BaseBackupJob.eLocationType.ServerMount, BaseBackupJob.eLocationType.SR
                oNewJob.Backup.LocationType = BackupSettings.eLocationType.ServerMount
            Case BaseBackupJob.eLocationType.ServerNFS
                oNewJob.Backup.LocationType = BackupSettings.eLocationType.ServerNFS
            Case BaseBackupJob.eLocationType.ObmenoManaged
                oNewJob.Backup.LocationType = BackupSettings.eLocationType.ObmenoManaged
        End Select
        oNewJob.Backup.BackupLocation = oJob.BackupLocation
        oNewJob.Backup.BackupSubLocation = oJob.BackupSubLocation
        oNewJob.Backup.LocationUserName = oJob.LocationUserName
        oNewJob.Backup.LocationPassword = oJob.LocationPassword

        oNewJob.Backup.RetentionCount = oJob.RetentionCount
        oNewJob.Backup.ApplyRetentionFirst = oJob.ApplyRetentionFirst
        oNewJob.Backup.MaximumNoOfDifferentials = oJob.MaximumNoOfDifferentials
        oNewJob.Backup.CompressionLevel = oJob.CompressionLevel
        oNewJob.Backup.CompressAtClient = oJob.CompressAtClient
        oNewJob.Backup.SnapshotOnly = oJob.SnapshotOnly
        oNewJob.Backup.SeparateFilesByMachine = oJob.SeparateFilesByMachine
        oNewJob.Backup.PerformDifferentialBackup = oJob.PerformDifferentialBackup

        oNewJob.Backup.Schedule.UserName = oJob.ScheduleUser
        oNewJob.Backup.Schedule.Password = oJob.SchedulePassword
        oNewJob.Backup.LastBackupSize = oJob.LastBackupSize


        ConvertSchedule(oNewJob.Backup.Schedule, oJob)
        oNewJob.Backup.Schedule.UserName = oJob.ScheduleUser
        oNewJob.Backup.Schedule.Password = oJob.SchedulePassword


    End Sub

    ''' <summary>
    ''' Same port rule as ConvertBaseServer, using the destination's secure flag to pick between the
    ''' destination's two ports.
    ''' </summary>
    Private Sub ConvertDestinationServer(oNewJob As ObmenoJob, oJob As BaseMigrationJob)
        oNewJob.Migrate.DestinationServer.ServerAddress = oJob.DestinationServerAddress
        oNewJob.Migrate.DestinationServer.UserName = oJob.DestinationUserName
        oNewJob.Migrate.DestinationServer.Password = oJob.DestinationPassword
        If oJob.DestinationSecureConnection Then
            oNewJob.Migrate.DestinationServer.Port = oJob.DestinationSecurePort
        Else
            oNewJob.Migrate.DestinationServer.Port = oJob.DestinationPort
        End If

        oNewJob.Migrate.DestinationServer.SSHPassword = oJob.DestinationSSHPassword
        oNewJob.Migrate.DestinationServer.SSHPort = oJob.DestinationSSHPort
        oNewJob.Migrate.DestinationServer.SSHUserName = oJob.DestinationSSHUserName
    End Sub

    ''' <summary>
    ''' Migration settings are copied one to one, then the schedule is merged with the task
    ''' scheduler, and the schedule credentials are set afterwards.
    ''' </summary>
    Private Sub ConvertMigrationSettings(oNewJob As ObmenoJob, oJob As BaseMigrationJob)
        oNewJob.Migrate.WorkingLocation = oJob.WorkingLocation
        oNewJob.Migrate.RetentionCount = oJob.RetentionCount
        oNewJob.Migrate.ShutdownSourceMachine = oJob.ShutdownSourceMachine
        oNewJob.Migrate.DeleteSourceMachine = oJob.DeleteSourceMachine
        oNewJob.Migrate.StartDestinationMachine = oJob.StartDestinationMachine
        oNewJob.Migrate.StorageId = oJob.StorageId
        oNewJob.Migrate.WithRestore = oJob.WithRestore

        ConvertSchedule(oNewJob.Migrate.Schedule, oJob)
        oNewJob.Migrate.Schedule.UserName = oJob.ScheduleUser
        oNewJob.Migrate.Schedule.Password = oJob.SchedulePassword

    End Sub

    ''' <summary>
    ''' Looks up the scheduler task named after the job's id in all folders. If none exists but the
    ''' settings already hold a task definition, the task is registered from that XML with S4U
    ''' logon. When a task is found or created, its XML is copied into the settings and the schedule
    ''' is marked enabled.
    ''' </summary>
    Private Sub ConvertSchedule(oScheduleSettings As ScheduleSettings, oJob As BaseJob)

        Dim oTask As Microsoft.Win32.TaskScheduler.Task = Microsoft.Win32.TaskScheduler.TaskService.Instance.FindTask(oJob.UniqueID, True)
        If oTask Is Nothing AndAlso Not String.IsNullOrEmpty(oScheduleSettings.TaskDefinition) Then
            oTask = Microsoft.Win32.TaskScheduler.TaskService.Instance.RootFolder.RegisterTask(oJob.UniqueID, oScheduleSettings.TaskDefinition, Microsoft.Win32.TaskScheduler.TaskCreation.CreateOrUpdate, Nothing, Nothing, Microsoft.Win32.TaskScheduler.TaskLogonType.S4U, Nothing)
        End If

        'if we have a schedule then merge it with the task scheduler
        If oTask IsNot Nothing Then
            oScheduleSettings.TaskDefinition = oTask.Xml
            oScheduleSettings.ScheduleEnabled = True
        End If

    End Sub

    Private Sub ConvertRunHistory(oNewJob As ObmenoJob, oJob As BaseJob)
        ' Each old entry is copied field by field into a new RunHistoryItem, and the new items are
        ' appended to the new job's list in their original order.
        For Each oItem In oJob.RunHistory
            Dim oNewItem As New RunHistoryItem
            oNewItem.UUID = oItem.UUID
            oNewItem.DisplayName = oItem.DisplayName
            oNewItem.Success = oItem.Success
            oNewItem.RunDate = oItem.RunDate
            oNewItem.Size = oItem.Size
            oNewItem.Duration = oItem.Duration
            oNewItem.Log = oItem.Log
            oNewJob.RunHistory.Add(oNewItem)
        Next
    End Sub

    Private Sub ConvertLastRun(oNewJob As ObmenoJob, oJob As BaseJob)
        oNewJob.LastRun.Status = oJob.LastRunStatus
        oNewJob.LastRun.Message = oJob.LastRunMessage
        oNewJob.LastRun.ExecutionDate = oJob.LastRun
        oNewJob.LastRun.Duration = oJob.LastRunDuration
    End Sub

    Private Sub ConvertEmail(oNewJob As ObmenoJob, oJob As BaseJob)
        oNewJob.Email.SendEmail = oJob.SendEmail
        oNewJob.Email.EmailOnlyOnErrors = oJob.EmailOnlyOnErrors
        oNewJob.Email.SMTPServer = oJob.SMTPServer
        oNewJob.Email.EmailFromAddress = oJob.EmailFromAddress
        oNewJob.Email.EmailUserName = oJob.EmailUserName
        oNewJob.Email.EmailPassword = oJob.EmailPassword
        oNewJob.Email.EmailPort = oJob.EmailPort
        oNewJob.Email.UseSSL = oJob.UseSSL
        oNewJob.Email.PrimaryEmailAddress = oJob.PrimaryEmailAddress
        oNewJob.Email.SecondaryEmailAddress = oJob.SecondaryEmailAddress

    End Sub

    ''' <summary>
    ''' Snapshot types and pre-snapshot actions are mapped value by value; an old value not listed
    ''' leaves the new job's default.
    ''' </summary>
    Private Sub ConvertVMs(oNewJob As ObmenoJob, oJob As BaseExportBasedJob)
        oNewJob.VMs.CompressBeforeTransmit = oJob.CompressBeforeTransmit
        oNewJob.VMs.UseDynamicFilter = oJob.UseDynamicFilter
        oNewJob.VMs.DynamicFilter = oJob.DynamicFilter
        Select Case oJob.SnapshotType
            Case BaseJob.eSnapshotType.DiskAndMemory
                oNewJob.VMs.SnapshotType = VMSettings.eSnapshotType.DiskAndMemory
            Case BaseJob.eSnapshotType.Disks
                oNewJob.VMs.SnapshotType = VMSettings.eSnapshotType.Disks
            Case BaseJob.eSnapshotType.DisksWithQuiesce
                oNewJob.VMs.SnapshotType = VMSettings.eSnapshotType.DisksWithQuiesce
        End Select
        ' Set to True for every converted job, whatever the old job held.
        oNewJob.VMs.DoNotSnapShotHalted = True
        Select Case oJob.VMActionBeforeSnapshotting
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.None
                oNewJob.VMs.VMActionBeforeSnapshotting = VMSettings.eVMActionBeforeSnapshotting.None
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.Pause
                oNewJob.VMs.VMActionBeforeSnapshotting = VMSettings.eVMActionBeforeSnapshotting.Pause
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.ShutDown
                oNewJob.VMs.VMActionBeforeSnapshotting = VMSettings.eVMActionBeforeSnapshotting.ShutDown
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.ShutDownWithForce
                oNewJob.VMs.VMActionBeforeSnapshotting = VMSettings.eVMActionBeforeSnapshotting.ShutDownWithForce
            Case BaseExportBasedJob.eVMActionBeforeSnapshotting.Suspend
                oNewJob.VMs.VMActionBeforeSnapshotting = VMSettings.eVMActionBeforeSnapshotting.Suspend
        End Select

        ' Each included VM is copied into a new VMInfo together with its excluded disk list,
        ' keeping the old order.
        For Each oVM In oJob.IncludedVMs
            Dim oNewVM As New VMInfo
            oNewVM.UUID = oVM.UUID
            oNewVM.DisplayName = oVM.DisplayName
            oNewVM.ExcludedVDIs.AddRange(oVM.ExcludedVDIs)
            oNewJob.VMs.IncludedVMs.Add(oNewVM)
        Next

    End Sub

    ''' <summary>
    ''' Chooses the new job type from the old object's runtime type and fills in the type-specific
    ''' settings, then copies the fields shared by all job types. The unique id carries over
    ''' unchanged, so the converted job is saved under the same id and matches the same scheduler
    ''' task name. A Nothing input returns Nothing.
    ''' </summary>
    Private Function ConvertJob(ByVal oJob As BaseJob) As ObmenoJob
        Dim oNewJob As ObmenoJob = Nothing

        If oJob IsNot Nothing Then

            If TypeOf (oJob) Is XenServerBackupJob Then
                Dim oBackupJob As XenServerBackupJob = oJob
                oNewJob = New ObmenoJob(ObmenoJob.JobTypeEnum.Backup)
                ConvertSourceServer(oNewJob, oBackupJob)
                ConvertVMs(oNewJob, oBackupJob)
                ConvertBackupSettings(oNewJob, oBackupJob)
            ElseIf TypeOf (oJob) Is XenServerMigrationJob Then
                Dim oMigrationJob As XenServerMigrationJob = oJob
                oNewJob = New ObmenoJob(ObmenoJob.JobTypeEnum.Migration)
                ConvertSourceServer(oNewJob, oMigrationJob)
                ConvertDestinationServer(oNewJob, oMigrationJob)
                ConvertVMs(oNewJob, oMigrationJob)
                ConvertMigrationSettings(oNewJob, oMigrationJob)

            ElseIf TypeOf (oJob) Is XenServerRestoreJob Then
                Dim oRestoreJob As XenServerRestoreJob = oJob
                oNewJob = New ObmenoJob(ObmenoJob.JobTypeEnum.Restore)
                ' Restore jobs take only the server connection and restore settings; no VM, backup
                ' or migration conversion runs for them.
                ConvertBaseServer(oNewJob.SourceServer, oRestoreJob)
                oNewJob.Restore.ObmenoFile = oRestoreJob.ObmenoFile
                Select Case oRestoreJob.LocationType
                    Case BaseRestoreJob.eRestoreLocationType.LocalFileSystem
                        oNewJob.Restore.LocationType = RestoreSettings.eRestoreLocationType.LocalFileSystem
                    Case BaseRestoreJob.eRestoreLocationType.ServerFileSystem
                        oNewJob.Restore.LocationType = RestoreSettings.eRestoreLocationType.ServerFileSystem
                End Select
                oNewJob.Restore.WithRestore = oRestoreJob.WithRestore
                oNewJob.Restore.StartMachine = oRestoreJob.StartMachine
                oNewJob.Restore.StorageId = oRestoreJob.StorageId

            End If

            ' Common Items Start Here
            oNewJob.UniqueID = oJob.UniqueID
            oNewJob.Group = oJob.Group
            oNewJob.DisplayName = oJob.DisplayName
            oNewJob.Description = oJob.Description

            oNewJob.PreTasks = oJob.PreTasks
            oNewJob.PostTasks = oJob.PostTasks

            oNewJob.Transfer.MaximumBytesPerSecond = oJob.MaximumBytesPerSecond
            ' Run history, email settings and last-run details are converted for every job type
            ' after the type-specific part.
            ConvertRunHistory(oNewJob, oJob)
            ConvertEmail(oNewJob, oJob)
            ConvertLastRun(oNewJob, oJob)
        End If

        Return oNewJob
    End Function

#End Region

End Class
End Namespace
