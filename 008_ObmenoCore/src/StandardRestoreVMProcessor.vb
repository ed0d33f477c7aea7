' Restores a virtual machine from a backup file by streaming it to the server's import URL and
' then finalizing the import task. InternalRestoreMachine drives the flow. A differential file is
' first merged with its master by an external delta tool into a temp file. Any machine left from
' an earlier attempt is handled next. GetLocalStream then opens either the first entry of a
' .obmeno archive or the raw file. The import task's status decides between finalization and an
' error. The archive opened by GetLocalStream is kept in a field so the Finally block can dispose
' it, and that block also deletes the merge temp file and removes the pre-existing machine.
Imports XenAPI
Imports System.IO
Imports Ionic.Zip
Imports System.Threading
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Renci.SshNet
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core

    Public Class StandardRestoreVMProcessor
        Inherits BaseVMRestoreProcessor

        ''' <summary>
        ''' Holds the archive opened in GetLocalStream, since the entry reader handed to the import
        ''' reads from it; it is disposed and cleared in InternalRestoreMachine's Finally block.
        ''' </summary>
        Private m_oRestoreZip As ZipFile

#Region "Constructors"

        Public Sub New(oJob As ObmenoJob, oSession As Session, oSSHClient As SshClient, cancellationToken As CancellationToken)
            MyBase.New(oJob, oSession, oSSHClient, cancellationToken)
            'default constructor
        End Sub

#End Region 'Constructors

#Region "Properties"

        Protected Overrides ReadOnly Property ActionVerb As String
            Get
                Return "Restore"
            End Get
        End Property

#End Region 'Properties

