Imports System.IO
Imports Ionic.Zip
Imports Ionic.Zlib
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core
    ''' <summary>
    ''' Writes a backup either as a single-entry zip (.obmeno) or as a plain .xva file, then applies
    ''' the retention count.
    ''' </summary>
    Public Class StandardBackupProcessor
        Inherits BaseFileBackupProcessor


        #Region " Setup "

        Protected Overrides ReadOnly Property ActionVerb() As String
            Get
                Return "Backup"
            End Get
        End Property

        #End Region

        ''' <summary>
        ''' The zip-or-plain condition here must stay identical to the one in
        ''' InternalGetLocalStream, or the file name and its contents disagree.
        ''' </summary>
        Protected Overrides Function GetFileName(ByVal sMachineLabel As String) As ObmenoFileInfo

            '# make sure that the machine name is file friendly
            sMachineLabel = Files.FileHelpers.CleanFileName(sMachineLabel)

            Dim sObmenoFile As String
            Dim sObmenoTargetFile As String = Path.Combine(m_oJob.Backup.BackupLocation, ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob))

            '# if the compression level is less than 0 - Use of the XVA.gz format - there is an issue with minimum compression if you want to use xva.gz
            If m_oJob.Backup.CompressAtClient AndAlso m_oJob.Backup.CompressionLevel > -1 Then

                '# This is the ZIP option - obmeno files are formannately just zip files
                sObmenoFile = ObmenoFileInfo.GenerateObmenoFileName(sObmenoTargetFile, sMachineLabel)

            Else

                '# uncompressed and possibly compressed
                sObmenoFile = ObmenoFileInfo.GenerateXVAFileName(sObmenoTargetFile, sMachineLabel, False)

                '# Note that we are not adding the identifier of the source server UUID to the machine here. - it is being explicitly removed because it is not considered importnat

            End If

            '# Return the file info
            Return New ObmenoFileInfo(sObmenoFile)

        End Function
        ''' <summary>
        ''' Writes to ProcessingFile, which PerformPostProcessingTasks later renames to ObmenoFile.
        ''' The zip holds exactly one entry named after BaseMachineLabel, and the restore reads the
        ''' first entry of the archive, so no other entry may come before it. Zip64 is switched on
        ''' when needed, so images over 4 GB fit.
        ''' </summary>
        Protected Overrides Function InternalGetLocalStream(ByVal oObmenoFI As ObmenoFileInfo) As Stream

            Dim oClientSideStream As Stream = Nothing

            '# Create the Folder path if it doesn't exist - last minute save in case of deferred creation
            Directory.CreateDirectory(Path.GetDirectoryName(oObmenoFI.ObmenoFile))

            '# if the compression level is less than 0 - Use of the XVA.gz format - there is an issue with minimum compression if you want to use xva.gz
            If m_oJob.Backup.CompressAtClient AndAlso m_oJob.Backup.CompressionLevel > -1 Then

                '# This is the ZIP option
                Dim oZStream As New ZipOutputStream(oObmenoFI.ProcessingFile) With {.CompressionLevel = CType(m_oJob.Backup.CompressionLevel, CompressionLevel), .ParallelDeflateThreshold = 0, .EnableZip64 = Zip64Option.AsNecessary}

                '# Put our container file name into the zip stream - the master file always gets the base machine label, never the GUID version
                oZStream.PutNextEntry(oObmenoFI.BaseMachineLabel & ".xva")

                '# Assign Global stream for encryption adjustment | Dont dispose it because Us owning it as a variable does not mean that it owns the var :-)
                oClientSideStream = oZStream

            Else

                '# Non compressed stream - but leave open for SSH
                oClientSideStream = File.OpenWrite(oObmenoFI.ProcessingFile)

            End If

            '# We have the stream
            Return oClientSideStream
        End Function
        #Region " Overrides "

        #Region " Pre and Post Processing"
        Protected Overrides Function PerformPreProcessingTasks(oObmenoFI As ObmenoFileInfo) As Boolean

            '# Perform this first
            If m_oJob.Backup.ApplyRetentionFirst Then
                EnforceRetentionPeriods(oObmenoFI, True)
            End If

            Return True

        End Function
        ''' <summary>
        ''' File.Move throws if ObmenoFile already exists. If ProcessingFile is missing, the move is
        ''' skipped and retention still runs.
        ''' </summary>
        Protected Overrides Function PerformPostProcessingTasks(oObmenoFI As ObmenoFileInfo) As Boolean

            '# We need a double extension here because we are about to zip the file - we must call it xva for xen, in case it eventually needs to be delta diffed
            If System.IO.File.Exists(oObmenoFI.ProcessingFile) Then
                System.IO.File.Move(oObmenoFI.ProcessingFile, oObmenoFI.ObmenoFile)
            End If

            '# Perform this only upon success
            If Not m_oJob.Backup.ApplyRetentionFirst Then
                EnforceRetentionPeriods(oObmenoFI, False)
            End If

            Return True

        End Function

        #End Region

        ''' <summary>
        ''' Keeps at most RetentionCount files matching the machine's mask, deleting from the front
        ''' of the list GetObmenoFiles returns. Before a backup, one slot is held back for the file
        ''' still to be written. Returns the number deleted; a RetentionCount of 0 or less disables
        ''' pruning.
        ''' </summary>
        Private Function EnforceRetentionPeriods(ByVal oObmenoFI As ObmenoFileInfo, ByVal bIsPreRetention As Boolean) As Integer
            Dim iDeletedCount As Integer = 0


            '# prune away the extra files if retention is required
            If m_oJob.Backup.RetentionCount > 0 Then

                Dim sMatchMask As String = oObmenoFI.GenerateObmenoFileMask()

                AddInfo("Enforcing Backup file retention [Pre-Retention = " & bIsPreRetention & "]")
                AddInfo("Finding all Obmeno files matching [" & sMatchMask & "]")

                '# We have to infer that the file is going to be completed 
                Dim iPreRetentionCountModifier As Integer = 0

                If bIsPreRetention = True Then
                    iPreRetentionCountModifier = 1
                End If

                Dim aObmenoFiles() As String = ObmenoFileInfo.GetObmenoFiles(oObmenoFI.BaseMachinePath, sMatchMask)


                Dim iStoredCount As Integer = aObmenoFiles.Length 'Count before we delete any old files

                '# We have to -1 from the retention count so that we have a place for the (inevitable) new file
                Dim iRetentionCount As Integer? = (m_oJob.Backup.RetentionCount - iPreRetentionCountModifier) '-1 at this point for new backup
                ' Example: RetentionCount 5 with 6 files found gives 6 - (5 - 1) = 2 deletions
                ' before a backup, or 6 - 5 = 1 after it, since the new file is then among the 6.
                Dim iTooManyBackupsCount As Integer? = iStoredCount - iRetentionCount 'Allows for the new backup to be 0 + 1 = 1

                Dim iTotalDeletions As Integer = iTooManyBackupsCount.Value

                '# Do i have too many backups ? (dont cross me...)
                If iTotalDeletions > 0 Then

                    AddInfo(aObmenoFiles.Count & " matching VMs were found, " & m_oJob.Backup.RetentionCount & " are allowed. Retention Clean Up starting.")

                    '# In the case where too many (1 or more) backups are present, then delete as many as is required, starting with the lowest
                    For iDeletedCount = 0 To (iTotalDeletions - 1)
                        ' When the loop completes, VB leaves the counter one past its end value,
                        ' so iDeletedCount equals iTotalDeletions for the log and the return
                        ' value. A failing delete throws and stops the clean-up.
                        File.Delete(aObmenoFiles(iDeletedCount))
                    Next

                Else
                    AddInfo("Clean up not required. Only " & aObmenoFiles.Length & " files were found, " & m_oJob.Backup.RetentionCount & " are allowed.")
                End If

                AddInfo("Retention completed. Removed " & iDeletedCount & " files.")

            End If

            Return iDeletedCount
        End Function
        #End Region

    End Class
End Namespace
