' Keeps backup job definitions on disk as one serialized file per job, named from the job's
' UniqueID plus the .xj extension. The files sit in a folder read from the VB application settings
' store, with a default under the common application data folder. Reading Jobs lists that folder,
' but while an old combined jobs file exists it first splits that file into per-job files and
' renames it aside. Every save, delete, lookup and lock maps a job to its path through GetJobFile,
' so a folder change by ChangeBackupPath redirects all later calls.
Imports System.IO
Imports System.Text
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Serialization

Public Class BackupJobManager
    Private m_sBackupJobPath As String
    Private m_sJobsFile As String
    Private m_sBackupJobsFile As String

    Public Const OBMENO_JOB_EXT As String = ".xj"
    Public Const OBMENO_APP_NAME As String = "Obmeno"

    ''' <summary>
    ''' Takes the job folder from the saved JobPath setting, falling back to the jobs subfolder of
    ''' the base path. CreateDirectory does nothing when the folder already exists, so constructing
    ''' a manager can be repeated.
    ''' </summary>
    Public Sub New()
        'Default backup path
        Dim sBasePath As String = GenerateBasePath()
        'Jobs File
        m_sJobsFile = IO.Path.Combine(sBasePath, "obmeno-jobs.xml")
        m_sBackupJobsFile = IO.Path.Combine(sBasePath, "backup-obmeno-jobs.xml")
        'Jobs Path
        m_sBackupJobPath = GetSetting(OBMENO_APP_NAME, "Options", "JobPath", IO.Path.Combine(sBasePath, "jobs"))
        IO.Path.Combine(sBasePath, "jobs")

        'Create path
        Directory.CreateDirectory(m_sBackupJobPath)

    End Sub
    Private Function GenerateBasePath() As String
        'Default backup path
        Dim sBasePath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        sBasePath = IO.Path.Combine(sBasePath, "Melvevan")
        sBasePath = IO.Path.Combine(sBasePath, OBMENO_APP_NAME)

        Return sBasePath
    End Function

    Public ReadOnly Property JobPath() As String
        Get
            Return m_sBackupJobPath
        End Get
    End Property
    ''' <summary>
    ''' Reads disk on every access, so GetJobs and ImportJob each get a fresh list rather than a
    ''' cached one.
    ''' </summary>
    Public ReadOnly Property Jobs() As List(Of BaseJob)
        Get
            If IO.File.Exists(m_sJobsFile) Then
                Dim lstJobs As List(Of BaseJob) = Nothing
                If IO.File.Exists(m_sJobsFile) Then
                    Try
                        ' A load that throws or returns Nothing yields an empty list, so a corrupt
                        ' legacy file is still renamed aside without producing any per-job files.
                        lstJobs = Utils.Load(Of List(Of BaseJob))(m_sJobsFile, Nothing)
                        If lstJobs Is Nothing Then
                            lstJobs = New List(Of BaseJob)
                        End If
                    Catch
                        lstJobs = New List(Of BaseJob)
                    End Try
                Else
                    lstJobs = New List(Of BaseJob)
                End If

                For Each oJob As BaseJob In lstJobs
                    SaveJob(oJob)
                Next

                ' File.Move fails when its target exists, so any earlier .v61 file is removed
                ' first; after the rename, the next read takes the folder branch.
                If IO.File.Exists(m_sJobsFile + ".v61") Then
                    IO.File.Delete(m_sJobsFile + ".v61")
                End If
                If IO.File.Exists(m_sJobsFile) Then
                    IO.File.Move(m_sJobsFile, (m_sJobsFile + ".v61"))
                End If
                Return lstJobs
            Else
                Dim lstJobs As New List(Of BaseJob)
                ' Only files with the job extension are read, so .lck files in the same folder are
                ' ignored, and a file whose load returns Nothing is skipped.
                For Each sJobFile As String In Directory.GetFiles(m_sBackupJobPath, "*" & OBMENO_JOB_EXT)
                    Dim oJob As BaseJob = GetJobByFileName(sJobFile)

                    If Not oJob Is Nothing Then
                        lstJobs.Add(oJob)
                    End If
                Next
                Return lstJobs

            End If
        End Get
    End Property
    ''' <summary>
    ''' A job with UniqueID abc maps to abc.xj in the current job folder, wherever that job was
    ''' saved before.
    ''' </summary>
    Private Function GetJobFile(ByVal sUniqueId As String) As String
        Return IO.Path.Combine(m_sBackupJobPath, String.Concat(sUniqueId, OBMENO_JOB_EXT))
    End Function
    Private Function GetJobFile(ByVal oJob As BaseJob) As String
        Return GetJobFile(oJob.UniqueID)
    End Function

    Public Function GetJobs(Of T As BaseJob)() As List(Of T)
        Dim lstRet As List(Of T)

        lstRet = Me.Jobs.Where(Function(o) TypeOf (o) Is T).Select(Function(o) CType(o, T)).ToList

        Return lstRet
    End Function

    Private Sub InternalSaveJob(ByVal oJob As BaseJob, ByVal sJobFile As String)
        If IO.File.Exists(sJobFile) Then
            IO.File.Delete(sJobFile)
        End If
        Utils.Save(sJobFile, oJob, True)
    End Sub
    Public Function ImportJob(ByVal sFileName As String) As BaseJob
        Dim iCount As Integer = 1
        Dim oJob As BaseJob = Utils.Load(Of BaseJob)(sFileName, Nothing)
        If oJob Is Nothing Then
            Throw New InvalidDataException("The file does not contain a job: " & sFileName)
        End If
        ' A fresh ID keeps the import from overwriting an existing job's file, and the cleared run
        ' fields start it with no history.
        oJob.UniqueID = Guid.NewGuid.ToString
        oJob.InitRunHistory(True)
        oJob.LastRun = Nothing
        oJob.LastRunDuration = Nothing
        oJob.LastRunMessage = ""
        oJob.LastRunStatus = Nothing

        Dim sOriginalName As String = oJob.DisplayName
        'Validate if the name already exists
        Dim lstExistingNames As IEnumerable(Of String) = Me.Jobs.Select(Function(j) j.DisplayName)
        ' The suffix is always added to the imported name, never to the previous candidate. If
        ' Daily and Daily [1] exist, an imported Daily tries Daily, then Daily [1], and settles on
        ' Daily [2].
        Do While lstExistingNames.Contains(sOriginalName)
            sOriginalName = String.Format(oJob.DisplayName & " [{0}]", iCount)
            iCount += 1
        Loop
        oJob.DisplayName = sOriginalName

        SaveJob(oJob)

        Return oJob
    End Function
    Public Sub ExportJobs(ByVal lstJobs As IEnumerable(Of BaseJob), ByVal sPath As String)
        For Each oJob As BaseJob In lstJobs
            ' Export files are named from the cleaned display name, not the ID. Jobs whose cleaned
            ' names match write to the same file, and the later one replaces the earlier.
            Dim sFile As String = IO.Path.Combine(sPath, Files.FileHelpers.CleanFileName(oJob.DisplayName) & OBMENO_JOB_EXT)
            InternalSaveJob(oJob, sFile)
        Next
    End Sub
    Public Sub SaveJob(ByVal oJob As BaseJob)
        If Not oJob Is Nothing Then
            Dim sJobFile As String = GetJobFile(oJob)
            InternalSaveJob(oJob, sJobFile)
        End If
    End Sub
    Public Sub DeleteJob(ByVal oJob As BaseJob)
        If Not oJob Is Nothing Then
            Dim sJobFile As String = GetJobFile(oJob)
            If IO.File.Exists(sJobFile) Then
                IO.File.Delete(sJobFile)
            End If
        End If
    End Sub
    Public Sub DeleteJob(ByVal sUniqueId As String)
        Dim sJobFile As String = GetJobFile(sUniqueId)
        If IO.File.Exists(sJobFile) Then
            IO.File.Delete(sJobFile)
        End If
    End Sub

    Private Function GetJobByFileName(ByVal sFileName As String) As BaseJob
        Dim oJob As BaseJob = Utils.Load(Of BaseJob)(sFileName, Nothing)

        If Not oJob Is Nothing Then
            oJob.InitRunHistory(False)
        End If
        Return oJob

    End Function
    Public Function GetJob(ByVal sUniqueId As String) As BaseJob
        Dim sFileName As String = GetJobFile(sUniqueId)

        Return GetJobByFileName(sFileName)
    End Function


    ''' <summary>
    ''' An empty string restores the default jobs folder, and the new folder is saved and created.
    ''' With copying on, top-level files of any kind in the old folder, lock files included, are
    ''' copied with overwrite; originals stay and failed copies are ignored. The result counts the
    ''' files listed in the old folder and is zero without copying.
    ''' </summary>
    Public Function ChangeBackupPath(ByVal sNewPath As String, ByVal bCopyExistingFiles As Boolean) As Integer
        Dim iRet As Integer
        Dim sOldPath As String = m_sBackupJobPath

        If sNewPath = "" Then
            m_sBackupJobPath = Path.Combine(GenerateBasePath, "jobs")
        Else
            m_sBackupJobPath = sNewPath
        End If
        'Save setting
        SaveSetting(OBMENO_APP_NAME, "Options", "JobPath", m_sBackupJobPath)
        'Create path
        Directory.CreateDirectory(m_sBackupJobPath)

        If bCopyExistingFiles Then
            For Each sOriginalFile As String In Directory.GetFiles(sOldPath)
                Dim sDestFile As String = Path.GetFileName(sOriginalFile)
                sDestFile = Path.Combine(m_sBackupJobPath, sDestFile)
                If Not sDestFile = sOriginalFile Then
                    Try
                        File.Copy(sOriginalFile, sDestFile, True)

                    Catch ex As Exception

                    End Try
                End If
                iRet = iRet + 1
            Next
        End If

        Return iRet
    End Function


    Public Sub LockJob(ByVal oJob As BaseJob)
        ' For UniqueID abc the lock is abc.lck in the job folder. Each call overwrites it with the
        ' time, machine name and user name on three lines.
        Dim sLockFile As String = IO.Path.ChangeExtension(GetJobFile(oJob), "lck")

        Using oStream As New StreamWriter(sLockFile, False, Encoding.Default)
            oStream.WriteLine(Date.Now)
            oStream.WriteLine(Environment.MachineName)
            oStream.WriteLine(Environment.UserName)
        End Using
    End Sub
    ''' <summary>
    ''' Only the lock file's existence counts; its contents are never read, so a job stays locked
    ''' until UnlockJob deletes the file.
    ''' </summary>
    Public Function IsLockedJob(ByVal oJob As BaseJob) As Boolean
        Dim bRet As Boolean
        Dim sLockFile As String = IO.Path.ChangeExtension(GetJobFile(oJob), "lck")

        If IO.File.Exists(sLockFile) Then
            bRet = True
        End If

        Return bRet
    End Function
    Public Sub UnlockJob(ByVal oJob As BaseJob)
        Dim sLockFile As String = IO.Path.ChangeExtension(GetJobFile(oJob), "lck")

        If IO.File.Exists(sLockFile) Then
            IO.File.Delete(sLockFile)
        End If
    End Sub
End Class
