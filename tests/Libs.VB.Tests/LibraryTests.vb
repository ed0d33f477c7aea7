Imports System.IO
Imports System.Windows.Forms
Imports Melvevan.Libraries.VelviTia.Encryption
Imports Melvevan.Libraries.VelviTia.Files
Imports Melvevan.Libraries.VelviTia.UI
Imports Xunit

Public Class LibraryTests

    <Fact>
    Public Sub APasswordEncryptedWithAKeyComesBackOnlyWithThatKey()
        ' The same plaintext and key are reused throughout so that each assertion isolates one
        ' property: it is changed by encryption, it round-trips with the right key, a different
        ' key gives something else, and the one-argument overloads round-trip with each other.
        Dim sEncrypted As String = Utils.Encrypt("s3cret pw", "{JOB-KEY}")

        Assert.NotEqual("s3cret pw", sEncrypted)
        Assert.Equal("s3cret pw", Utils.Decrypt(sEncrypted, "{JOB-KEY}"))
        Assert.NotEqual("s3cret pw", Utils.Decrypt(sEncrypted, "{OTHER-KEY}"))
        Assert.Equal("s3cret pw", Utils.Decrypt(Utils.Encrypt("s3cret pw")))
    End Sub

    <Fact>
    Public Sub AJobLogIsReadWhileItIsStillOpenForWriting()
        Dim sFile As String = Path.GetTempFileName()
        ' The test keeps its own write handle, shared ReadWrite, open for the whole block, so
        ' WriteLine and ReadLines are expected to work while another writer still holds the file.
        Using oWriter As New FileStream(sFile, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            FileHelpers.WriteLine(sFile, "first")
            FileHelpers.WriteLine(sFile, "second")

            Assert.Equal({"first", "second"}, FileHelpers.ReadLines(sFile).ToArray())
        End Using
        ' This runs only after the Using has closed the test's handle, which could otherwise keep
        ' the file from being deleted.
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub AWizardSkipsSuppressedPagesAndGetsThemBackInPlace()
        Using oBar As New DotNetTabBar()
            Dim aPages As TabPage() = {New TabPage("General"), New TabPage("Source"), New TabPage("VMs"), New TabPage("Storage"), New TabPage("Network")}
            oBar.TabPages.AddRange(aPages)
            ' With VMs, Storage and Network hidden, only General and Source remain, so one step
            ' forward is expected to reach the last page.
            oBar.Supress(aPages(2))
            oBar.Supress(aPages(3))
            oBar.Supress(aPages(4))

            oBar.SelectNextTab()
            Assert.True(oBar.IsOnLastPage())

            ' Storage comes back after VMs, which is still suppressed, so after Source.
            oBar.Unsupress(aPages(3), aPages(2))
            ' The second argument is the page to follow; Storage is already back by now, so
            ' Network lands after it.
            oBar.Unsupress(aPages(4), aPages(3))
            ' Putting VMs straight after Source pushes Storage and Network down, which restores
            ' the original order asserted next.
            oBar.Unsupress(aPages(2), aPages(1))
            Assert.Equal({"General", "Source", "VMs", "Storage", "Network"}, oBar.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
            ' The selection is expected to have stayed on Source through the reinsertions, so one
            ' step back reaches General.
            oBar.SelectPrevioustTab()
            Assert.True(oBar.IsOnFirstPage())
        End Using
    End Sub
End Class
