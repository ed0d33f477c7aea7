' Turns an exported machine file into either a new full backup set (a master) or a difference file
' against the newest master, then prunes old sets. The base processor writes the export to
' ProcessingFile through InternalGetLocalStream, using the name built by GetFileName.
' PerformPostProcessingTasks then decides whether a full backup is forced, creates the master or
' runs xdelta3 to build the diff, and finally deletes surplus sets. Masters and diffs are found
' through ObmenoFileInfo, so a set is one master plus the diffs GetObmenoDiffs links to it.
Namespace Obmeno.Core

Public Class DifferentialBackupProcessor
    Inherits BaseFileBackupProcessor

    ''' <summary>
    ''' Reset to zero by HandleDeltaProgress each time xdelta3 reports a new source file; no other
    ''' code here reads or changes it.
    ''' </summary>
    Private m_lSrcDiffBytes As Long

    Protected Overrides ReadOnly Property ActionVerb() As String
        Get
            Return "Differential Backup"
        End Get
    End Property

    Protected Overrides Function PerformPreProcessingTasks(oObmenoFI As ObmenoFileInfo) As Boolean
        Return True
        'Not required here.
    End Function

    Protected Overrides Function PerformPostProcessingTasks(oObmenoFI As ObmenoFileInfo) As Boolean
        Dim bForceFB As Boolean
        Dim sInternalPath As String

        '=============================================================
        'Enforce Backup mode specific retention periods.
        '=============================================================
        bForceFB = GetEnforceFullBackup(oObmenoFI)
        ' The force decision must come first because CreateDifferentialFile skips the master
        ' lookup when it is True. Retention runs afterwards so a newly created master is counted:
        ' with RetentionCount 3 and three existing sets, the new master makes four and the oldest
        ' set is deleted. It runs even when differencing failed.
        sInternalPath = CreateDifferentialFile(oObmenoFI, bForceFB)
        EnforceRetentionPeriods(oObmenoFI)

        ' CreateDifferentialFile returns an empty string only when differencing failed and the raw
        ' export was kept, so only that case reports failure.
        Return sInternalPath <> ""
    End Function

    Protected Overrides Function GetFileName(ByVal sMachineLabel As String) As ObmenoFileInfo
        Dim sFile As String

        '=============================================================
        'Path on remote system. This will ALWAYS be incremental file.
        '=============================================================
        sMachineLabel = Melvevan.Libraries.VelviTia.Files.FileHelpers.CleanFileName(sMachineLabel)
        sFile = ObmenoFileInfo.GenerateXVAFileName(IO.Path.Combine(m_oJob.Backup.BackupLocation, _
                                                    ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)), sMachineLabel, True)

        Return New ObmenoFileInfo(sFile)
    End Function

    Protected Overrides Function InternalGetLocalStream(oObmenoFI As ObmenoFileInfo) As IO.Stream
        ' File.OpenWrite creates ProcessingFile if it is missing; the export lands here, and
        ' post-processing later renames or deletes it.
        Return IO.File.OpenWrite(oObmenoFI.ProcessingFile)
    End Function

    Private Sub HandleDeltaProgress(s As Object, e As DataReceivedEventArgs)
        ' Handles one redirected xdelta3 output line, ignoring null or empty lines. A "source"
        ' line zeroes m_lSrcDiffBytes, while "srcpos" statistics lines cause no change.
        If Not String.IsNullOrEmpty(e.Data) Then
            '=============================================================
            'Details   : xdelta3: source "/V/Windows Assessment Conte-1215736569.20110517193946.mscx" [2012809728]
            '.         : xdelta3: target "Windows Assessment Content.20110604164135.mscx" [60072]
            '.         : xdelta3: 10-10: srcpos 0 wins 0 matches 60072 adds 0
            '=============================================================

            If e.Data.StartsWith("xdelta3: source") Then
                m_lSrcDiffBytes = 0
            ElseIf e.Data.Contains("srcpos") Then
                '=============================================================
                'Do some math here.
                '=============================================================

            End If
        End If
    End Sub

    Private Function GetEnforceFullBackup(ByVal oObmenoFI As ObmenoFileInfo) As Boolean

        Dim sLastMaster As String = ""
        Dim aDiffs() As String

        '=============================================================
        'If our master was not found or we have had more differentials
        'that allowed the backup of the current machine, then this
        'backup must be a FULL backup.
        '=============================================================
        AddInfo("Check Full Backup Conditions...")

        ' LastOrDefault gives Nothing when there are no masters, and VB's <> treats Nothing as
        ' equal to an empty string, so that case reaches the Else branch.
        sLastMaster = oObmenoFI.GetObmenoMasters().LastOrDefault

        If sLastMaster <> "" Then

            '=============================================================
            'Get all difference files
            '=============================================================
            aDiffs = oObmenoFI.GetObmenoDiffs(sLastMaster)

            '=============================================================
            AddInfo("Found [" & aDiffs.Length & "] of [" & m_oJob.Backup.MaximumNoOfDifferentials & "] allowable Diff files.")
            ' Forced once the diff count reaches the limit: with MaximumNoOfDifferentials 5, four
            ' diffs allow a fifth, but five force a full backup. A limit of 0 forces a full backup
            ' whenever a master exists.
            If aDiffs.Length >= m_oJob.Backup.MaximumNoOfDifferentials Then
                AddInfo("-----> Full backup WILL be forced.")
                Return True
            Else
                AddInfo("-----> Full backup will NOT be forced.")
            End If
        Else
            AddInfo("No Masters found a full backup will be used.")
        End If

        ' False does not guarantee a diff: with no master, CreateDifferentialFile still falls
        ' through to a full backup.
        Return False
    End Function

    ''' <summary>
    ''' Returns the master used for the diff, the path of a new master, or an empty string after a
    ''' failed diff; on success oObmenoFI.ObmenoFile names the file kept.
    ''' </summary>
    Private Function CreateDifferentialFile(ByVal oObmenoFI As ObmenoFileInfo, ByVal bForceFullBackup As Boolean) As String

        Dim sFile As String = ""

        AddInfo("Backup mode file was Differential. Starting differential file creation process.")

        '=============================================================
        'Get the last master file.
        '=============================================================
        If Not bForceFullBackup Then
            ' When forced, sFile stays empty, so the full-backup branch is taken even though a
            ' master exists.
            sFile = oObmenoFI.GetObmenoMasters().LastOrDefault
        End If

        '=============================================================
        'If our master was not found or we have had more differentials
        'that allowed the backup of the current machine, then this
        'backup must be a FULL backup.
        '=============================================================
        If sFile <> "" Then

            '=============================================================
            'Create a differential file by calling XDelta3 then remove 
            'the old Obmeno file. Additionally set the file that is processed
            'for copying.
            '=============================================================
            Dim sDiffFile As String = oObmenoFI.GenerateDiffFileName(sFile)
            Dim sPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Globals.GetXDeltaEXE())
            ' xdelta3 encodes (-e) the new export against the master given with -s and writes
            ' sDiffFile; -f lets it overwrite an existing file of that name. Each path is quoted
            ' so spaces survive.
            Dim sArgs As String = " -f -vv -I 0 -e -s """ & sFile & """ """ & oObmenoFI.ProcessingFile & """ """ & sDiffFile & """"

            RaiseUpdate("Generating Difference File.", True)
            AddInfo("Generating Difference File [" & sDiffFile & " ]. Args : " & sArgs)
            Try
                '=============================================================
                'Do it.
                '=============================================================
                Melvevan.Libraries.VelviTia.General.ShellandWait(sPath, sArgs, True, Nothing, Nothing, False)
                '=============================================================

                '=============================================================
                'Make sure file was successful.
                '=============================================================
                If IO.File.Exists(sDiffFile) Then
                    ' Success is judged only by the diff file existing; the raw export is then
                    ' removed because the diff replaces it.
                    IO.File.Delete(oObmenoFI.ProcessingFile)
                Else
                    Throw New IO.FileNotFoundException("The difference file was not created.", sDiffFile)
                End If

                ' ObmenoFile now points at the diff so later copying uses it.
                oObmenoFI.ObmenoFile = sDiffFile
                AddInfo("Differencing process complete.")
            Catch ex As Exception
                AddError("Unable to start the differencing process. Error " & ex.Message)
                AddError("The differencing process will be skipped. A Standard Obmeno file has been created.")
                ' On any failure the raw export is renamed to the current ObmenoFile name and
                ' sFile is cleared, so the caller reports failure while the data is kept as a
                ' standard file.
                If IO.File.Exists(oObmenoFI.ProcessingFile) Then
                    IO.File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile)
                End If
                sFile = ""
            End Try

        Else
            '=============================================================
            'No Master so no differential. We create a new Full Backup.
            '=============================================================
            Dim iSetNumber As Integer = 0
            Dim aMasters() As String

            aMasters = oObmenoFI.GetObmenoMasters()
            If aMasters.Length > 0 Then
                ' The new set number follows the newest master: if the last master has set 41, the
                ' new one is 42; with no masters it stays 0.
                iSetNumber = ObmenoFileInfo.GetSetNumber(aMasters.Last) + 1
            End If

            ' Set numbers wrap: a computed 1000 becomes 0.
            If iSetNumber > 999 Then
                iSetNumber = 0
            End If

            '=============================================================
            'Note that this function was already called to check if a full
            'backup should be forced.
            '=============================================================

            sFile = oObmenoFI.GenerateMasterFileName(iSetNumber)
            ' Renaming rather than copying turns the processed export itself into the new master.
            IO.File.Move(oObmenoFI.ProcessingFile, sFile)
            oObmenoFI.ObmenoFile = sFile
        End If

        Return sFile
    End Function
    Private Function EnforceRetentionPeriods(ByVal oObmenoFI As ObmenoFileInfo) As Integer
        Dim aMasters() As String
        Dim aDiffs() As String
        Dim iIdx, iTotRem As Integer
        Dim sMaster As String
        Dim sSearchPath As String

        '=============================================================
        'Find all files that meet this VMs mask and machine.
        '=============================================================
        AddInfo("Enforcing Differential Backup file retention...")

        AddInfo("Finding all Differential Obmeno files matching [" & sSearchPath & "]")
        aMasters = oObmenoFI.GetObmenoMasters()

        ' Example: five masters and RetentionCount 3 give iTotRem 2, so entries 0 and 1, in the
        ' order GetObmenoMasters returns them, are deleted with their diffs.
        iTotRem = (aMasters.Length - m_oJob.Backup.RetentionCount)
        If iTotRem > 0 Then
            RaiseUpdate("Removing old Differential Backups...", True)

            For iIdx = 0 To iTotRem - 1
                sMaster = aMasters(iIdx)
                aDiffs = oObmenoFI.GetObmenoDiffs(sMaster)

                ' Each master's diffs are deleted with it, since a diff cannot be applied without
                ' its master.
                For Each sDiff As String In aDiffs
                    AddInfo("Deleting Difference File [" & sDiff & "]")
                    IO.File.Delete(sDiff)
                Next

                AddInfo("Deleting Master File [" & sMaster & "]")
                IO.File.Delete(sMaster)
            Next
        Else
            AddInfo("Clean up not required. Only " & aMasters.Length & " Sets were found, " & m_oJob.Backup.RetentionCount & " are allowed.")
        End If

        ' After the For loop iIdx equals iTotRem (one past its last value) and stays 0 when no
        ' loop ran, so it is the count of removed sets.
        AddInfo("Differential Retention completed. Removed " & iIdx & " Sets.")
        Return iIdx

    End Function

End Class
End Namespace
