' Restores a VM by having the SSH host decompress the backup file where it is stored and then send
' the resulting xva to the XenAPI import URL. InternalRestoreMachine sets the target name and
' shuts down any VM that already has it. It calls DoLegacyDecompression to produce a temporary xva
' when needed, then uploads the file and finalizes the import. The Finally block deletes the
' temporary xva and removes the restore mount point. Failures are logged and reported as a Nothing
' result, not thrown.
Imports System.Linq
Imports System.Threading
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Renci.SshNet
Imports XenAPI
Imports Obmeno.Core.Jobs.ObmenoJob

Namespace Obmeno.Core
Public Class SSHRestoreVMProcessor : Inherits BaseVMRestoreProcessor

#Region "Constants"

    Public Const RESTORE_MOUNT_POINT As String = "/mnt/obmeno-restore-mount"

#End Region

#Region "Constructor"

    Public Sub New(oJob As Jobs.ObmenoJob,
                   oSession As Session,
                   oSSHClient As SshClient,
                   cancellationToken As Threading.CancellationToken)

        MyBase.New(oJob, oSession, oSSHClient, cancellationToken)
    End Sub

#End Region

#Region "Protected Friend"

    Protected Overrides ReadOnly Property ActionVerb As String
        Get
            Return "Server Controlled Restore"
        End Get
    End Property

    Protected Overrides Function InternalRestoreMachine(sObmenoFile As String) As XenRef(Of VM)

        Dim bCleanUpXVAFile As Boolean
        Dim xResult As XenRef(Of VM) = Nothing
        Dim xExistingMachine As XenRef(Of VM) = Nothing
        Dim oObmenoFI As ObmenoFileInfo
        Dim sXVAFileToImport As String = String.Empty
        Dim oImportTask As XenAPI.Task = Nothing

        Try
            oObmenoFI = New ObmenoFileInfo(sObmenoFile)
            Dim sRestoredName As String = "ObmenoRestore-" & m_oJob.UniqueID & "-" & oObmenoFI.BaseMachineLabel

            ' Without a configured name, the target label is derived from the backup's base
            ' machine label; for example, "web01" gives "ObmenoRestore-web01".
            If String.IsNullOrEmpty(m_oJob.Restore.RestoredVMName) Then
                m_oJob.Restore.RestoredVMName = "ObmenoRestore-" & oObmenoFI.BaseMachineLabel
            End If
            ' DoLegacyDecompression's find command searches for this machine name, so it must be
            ' set before decompression.
            m_oVMStatus.MachineName = oObmenoFI.BaseMachineLabel
            ' By default the file is imported as-is; DoLegacyDecompression replaces this path with
            ' the temporary file when it unpacks.
            sXVAFileToImport = sObmenoFile

            xExistingMachine = FindVMRef(m_oSession, m_oJob.Restore.RestoredVMName)
            If xExistingMachine IsNot Nothing Then
                ' The existing VM is only shut down here, not removed.
                SafeShutdown(m_oSession, xExistingMachine.opaque_ref, True)
            End If

            DoLegacyDecompression(sObmenoFile, oObmenoFI, sXVAFileToImport, bCleanUpXVAFile)

            RaiseVMAction("Starting Transfer of " & sXVAFileToImport, True)

            Dim sUploadURL = ServerTools.GetVMImportURL(m_oJob.SourceServer, m_oSession.uuid, m_oJob.Restore.StorageId, m_oJob.Restore.Preserve)

            oImportTask = m_oStreamManager.CurlFileToURL(m_oSession, m_oSSHClient, sUploadURL, sXVAFileToImport)

            Select Case oImportTask.status
                Case task_status_type.cancelled
                    Throw New ApplicationException("User Aborted the Restore at " & DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToShortTimeString())
                Case task_status_type.failure
                    Throw New ApplicationException(String.Join(Environment.NewLine, oImportTask.error_info))
                Case task_status_type.success
                    xResult = PerformRestoreFinalization(oImportTask, sObmenoFile)
            End Select

        Catch ex As Exception
            xResult = Nothing
            ' oImportTask is still Nothing when the failure happened before the upload.
            CleanUpFailedRestore(m_oSession, oImportTask)
            If Me.Aborted Then
                LogError(ex.Message)
            Else
                LogException(ex.Message)
            End If

        Finally

            ' Cleanup needs an SSH client. The temporary xva is deleted only when decompression
            ' created it, so a file imported as-is is never removed.
            If m_oSSHClient IsNot Nothing Then
                If bCleanUpXVAFile Then
                    LogInfo("Removing temp decmpression file [" & sXVAFileToImport & "]")
                    m_oSSHClient.RunCommand($"rm -f {ShellQuote(sXVAFileToImport)}")
                End If
                KillMount()
            End If

        End Try

        Return xResult
    End Function

#End Region