#Region "Methods"

        ''' <summary>
        ''' Exceptions are caught and logged, not rethrown, so every failure path returns Nothing to
        ''' the caller.
        ''' </summary>
        Protected Overrides Function InternalRestoreMachine(sObmenoFile As String) As XenRef(Of VM)
            Dim bMergedXVA As Boolean
            Dim bNewVMCreatedByLiveWindowsImportProcess As Boolean = False
            Dim sRestoredVM As String
            Dim VMRef As XenRef(Of VM) = Nothing
            Dim oPreExistingVMRef As XenRef(Of VM) = Nothing
            Dim tskImport As XenAPI.Task = Nothing
            Dim URL As String
            Dim oObmenoFI As ObmenoFileInfo

            Try

                oObmenoFI = New ObmenoFileInfo(sObmenoFile)

                ' Working name tied to this job, e.g. UniqueID 7 and label "web" give
                ' "ObmenoRestore-7-web"; it is used to look up a machine left by an earlier
                ' attempt.
                sRestoredVM = "ObmenoRestore-" & m_oJob.UniqueID & "-" & oObmenoFI.BaseMachineLabel

                ' Only a blank configured name is replaced, and the default omits the job ID.
                If String.IsNullOrEmpty(m_oJob.Restore.RestoredVMName) Then
                    m_oJob.Restore.RestoredVMName = "ObmenoRestore-" & oObmenoFI.BaseMachineLabel
                End If

                If oObmenoFI.IsDifferentialFile Then
                    ' From here on sObmenoFile points at the merged temp file, so both the stream
                    ' and finalization use the merged data.
                    sObmenoFile = PerformXDiffPatch(oObmenoFI)
                    bMergedXVA = True
                Else
                    LogInfo("Selected file was not Differential. Skipping merge process.")
                    bMergedXVA = False
                End If

                ' A reference returned here is removed in the Finally block, whether the import
                ' succeeded or failed.
                oPreExistingVMRef = ManagePreExistingMachine(m_oSession, sRestoredVM, bNewVMCreatedByLiveWindowsImportProcess)

                URL = ServerTools.GetVMImportURL(m_oJob.SourceServer, m_oSession.uuid, m_oJob.Restore.StorageId, m_oJob.Restore.Preserve)

                ' The Using block closes the stream once the import call returns, but the archive
                ' behind it stays open until the Finally block.
                Using VMStream As Stream = GetLocalStream(sObmenoFile, m_oVMStatus.MachineName)
                    tskImport = m_oStreamManager.ImportStreamToURL(m_oSession, URL, VMStream)
                End Using

                ' Any status other than these three leaves VMRef as Nothing.
                Select Case tskImport.status
                    Case XenAPI.task_status_type.cancelled
                        Throw New ApplicationException("User Aborted the Restore at " & Date.Now.ToShortDateString & " " & DateTime.Now.ToShortTimeString)
                    Case XenAPI.task_status_type.failure
                        Throw New ApplicationException(String.Join(Environment.NewLine, tskImport.error_info))
                    Case XenAPI.task_status_type.success
                        VMRef = PerformRestoreFinalization(tskImport, sObmenoFile)
                End Select

            Catch ex As Exception
                VMRef = Nothing
                ' tskImport is still Nothing when the failure happened before the import started.
                CleanUpFailedRestore(m_oSession, tskImport)

                ' A user abort is logged as a plain error rather than as an exception.
                If Aborted Then
                    LogError(ex.Message)
                Else
                    LogException(ex.Message)
                End If

            Finally

                If m_oRestoreZip IsNot Nothing Then
                    m_oRestoreZip.Dispose()
                    m_oRestoreZip = Nothing
                End If

                ' sObmenoFile was reassigned to the merged temp path, so only that temp file is
                ' deleted here, never the chosen backup.
                If bMergedXVA Then
                    LogInfo("Removing temp merge file [" & sObmenoFile & "]")
                    File.Delete(sObmenoFile)
                End If

                If oPreExistingVMRef IsNot Nothing Then
                    RaiseVMAction("Removing Pre-existing Machine...", True)
                    KillVMAndStorage(m_oSSHClient, m_oSession, oPreExistingVMRef, True, False)
                End If

            End Try

            Return VMRef

        End Function

        ''' <summary>
        ''' Also reports the machine name through sMachine, taken from the archive entry's file name
        ''' or from the plain file's name.
        ''' </summary>
        Private Function GetLocalStream(sObmenoFile As String, ByRef sMachine As String) As Stream

            Dim oStream As Stream = Nothing

            ' Both sides are lowercased, so the extension check ignores case.
            If Path.GetExtension(sObmenoFile).ToLower = ".obmeno".ToLower Then
                Dim oZip As ZipFile = New ZipFile(sObmenoFile)
                m_oRestoreZip = oZip
                ' Only the first entry is read; an empty archive throws here, and
                ' InternalRestoreMachine catches it.
                Dim ZE As ZipEntry = oZip.Entries(0)
                oZip.ParallelDeflateThreshold = 0
                sMachine = ZE.FileName

                'Stream reader needed so caller can intercept
                oStream = ZE.OpenReader()
            Else
                ' The name before the first '#' of the file name, e.g. "C:\b\web#1.xva"
                ' gives "web".
                Dim sFileName As String = Path.GetFileName(sObmenoFile)
                Dim iPos As Integer = sFileName.IndexOf("#")
                If iPos <> -1 Then
                    sMachine = sFileName.Substring(0, iPos)
                Else
                    sMachine = Path.GetFileNameWithoutExtension(sObmenoFile)
                End If

                oStream = File.OpenRead(sObmenoFile)
            End If

            Return oStream

        End Function

        ''' <summary>
        ''' Rebuilds the full image by running the delta tool in decode mode (-d) with the master as
        ''' source (-s) and the differential file as input, writing to MergedXVA.processing in the
        ''' restore temp folder, and returns that path.
        ''' </summary>
        Private Function PerformXDiffPatch(oObmenoFI As ObmenoFileInfo) As String
            Dim sMaster As String
            Dim sArgs As String
            Dim sXSubstituteVHD As String
            Dim sXDeltaEXE As String

            LogInfo("Selected file was Differential. Starting merge process....")

            sMaster = oObmenoFI.GetObmenoMaster(oObmenoFI.ObmenoFile)
            ' An empty result means no master was found next to the differential file.
            If sMaster = "" Then
                Throw New ApplicationException("The Master file for XDiff file [" & oObmenoFI.ObmenoFile & "] cannot be found in [" & oObmenoFI.BaseMachinePath & "]")
            End If

            '-----------------------------------------------------------------------------------------
            'An XDiff file is found. Need to merge with the original master XVA in this instance
            '-----------------------------------------------------------------------------------------
            sXSubstituteVHD = Path.Combine(m_oJob.Restore.TempFolder, "MergedXVA.processing")
            sXDeltaEXE = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Globals.GetXDeltaEXE())

            sArgs = " -vv -d -s " & """" & sMaster & """" & " " & """" & oObmenoFI.ObmenoFile & """" & " " & """" & sXSubstituteVHD & """"
            RaiseVMAction("Generating Merged File. This may take some time...", True)
            LogInfo("Generating Merged File [" & sXSubstituteVHD & " ]. Args : " & sArgs)
            Melvevan.Libraries.VelviTia.General.ShellandWait(sXDeltaEXE, sArgs, True, Nothing, Nothing, True)

            LogInfo("Merge process complete.")
            Return sXSubstituteVHD
        End Function

#End Region 'Methods

    End Class

End Namespace
