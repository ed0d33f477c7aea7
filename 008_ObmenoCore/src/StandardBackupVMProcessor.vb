Imports Ionic.Zip
Imports Ionic.Zlib
Imports System.IO
Imports XenAPI
Imports Obmeno.Core.Jobs
Imports System.Threading
Imports Renci.SshNet
Imports Melvevan.Libraries.VelviTia.Files


Namespace Obmeno.Core
Public Class StandardBackupVMProcessor
    Inherits BaseBackupVMProcessor

    Public Sub New(oJob As ObmenoJob, oVMInfo As VMInfo, oSession As Session, oSSHClient As SshClient, cancellationToken As CancellationToken)
        MyBase.New(oJob, oVMInfo, oSession, oSSHClient, cancellationToken)
    End Sub

    Protected Overrides ReadOnly Property ActionVerb As String
        Get
            Return "Backup"
        End Get
    End Property

    ''' <summary>
    ''' The label is cleaned before it is used in a path, and the sub-location tokens are resolved
    ''' per VM and job. CreateDirectory does nothing when the folder already exists.
    ''' </summary>
    Protected Overrides Function PrepareDestinationFile(sMachineLabel As String) As ObmenoFileInfo
        sMachineLabel = FileHelpers.CleanFileName(sMachineLabel)
        Dim ObmenoFile As String

        '-----------------------------------------------------
        Dim sBackupPath As String = Path.Combine(m_oJob.Backup.BackupLocation, ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob))

        Directory.CreateDirectory(sBackupPath)

        ' The same condition appears in InternalGetLocalStream and must stay identical, so that
        ' the file name and the stream format agree.
        If m_oJob.Backup.CompressAtClient AndAlso (m_oJob.Backup.CompressionLevel > -1) Then
            ObmenoFile = ObmenoFileInfo.GenerateObmenoFileName(sBackupPath, sMachineLabel)
        Else
            ObmenoFile = ObmenoFileInfo.GenerateXVAFileName(sBackupPath, sMachineLabel, False)
        End If

        Return New ObmenoFileInfo(ObmenoFile)

    End Function

    Protected Overrides Function InternalGetLocalStream(oObmenoFI As ObmenoFileInfo) As Stream

        Dim oLocalStream As Stream = Nothing

        Dim sParentBackupPath As String = Path.GetDirectoryName(oObmenoFI.ObmenoFile)

        If m_oJob.Backup.CompressAtClient AndAlso (m_oJob.Backup.CompressionLevel > -1) Then
            ' A ParallelDeflateThreshold of 0 makes DotNetZip always use parallel deflation, and
            ' Zip64 is switched on only when the entry grows past classic zip limits.
            Dim oZipStream As New ZipOutputStream(oObmenoFI.ProcessingFile) With {.CompressionLevel = m_oJob.Backup.CompressionLevel, .ParallelDeflateThreshold = 0, .EnableZip64 = Zip64Option.AsNecessary}
            ' The entry must be opened before any bytes are written. The archive holds one entry
            ' named after the machine with an .xva extension.
            oZipStream.PutNextEntry(oObmenoFI.BaseMachineLabel & ".xva")
            oLocalStream = oZipStream
        Else
            oLocalStream = File.OpenWrite(oObmenoFI.ProcessingFile)
        End If

        Return oLocalStream

    End Function

    Protected Overrides Sub PerformPreVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
        'Enforce Retention Preprocessing
        If m_oJob.Backup.ApplyRetentionFirst = True Then
            'Enforce Retention Preprocessing
            EnforceRetentionPeriods(oObmenoFI, True)
        End If
    End Sub

    Protected Overrides Sub PerformPostVMProcessingTasks(oObmenoFI As ObmenoFileInfo)

        If IO.File.Exists(oObmenoFI.ProcessingFile) Then
            ' The move happens only if a processing file exists, so a run that never created one
            ' leaves the final name untouched.
            File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile)
        End If

        'Enforce Retention Post Processing
        If m_oJob.Backup.ApplyRetentionFirst = False Then
            'Enforce Retention Post Processing
            EnforceRetentionPeriods(oObmenoFI, False)
        End If

    End Sub

    ''' <summary>
    ''' Returns the number of files deleted, which is iAllowed after the loop or 0 when nothing is
    ''' removed.
    ''' </summary>
    Private Function EnforceRetentionPeriods(oObmenoFI As ObmenoFileInfo, ByVal bIsPreRetention As Boolean) As Integer

        Dim iVMIndex As Integer
        Dim asVMBackups As String()
        Dim iAllowed As Integer
        Dim iReservedSlots As Integer = 0

        If m_oJob.Backup.RetentionCount > 0 Then
            Dim sBaseMachine = oObmenoFI.GenerateObmenoFileMask()

            LogInfo("Enforcing Backup file retention [Pre-Retention = " & bIsPreRetention & "]")
            LogInfo("Finding all Obmeno files matching [" & sBaseMachine & "]")


            If bIsPreRetention = True Then
                ' The reserved slot is for the backup about to be written. For example, with
                ' RetentionCount 3 and 4 existing files, pre-retention deletes 4 - (3 - 1) = 2, so
                ' the new file brings the total back to 3. Post-retention counts the new file
                ' itself: 4 - 3 = 1.
                iReservedSlots = 1
            End If

            asVMBackups = ObmenoFileInfo.GetObmenoFiles(oObmenoFI.BaseMachinePath, sBaseMachine)
            iAllowed = asVMBackups.Length - (m_oJob.Backup.RetentionCount - iReservedSlots)
            '---- backup in retetion strategy

            If iAllowed > 0 Then

                LogInfo(asVMBackups.Count & " matching VMs were found, " & m_oJob.Backup.RetentionCount & " are allowed. Retention Clean Up starting.")

                ' Deletes the first entries in the order GetObmenoFiles returns, so that order
                ' decides which files survive.
                For iVMIndex = 0 To iAllowed - 1
                    File.Delete(asVMBackups(iVMIndex))
                Next
            Else
                LogInfo("Clean up not required. Only " & asVMBackups.Length & " files were found, " & m_oJob.Backup.RetentionCount & " are allowed.")
            End If

            LogInfo("Retention completed. Removed " & iVMIndex & " files.")

        End If

        Return iVMIndex
    End Function

End Class
End Namespace
