Imports XenAPI
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports WindowsFormsAero
Imports System.ComponentModel
Imports System.Collections.Generic
Imports Ionic.Zip
Namespace Obmeno
''' -----------------------------------------------------------------------------
''' <summary>
'''     User control for patch management
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class ucPatchManagment

    ''' <summary>
    ''' Session used for every XenAPI call in this control. Initialize sets it, so Initialize must
    ''' run before any list or patch action.
    ''' </summary>
    Private m_oSession As Session
    ''' <summary>
    ''' Host whose product_version picks the listed patches. Its patches list also marks which rows
    ''' are uploaded and applied.
    ''' </summary>
    Private m_oHost As Host
    ''' <summary>
    ''' Update XML supplied by the caller. When it is empty, GatherServerUpdates downloads the list
    ''' from UpdateURL instead.
    ''' </summary>
    Private m_sUpdateData As String
    Public Const UPDATE_URL As String = "http://updates.xensource.com/XenServer/updates.xml"
    ''' <summary>
    ''' The update list read: the program's appSettings "XenServerUpdatesURL" (UPDATE_URL for the vendor's list), else this machine.
    ''' </summary>
    Public Shared ReadOnly Property UpdateURL As String = If(System.Configuration.ConfigurationManager.AppSettings("XenServerUpdatesURL"), "http://localhost/XenServer/updates.xml")
    ''' <summary>
    ''' Holds the "version" and "patch" tables that SetupUI queries. It stays Nothing, or lacks
    ''' those tables, when reading the update list fails.
    ''' </summary>
    Private m_dsXenUpdates As DataSet
    ''' <summary>
    ''' Steps run in this order because GatherServerUpdates needs m_sUpdateData, and SetupUI needs
    ''' both the filled data set and m_oHost.
    ''' </summary>
    Public Sub Initialize(ByVal oSession As Session, ByVal oHost As Host, ByVal sUpdateData As String)
        m_oSession = oSession
        m_oHost = oHost
        m_sUpdateData = sUpdateData
        GatherServerUpdates()
        SetupUI()
    End Sub
    ''' <summary>
    ''' Any download or parse failure is swallowed here. SetupUI then finds no usable tables and
    ''' leaves the list empty.
    ''' </summary>
    Private Sub GatherServerUpdates()
        Dim wc As New WebClient
        Try
            Dim strUpdateData As String
            If m_sUpdateData = "" Then
                ' NoCacheNoStore forces a fresh copy of the update list rather than a cached one.
                wc.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
                strUpdateData = wc.DownloadString(New Uri(UpdateURL))
            Else
                strUpdateData = m_sUpdateData
            End If

            m_dsXenUpdates = New DataSet
            ' DTDs are ignored and no resolver is set, so reading the XML fetches no external
            ' entities or DTDs.
            Dim oSettings As New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
            Using oReader = System.Xml.XmlReader.Create(New StringReader(strUpdateData), oSettings)
                ' ReadXml infers tables from the element names. Nested elements get generated
                ' columns linking them to their parent rows, such as the version_id and
                ' serverversions_id columns that SetupUI filters on.
                m_dsXenUpdates.ReadXml(oReader)
            End Using
        Catch ex As Exception
            'Eat it
        End Try
    End Sub
    Private Sub SetupUI()
        ' The list is rebuilt from scratch on each call, so calling SetupUI again after a patch is
        ' applied does not duplicate rows.
        lvPatches.Items.Clear()
        ' Without the update list (not reached), no patch is listed.
        If m_dsXenUpdates Is Nothing OrElse Not m_dsXenUpdates.Tables.Contains("version") OrElse Not m_dsXenUpdates.Tables.Contains("patch") Then Return

        'Get a list of the critical versions
        Dim colVersions = From dr In m_dsXenUpdates.Tables("version") Where Not IsDBNull(dr("serverversions_id")) AndAlso dr("value") = m_oHost.software_version("product_version") AndAlso dr("serverversions_id") = "0"
                          Select dr("version_id")
        'Get the patches for thosde versions
        Dim colPatchesUUIDs = From dr In m_dsXenUpdates.Tables("patch") Where Not IsDBNull(dr("version_id")) AndAlso colVersions.Contains(dr("version_id"))
                              Select dr("uuid")
        'retrieve the actual patch information
        Dim colPatches = From dr In m_dsXenUpdates.Tables("patch") Where Not IsDBNull(dr("url")) AndAlso Not IsDBNull(dr("uuid")) AndAlso colPatchesUUIDs.Contains(dr("uuid"))
                         Select dr
        'Populate the avialable patches for thsi server
        For Each drPatch In colPatches
            ' The item text is the patch name-label. The loop below matches it against each host
            ' patch's name_label, so the name is the only link between the two lists.
            Dim li = lvPatches.Items.Add(CStr(drPatch("name-label")))
            li.ImageIndex = 0
            ' The three sub-items are Uploaded, Applied on this host and Applied on the pool. Each
            ' starts as "No" and is set to "Yes" only when a matching host patch is found.
            li.SubItems.Add("No")
            li.SubItems.Add("No")
            li.SubItems.Add("No")
            ' The Tag carries the per-row state that the link handlers and DoPatching read.
            ' patch-url is the zip file that DoPatching downloads.
            li.Tag = New PatchData With {.DisplayName = drPatch("name-label"), .URL = drPatch("url"), .DownloadURL = drPatch("patch-url")}
        Next
        'Search the patches already on the machine
        For Each hpref As XenRef(Of Host_patch) In m_oHost.patches
            ' Two API round trips are made per installed patch: the host patch record, then its
            ' pool patch, which supplies the name and pool_applied flag.
            Dim hp As Host_patch = Host_patch.get_record(m_oSession, hpref)
            Dim pp As Pool_patch = Pool_patch.get_record(m_oSession, hp.pool_patch.opaque_ref)

            ' Host patches with no row of the same name are skipped. If two rows share a name,
            ' only the first one is updated.
            Dim li = lvPatches.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(x) x.Text = pp.name_label)
            If Not IsNothing(li) Then
                li.SubItems(1).Text = "Yes"
                li.SubItems(2).Text = IIf(hp.applied, "Yes", "No")
                li.SubItems(3).Text = IIf(pp.pool_applied, "Yes", "No")
                With DirectCast(li.Tag, PatchData)
                    .Applied = hp.applied
                    .Uploaded = True
                    ' Keeping the host patch record lets Apply and Remove reach its pool patch
                    ' reference without another lookup.
                    .Patch = hp
                End With
            End If
        Next


    End Sub

    Private Sub lvPatches_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPatches.SelectedIndexChanged
        If lvPatches.SelectedItems.Count > 0 Then
            Dim PatchData As PatchData = lvPatches.SelectedItems(0).Tag
            lnkApplyPatch.Enabled = True
            ' Remove is offered only for a patch that is on the server but not applied. For
            ' example, Uploaded=True and Applied=False enables it, while Uploaded=True and
            ' Applied=True does not.
            lnkRemovePatch.Enabled = PatchData.Uploaded AndAlso Not PatchData.Applied
            lnkVisitWebSite.Enabled = True
        Else
            lnkApplyPatch.Enabled = False
            lnkRemovePatch.Enabled = False
            lnkVisitWebSite.Enabled = False
        End If
    End Sub

    Private Sub lnkApplyPatch_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkApplyPatch.LinkClicked
        ' SelectedItems(0) relies on the link being enabled only while a row is selected, which
        ' SelectedIndexChanged maintains.
        Dim PatchData As PatchData = lvPatches.SelectedItems(0).Tag
        Try
            If DialogProxy.ShowDialogYesNo("Apply patch " & PatchData.DisplayName, "Apply Patch", "Are you sure you wish to apply this Patch?", TaskDialog.TaskDialogIcon.Information) = TaskDialog.Result.Yes Then
                DoPatching(PatchData)
            End If
        Catch exFailure As Failure
            ' Failure is the XenAPI server error type. Its full text is shown as a warning, while
            ' any other exception is shown with a stop icon.
            DialogProxy.ShowDialogOK("An Error Occured", "Error", exFailure.ToString, TaskDialog.TaskDialogIcon.Warning)
        Catch ex As Exception
            DialogProxy.ShowDialogOK(ex.Message, "Error", ex.ToString, TaskDialog.TaskDialogIcon.Stop)
        End Try
    End Sub

    Private Sub lnkRemovePatch_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRemovePatch.LinkClicked
        Dim PatchData As PatchData = lvPatches.SelectedItems(0).Tag
        Try
            If DialogProxy.ShowDialogYesNo("Remove patch " & PatchData.DisplayName, "Remove Patch", "Are you sure you wish to remove this Patch?", TaskDialog.TaskDialogIcon.Information) = TaskDialog.Result.Yes Then
                'Success
                Pool_patch.destroy(m_oSession, PatchData.Patch.pool_patch.opaque_ref)
                DialogProxy.ShowDialogOK("Patch Removed", "Patch", "The selected Patch file has been removed from the sever.", TaskDialog.TaskDialogIcon.Information)
            End If
        Catch exFailure As Failure
            DialogProxy.ShowDialogOK("An Error Occured", "Error", exFailure.ToString, TaskDialog.TaskDialogIcon.Warning)
        Catch ex As Exception
            DialogProxy.ShowDialogOK(ex.Message, "Error", ex.ToString, TaskDialog.TaskDialogIcon.Stop)
        End Try
    End Sub

    Private Sub lnkVisitWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkVisitWebSite.LinkClicked
        Dim PatchData As PatchData = lvPatches.SelectedItems(0).Tag
        ' Opens the patch's web page URL from the update list with the system's default handler.
        Process.Start(PatchData.URL)
    End Sub
    ''' <summary>
    ''' There are two paths. An uploaded patch is applied directly. Otherwise the zip is downloaded,
    ''' unpacked, uploaded as a pool patch and applied, and then the list is refreshed.
    ''' </summary>
    Private Sub DoPatching(ByVal oPatchData As PatchData)
        Dim wc As New WebClient
        If oPatchData.Uploaded Then
            'If the update is already uploaded to the server just apply it
            Dim strResult = Pool_patch.apply(m_oSession, oPatchData.Patch.pool_patch.opaque_ref, m_oHost.opaque_ref)
            DialogProxy.ShowDialogOK("Patch Applied", "Patch", strResult, TaskDialog.TaskDialogIcon.Information)
        Else
            Dim strTempFile As String = Nothing
            Dim strPatchRef As String = Nothing
            Try
                'If the update is not mmediately applied download it
                'Download the update as a zip file
                strTempFile = My.Computer.FileSystem.GetTempFileName
                ' The archive is extracted next to the temp file, so its entries land in the temp
                ' directory.
                Dim strTempDir = IO.Path.GetDirectoryName(strTempFile)
                Dim strUpdateFile As String
                ' CacheIfAvailable lets a previously downloaded copy of the same patch be reused.
                wc.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.CacheIfAvailable)
                wc.DownloadFile(New Uri(oPatchData.DownloadURL), strTempFile)
                'Unzip the file
                Using oZip = New ZipFile(strTempFile)
                    oZip.ExtractAll(strTempDir, ExtractExistingFileAction.OverwriteSilently)
                    ' The archive must contain a file named after the patch's display name with
                    ' the .xsupdate extension, or the upload has no file to send.
                    strUpdateFile = IO.Path.Combine(strTempDir, oPatchData.DisplayName & ".xsupdate")
                    'upload the file
                    Dim oSystemProxy = WebRequest.GetSystemWebProxy
                    ' The task tracks the upload, so its result can be read afterwards. The
                    ' Finally block destroys it whether or not the upload succeeds.
                    Dim oTask As XenRef(Of XenAPI.Task) = XenAPI.Task.create(m_oSession, "Uploading", "Uploading path file.")
                    Try
                    ' The progress callback does nothing and the cancel check always returns
                    ' False, so the upload runs to completion with no feedback.
                    XenAPI.HTTP_actions.put_pool_patch_upload(Sub(bytes As Integer)
                                                              End Sub, Function() False, 50000, m_oHost.address, oSystemProxy, strUpdateFile, oTask, m_oSession.uuid)
                    'The upload task's result holds the new patch's reference
                    strPatchRef = Xml.Linq.XElement.Parse(XenAPI.Task.get_result(m_oSession, oTask.opaque_ref)).Value
                    Finally
                    XenAPI.Task.destroy(m_oSession, oTask.opaque_ref)
                    ' Each extracted entry is deleted from the temp directory even when the upload
                    ' failed.
                    For Each oExtractedFile In oZip.Entries
                    Dim strExtractedFile = IO.Path.Combine(strTempDir, oExtractedFile.FileName)
                    If IO.File.Exists(strExtractedFile) Then
                        IO.File.Delete(strExtractedFile)
                    End If
                    Next oExtractedFile
                    End Try

                End Using

            Catch ex As Exception
                DialogProxy.ShowDialogOK(ex.Message, "Error", ex.ToString, TaskDialog.TaskDialogIcon.Stop)
                ' Returning here skips the apply step. The outer Finally still deletes the
                ' downloaded zip.
                Return
            Finally
                If IO.File.Exists(strTempFile) Then IO.File.Delete(strTempFile)
            End Try
            'Apply the uploaded patch, then list the host's patches again
            Dim strResult = Pool_patch.apply(m_oSession, strPatchRef, m_oHost.opaque_ref)
            DialogProxy.ShowDialogOK("Patch Applied", "Patch", strResult, TaskDialog.TaskDialogIcon.Information)
            ' The host's patch list is refreshed so the rebuilt list shows the newly uploaded
            ' patch as uploaded, with its applied state.
            m_oHost.patches = Host.get_record(m_oSession, m_oHost.opaque_ref).patches
            SetupUI()
        End If
    End Sub
#Region "Dialog Events"

#End Region
#Region "Internal Classes"

    ''' <summary>
    ''' Per-row state kept in each ListViewItem's Tag. Uploaded, Applied and Patch are set only for
    ''' rows that match a patch already on the host.
    ''' </summary>
    Private Class PatchData
        Public DisplayName As String
        Public URL As String
        Public DownloadURL As String
        Public Uploaded As Boolean
        Public Applied As Boolean
        Public Patch As Host_patch
    End Class

#End Region

End Class
End Namespace
