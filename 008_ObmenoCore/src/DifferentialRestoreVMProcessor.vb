' Restores a machine from differential backups stored as zip archives: a master archive (.x2m)
' holding an entry named "xva", optionally followed by a delta archive (.x2d) holding per-disk
' entries. A delta restore first imports its master, found by rebuilding the master's name from
' the first two '~'-separated parts of the delta's name. RestoreDeltaVDIs then writes each delta
' entry onto the matching disk of the new VM, or creates a new disk and attaches it. The master
' archive stays open in m_oMasterZip while its stream is uploaded, and RestoreMasterVM's Finally
' block disposes it. Pending XenAPI create tasks are polled once per second.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports Ionic.Crc
Imports Ionic.Zip
Imports Newtonsoft.Json
Imports Renci.SshNet
Imports XenAPI
Imports Obmeno.Core.Jobs.ObmenoJob

Namespace Obmeno.Core
Public Class DifferentialRestoreVMProcessor : Inherits BaseVMRestoreProcessor

#Region "Constants"

    ''' <summary>
    ''' Builds the master name from a delta's first two name parts; for example, parts "web01" and
    ''' "5" give "web01~5.x2m".
    ''' </summary>
    Public Const MASTER_FILE_MASK As String = "{0}~{1}.x2m"
    Public Const MASTER_SNAP_MASK As String = "OBMENO-MASTER~{0}~{1}"

#End Region

