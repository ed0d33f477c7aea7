Imports System.IO
Imports Melvevan.Libraries.VelviTia
Imports Ionic.Zip
Imports XenAPI

Namespace Obmeno.Core
    ''' <summary>
    ''' Restores by streaming the file from the client into the Xen import handler, with a second,
    ''' differently copied run if the first produces no machine.
    ''' </summary>
    Public Class StandardRestoreProcessor
        Inherits BaseRestoreJobProcessor

        Private m_oRestoreZip As ZipFile

        Protected Overrides ReadOnly Property ActionVerb() As String
            Get
                Return "Restore"
            End Get
        End Property

        Protected Overrides ReadOnly Property HasFallbackProcessing() As Boolean
            Get
                '# A fallback run is available
                Return True
            End Get
        End Property

        Protected Overrides Sub InternalAbort()

            If m_oTaskRef IsNot Nothing Then
                Task.cancel(m_oSession, m_oTaskRef)
            End If

        End Sub

        ''' <summary>
        ''' A differential file is first merged into a temporary full image. The pre-existing
        ''' machine named sVMName is removed in the Finally block whether or not the restore
        ''' succeeded.
        ''' </summary>
        Protected Overrides Function RestoreMachine(ByVal sObmenoFile As String, ByVal bPreferredRun As Boolean, ByVal oSW As Stopwatch) As XenRef(Of VM)

            Dim oRestoredVMRef As XenRef(Of VM) = Nothing
            Dim sVMName As String

            '# Transient 
            Dim bIsLegacy As Boolean
            Dim oExistingRestoredVMRef As XenRef(Of VM)

            Try

                '# Create the Obmeno Info
                Dim oObmenoFI As ObmenoFileInfo = New ObmenoFileInfo(sObmenoFile)

                '# Establish identifiers
                sVMName = "Obmeno-" & oObmenoFI.BaseMachineLabel

                '# We're always uploading in this method
                m_oTaskRef = Task.create(m_oSession, "Uploading", "Upload Obmeno Backup.")

                '# We might have to merge an XDiff file - if this is the case then process it
                If oObmenoFI.IsDifferentialFile Then
                    sObmenoFile = PerformXDiffPatch(oObmenoFI)
                    ' Marks the merged file, not the user's backup, for deletion in the Finally
                    ' block.
                    bIsLegacy = True
                Else

                    '# Straight path
                    AddInfo("Selected file was not Differential. Skipping merge process.")

                End If

                '# Is there anthing pre-existing?
                oExistingRestoredVMRef = ManagePreExistingMachine(m_oSSHClient, m_oSession, sVMName, False)

                '# Safe online Import
                SafelyStreamData(sObmenoFile, bPreferredRun)

                ' Errors inside SafelyStreamData are logged and swallowed, so the task status
                ' below decides the outcome.
                Threading.Thread.Sleep(1000)

                '# The completed task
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

                '# There is no guarantee that this method will even return
                oRestoredVMRef = Nothing

                '# Clean up the broken Restore Machine
                Dim oFailedVM As XenRef(Of VM) = FindVMRef(m_oSession, sVMName)
                If oFailedVM IsNot Nothing Then
                    RaiseUpdate("Removing Failed Failed Machine...", True)
                    KillVMAndStorage(m_oSSHClient, m_oSession, oFailedVM, True, False)
                End If

                '# If there is a failure here, then the Machine could not have been operatable
                If Abort Then
                    ' An abort is logged as a plain error rather than as an exception.
                    AddError(ex.Message)
                Else
                    AddException(ex.Message)
                End If

            Finally

                '# Remove the temporary merged file if one was created
                If bIsLegacy Then
                    AddInfo("Removing temp merge file [" & sObmenoFile & "]")
                    ' sObmenoFile here holds the merged temporary path returned by
                    ' PerformXDiffPatch.
                    File.Delete(sObmenoFile)
                End If

                '# Kill the Pre-existing Machine
                If oExistingRestoredVMRef IsNot Nothing Then
                    RaiseUpdate("Removing Pre-existing Machine...", True)
                    KillVMAndStorage(m_oSSHClient, m_oSession, oExistingRestoredVMRef, True, False)
                End If

            End Try


            Return oRestoredVMRef

        End Function

        #Region "Direct Fan in Out"
        ''' <summary>
        ''' Copies the local file into the Xen import stream. Exceptions are logged but not
        ''' rethrown, and the progress tracker is always finished.
        ''' </summary>
        Private Sub SafelyStreamData(ByVal sObmenoFile As String, ByVal bPreferredRun As Boolean)

            '# Create the progress tracking object
            Dim oProgress As ProgressStatistic = CreateProgressStats(Nothing)

            Try

                '# known length of the imported VM
                Dim lLength As Long

                '# The range of the stream depends on if the file is Legacy.
                Using oStream As Stream = GetLocalStream(sObmenoFile, m_sMachine, lLength)

                    oProgress.TotalBytesToTranfer = lLength

                    '# Perform the Import
                    Using oXenStream As Stream = GetImportHTTPStream(m_oSession, m_oTaskRef.opaque_ref, m_oJob.Restore.StorageId, m_oJob.Restore.WithRestore)

                        RaiseUpdate("Uploading...", True)
                        AddInfo("Starting upload of [" & sObmenoFile & "]")

                        '# This is the preferred call configuration
                        If bPreferredRun Then
                            ' Argument order is target then source; the fallback below takes the
                            ' source first. Progress is reported at 0.3 second intervals.
                            StreamHelper.CopyFrom(oXenStream, oStream, New CopyFromArguments(AddressOf oProgress.ProgressChange, TimeSpan.FromSeconds(0.3)) With {.StopEvent = m_AbortEvent})

                        Else

                            '# Straight path
                            RaiseVMProgress(oProgress)
                            HTTP.CopyStream(oStream, oXenStream, Sub(bytes As Long) oProgress.ProgressChange(bytes, oStream.Position, lLength), Function() Abort)

                        End If

                    End Using

                End Using

            Catch ex As Exception

                If Abort Then
                    AddError(ex.Message)
                Else
                    AddException(ex.Message)
                End If

            Finally
                If m_oRestoreZip IsNot Nothing Then
                    m_oRestoreZip.Dispose()
                    m_oRestoreZip = Nothing
                End If

                '# Update the source stream position
                oProgress.Finish()

            End Try

        End Sub
        
        ''' <summary>
        ''' Returns an open stream over the image and its uncompressed length through
        ''' lContentLength; sMachine receives the machine name. The caller disposes the stream.
        ''' </summary>
        Private Function GetLocalStream(ByVal sObmenoFile As String, ByRef sMachine As String, ByRef lContentLength As Long) As Stream

            Dim oStream As Stream = Nothing

            '# This is the new way of working, if smooth streaming is ever to work 
            If Path.GetExtension(sObmenoFile).ToLower = ".obmeno".ToLower Then

                '# Get the zip file
                Dim oZipFile As New ZipFile(sObmenoFile)
                m_oRestoreZip = oZipFile

                '# First entry is the desired one
                Dim oZipEntry As ZipEntry = oZipFile.Entries(0)

                ' The entry's uncompressed size is used because the server receives the unpacked
                ' image.
                lContentLength = oZipEntry.UncompressedSize

                '# Explicitly disable parallel deflating
                oZipFile.ParallelDeflateThreshold = 0
                sMachine = oZipEntry.FileName

                '# Get the reader
                oStream = oZipEntry.OpenReader()

            Else

                '# It's a plain and simple xva or xva.gz file - ie use the legacy approach
                Dim sFileName As String = Path.GetFileName(sObmenoFile)
                Dim i As Integer = sFileName.IndexOf("#")

                ' Everything before the first '#' of the file name is kept, so C:\b\Web#1.xva
                ' gives Web.
                If i <> -1 Then
                    sMachine = sFileName.Substring(0, i)
                Else
                    sMachine = Path.GetFileNameWithoutExtension(sObmenoFile)
                End If

                oStream = File.OpenRead(sObmenoFile)
                lContentLength = oStream.Length

            End If

            Return oStream

        End Function
        #End Region

        #Region " Pre Process Manager "

        Private Function PerformXDiffPatch(ByVal oObmenoFI As ObmenoFileInfo) As String

            '# Notify the user
            AddInfo("Selected file was Differential. Starting merge process....")

            '# Find the master file that the differential file was made against
            Dim sMasterObmenoFile As String = oObmenoFI.GetObmenoMaster(oObmenoFI.ObmenoFile)

            ' An empty result means no master was found.
            If sMasterObmenoFile = "" Then
                Throw New ApplicationException("The Master file for XDiff file [" & oObmenoFI.ObmenoFile & "] cannot be found in [" & oObmenoFI.BaseMachinePath & "]")
            End If

            '# Make a spare file to dump the output into - we will use this to restore our backup
            Dim sTmpMerged As String = Path.Combine(m_oJob.Restore.TempFolder, "MergedXVA.processing")

            '# Locate the XDelta executable and build its arguments
            Dim sPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Globals.GetXDeltaEXE)
            ' Paths are wrapped in double quotes so spaces survive; -d decodes the delta in the
            ' second path against the master given with -s, writing into sTmpMerged.
            Dim sArgs As String = " -vv -d -s """ & sMasterObmenoFile & """ """ & oObmenoFI.ObmenoFile & """ """ & sTmpMerged & """"

            RaiseUpdate("Generating Merged File. This may take some time...", True)
            AddInfo("Generating Merged File [" & sTmpMerged & " ]. Args : " & sArgs)

            '# Run the merge
            General.ShellandWait(sPath, sArgs, True, Nothing, Nothing, True)

            '# Notify
            AddInfo("Merge process complete.")

            ' The merged file has a fixed name in TempFolder; the caller deletes it once the
            ' restore ends.
            Return sTmpMerged

        End Function
        #End Region

    End Class
End Namespace