#Region "Private"

    ''' <summary>
    ''' Only .xva.gz and .obmeno files are unpacked, matched case-insensitively; anything else
    ''' imports as-is. Output goes to XVAImportTmp.xva in the machine's folder, with backslashes
    ''' turned into forward slashes.
    ''' </summary>
    Private Sub DoLegacyDecompression(sObmenoFile As String, oObmenoFI As ObmenoFileInfo, ByRef sXVAFileToImport As String, ByRef bCleanUpXVAFile As Boolean)

        Dim cmdResult As SshCommand
        If sObmenoFile.ToLower.EndsWith(".xva.gz".ToLower()) OrElse
           sObmenoFile.ToLower.EndsWith(".obmeno".ToLower()) Then


            ' Backslashes become forward slashes for the remote shell; for example,
            ' "\\backups\web01" becomes "//backups/web01/".
            Dim sBaseRemotePath = oObmenoFI.BaseMachinePath.Replace("\", "/") & "/"
            sXVAFileToImport = sBaseRemotePath & "XVAImportTmp.xva"

            RaiseVMAction("Decompressing...", True)
            LogInfo("Decompressing : " & sObmenoFile)

            If sObmenoFile.ToLower.EndsWith(".xva.gz".ToLower()) Then
                ' gunzip -c writes to stdout, which is redirected into the temporary xva, so the
                ' source archive is left in place.
                cmdResult = m_oSSHClient.RunCommand($"gunzip -c --force  --name {ShellQuote(sObmenoFile)} > {ShellQuote(sXVAFileToImport)}")
                If cmdResult.ExitStatus <> 0 Then
                    Throw New ApplicationException("Error extracting compressed file (Tried GZip). Details : " & cmdResult.Error)
                End If
            Else
                ' The .obmeno branch extracts a bzip2 tar (tar -j) into a fresh temp folder, then
                ' finds the machine's xva and moves it out.
                Dim sTempFolder = sBaseRemotePath & "xackuptmp"

                'First delete any existing temp folder
                cmdResult = m_oSSHClient.RunCommand($"rm -rf {ShellQuote(sTempFolder)}")
                'Then create it
                cmdResult = m_oSSHClient.RunCommand($"mkdir {ShellQuote(sTempFolder)}")
                If cmdResult.ExitStatus <> 0 Then
                    Throw New ApplicationException("Failed to create Temp folder. Details : " & cmdResult.Error)
                End If


                cmdResult = m_oSSHClient.RunCommand($"tar -mxjf {ShellQuote(sObmenoFile)} --overwrite -C {ShellQuote(sTempFolder)}")
                If cmdResult.ExitStatus <> 0 Then
                    Throw New ApplicationException("Error extracting compressed file (Tried Tar). Details : " & cmdResult.Error)
                End If

                ' The search covers only the temp folder, for
                ' <MachineName>.xva.
                cmdResult = m_oSSHClient.RunCommand($"find {ShellQuote(sTempFolder)} -name {ShellQuote(m_oVMStatus.MachineName & ".xva")}")
                ' find exits 0 even when no file matches; the empty result then makes the mv below
                ' fail.
                If cmdResult.ExitStatus <> 0 Then
                    Throw New ApplicationException("Could not find the extracted file. Details : " & cmdResult.Error)
                End If
                'Move it up a directory and set it up for deletion in the finally block
                cmdResult = m_oSSHClient.RunCommand($"mv {ShellQuote(cmdResult.Result.Trim())} {ShellQuote(sXVAFileToImport)}")
                If cmdResult.ExitStatus <> 0 Then
                    Throw New ApplicationException("Failed to move the Extracted file. Details : " & cmdResult.Error)
                End If
                'Delete the temp folder
                cmdResult = m_oSSHClient.RunCommand($"rm -rf {ShellQuote(sTempFolder)}")
                If cmdResult.ExitStatus <> 0 Then
                    ' A leftover temp folder only produces a warning, because the xva has already
                    ' been moved out, and the next run's rm -rf clears it.
                    LogWarning("Failed to remove the Temp folder. Details : " & cmdResult.Error)
                End If
            End If

            LogInfo("Finished Decompressing")

            ' This is set only after every step succeeds. After an earlier exception it stays
            ' False, so the Finally block does not delete the partial file.
            bCleanUpXVAFile = True
        End If

    End Sub

    Private Shared Function ShellQuote(sValue As String) As String
        ' Wraps the value in single quotes and turns each embedded quote into '\'' so that the
        ' shell sees one literal word; for example, it's becomes 'it'\''s', and Nothing becomes
        ' ''.
        Return "'" & If(sValue, String.Empty).Replace("'", "'\''") & "'"
    End Function

    Private Sub KillMount()
        Dim sMount = RESTORE_MOUNT_POINT

        ' The umount and rmdir results are ignored, so cleanup goes ahead whether or not the mount
        ' point exists.
        m_oSSHClient.RunCommand("umount " & sMount)
        m_oSSHClient.RunCommand("rmdir " & sMount)
    End Sub


#End Region

End Class
End Namespace
