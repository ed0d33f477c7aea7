' Backs up each VM to a local file. GetFileName and InternalGetLocalStream choose, by
' CompressionLevel, between a zip archive holding one .xva entry and a raw .xva file, with -1
' meaning uncompressed. The export is written to ProcessingFile and renamed to its final name
' afterwards. Retention pruning runs before the export or after it, depending on
' ApplyRetentionFirst.
Imports System
Imports System.IO
Imports System.Timers
Imports Ionic.Zip
Imports Ionic.Zlib
Imports XenAPI
Public Class XenServerStandardBackupJobProcessor
    Inherits XenServerBaseFileBackup


#Region "Abstract Imlementation"
    Protected Overrides Function GetFileName(ByVal sMachineLabel As String) As ObmenoFileInfo
        Dim sFilename As String

        If BackupJob.CompressionLevel > -1 Then
            sFilename = ObmenoFileInfo.GenerateObmenoFileName(BackupJob.BackupLocation, sMachineLabel)
        Else
            sFilename = ObmenoFileInfo.GenerateXVAFileName(BackupJob.BackupLocation, sMachineLabel, False)
        End If

        Return New ObmenoFileInfo(sFilename)
    End Function

    Protected Overrides Function InternalGetLocalStream(ByVal oObmenoFI As ObmenoFileInfo) As Stream
        Dim oFile As Stream = Nothing

        If BackupJob.CompressionLevel = -1 Then
            oFile = IO.File.OpenWrite(oObmenoFI.ProcessingFile)
        Else
            ' The archive holds one entry named after the machine label plus ".xva". A
            ' ParallelDeflateThreshold of 0 makes DotNetZip always use parallel deflate, and Zip64
            ' is turned on only when the size needs it.
            Dim oZOS As New ZipOutputStream(oObmenoFI.ProcessingFile)
            oZOS.CompressionMethod = CompressionMethod.Deflate
            oZOS.CompressionLevel = BackupJob.CompressionLevel
            oZOS.ParallelDeflateThreshold = 0
            oZOS.EnableZip64 = Zip64Option.AsNecessary
            oZOS.PutNextEntry(oObmenoFI.BaseMachineLabel & ".xva")
            oFile = oZOS
        End If
        Return oFile
    End Function

    Protected Overrides ReadOnly Property ActionVerb As String
        Get
            Return "Backup"
        End Get
    End Property

    Protected Overrides Function PerformPreProcessingTasks(ByVal oObmenoFI As ObmenoFileInfo) As Boolean
        If BackupJob.ApplyRetentionFirst Then
            EnforceRetentionPeriods(oObmenoFI, True)
        End If
        Return True
    End Function
    Protected Overrides Function PerformPostProcessingTasks(ByVal oObmenoFI As ObmenoFileInfo) As Boolean
        ' The export goes to ProcessingFile and is only renamed to ObmenoFile once processing has
        ' finished. If no processing file exists, nothing is moved.
        If IO.File.Exists(oObmenoFI.ProcessingFile) Then
            IO.File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile)
        End If

        If Not BackupJob.ApplyRetentionFirst Then
            EnforceRetentionPeriods(oObmenoFI, False)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Deletes the oldest-listed matching backups so at most RetentionCount remain. Before an
    ''' export, one slot is kept for the file about to be written. For example, with RetentionCount
    ''' 3 and 3 existing files, pre-retention allows 2 and deletes 1. Post-retention with 4 files,
    ''' counting the new one, also deletes 1. Nothing happens when RetentionCount is 0 or less, and
    ''' the method then returns 0.
    ''' </summary>
    Private Function EnforceRetentionPeriods(ByVal oObmenoFI As ObmenoFileInfo, ByVal bIsPreRetention As Boolean) As Integer
        Dim nCount As Integer
        Dim iNewVal As Integer = 0
        Dim sObmenoMask As String
        Dim nBTD As Integer
        Dim sFiles() As String
        Dim nIdx As Integer

        nCount = 0
        If BackupJob.RetentionCount > 0 Then
            '----------------------------------

            sObmenoMask = oObmenoFI.GenerateObmenoFileMask()
            AddInfo("Enforcing Backup file retention [Pre-Retention = " & bIsPreRetention & "]")
            AddInfo("Finding all Obmeno files matching [" & sObmenoMask & "]")


            If bIsPreRetention = True Then
                iNewVal = 1
            End If

            sFiles = ObmenoFileInfo.GetObmenoFiles(oObmenoFI.BaseMachinePath, sObmenoMask)
            nCount = sFiles.Length
            nBTD = BackupJob.RetentionCount - iNewVal

            Dim diff = nCount - nBTD
            If diff > 0 Then
                AddInfo(sFiles.Count & " matching VMs were found, " & BackupJob.RetentionCount & " are allowed. Retention Clean Up starting.")

                ' Deletes the first diff entries in the order GetObmenoFiles returns them.
                For nIdx = 0 To diff - 1
                    IO.File.Delete(sFiles(nIdx))
                Next
            Else
                AddInfo("Clean up not required. Only " & sFiles.Length & " files were found, " & BackupJob.RetentionCount & " are allowed.")
            End If

            ' After the loop nIdx equals diff, so this reports the number deleted, or 0 when no
            ' clean-up ran.
            AddInfo("Retention completed. Removed " & nIdx & " files.")
            '----------------------------------
        End If

        Return nIdx 'retention file count
    End Function
#End Region

End Class
