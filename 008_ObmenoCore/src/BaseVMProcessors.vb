' Backs up one virtual machine by exporting it over the XenAPI export URL into a backup file. The
' abstract base class fixes the order of work: prepare the destination file, run the
' pre-processing tasks, prepare the machine for export, transfer, check the task status, run the
' post-processing tasks, and then always finalize both the export and the file. The SSH subclass
' does the file work on a remote host through SSH commands. It creates the folder, has the stream
' manager curl the export into a processing file, renames that file to its final name, and
' enforces retention by listing and deleting matching files. Only one retention pass runs per job,
' before or after the export, depending on ApplyRetentionFirst.
Imports Melvevan.Libraries.VelviTia
Imports Renci.SshNet
Imports Obmeno.Core.Jobs
Namespace Obmeno.Core
Public MustInherit Class BaseBackupVMProcessor
    Inherits BaseVMExportProcessor
    Protected MustOverride Function PrepareDestinationFile(sMachineLabel As String) As ObmenoFileInfo
    Protected MustOverride Function InternalGetLocalStream(oObmenoFI As ObmenoFileInfo) As IO.Stream
    Public Sub New(oJob As ObmenoJob, oVMInfo As VMInfo, oSession As XenAPI.Session, oSSHClient As SshClient, cancellationToken As Threading.CancellationToken)
        MyBase.New(oJob, oVMInfo, oSession, oSSHClient, cancellationToken)
    End Sub
    Protected Overrides ReadOnly Property DestinationDisplayName As String
        Get
            Return m_oJob.Backup.BackupLocation
        End Get
    End Property
    ''' <summary>
    ''' Removes the leftover processing file and adds the final file's length to LastBackupSize. It
    ''' does nothing when oObmenoFI is Nothing, which happens if PrepareDestinationFile threw.
    ''' </summary>
    Protected Overridable Sub FinalizeExportFileBasedJob(oObmenoFI As ObmenoFileInfo)
        If Not oObmenoFI Is Nothing Then
            If IO.File.Exists(oObmenoFI.ProcessingFile) Then
                IO.File.Delete(oObmenoFI.ProcessingFile)
            End If
            If IO.File.Exists(oObmenoFI.ObmenoFile) Then
                Dim oFile As New IO.FileInfo(oObmenoFI.ObmenoFile)
                m_oJob.Backup.LastBackupSize += oFile.Length
                LogInfo("Created file : " & oObmenoFI.ObmenoFile)
                LogInfo("Size : " & General.ReduceBytes(oFile.Length, "0.00"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wraps the subclass's stream in a ThrottledStream only when MaximumBytesPerSecond has a
    ''' value, so the export writes at no more than that rate.
    ''' </summary>
    Private Function GetLocalStream(oObmenoFI As ObmenoFileInfo) As IO.Stream
        Dim sOutStream As IO.Stream = Nothing
        Dim oBaseStream As IO.Stream = InternalGetLocalStream(oObmenoFI)
        If m_oJob.Transfer.MaximumBytesPerSecond.HasValue Then
            sOutStream = New ThrottledStream(oBaseStream, m_oJob.Transfer.MaximumBytesPerSecond.Value)
        Else
            sOutStream = oBaseStream
        End If
        Return sOutStream
    End Function
    Protected Overridable Function TransferCore(oObmenoFI As ObmenoFileInfo, oVMOrSnapInfo As VMOrSnapshotInfo) As XenAPI.Task
        Dim oTransferTask As XenAPI.Task = Nothing
        Dim sVMExportURL As String = ServerTools.GetVMExportURL(m_oJob.SourceServer, m_oSession.uuid, oVMOrSnapInfo.UUID, m_oJob.VMs.CompressBeforeTransmit)
        ' The stream is disposed as soon as ExportStreamFromURL returns, so that call must have
        ' written everything by then.
        Using oFS As IO.Stream = GetLocalStream(oObmenoFI)
            RaiseVMAction("Generating Backup File [" & oObmenoFI.ObmenoFile & "]", True)
            oTransferTask = m_oStreamManager.ExportStreamFromURL(m_oSession, sVMExportURL, oFS)
        End Using
        Return oTransferTask
    End Function
    ''' <summary>
    ''' Pre-processing, and so pre-retention deletion, runs before the snapshot is taken. If a step
    ''' throws, oSnapInfo or oObmenoFI may still be Nothing when the Finally block runs.
    ''' </summary>
    Protected Overrides Sub InternalProcessVM()
        Dim oObmenoFI As ObmenoFileInfo = Nothing
        Dim oSnapInfo As VMOrSnapshotInfo = Nothing
        Try
            oObmenoFI = PrepareDestinationFile(m_oVMStatus.MachineName)
            PerformPreVMProcessingTasks(oObmenoFI)
            oSnapInfo = PrepareMachineForExport(m_oVM, "Obmeno-" & m_oJob.UniqueID & "-" & m_oVMStatus.MachineName, False)
            Dim oTransferTask As XenAPI.Task = TransferCore(oObmenoFI, oSnapInfo)
            ' A status other than these three matches no case, so neither the post-processing
            ' tasks nor an exception follow.
            Select Case oTransferTask.status
                Case XenAPI.task_status_type.cancelled
                    Throw New ApplicationException("User Aborted the Backup at " & DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToShortTimeString())
                Case XenAPI.task_status_type.failure
                    Throw New ApplicationException(String.Join(Environment.NewLine, oTransferTask.error_info))
                Case XenAPI.task_status_type.success
                    RaiseVMAction("Download complete.", True)
                    PerformPostVMProcessingTasks(oObmenoFI)
            End Select
        Catch ex As Exception
            ' The exception is logged and not rethrown, so a failed backup ends here. After an
            ' abort only the message is logged, without the full exception.
            If Aborted Then
                LogError(ex.Message)
            Else
                LogException(ex)
                If ex.InnerException IsNot Nothing Then
                    LogException(ex.InnerException)
                End If
            End If
        Finally
            ' Runs whether or not a step threw, so either argument may be Nothing at this point.
            FinalizeExportBasedJob(oSnapInfo)
            FinalizeExportFileBasedJob(oObmenoFI)
        End Try
    End Sub
End Class
Public Class SSHBackupVMProcessor
    Inherits BaseBackupVMProcessor
    ''' <summary>
    ''' Called on each PrepareDestinationFile to get the remote base folder that the sub-location is
    ''' joined to.
    ''' </summary>
    Private m_fGetMountPoint As Func(Of String)
    Public Sub New(oJob As ObmenoJob, oVMInfo As VMInfo, oSession As XenAPI.Session, oSSHClient As SshClient, fGetMountPoint As Func(Of String), cancellationToken As Threading.CancellationToken)
        MyBase.New(oJob, oVMInfo, oSession, oSSHClient, cancellationToken)
        m_fGetMountPoint = fGetMountPoint
    End Sub
    Protected Overrides ReadOnly Property ActionVerb As String
        Get
            Return "Server Controlled Backup"
        End Get
    End Property
    Protected Overrides ReadOnly Property DestinationDisplayName As String
        Get
            Return m_oJob.Backup.BackupLocation
        End Get
    End Property
    ''' <summary>
    ''' Wraps the value in single quotes and turns each embedded quote into the sequence that
    ''' closes, escapes and reopens the quote. For example, a'b becomes 'a'\''b'. Nothing is treated
    ''' as an empty string and gives ''.
    ''' </summary>
    Private Shared Function QuoteShellArgument(sValue As String) As String
        Return "'" & If(sValue, "").Replace("'", "'\''") & "'"
    End Function
    ''' <summary>
    ''' Quotes everything up to and including the first #, and after it leaves only * and ? unquoted
    ''' so the shell expands them. For example, VM#*.xva becomes 'VM#'*'.xva'. With no # the whole
    ''' mask is quoted, so no wildcard in it is expanded.
    ''' </summary>
    Private Shared Function QuoteShellFileMask(sMask As String) As String
        sMask = If(sMask, "")
        Dim iHash As Integer = sMask.IndexOf("#"c)
        If iHash < 0 Then
            Return QuoteShellArgument(sMask)
        End If
        Dim oSB As New Text.StringBuilder(QuoteShellArgument(sMask.Substring(0, iHash + 1)))
        Dim oLiteral As New Text.StringBuilder()
        For Each c As Char In sMask.Substring(iHash + 1)
            If c = "*"c OrElse c = "?"c Then
                If oLiteral.Length > 0 Then
                    oSB.Append(QuoteShellArgument(oLiteral.ToString()))
                    oLiteral.Clear()
                End If
                oSB.Append(c)
            Else
                oLiteral.Append(c)
            End If
        Next
        If oLiteral.Length > 0 Then
            oSB.Append(QuoteShellArgument(oLiteral.ToString()))
        End If
        Return oSB.ToString()
    End Function
    Protected Overrides Function PrepareDestinationFile(sMachineLabel As String) As ObmenoFileInfo
        sMachineLabel = Files.FileHelpers.CleanFileName(sMachineLabel)
        Dim sDestFilePath As String
        Dim sDestFileName As String
        Dim sRawSubLocation As String = ObmenoFileInfo.ResolvePathTokens(m_oJob.Backup.BackupSubLocation, m_oVM, m_oJob)
        ' The resolved sub-location is joined to the mount point and then converted to a qualified
        ' UNIX path for the remote commands.
        sDestFilePath = IO.Path.Combine(m_fGetMountPoint.Invoke(), sRawSubLocation)
        sDestFilePath = General.UNIXifyPath(sDestFilePath)
        sDestFilePath = General.QualifyUNIXPath(sDestFilePath)
        'Make sure the path to write the file is created
        Dim oCommandMkPath As SshCommand = m_oSSHClient.RunCommand("mkdir -p " & QuoteShellArgument(sDestFilePath))
        ' A failed mkdir only logs a warning. The job goes on and fails later, during the transfer
        ' or the mv.
        If oCommandMkPath.ExitStatus <> 0 Then
            LogWarning(oCommandMkPath.Error)
        End If
        sDestFileName = ObmenoFileInfo.GenerateXVAFileName(sDestFilePath, sMachineLabel, False)
        Return New ObmenoFileInfo(sDestFileName)
    End Function
    Protected Overrides Function InternalGetLocalStream(oObmenoFI As ObmenoFileInfo) As IO.Stream
        ' The override of TransferCore in this class streams with curl on the remote host and does
        ' not call GetLocalStream.
        Throw New NotImplementedException()
    End Function
    Protected Overrides Sub PerformPreVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
        ' The pre-retention pass runs before any snapshot or transfer, so files are removed even
        ' if this backup then fails.
        If m_oJob.Backup.ApplyRetentionFirst Then
            EnforceRetentionPeriods(oObmenoFI, True)
        End If
    End Sub
    ''' <summary>
    ''' The export is written to ProcessingFile and renamed to ObmenoFile only here, after a
    ''' successful task. Post-retention runs after the rename, so the new file is counted among the
    ''' matches.
    ''' </summary>
    Protected Overrides Sub PerformPostVMProcessingTasks(oObmenoFI As ObmenoFileInfo)
        'Can't guarantee that this path does NOT have spaces.
        m_oSSHClient.RunCommand(String.Format("chmod 666 {0}", QuoteShellArgument(oObmenoFI.ProcessingFile)))
        Dim oCommandMv As SshCommand = m_oSSHClient.RunCommand(String.Format("mv {0} {1}", QuoteShellArgument(oObmenoFI.ProcessingFile), QuoteShellArgument(oObmenoFI.ObmenoFile)))
        ' A failed rename throws, so the post-retention pass is skipped and the processing file is
        ' left for FinalizeExportFileBasedJob to remove.
        If oCommandMv.ExitStatus <> 0 Then
            Throw New ApplicationException(oCommandMv.Error)
        End If
        If Not m_oJob.Backup.ApplyRetentionFirst Then
            EnforceRetentionPeriods(oObmenoFI, False)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the base version without calling it, because the files live on the remote host. The
    ''' size comes from the remote final file and is added only when it is above zero. The rm of the
    ''' processing file is not checked, so it is harmless after a successful mv.
    ''' </summary>
    Protected Overrides Sub FinalizeExportFileBasedJob(oObmenoFI As ObmenoFileInfo)
        If Not m_oSSHClient Is Nothing AndAlso Not oObmenoFI Is Nothing Then
            If m_oSSHClient.IsConnected Then
                Dim lSize As Long = m_oSSHClient.GetSSHFileSize(oObmenoFI.ObmenoFile)
                If lSize > 0 Then
                    m_oJob.Backup.LastBackupSize += lSize
                    LogInfo("Created  : " & IO.Path.GetFileName(oObmenoFI.ObmenoFile))
                    LogInfo("Size     : " & General.ReduceBytes(lSize, "0.00"))
                End If
                m_oSSHClient.RunCommand("rm " & QuoteShellArgument(oObmenoFI.ProcessingFile))
            End If
        End If
    End Sub
    Protected Overrides Function TransferCore(oObmenoFI As ObmenoFileInfo, oVMOrSnapInfo As VMOrSnapshotInfo) As XenAPI.Task
        Dim oTransferTask As XenAPI.Task
        Dim iXenPctDiskUsed As Integer
        'Get % of Used Space on XenServer
        iXenPctDiskUsed = GetXenPartitionUsedSpacePercentage()
        LogInfo("Root Partition on XenServer is at : " & iXenPctDiskUsed & "%")
        'Remove any partial backups from before
        m_oSSHClient.RunCommand("rm " & QuoteShellArgument(oObmenoFI.ProcessingFile))
        'Start Processing

        Dim iCompressionLevel As Integer = -1
        ' Stays at -1 unless client compression is on with a level of at least 0, and a level of 0
        ' is raised to 1. For example, CompressionLevel 0 gives 1, and 6 gives 6.
        If m_oJob.Backup.CompressAtClient = True AndAlso m_oJob.Backup.CompressionLevel > -1 Then
            iCompressionLevel = Math.Max(m_oJob.Backup.CompressionLevel, 1)
        End If
        RaiseVMAction("Generating Backup File [" & oObmenoFI.ObmenoFile & "]", True)
        Dim sVMExportURL As String = ServerTools.GetVMExportURL(m_oJob.SourceServer, m_oSession.uuid, oVMOrSnapInfo.UUID, m_oJob.VMs.CompressBeforeTransmit)
        ' The lambda runs the df query again each time it is called, so the stream manager gets a
        ' fresh percentage rather than the one logged above.
        oTransferTask = m_oStreamManager.CurlFileFromURL(m_oSession, m_oSSHClient, sVMExportURL, oObmenoFI.ProcessingFile, iCompressionLevel, Function() GetXenPartitionUsedSpacePercentage())

        Return oTransferTask
    End Function
    ''' <summary>
    ''' Parses the use% column of df for the root partition. For example, the line /dev/sda1 4.0G
    ''' 2.1G 1.7G 56% / gives 56. The result is 0 when the client is missing or disconnected, the
    ''' output is empty, or the token does not parse. Split on single spaces leaves empty tokens for
    ''' runs of spaces, and the % filter skips them.
    ''' </summary>
    Private Function GetXenPartitionUsedSpacePercentage() As Integer
        Dim iOutput As Integer = 0
        If Not m_oSSHClient Is Nothing Then
            If m_oSSHClient.IsConnected Then
                Dim oCommand As SshCommand = m_oSSHClient.RunCommand("df -h / | grep /")
                If Not oCommand.Result = "" Then
                    Dim aParts As String() = oCommand.Result.Split(" ")
                    Integer.TryParse(aParts.Where(Function(s) s.Contains("%")).SingleOrDefault().Replace("%", ""), iOutput)
                End If
            End If
        End If
        Return iOutput
    End Function
    ''' <summary>
    ''' Returns the number of files removed, or 0 when RetentionCount is 0 or less, which turns
    ''' retention off.
    ''' </summary>
    Private Function EnforceRetentionPeriods(oObmenoFI As ObmenoFileInfo, bIsPreRetention As Boolean) As Integer
        Dim sSearch As String
        Dim iDelete As Integer
        Dim iCurField As Integer
        If m_oJob.Backup.RetentionCount > 0 Then
            'Find all
            sSearch = oObmenoFI.GenerateObmenoFileMask()
            LogInfo("Enforcing Backup file retention...")
            LogInfo("Finding all Obmeno files matching [" & sSearch & "]")
            'Quote the literal parts so that only the wildcards after # are expanded
            Dim sUNIXClean As String
            sUNIXClean = oObmenoFI.BaseMachinePath.Replace("\", "/")
            Dim bReduceCount As Integer = 0
            ' A pre-retention pass keeps one slot free for the file that is about to be written.
            ' With RetentionCount 3 and 3 files found, the pre pass deletes 3 - (3 - 1) = 1. The
            ' post pass, which runs after the rename, deletes 4 - 3 = 1 when it finds 4 files.
            If bIsPreRetention Then
                bReduceCount = 1
            End If
            ' The quoted folder and the partly quoted mask sit next to each other, so the shell
            ' joins them into one argument while still expanding the unquoted wildcards.
            Dim currentFiles = m_oSSHClient.RunCommand("ls " & QuoteShellArgument(sUNIXClean & "/") & QuoteShellFileMask(sSearch))
            Dim aFiles As String() = currentFiles.Result.TrimEnd().Split(New Char() {Convert.ToChar(10)}, StringSplitOptions.RemoveEmptyEntries)
            ' The loop below deletes the first iDelete entries in the order that
            ' BackupDateComparer sets.
            Array.Sort(aFiles, New ObmenoFileInfo.BackupDateComparer())
            iDelete = aFiles.Length - (m_oJob.Backup.RetentionCount - bReduceCount)
            If iDelete > 0 Then
                LogInfo(aFiles.Count() & " matching VMs were found, " & m_oJob.Backup.RetentionCount & " are allowed. Retention Clean Up starting.")
                For iCurField = 0 To iDelete - 1
                    m_oSSHClient.RunCommand("rm " & QuoteShellArgument(aFiles(iCurField)))
                Next
            Else
                LogInfo("Clean up not required. Only " & aFiles.Length & " files were found, " & m_oJob.Backup.RetentionCount & " are allowed.")
            End If
            ' After the For loop iCurField equals iDelete, and it stays 0 when nothing was
            ' deleted, so the count logged here matches the files removed.
            LogInfo("Retention completed. Removed " & iCurField & " files.")
        End If
        Return iCurField
    End Function
End Class
End Namespace
