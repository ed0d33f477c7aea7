Imports System.IO
Imports Obmeno
Imports Obmeno.Extraction
Imports Xunit

''' <summary>
''' D7: the extract wizard opens a backup of the sample VM, browses its disk down to the files of its
''' FAT volume, extracts one, writes the disk as a VHD, and builds an XVA from a .xmaster and .xdiff.
''' </summary>
<Collection("PoolScreens")>
Public Class ExtractWizardTests
    ''' <summary>
    ''' Shared PoolScreens fixture.
    ''' </summary>
    Private ReadOnly m_oEnv As PoolScreens

    Public Sub New(oEnv As PoolScreens)
        m_oEnv = oEnv
    End Sub

    ''' <summary>
    ''' Wraps GetChildren so it can start a LINQ chain at each level of the tree.
    ''' </summary>
    Private Shared Function Children(oBinder As ItemBinder) As List(Of ItemBinder)
        Return oBinder.GetChildren
    End Function

    <Fact>
    Public Sub AnObmenoBackupIsBrowsedToItsFilesAndAFileAndTheDiskAreExtracted()
        ' Backup(True) runs a client-compressed backup into a new folder; Single requires exactly
        ' one .obmeno there.
        Dim sBackup = Directory.GetFiles(m_oEnv.Backup(True), "*.obmeno").Single()
        Dim sOut = Path.Combine(m_oEnv.Root, "extracted")
        Directory.CreateDirectory(sOut)
        Dim oDiskBytes As Byte() = Nothing
        ' iCount is passed along with each extraction call; its value is not checked.
        Dim iCount As Integer

        PoolScreens.OnUIThread(
            Sub()
                Using oWizard As New ExtractWizard
                    oWizard.Show()
                    PoolScreens.WaitFor(Function() oWizard.wiz.SelectedPage IsNot Nothing)
                    ' The wizard's work folder is created before use.
                    oWizard.txtTempFolder.Text = Path.Combine(m_oEnv.Root, "work")
                    Directory.CreateDirectory(oWizard.txtTempFolder.Text)
                    oWizard.txtRestoreFile.Text = sBackup
                    oWizard.wiz.NextPage()
                    Assert.Same(oWizard.wpBrowser, oWizard.wiz.SelectedPage)
                    ' The browser page loads the backup asynchronously, so WaitFor pumps the UI
                    ' thread, by default for up to 120 s, until the tree has items.
                    Assert.True(PoolScreens.WaitFor(Function() oWizard.tlvXVA.Objects IsNot Nothing AndAlso oWizard.tlvXVA.Objects.Cast(Of Object).Any()))

                    ' The tree is walked disk, then logical volume, then file system, then file;
                    ' Single at each level requires exactly one item there.
                    Dim oDisk = oWizard.tlvXVA.Objects.Cast(Of DiskItemBinder)().Single()
                    Dim oVolume = Children(oDisk).OfType(Of LogicalVolumeItemBinder)().Single()
                    Dim oFileSystem = Children(oVolume).OfType(Of FileSystemItemBinder)().Single()
                    Assert.Equal("FAT", oFileSystem.DisplayName)
                    Dim oFile = Children(oFileSystem).OfType(Of FileItemBinder)().Single(Function(f) f.DisplayName = "README.TXT")

                    ' The private ExtractFile and ExtractDisk are invoked through reflection;
                    ' Member picks the method by name and by its three arguments.
                    PoolScreens.Member(oWizard, "ExtractFile", sOut, oFile, iCount)
                    PoolScreens.Member(oWizard, "ExtractDisk", sOut, oDisk, iCount)
                    Using oContent = DirectCast(oDisk.DiskUtilsObject, DiscUtils.Xva.Disk).Content
                        ' The content stream is rewound first, because reading for the browser and
                        ' for the extraction may have moved its position.
                        oContent.Position = 0
                        Dim ms As New MemoryStream
                        oContent.CopyTo(ms)
                        oDiskBytes = ms.ToArray()
                    End Using
                    oWizard.Close()
                End Using
            End Sub)

        ' The file holds the bytes the VM's disk holds, and the VHD the whole disk after its footer.
        Dim oFileBytes = File.ReadAllBytes(Path.Combine(sOut, "README.TXT"))
        Assert.Contains("sample VM", Text.Encoding.ASCII.GetString(oFileBytes))
        Dim oSession = m_oEnv.Login()
        ' The pool's disk image is found by following the VM to its first disk-type VBD, then its
        ' VDI, whose UUID names the .img in the stub pool's disks folder.
        Dim oVM = XenAPI.VM.get_by_name_label(oSession, "Debian Small")(0)
        Dim sVDI = XenAPI.VM.get_VBDs(oSession, oVM).Select(Function(r) XenAPI.VBD.get_record(oSession, r)).First(Function(b) b.type = XenAPI.vbd_type.Disk).VDI
        Dim oPoolDisk = File.ReadAllBytes(Path.Combine(m_oEnv.Root, "pool", "localhost_8580", "disks", XenAPI.VDI.get_record(oSession, sVDI).uuid & ".img"))
        ' The bytes read from the backup must equal the pool's disk byte for byte.
        Assert.Equal(oPoolDisk, oDiskBytes)
        ' The extracted file's bytes must occur inside the raw disk at a positive offset.
        Assert.True(IndexOf(oPoolDisk, oFileBytes) > 0)
        Dim oVhd = File.ReadAllBytes(Directory.GetFiles(sOut, "*.vhd").Single())
        ' The assertion requires the VHD file's first eight bytes to be the "conectix" cookie.
        Assert.Equal("conectix", Text.Encoding.ASCII.GetString(oVhd, 0, 8))
        Assert.True(IndexOf(oVhd, oFileBytes) > 0)
    End Sub

    <Fact>
    Public Sub AMasterAndItsDifferenceAreMergedIntoAnXVA()
        ' Backup(False, True) runs the legacy differential job twice, which writes a .xmaster and
        ' then a .xdiff.
        Dim sFolder = m_oEnv.Backup(False, True)
        Dim sDiff = Directory.GetFiles(sFolder, "*.xdiff", SearchOption.AllDirectories).Single()
        Dim sFinal = Path.Combine(m_oEnv.Root, "final")
        Directory.CreateDirectory(sFinal)

        PoolScreens.OnUIThread(
            Sub()
                Using oWizard As New ExtractWizard
                    oWizard.Show()
                    PoolScreens.WaitFor(Function() oWizard.wiz.SelectedPage IsNot Nothing)
                    oWizard.txtRestoreFile.Text = sDiff
                    ' The private radio button that selects building an XVA is reached through
                    ' Member.
                    DirectCast(PoolScreens.Member(oWizard, "koptGenerateXVA"), ComponentFactory.Krypton.Toolkit.KryptonRadioButton).Checked = True
                    oWizard.ktxtFinalXVALocation.Text = sFinal
                    oWizard.wiz.NextPage()
                    ' With the XVA option set, a single NextPage does the build and lands on the
                    ' completion page.
                    Assert.Same(oWizard.wpComplete, oWizard.wiz.SelectedPage)
                    oWizard.Close()
                End Using
            End Sub)

        ' The output is named after the .xdiff's base name, with the .xva extension.
        Dim sXva = Path.Combine(sFinal, Path.GetFileNameWithoutExtension(sDiff) & ".xva")
        Using oStream = File.OpenRead(sXva)
            Dim oVM As New DiscUtils.Xva.VirtualMachine(oStream)
            ' 8L << 20 = 8,388,608 bytes, the 8 MiB capacity of the sample VM's disk.
            Assert.Equal(8L << 20, oVM.Disks.Single().Capacity)
        End Using
        ' The merged XVA must contain the sample text at a positive offset.
        Assert.True(IndexOf(File.ReadAllBytes(sXva), Text.Encoding.ASCII.GetBytes("sample VM")) > 0)
    End Sub

    ''' <summary>
    ''' Plain search from the start for the first offset where the needle matches; it returns -1
    ''' when there is no match or when the needle is longer than the haystack.
    ''' </summary>
    Private Shared Function IndexOf(oHaystack As Byte(), oNeedle As Byte()) As Integer
        ' The upper bound stops where the needle still fits: for a haystack of 10 bytes and a
        ' needle of 3, the last start is 7.
        For i = 0 To oHaystack.Length - oNeedle.Length
            Dim j = 0
            While j < oNeedle.Length AndAlso oHaystack(i + j) = oNeedle(j)
                j += 1
            End While
            If j = oNeedle.Length Then Return i
        Next
        Return -1
    End Function
End Class
