Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Obmeno
Imports Xunit

''' <summary>
''' D9: the server utilities list the saved servers with their hosts, show a host's details and its
''' patches from the update list, and apply and remove a patch that is on the pool.
''' </summary>
<Collection("PoolScreens")>
Public Class ServerUtilsTests
    Private ReadOnly m_oEnv As PoolScreens

    Public Sub New(oEnv As PoolScreens)
        m_oEnv = oEnv
    End Sub

    <Fact>
    Public Sub AHostShowsItsDetailsAndAPatchOnThePoolIsAppliedAndRemoved()
        ' A patch uploaded to the pool as the screen uploads one, and the update list that names it.
        Dim oSession = m_oEnv.Login()
        Dim sFile = Path.Combine(m_oEnv.Root, "XS80E001.xsupdate")
        File.WriteAllText(sFile, "patch")
        XenAPI.HTTP_actions.put_pool_patch_upload(Nothing, Function() False, 50000, PoolScreens.Host, Nothing, sFile, XenAPI.Task.create(oSession, "Uploading", ""), oSession.opaque_ref)
        ' A second patch, not on the pool, is downloaded as a zip holding its update file.
        Dim sZip = Path.Combine(m_oEnv.Root, "XS80E002.zip")
        Using oZip As New Ionic.Zip.ZipFile()
            oZip.AddEntry("XS80E002.xsupdate", "patch 2")
            oZip.Save(sZip)
        End Using
        Dim sUpdates = "<patchdata><patches><patch uuid=""p1"" name-label=""XS80E001"" url=""http://localhost/XS80E001"" patch-url=""http://localhost/XS80E001.zip"" />" &
            "<patch uuid=""p2"" name-label=""XS80E002"" url=""http://localhost/XS80E002"" patch-url=""" & New Uri(sZip).AbsoluteUri & """ /></patches>" &
            "<serverversions><version value=""8.0.0"" name=""XenServer 8""><patch uuid=""p1"" /><patch uuid=""p2"" /></version></serverversions></patchdata>"

        PoolScreens.OnUIThread(
            Sub()
                Using oForm As New frmServerUtils
                    oForm.Show()
                    Assert.True(PoolScreens.WaitFor(Function() oForm.tvServers.Nodes.Count = 1 AndAlso oForm.tvServers.Nodes(0).Nodes.Count = 1))
                    ' The pool's master host (its only one) has the master image once the pool is read.
                    Assert.True(PoolScreens.WaitFor(Function() oForm.tvServers.Nodes(0).ImageIndex = 9))
                    Assert.Equal(2, oForm.tvServers.Nodes(0).Nodes(0).ImageIndex)
                    GetType(frmServerUtils).GetField("m_sUpdateData", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oForm, sUpdates)
                    oForm.tvServers.SelectedNode = oForm.tvServers.Nodes(0).Nodes(0)
                    Assert.Equal("Host Details - xs-sample-1", oForm.ucHostUtils.lblHost.Text)
                    Assert.Equal("8.0.0", oForm.ucHostUtils.lblVersion.Text)

                    Dim ucPatches = oForm.ucHostUtils.ucPatchManagment
                    Dim oItem = ucPatches.lvPatches.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "XS80E001")
                    Assert.Equal({"XS80E001", "Yes", "No", "No"}, oItem.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
                    oItem.Selected = True
                    PoolScreens.Member(ucPatches, "lnkApplyPatch_LinkClicked", ucPatches.lnkApplyPatch, Nothing)
                    Assert.True(XenAPI.Host_patch.get_record(oSession, XenAPI.Host.get_record(oSession, XenAPI.Host.get_all(oSession)(0)).patches(0)).applied)
                    PoolScreens.Member(ucPatches, "lnkRemovePatch_LinkClicked", ucPatches.lnkRemovePatch, Nothing)
                    ' The patch that is not on the pool is uploaded and applied, and the list shows it.
                    oItem.Selected = False
                    ucPatches.lvPatches.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "XS80E002").Selected = True
                    PoolScreens.Member(ucPatches, "lnkApplyPatch_LinkClicked", ucPatches.lnkApplyPatch, Nothing)
                    oItem = ucPatches.lvPatches.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "XS80E002")
                    Assert.Equal({"XS80E002", "Yes", "Yes", "Yes"}, oItem.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))
                    oForm.Close()
                End Using
            End Sub)

        Assert.Equal({"XS80E002"}, XenAPI.Host.get_record(oSession, XenAPI.Host.get_all(oSession)(0)).patches.Select(Function(r) XenAPI.Host_patch.get_record(oSession, r).name_label))
    End Sub
End Class
