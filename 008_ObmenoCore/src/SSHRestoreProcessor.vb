Imports Melvevan.Libraries.VelviTia
Imports Renci.SshNet
Imports XenAPI

Namespace Obmeno.Core
    ''' <summary>
    ''' Restores by having the server upload the file itself with curl over SSH, so the backup never
    ''' passes through the client. Only one run is made because HasFallbackProcessing is False.
    ''' </summary>
    Public Class SSHRestoreProcessor
        Inherits BaseRestoreJobProcessor

        Public Const RESTORE_MOUNT_POINT As String = "/mnt/obmeno-restore-mount"

        Protected m_oTmrProgress As Timers.Timer

        Protected Overrides ReadOnly Property ActionVerb() As String
            Get
                Return "Server Controlled Restore"
            End Get
        End Property

        Protected Overrides ReadOnly Property HasFallbackProcessing() As Boolean
            Get
                '# We won't do it any other way
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Cancelling the task makes the restore end with cancelled status, which RestoreMachine
        ''' turns into an abort error. Stopping the timer ends progress polling.
        ''' </summary>
        Protected Overrides Sub InternalAbort()

            If m_oTaskRef IsNot Nothing Then
                Task.cancel(m_oSession, m_oTaskRef)
            End If

            If m_oTmrProgress IsNot Nothing Then
                m_oTmrProgress.Stop()
            End If

        End Sub

        Protected Overrides Function RestoreMachine(ByVal sObmenoFile As String, ByVal bPreferredRun As Boolean, ByVal oSW As System.Diagnostics.Stopwatch) As XenRef(Of VM)

            Dim oRestoredVMRef As XenRef(Of VM) = Nothing
            Dim sVMName As String

            '# Transient 
            Dim lXVASizeBytes As Long
            Dim sXVAFileToImport As String
            Dim bIsLegacy As Boolean
            Dim oExistingRestoredVMRef As XenRef(Of VM)

            Try

                '# Create the Obmeno Info
                Dim oObmenoFI As ObmenoFileInfo = New ObmenoFileInfo(sObmenoFile)
                ' Must be set before DoLegacyDecompression, which searches for m_sMachine & ".xva"
                ' among the extracted files.
                m_sMachine = oObmenoFI.BaseMachineLabel '(never append the guid to this machine) - This gets used in the processor lower down

                '# Establish identifiers
                sVMName = "Obmeno-" & oObmenoFI.BaseMachineLabel
                ' Replaced by the path of a temporary file when DoLegacyDecompression unpacks a
                ' legacy archive.
                sXVAFileToImport = sObmenoFile

                '# We're always uploading in this method
                m_oTaskRef = Task.create(m_oSession, "Restoring", "Obmeno Restoration.")

                '# Step 1: Destroy any old version of this VM/Machine (We are willingly overwriting it
                oExistingRestoredVMRef = FindVMRef(m_oSession, sVMName)
                If oExistingRestoredVMRef IsNot Nothing Then
                    SafeShutdown(m_oSession, oExistingRestoredVMRef, True)
                End If

                '# If the file is legacy - decompress it on the server to a temp location. Ugh! - Well, we are in SSH here...
                DoLegacyDecompression(sObmenoFile, oObmenoFI, sXVAFileToImport, bIsLegacy)

                '# Get the XVA file size for progress reporting
                lXVASizeBytes = ServerTools.GetSSHFileSize(m_oSSHClient, sXVAFileToImport)

                '# Dream of the progress tracker
                Dim oProgress As ProgressStatistic = CreateProgressStats(Nothing)

                '# Create and Setup the Progress reporting timer so that progress will be reported to the User
                m_oTmrProgress = New System.Timers.Timer(2000)
                ' Polls the Xen task every two seconds. Task progress is a fraction from 0 to 1,
                ' so a 10,000,000,000 byte file at 0.25 reports 2,500,000,000 bytes. Errors are
                ' swallowed so a missed poll never stops the restore.
                AddHandler m_oTmrProgress.Elapsed, Sub()
                                                       '# Throws exceptions if the master host is no longer reachable or something like that
                                                       Try

                                                           '# Store the current % complete
                                                           Dim dPerComplete As Double = Task.get_progress(m_oSession, m_oTaskRef)

                                                           '# Divide the filesize by the progress to come up with the uploaded bytes
                                                           Dim lUploadedBytes As Long = 0
                                                           If dPerComplete > 0 Then
                                                               lUploadedBytes = CLng(lXVASizeBytes * dPerComplete)
                                                           End If

                                                           oProgress.ProgressChange(lUploadedBytes, lUploadedBytes, lXVASizeBytes)

                                                       Catch ex As Exception
                                                       End Try
                                                   End Sub

                '# Generate the new, explicit, import call. note that we specify no compression 
                Dim sImportUrl As String = ServerTools.GetImportHTTPStreamURL(m_oSession.Url, m_oSession.uuid, m_oTaskRef.opaque_ref, m_oJob.Restore.StorageId, m_oJob.Restore.WithRestore)

                '# Strip the Transfer-Encoding header out
                Dim strLocCurlFmt As String = "curl -s -H 'Transfer-Encoding:' -k -T {0} {1}"
                ' The empty 'Transfer-Encoding:' header makes curl omit that header, and -T sends
                ' the file as the request body. Both values are quoted for the remote shell.
                Dim oCmd As SshCommand = m_oSSHClient.CreateCommand(String.Format(strLocCurlFmt, QuoteShellArgument(sXVAFileToImport), QuoteShellArgument(sImportUrl)))

                '# Blast it
                RaiseVMProgress(oProgress)
                RaiseUpdate("Restoring...", True)

                ' The callback disables the timer once the remote command finishes, so polling
                ' stops with the upload.
                Dim oAR As IAsyncResult = oCmd.BeginExecute(Sub() m_oTmrProgress.Enabled = False)

                Threading.Thread.Sleep(2000)
                m_oTmrProgress.Start()

                '# Go Go Go
                oCmd.EndExecute(oAR)
                m_oTmrProgress.Stop()

                '# Update the source stream position
                oProgress.Finish()

                PostCommandResults(oCmd)

                ' The outcome is taken from the task status; any status other than cancelled,
                ' failure or success leaves the result Nothing.
                Dim oTask As Task = ServerTools.GetCompletedTask(m_oSession, m_oTaskRef)
                AddInfo("Direct Restore Result is : " & oTask.status.ToString)

                '# Check for and Act on Abort condition
                Select Case oTask.status
                    Case task_status_type.cancelled
                        Throw New ApplicationException("User Aborted the Restore at " & Date.Now.ToShortDateString & " " & Date.Now.ToShortTimeString)
                    Case task_status_type.failure
                        Throw New ApplicationException(String.Join(Environment.NewLine, oTask.error_info))
                    Case task_status_type.success
                        oRestoredVMRef = PerformRestoreFinalization(oTask, sObmenoFile, sVMName)
                End Select

            Catch ex As Exception

                ' On any failure the method returns Nothing and logs the error instead of
                ' rethrowing, so InternalProcessJob sees a failed run.
                oRestoredVMRef = Nothing

                '# Clean up the broken Restore Machine
                Dim oFailedVM As XenRef(Of VM) = FindVMRef(m_oSession, sVMName)
                ' Whatever machine now carries sVMName is destroyed along with its storage.
                If oFailedVM IsNot Nothing Then
                    RaiseUpdate("Removing Failed Machine...", True)
                    KillVMAndStorage(m_oSSHClient, m_oSession, oFailedVM, True, False)
                End If

                '# If there is a failure here, then the Machine could not have been operatable, so we don't 
                '# set m_oStoredVMRef
                AddError(ex.Message)

            Finally

                If m_oTmrProgress IsNot Nothing Then
                    m_oTmrProgress.Dispose()
                End If

                '# If we were using a temp mount, let's remove it
                If m_oSSHClient IsNot Nothing Then

                    ' Only a file unpacked by DoLegacyDecompression is deleted; the user's backup
                    ' file is never removed here.
                    If bIsLegacy Then
                        AddInfo("Removing temp decmpression file [" & sXVAFileToImport & "]")
                        m_oSSHClient.RunCommand(String.Format("rm -f {0}", QuoteShellArgument(sXVAFileToImport)))
                    End If

                    '# Kill the Mounted Storage
                    KillMount()

                End If

            End Try

            Return oRestoredVMRef

        End Function
        ''' <summary>
        ''' Unpacks .xva.gz and .obmeno files on the server into XVAImportTmp.xva in the backup's
        ''' folder, points sXVAFileToImport at it and sets bCleanUpXVAFile so the caller deletes it.
        ''' Any other file is left alone and both ByRef values keep what the caller passed.
        ''' </summary>
        Private Sub DoLegacyDecompression(ByVal sObmenoFile As String, ByVal oObmenoFI As ObmenoFileInfo, ByRef sXVAFileToImport As String, ByRef bCleanUpXVAFile As Boolean)

            '# We need to decompress the VM image a bit differently than the original backup operation because we cant be sure that the client has the local resources
            '# to decompress the files. As such, we will very carefully do it on the server
            If sObmenoFile.ToLower.EndsWith(".xva.gz".ToLower) OrElse sObmenoFile.ToLower.EndsWith(".obmeno".ToLower) Then
                Dim oSSHCmd As Renci.SshNet.SshCommand
                ' Backslashes become forward slashes so the path works in the remote shell.
                Dim sLocalRestorePath As String = oObmenoFI.BaseMachinePath.Replace("\", "/") & "/"
                sXVAFileToImport = sLocalRestorePath & "XVAImportTmp.xva"

                '# We need to de-compress slightly differently at the server - extraction with tar causes an issue in Xen
                RaiseUpdate("Decompressing...", True)

                '# Extract zip file to same folder - it will have a default name that we will cater to 
                '# when we extract it.
                AddInfo("Decompressing : " & sObmenoFile)

                Dim strLocWorking As String

                '# Decide how or whether to decompress. this can be removed when we drop support for the older method of compression
                If sObmenoFile.ToLower.EndsWith(".xva.gz".ToLower) Then

                    '# Technically, this option is no longer valid as any connectors connected with version 1.0.0.44 will no compress in this mode
                    '# provided for backward compatibilty only
                    oSSHCmd = m_oSSHClient.RunCommand(String.Format("gunzip -c --force  --name {0} > {1}", QuoteShellArgument(sObmenoFile), QuoteShellArgument(sXVAFileToImport)))

                    If oSSHCmd.ExitStatus <> 0 Then Throw New ApplicationException("Error extracting compressed file (Tried GZip). Details : " & oSSHCmd.Error)

                Else

                    '# This block is why we have had so many issues with large file support - the decompression, while still needed no longer should be so sensitive
                    '# There was an error somewhere on the initial legacy approach.

                    '# Extract it
                    '# This require a temp decmpression area on the machine
                    strLocWorking = sLocalRestorePath & "xackuptmp"

                    '# Create the temp Folder
                    oSSHCmd = m_oSSHClient.RunCommand(String.Format("rm -rf {0}", QuoteShellArgument(strLocWorking)))
                    ' The folder is removed first so mkdir does not fail on one left behind by an
                    ' earlier run.
                    oSSHCmd = m_oSSHClient.RunCommand(String.Format("mkdir {0}", QuoteShellArgument(strLocWorking)))

                    If oSSHCmd.ExitStatus <> 0 Then Throw New ApplicationException("Failed to create Temp folder. Details : " & oSSHCmd.Error)

                    '# Extract the Backup
                    oSSHCmd = m_oSSHClient.RunCommand(String.Format("tar -mxjf {0} --overwrite -C {1}", QuoteShellArgument(sObmenoFile), QuoteShellArgument(strLocWorking)))

                    If oSSHCmd.ExitStatus <> 0 Then Throw New ApplicationException("Error extracting compressed file (Tried Tar). Details : " & oSSHCmd.Error)

                    '# Find the Name of the XVA file - tar will honour the UNC Path contained in the archive
                    oSSHCmd = m_oSSHClient.RunCommand(String.Format("find {0} -name {1}", QuoteShellArgument(strLocWorking), QuoteShellArgument(m_sMachine & ".xva")))

                    ' find also exits 0 when nothing matches; the empty result then makes mv fail
                    ' below.
                    If oSSHCmd.ExitStatus <> 0 Then Throw New ApplicationException("Could not find the extracted file. Details : " & oSSHCmd.Error)

                    '# Move the Image file out of the mess
                    oSSHCmd = m_oSSHClient.RunCommand(String.Format("mv {0} {1}", QuoteShellArgument(oSSHCmd.Result.Trim), QuoteShellArgument(sXVAFileToImport)))

                    If oSSHCmd.ExitStatus <> 0 Then Throw New ApplicationException("Failed to move the Extracted file. Details : " & oSSHCmd.Error)

                    '# Finally, remove the Folder
                    oSSHCmd = m_oSSHClient.RunCommand(String.Format("rm -rf {0}", QuoteShellArgument(strLocWorking)))

                    ' Leftover temp files only warrant a warning; the extracted image is already
                    ' in place.
                    If oSSHCmd.ExitStatus <> 0 Then AddWarning("Failed to remove the Temp folder. Details : " & oSSHCmd.Error)

                End If

                '# Finally, done we are (unicycle rider exits the park)
                AddInfo("Finished Decompressing")

                '# Flag the XVA file for cleanup and perform it at the end
                bCleanUpXVAFile = True

            End If

        End Sub

        ''' <summary>
        ''' The exit status of both commands is ignored, so a failed unmount does not change the
        ''' restore result.
        ''' </summary>
        Private Sub KillMount()

            '# Destroy the working folder
            Dim strMountPoint As String = RESTORE_MOUNT_POINT

            'Umount
            m_oSSHClient.RunCommand("umount " & strMountPoint)

            'Rmdir
            m_oSSHClient.RunCommand("rmdir " & strMountPoint)

        End Sub

        '# Wraps a value in single quotes so that the remote shell takes it literally
        Private Shared Function QuoteShellArgument(ByVal sValue As String) As String
            ' Each embedded quote is closed, escaped and reopened: it's becomes 'it'\''s', and
            ' Nothing becomes ''.
            Return "'" & If(sValue, "").Replace("'", "'\''") & "'"
        End Function

    End Class
End Namespace