#Region "Constructor"

    Public Sub New(oJob As Jobs.ObmenoJob,
                   oSession As Session,
                   oSSHClient As SshClient,
                   cancellationToken As Threading.CancellationToken)

        MyBase.New(oJob, oSession, oSSHClient, cancellationToken)
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the master archive open for as long as the stream returned by GetZippedStream is being
    ''' read; RestoreMasterVM disposes and clears it afterwards.
    ''' </summary>
    Private m_oMasterZip As ZipFile = Nothing

    Protected Overrides ReadOnly Property ActionVerb As String
        Get
            Return "Differential Restore"
        End Get
    End Property

    Protected Overrides Function InternalRestoreMachine(sFileToRestore As String) As XenRef(Of VM)

        Dim sFolder = Path.GetDirectoryName(sFileToRestore)
        Dim oTargetVMRef As XenRef(Of VM) = Nothing

        Try

            ' A file named "web01~5~2.x2d" gives asParts {"web01","5","2"}. A delta name with no
            ' '~' makes asParts(1) throw, and the Catch below turns that into a Nothing result.
            Dim asParts = Path.GetFileNameWithoutExtension(sFileToRestore).Split("~".ToCharArray())

            Dim sRestoredName As String = "ObmenoRestore-" & asParts(0)

            ' A job that names no target VM takes the first name part as its label, so
            ' RestoreMasterVM and the finalization step both use the same label.
            If String.IsNullOrEmpty(m_oJob.Restore.RestoredVMName) Then
                m_oJob.Restore.RestoredVMName = "ObmenoRestore-" & asParts(0)
            End If

            ' What needs to happen
            ' 1) Import Master VM
            ' - remove existing machine (if exists)
            If sFileToRestore.EndsWith(".x2m") Then
                Dim oVM = RestoreMasterVM(sFileToRestore)
                oTargetVMRef = New XenRef(Of VM)(oVM)

            ElseIf sFileToRestore.EndsWith(".x2d") Then
                ' A delta needs its master from the same folder; for example, "C:\b\web01~5~2.x2d"
                ' leads to "C:\b\web01~5.x2m".
                Dim sMasterFileToRestore = Path.Combine(sFolder, String.Format(MASTER_FILE_MASK, asParts(0), asParts(1)))
                Dim oVM = RestoreMasterVM(sMasterFileToRestore)
                ' Deltas are applied only when the master import produced a VM record.
                If oVM IsNot Nothing Then
                    RestoreDeltaVDIs(oVM, sFileToRestore)
                End If
                oTargetVMRef = New XenRef(Of VM)(oVM)
            End If

        Catch ex As Exception
            ' Failures are logged, not rethrown, so callers see a failure only as a Nothing
            ' reference. An abort is logged as a plain error rather than as an exception.
            oTargetVMRef = Nothing
            If Me.Aborted Then
                LogError(ex.Message)
            Else
                LogException(ex.Message)
            End If
        End Try

        Return oTargetVMRef
    End Function

    Private Function RestoreMasterVM(sFileToRestore As String) As VM

        Dim xVM As VM = Nothing
        Dim xExistingMachine As XenRef(Of VM) = Nothing
        Dim oImportTask As XenAPI.Task = Nothing

        Try

            ' Looks up any existing VM with the target name before the import. That VM is removed
            ' only in the Finally block, after the import has been attempted.
            xExistingMachine = ManagePreExistingMachine(m_oSession, m_oJob.Restore.RestoredVMName, False)

            RaiseVMAction("Uploading Master File [" & sFileToRestore & "]", True)

            Dim sUploadURL = ServerTools.GetVMImportURL(m_oJob.SourceServer, m_oSession.uuid, m_oJob.Restore.StorageId, m_oJob.Restore.Preserve)

            ' The master archive must contain an entry named exactly "xva", and reading that entry
            ' requires m_oMasterZip to stay open.
            Using oStream = GetZippedStream(sFileToRestore, "xva")

                oImportTask = m_oStreamManager.ImportStreamToURL(m_oSession, sUploadURL, oStream)

            End Using

            ' Any status other than the three handled leaves xVM as Nothing, and that value is
            ' returned without an error.
            Select Case oImportTask.status
                Case task_status_type.cancelled
                    Throw New ApplicationException("User Aborted the Restore at " & Date.Now.ToShortDateString() & " " & Date.Now.ToShortTimeString())
                Case task_status_type.failure
                    Throw New ApplicationException(String.Join(Environment.NewLine, oImportTask.error_info))
                Case task_status_type.success
                    Dim xResult = PerformRestoreFinalization(oImportTask, sFileToRestore)
                    xVM = VM.get_record(m_oSession, xResult.opaque_ref)
                    ' The reference is stored on the record because the caller wraps this record
                    ' in a XenRef and RestoreDeltaVDIs enumerates its disks through opaque_ref.
                    xVM.opaque_ref = xResult.opaque_ref
            End Select

        Catch ex As Exception
            ' Cleans up any partial import task before the exception is rethrown to
            ' InternalRestoreMachine.
            CleanUpFailedRestore(m_oSession, oImportTask)
            Throw ex

        Finally
            If m_oMasterZip IsNot Nothing Then
                m_oMasterZip.Dispose()
                m_oMasterZip = Nothing
            End If
            ' The pre-existing machine is killed whether or not the new import succeeded.
            If xExistingMachine IsNot Nothing Then
                'We must remove existing (non-template)
                RaiseVMAction("Removing Pre-existing Machine...", True)
                KillVMAndStorage(m_oSSHClient, m_oSession, xExistingMachine.opaque_ref, True, False)
            End If
        End Try

        Return xVM
    End Function

    Private Sub RestoreDeltaVDIs(oTargetVM As XenAPI.VM, sDeltaFileToRestore As String)

        'Uploading of the VM starts when the request is submitted
        'Wait for completion here
        Using zFile = ZipFile.Read(sDeltaFileToRestore)

            ' Maps each VBD of the restored VM to its VDI so that delta entries can be matched by
            ' user device.
            Dim ahDevicesByName As New Dictionary(Of VBD, VDI)
            ForEachVDI(m_oSession, oTargetVM.opaque_ref, Sub(oVBD, oVDI) ahDevicesByName.Add(oVBD, oVDI))

            For Each oEntry As ZipEntry In zFile.Entries

                'should parse as: {Name}~0.vhd 
                Dim asParts As String() = oEntry.FileName.Split("~".ToCharArray())
                Dim sDiskName = asParts(0)
                Dim sUserDevice = asParts(1)
                'Sometimes, there will be no extension (unsure what that derives from)
                Dim sExtension = If(asParts.Length > 2, asParts(2), String.Empty)
                ' FirstOrDefault on a dictionary yields a default KeyValuePair when nothing
                ' matches, so a Nothing Key means no disk sits at that device slot.
                Dim oFound = ahDevicesByName.FirstOrDefault(Function(x) x.Key.userdevice = sUserDevice)

                'if Found.Key is Null - we have a NEW VDI
                If oFound.Key Is Nothing Then

                    ' The new disk's size is read from JSON in the entry comment, for example
                    ' {"virtual_size": 10737418240}, and is converted from decimal to Int64.
                    Dim oSizeObj = JsonConvert.DeserializeAnonymousType(oEntry.Comment, New With {.virtual_size = 0D})

                    Dim oVDI = CreateVDI(sDiskName, m_oJob.Restore.StorageId, Convert.ToInt64(oSizeObj.virtual_size))
                    Dim oVDIImportTask = UploadVDI(oEntry, sDiskName, oVDI.uuid)

                    ' The new disk is attached only after a successful upload; any other status
                    ' leaves it unattached.
                    Select Case oVDIImportTask.status
                        Case task_status_type.cancelled
                            Throw New ApplicationException("User Aborted the Restore at " & DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToShortTimeString())
                        Case task_status_type.failure
                            Throw New ApplicationException(String.Join(Environment.NewLine, oVDIImportTask.error_info))
                        Case task_status_type.success
                            CreateVBD(oTargetVM, oVDI, sUserDevice)
                    End Select
                Else
                    ' For an existing disk, the delta is written onto that VDI by uuid, and no new
                    ' attachment is needed.
                    Dim oVDIImportTask = UploadVDI(oEntry, sDiskName, oFound.Value.uuid)
                    Select Case oVDIImportTask.status
                        Case task_status_type.cancelled
                            Throw New ApplicationException("User Aborted the Restore at " & DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToShortTimeString())
                        Case task_status_type.failure
                            Throw New ApplicationException(String.Join(Environment.NewLine, oVDIImportTask.error_info))
                    End Select
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Streams the zip entry to a VDI import URL built for the given uuid; the caller inspects the
    ''' status of the returned task.
    ''' </summary>
    Private Function UploadVDI(oEntry As ZipEntry, sDeviceName As String, sVDU_UUID As String) As XenAPI.Task

        RaiseVMAction("Starting upload of [" & sDeviceName & "]", True)

        'Starting the upload returns a task obj - DO NOT WAIT FOR IT TO COMPLETE
        Dim oVDIImportTask As XenAPI.Task
        Dim sUploadURL = ServerTools.GetVDIImportURL(m_oJob.SourceServer, m_oSession.uuid, sVDU_UUID)
        Using oStream As CrcCalculatorStream = oEntry.OpenReader()
            oVDIImportTask = m_oStreamManager.ImportStreamToURL(m_oSession, sUploadURL, oStream)
        End Using

        Return oVDIImportTask
    End Function

    Private Function CreateVDI(sDiskLabel As String, sSRUUID As String, lVirtualSize As Long) As VDI

        Dim oVDI As New XenAPI.VDI
        oVDI.name_label = sDiskLabel
        ' Looks up the SR by the job's storage uuid so that the disk is created in the configured
        ' storage.
        oVDI.SR = XenAPI.SR.get_by_uuid(m_oSession, sSRUUID)
        oVDI.virtual_size = lVirtualSize

        With XenAPI.VDI.async_create(m_oSession, oVDI)
            Dim eStatus As task_status_type
            Do
                eStatus = XenAPI.Task.get_status(m_oSession, .opaque_ref)
                If eStatus = task_status_type.pending Then
                    System.Threading.Thread.Sleep(1000)
                End If
            Loop While eStatus = task_status_type.pending

            ' The task result holds the new VDI's reference. It is stored on the fetched record so
            ' that CreateVBD can point at the disk.
            Dim sResult = GetResultOpaqueRef(XenAPI.Task.get_record(m_oSession, .opaque_ref))
            Dim ovdi_created = XenAPI.VDI.get_record(m_oSession, sResult)
            ovdi_created.opaque_ref = sResult
            Return ovdi_created
        End With

    End Function

    Private Sub CreateVBD(oTargetVM As XenAPI.VM, oCreatedVDI As XenAPI.VDI, sUserDevice As String)

        Dim oVBD As New XenAPI.VBD

        oVBD.VM = New XenAPI.XenRef(Of XenAPI.VM)(oTargetVM)
        oVBD.VDI = New XenAPI.XenRef(Of XenAPI.VDI)(oCreatedVDI.opaque_ref)
        oVBD.type = vbd_type.Disk
        oVBD.mode = vbd_mode.RW
        ' Attaches the disk as bootable and read-write at the user device slot named in the delta
        ' entry.
        oVBD.bootable = True
        oVBD.userdevice = sUserDevice

        With VBD.async_create(m_oSession, oVBD)
            Dim eStatus As task_status_type
            Do
                eStatus = XenAPI.Task.get_status(m_oSession, .opaque_ref)
                If eStatus = task_status_type.pending Then
                    Thread.Sleep(1000)
                End If
            Loop While eStatus = task_status_type.pending

            Dim sResult = XenAPI.Task.get_record(m_oSession, .opaque_ref)
            ' Cancellation and failure become exceptions that end the delta restore; success
            ' returns silently.
            Select Case eStatus
                Case task_status_type.cancelled
                    Throw New ApplicationException("User Aborted the Restore at " & DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToShortTimeString())
                Case task_status_type.failure
                    Throw New ApplicationException(String.Join(Environment.NewLine, sResult.error_info))
            End Select
        End With
    End Sub

    Private Function GetZippedStream(sSourceFile As String, sEntryName As String) As Stream

        ' The archive is kept in m_oMasterZip rather than in a Using block, because the returned
        ' entry stream can be read only while the archive is open.
        m_oMasterZip = ZipFile.Read(sSourceFile)
        Dim oEntry = m_oMasterZip.Entries.FirstOrDefault(Function(e) e.FileName = sEntryName)
        If oEntry Is Nothing Then Throw New ApplicationException("The File did not contain an " & sEntryName & " Entry")
        Return oEntry.OpenReader()

    End Function

End Class
End Namespace
