' Turns a VM export into either a new master file or an xdelta difference against the newest
' master, then deletes old sets. The export is written to the processing file at the path built by
' PrepareDestinationFile. After processing, three steps run in a fixed order: GetEnforceFullBackup
' checks whether the newest master has reached its difference limit, CreateDifferentialFile
' renames or diffs the processing file and points ObmenoFile at the result, and
' EnforceRetentionPeriods removes the oldest sets. Retention runs last so that a master created in
' this run is counted.
Imports System.IO
Imports System.Threading
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.Compression
Imports Melvevan.Libraries.VelviTia.Files
Imports Melvevan.Libraries.VelviTia.Progress
Imports Melvevan.Libraries.VelviTia.Sleep
Imports ElleZa.Libraries.Xen.Wrapper
Imports Melvevan.Libraries.VelviTia.General
Namespace Obmeno.Core
Public Class DeDuplicationBackupVMProcessor
    Inherits BaseBackupVMProcessor

    ''' <summary>
    ''' Reset to zero by HandleDeltaProgress when the tool reports its source.
    ''' </summary>
    Private m_lSrcDiffBytes As Long

    Public Sub New(oJob As Jobs.ObmenoJob, oVMInfo As Jobs.VMInfo, oSession As XenAPI.Session, oSSHClient As Renci.SshNet.SshClient, cancellationToken As CancellationToken)
        MyBase.New(oJob, oVMInfo, oSession, oSSHClient, cancellationToken)
    End Sub

    Protected Overrides ReadOnly Property ActionVerb As String
        Get
            Return "Differential Backup"
        End Get
    End Property

    Protected Overrides Sub PerformPreVMProcessingTasks(oObmenoFI As ObmenoFileInfo)

    End Sub

    ''' <summary>
    ''' If the returned master is empty, the differencing failed and a standard file was kept
    ''' instead.
    ''' </summary>
    Protected Overrides Sub PerformPostVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
        Dim bForce As Boolean = GetEnforceFullBackup(oObmenoFI)
        Dim sMasterUsed As String = CreateDifferentialFile(oObmenoFI, bForce)
        EnforceRetentionPeriods(oObmenoFI)
        If String.IsNullOrEmpty(sMasterUsed) Then
            LogError("Master File could not be determined")
        End If
    End Sub

    ''' <summary>
    ''' The label is cleaned so it is valid in a file name. Tokens in the sub-location are resolved
    ''' for this VM and job before it is joined to the backup location.
    ''' </summary>
    Protected Overrides Function PrepareDestinationFile(sMachineLabel As String) As ObmenoFileInfo
        sMachineLabel = FileHelpers.CleanFileName(sMachineLabel)
        Dim sXVAFileName As String = ObmenoFileInfo.GenerateXVAFileName(Path.Combine(m_oJob.Backup.BackupLocation, ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)), sMachineLabel, True)
        Return New ObmenoFileInfo(sXVAFileName)
    End Function


    ''' <summary>
    ''' Opens or creates the processing file that the export is streamed into. It is later renamed
    ''' or deleted by CreateDifferentialFile.
    ''' </summary>
    Protected Overrides Function InternalGetLocalStream(oObmenoFI As ObmenoFileInfo) As Stream
        Return File.OpenWrite(oObmenoFI.ProcessingFile)
    End Function

    ''' <summary>
    ''' Checks each output line of the differencing tool and resets the source byte count when a
    ''' line starts with the source banner.
    ''' </summary>
    Private Sub HandleDeltaProgress(s As Object, e As DataReceivedEventArgs)
        If Not String.IsNullOrEmpty(e.Data) Then
            If e.Data.StartsWith("xdelta3: source") Then
                m_lSrcDiffBytes = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the path of the master that was used or created. It returns "" when the diff fell
    ''' back to a standard file.
    ''' </summary>
    Private Function CreateDifferentialFile(oObmenoFI As ObmenoFileInfo, bForceFullBackup As Boolean) As String
        Dim sMasterFile As String = ""

        LogInfo("Backup mode file was Differential. Starting differential file creation process.")
        If bForceFullBackup = False Then
            sMasterFile = oObmenoFI.GetObmenoMasters().LastOrDefault
        End If

        ' LastOrDefault gives Nothing when there are no masters. VB string comparison treats
        ' Nothing as "", so that case also takes the new-master branch.
        If sMasterFile <> "" Then
            Dim sDiffFile As String = oObmenoFI.GenerateDiffFileName(sMasterFile)
            Dim sEXEPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Globals.GetXDeltaEXE())
            ' Each path is wrapped in quotes so spaces survive. The newest master is passed with
            ' -s as the source; -f allows an existing diff file to be overwritten.
            Dim sArgs As String = " -f -vv -I 0 -e -s """ & sMasterFile & """ """ & oObmenoFI.ProcessingFile & """ """ & sDiffFile & """"
            RaiseVMAction("Generating Difference File.", True)
            LogInfo("Generating Difference File [" & sDiffFile & " ]. Args : " & sArgs)
            Try

                General.ShellandWait(sEXEPath, sArgs, True, Nothing, Nothing, False)
                ' Success is judged only by whether the diff file exists. On success the
                ' processing file is removed and ObmenoFile points at the diff.
                If File.Exists(sDiffFile) Then
                    File.Delete(oObmenoFI.ProcessingFile)
                    oObmenoFI.ObmenoFile = sDiffFile
                    LogInfo("Differencing process complete.")
                Else
                    LogError("The differencing process did not produce a file. A Standard Obmeno file has been created.")
                    ' The processing file is renamed to the standard name, and the empty return
                    ' tells the caller that no master was used.
                    File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile)
                    sMasterFile = ""
                End If

            Catch ex As Exception
                LogError("Unable to start the differencing process. Error " & ex.Message)
                LogError("The differencing process will be skipped. A Standard Obmeno file has been created.")
                ' The Exists check keeps a second Move from failing if the exception came after
                ' the processing file was already moved or deleted.
                If File.Exists(oObmenoFI.ProcessingFile) Then
                    File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile)
                End If
                sMasterFile = ""
            End Try
        Else
            ' The set number is one more than the newest master's number, and 0 when there are
            ' none. It wraps after 999: a last set of 999 gives 1000, which becomes 0.
            Dim iSetNumber As Integer = 0
            Dim asMasters() As String = oObmenoFI.GetObmenoMasters()
            If asMasters.Length > 0 Then
                iSetNumber = ObmenoFileInfo.GetSetNumber(asMasters.Last) + 1
            End If
            If iSetNumber > 999 Then
                iSetNumber = 0
            End If
            sMasterFile = oObmenoFI.GenerateMasterFileName(iSetNumber)
            File.Move(oObmenoFI.ProcessingFile, sMasterFile)
            oObmenoFI.ObmenoFile = sMasterFile
        End If
        Return sMasterFile
    End Function

    ''' <summary>
    ''' Forces a full backup only when a master exists and its diff count has reached the limit. For
    ''' example, a limit of 6 with 6 diffs forces one, and 5 diffs does not. With no masters it
    ''' returns False, but CreateDifferentialFile still creates a master.
    ''' </summary>
    Private Function GetEnforceFullBackup(oObmenoFI As ObmenoFileInfo) As Boolean
        Dim bEnforceFullBackup As Boolean
        Dim asDiffFiles() As String

        Dim sMasterFile As String = ""

        LogInfo("Check Full Backup Conditions...")
        sMasterFile = oObmenoFI.GetObmenoMasters().LastOrDefault
        If sMasterFile <> "" Then
            asDiffFiles = oObmenoFI.GetObmenoDiffs(sMasterFile)

            LogInfo("Found [" & asDiffFiles.Length & "] of [" & m_oJob.Backup.MaximumNoOfDifferentials & "] allowable Diff files.")
            If asDiffFiles.Length >= m_oJob.Backup.MaximumNoOfDifferentials Then
                LogInfo("-----> Full backup WILL be forced.")
                bEnforceFullBackup = True
            Else
                LogInfo("-----> Full backup will NOT be forced.")
            End If

        Else
            LogInfo("No Masters found a full backup will be used.")
        End If

        Return bEnforceFullBackup
    End Function

    ''' <summary>
    ''' Returns the number of sets removed. After the For loop, iLoopCounter equals iDiffCount; when
    ''' the loop is skipped, it stays 0.
    ''' </summary>
    Private Function EnforceRetentionPeriods(oObmenoFI As ObmenoFileInfo) As Integer
        Dim iDiffCount As Integer
        Dim iLoopCounter As Integer
        Dim sMasterName As String


        LogInfo("Enforcing Differential Backup file retention...")

        LogInfo("Finding all Differential Obmeno files matching [" & oObmenoFI.GenerateMasterFileMask & "]")
        Dim asFiles() As String = oObmenoFI.GetObmenoMasters
        ' For example, 7 masters with a retention of 5 removes the first 2 sets as
        ' GetObmenoMasters lists them. A zero or negative result removes nothing.
        iDiffCount = asFiles.Length - m_oJob.Backup.RetentionCount

        If iDiffCount > 0 Then
            RaiseVMAction("Removing old Differential Backups...", True)

            ' Each set's differences are deleted before its master.
            For iLoopCounter = 0 To iDiffCount - 1
                sMasterName = asFiles(iLoopCounter)
                Dim asDiffs() As String = oObmenoFI.GetObmenoDiffs(sMasterName)
                For Each sDiffFile As String In asDiffs
                    LogInfo("Deleting Difference File [" & sDiffFile & "]")
                    File.Delete(sDiffFile)
                Next
                LogInfo("Deleting Master File [" & sMasterName & "]")
                File.Delete(sMasterName)
            Next
        Else
            LogInfo("Clean up not required. Only " & asFiles.Length & " Sets were found, " & m_oJob.Backup.RetentionCount & " are allowed.")
        End If

        LogInfo("Differential Retention completed. Removed " & iLoopCounter & " Sets.")
        Return iLoopCounter
    End Function

End Class
End Namespace
