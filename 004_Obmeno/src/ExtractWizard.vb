' Restores a backup image and either leaves it as a finished XVA file or opens it for browsing and
' extraction, through a multi-page wizard. When the file or an option changes,
' GenerateFileInformation reads the file's extension and drive type and builds a queue of
' path-to-path actions. On commit, ProcessActions chains those actions so that each one's output
' path feeds the next, and the final path is stored in m_sXVAFile. The browser page then opens
' that file as a VirtualMachine and shows its disks, volumes, folders and files, which can be
' copied out to a folder or written as VHD files. Work-folder copies are recorded in
' m_qFilesToDelete and are removed when the form closes.
Imports Melvevan.Libraries.VelviTia.Files
Imports BrightIdeasSoftware
Imports Obmeno.Extraction
Imports Obmeno.Core
Imports DiscUtils.Xva
Imports DiscUtils
Imports DiscUtils.Streams
Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports Melvevan.Libraries.VelviTia
Imports WindowsFormsAero.TaskDialog
Imports Ionic.Zip

Namespace Obmeno
Public Class ExtractWizard

#Region "Delegates"

    ''' <summary>
    ''' The count is passed ByRef so that every handler called for a selection adds to the one total
    ''' that ExtractWrapper reports.
    ''' </summary>
    Private Delegate Sub ExtractWrapper_Delegate(sPath As String, oBinder As Extraction.ItemBinder, ByRef iItemsExported As Integer)
    ''' <summary>
    ''' Takes the path produced by the previous action and returns the next path, or an empty string
    ''' to stop ProcessActions.
    ''' </summary>
    Private Delegate Function ProcessFile_Delegate(sInput As String) As String

#End Region

#Region "Constructor/Deconstructor"

    Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The open image stream is released first because it may hold a work-folder file open, and
    ''' File.Delete would then fail on that file.
    ''' </summary>
    Private Sub ExtractWizard_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Make sure the stream to the xva is clean

        If Not IsNothing(m_oXVAStr) Then
            m_oXVAStr.Dispose()
        End If

        ' Cleanup any temp files created by us

        If Not IsNothing(m_qFilesToDelete) Then
            ' The queue is drained, so if the event runs a second time there is nothing left to
            ' delete again.
            While m_qFilesToDelete.Count > 0
                Dim f As String = m_qFilesToDelete.Dequeue()
                If File.Exists(f) Then
                    File.Delete(f)
                End If
            End While
        End If

    End Sub

    Private Sub RestoreWizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        m_bLoading = True

        ' Set Default Values
        txtTempFolder.Text = My.Computer.FileSystem.SpecialDirectories.Temp

        m_bLoading = False
    End Sub

#End Region

#Region "MISC Fields"

    Private m_bLoading As Boolean

#End Region

#Region "wpRestoreOptions"

    Private m_qActions As Queue(Of ProcessFile_Delegate)
    Private m_sXVAFile As String

    ''' <summary>
    ''' One handler serves both the backup file and the temp folder boxes, because either change
    ''' makes the prepared image stale. The stream is released since it may point at a file that is
    ''' about to be replaced.
    ''' </summary>
    Private Sub txtRestoreFile_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtRestoreFile.TextChanged, txtTempFolder.TextChanged

        If Not IsNothing(m_oXVAStr) Then
            m_oXVAStr.Dispose()
            m_oXVAStr = Nothing
        End If

        ' reset vars
        m_sXVAFile = ""

        ' Rebuilds the action queue for the new inputs. The empty m_sXVAFile makes the next Commit
        ' run the actions again.
        GenerateFileInformation()

        wpRestoreOptions.AllowNext = True

    End Sub

    Private Sub cmdLocationBrowse_Click(sender As Object, e As EventArgs) Handles cmdFilesBrowse.Click

        Dim frm As New OpenFileDialog
        With frm
            .Title = "Select Obmeno Files to Restore"
            .InitialDirectory = My.Settings.BackupLocation
            .Multiselect = False
            .Filter = "Obmeno files|*.obmeno;*.xmaster;*.xdiff;*.xva"

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                txtRestoreFile.Text = .FileName

                ' Assume Final_XVA if for the same path as the backup ONLY if they have never been specified
                If ktxtFinalXVALocation.Text = "" Then ktxtFinalXVALocation.Text = Path.GetDirectoryName(.FileName)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Fills the file details labels and rebuilds m_qActions from scratch. Nothing happens when the
    ''' path does not exist, so the old queue is kept.
    ''' </summary>
    Private Sub GenerateFileInformation()

        If File.Exists(txtRestoreFile.Text) Then

            Dim bIsActionLast As Boolean
            Dim sActionText As String = ""

            ' Set File Type
            Dim fiBackup As New FileInfo(txtRestoreFile.Text)

            Dim destRoot As String

            lblStatus.Text = "Ready..."

            ' Set Type
            lblFileType.Text = fiBackup.Extension.Remove(0, 1)

            ' Set Size
            lblSize.Text = General.ReduceBytes(fiBackup.Length)

            ' Set Creation Date
            lblCreated.Text = fiBackup.CreationTime.ToString

            ' Set Last Write
            lblModified.Text = fiBackup.LastWriteTime.ToString

            destRoot = System.IO.Path.GetPathRoot(txtRestoreFile.Text)
            ' A root that starts with "\\" is a UNC share. Removable, network and CD drives count
            ' as remote too, so .xva, .xmaster and .xdiff sources are copied to the work folder
            ' first. Example: "\\srv\bk\a.xva" enqueues GetLocalXVA, while "C:\bk\a.xva" enqueues
            ' nothing.
            If destRoot.StartsWith("\\") Then
                ' UNC Path to Server
                bIsActionLast = True
            Else
                ' Check to see if it's a drive I prefer
                Dim di As New System.IO.DriveInfo(destRoot)
                Select Case di.DriveType
                    Case IO.DriveType.Removable,
                        IO.DriveType.Network,
                        IO.DriveType.CDRom
                        bIsActionLast = True
                End Select
            End If


            ' Start Action Queue

            m_qActions = New Queue(Of ProcessFile_Delegate)

            ' Generate Required Actions
            Select Case fiBackup.Extension.ToLower
                ' The extension match ignores case. An unknown extension enqueues nothing, and the
                ' original file path is then used as the image.
                Case ".obmeno"
                    ' Always requires an extract, whether we copy to local first depends on where it's located
                    sActionText = "Extract XVA from Obmeno File to Work Location"
                    ' .obmeno files are always read through GetLocalXVA, whatever the drive,
                    ' because the image has to be unpacked from the archive.
                    m_qActions.Enqueue(AddressOf GetLocalXVA)
                Case ".xva"
                    ' We can import this file straight up, just copy it if it's lcoated remotely
                    If bIsActionLast Then
                        sActionText = "Copy to Work Location"
                        m_qActions.Enqueue(AddressOf GetLocalXVA)
                    Else
                        sActionText = "Nothing."
                    End If
                Case ".xmaster"
                    If bIsActionLast Then
                        sActionText = "Copy to Work Location"
                        m_qActions.Enqueue(AddressOf GetLocalXVA)
                    Else
                        If koptGenerateXVA.Checked Then
                            sActionText = "Nothing. 'xmaster' files are the same as 'xva' Files."
                        Else
                            sActionText = "Nothing."
                        End If
                    End If

                Case ".xdiff"

                    ' Copy to local if necessary, merge based on if the xva is to be generated or not, extract the final file

                    If bIsActionLast Then
                        sActionText = "Copy to Work Location, "
                        ' This action returns the local diff path, which then becomes the input to
                        ' the merge action enqueued below.
                        m_qActions.Enqueue(AddressOf CopyMasterAndDiffLocal)
                    End If

                    sActionText &= "Merge, Extract XVA from Merged File"

                    ' With the generate option on, the merged file goes to the final location and
                    ' is kept. Otherwise it goes to the work folder and is queued for deletion.
                    If koptGenerateXVA.Checked Then
                        m_qActions.Enqueue(AddressOf MergeToGenerateFolder)
                    Else
                        m_qActions.Enqueue(AddressOf MergeToWorkFolder)
                    End If

            End Select

            lblActions.Text = sActionText

        End If

    End Sub

    ''' <summary>
    ''' Runs the action queue before the page can advance. The page is held back (e.Cancel) unless
    ''' the resulting image file exists.
    ''' </summary>
    Private Sub wpRestoreOptions_Commit(sender As System.Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpRestoreOptions.Commit

        Try
            ' Change the Screen so you can tell what it is doing     

            lnkCancel.Enabled = True
            ' Navigation and the browse buttons are locked while actions run. Only lnkCancel stays
            ' live so a copy can be stopped.
            wpRestoreOptions.AllowNext = False
            wpRestoreOptions.AllowCancel = False

            cmdFilesBrowse.Enabled = False
            btnBrowseTemp.Enabled = False

            ' Set Up Routing for next page

            If koptGenerateXVA.Checked Then
                ' Generating an XVA ends the wizard. Exploring leads to the browser page, which
                ' opens m_sXVAFile.
                wpRestoreOptions.NextPage = wpComplete
            Else
                wpRestoreOptions.NextPage = wpBrowser
            End If

            ' Preprocess Actions!
            If m_sXVAFile = "" Then m_sXVAFile = ProcessActions()

            ' A failed action returns an empty string, and File.Exists("") is False, so the user
            ' stays on this page.
            e.Cancel = Not File.Exists(m_sXVAFile)

        Catch ex As Exception
            ' Any exception that leaves the actions, such as a failed move in
            ' MergeToGenerateFolder, also keeps the page from advancing.
            e.Cancel = True
        Finally

            ' Change the Screen Back
            pbOverall.Value = 0
            lnkCancel.Enabled = False
            wpRestoreOptions.AllowNext = True
            wpRestoreOptions.AllowCancel = True
            cmdFilesBrowse.Enabled = True
            btnBrowseTemp.Enabled = True
        End Try

    End Sub

#End Region

#Region "wpBrowser"

    ''' <summary>
    ''' Reopens the image each time the page is entered. Any earlier stream and VirtualMachine are
    ''' dropped so that a changed m_sXVAFile takes effect.
    ''' </summary>
    Private Sub wpBrowser_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpBrowser.Initialize

        If Not IsNothing(m_oXVAStr) Then
            m_oXVAStr.Dispose()
            m_oXVAStr = Nothing
        End If

        m_oVM = Nothing

        ' Get the new stream
        m_oXVAStr = File.Open(m_sXVAFile, FileMode.Open, FileAccess.Read)

        ' Begin Busy State
        Cursor = Cursors.WaitCursor
        lblWaitMessage.Visible = True
        tlvXVA.EmptyListMsg = "Scanning Obmeno File for Data. This process may take several minutes."
        wpBrowser.AllowBack = False
        wpBrowser.AllowNext = False
        ' Pumps messages once so the wait cursor and message are painted before the slow parse
        ' begins.
        Application.DoEvents()

        ' Create task to load VM from XVA
        Dim openVM As Task = Task.Factory.StartNew(Sub()
                                                       ' The VirtualMachine is built over m_oXVAStr, so
                                                       ' that stream has to stay open while the tree is in
                                                       ' use.
                                                       m_oVM = New VirtualMachine(m_oXVAStr)
                                                   End Sub)


        ' The continuation is scheduled on the UI context, so it may touch controls. It only runs
        ' once this handler returns, because Wait below blocks the UI thread.
        openVM.ContinueWith(Sub(prevTask As Task)
                                lblWaitMessage.Visible = False
                                wpBrowser.AllowBack = True

                                Cursor = Cursors.Default

                                ' The tree is filled only when the form still exists and the
                                ' VirtualMachine was built.
                                If Not tlvXVA.IsDisposed Then
                                    If Not IsNothing(m_oVM) Then
                                        PopulateTree()
                                    End If
                                End If

                            End Sub, TaskScheduler.FromCurrentSynchronizationContext())
        ' Blocks until parsing ends. If the VirtualMachine constructor threw, the exception
        ' surfaces here wrapped in an AggregateException.
        openVM.Wait()

    End Sub

    ''' <summary>
    ''' Only the disks are added as roots. The getters below let the tree ask each ItemBinder for
    ''' its children on expansion, so deeper levels are read on demand.
    ''' </summary>
    Private Sub PopulateTree()

        Try
            Dim oItems As New List(Of ItemBinder)

            ' Disk Level
            For Each xvaDisk As Xva.Disk In m_oVM.Disks
                oItems.Add(New Extraction.DiskItemBinder(xvaDisk))
            Next

            ' Configure the standard options manually for common development
            ObjectListViewExtensions.ConfigureStandardOptions(tlvXVA, Nothing, Nothing)

            ' Now set up the column widths automically
            Me.tlvXVA.SetMinimumColumnWidths()

            ' Generic options
            tlvXVA.CanExpandGetter = Function(model As Object) DirectCast(model, Extraction.ItemBinder).HasChildren
            tlvXVA.ChildrenGetter = Function(model As Object) DirectCast(model, Extraction.ItemBinder).GetChildren

            tlvXVA.PopulateObjects(oItems,
                                   olvcName, SortOrder.Ascending, ColumnHeaderAutoResizeStyle.None)


        Catch ex As Exception
            ' Errors are shown to the user instead of being rethrown, so a bad image leaves an
            ' empty tree.
            DialogProxy.ShowDialog(ex.Message, "Error", ex.ToString, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
        End Try

    End Sub

    ''' <summary>
    ''' Both buttons start disabled and are re-enabled by item type. A single disk allows only VHD
    ''' creation; a single volume, folder or file allows only extraction.
    ''' </summary>
    Private Sub tlvXVA_SelectionChanged(sender As Object, e As EventArgs) Handles tlvXVA.SelectionChanged
        ' Update Export Button
        kbtnExtract.Enabled = False
        kbtnCreateVHD.Enabled = False

        Select Case tlvXVA.SelectedIndices.Count
            Case 0
                ' Do nothing.
            Case 1
                ' Single Selection
                Dim oBinder As ItemBinder = tlvXVA.SelectedObject
                Select Case True

                    Case TypeOf oBinder Is Extraction.DiskItemBinder
                        kbtnExtract.Enabled = False
                        kbtnCreateVHD.Enabled = True

                    Case TypeOf oBinder Is Extraction.LogicalVolumeItemBinder
                        kbtnExtract.Enabled = True
                        kbtnCreateVHD.Enabled = False

                    Case TypeOf oBinder Is Extraction.DirectoryItemBinder
                        kbtnExtract.Enabled = True
                        kbtnCreateVHD.Enabled = False

                    Case TypeOf oBinder Is Extraction.FileItemBinder
                        kbtnExtract.Enabled = True
                        kbtnCreateVHD.Enabled = False
                End Select


            ' With several items selected, files and folders enable extraction and disks enable
            ' VHD creation, possibly both at once. Volumes do not enable either button here.
            Case Else

                ' Multiple Selection

                For Each oBinder As ItemBinder In tlvXVA.SelectedObjects

                    If TypeOf oBinder Is Extraction.FileItemBinder OrElse TypeOf oBinder Is Extraction.DirectoryItemBinder Then
                        kbtnExtract.Enabled = True

                    ElseIf TypeOf oBinder Is Extraction.DiskItemBinder Then
                        kbtnCreateVHD.Enabled = True

                    End If

                Next

        End Select

    End Sub

    ''' <summary>
    ''' Asks once for a target folder, then passes every selected item to fAction with a shared
    ''' counter. Example: a folder holding 3 files plus 1 loose file reports "Processed 4 Items".
    ''' </summary>
    Private Sub ExtractWrapper(fAction As ExtractWrapper_Delegate, sItem As String)

        Dim frm As New FolderBrowserDialog
        Dim iCount As Integer
        Try
            wpBrowser.AllowCancel = False
            wpBrowser.AllowBack = False

            frm.Description = "Select a location for the " & sItem
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' Enumerate and Act on Each Selection
                For Each oBinder As ItemBinder In tlvXVA.SelectedObjects
                    ' fAction decides per item whether its type applies, so items of other types
                    ' in a mixed selection are skipped and not counted.
                    fAction.Invoke(frm.SelectedPath, oBinder, iCount)
                Next

                ' Ask if they would like to go to the final location
                Dim sText As String = "Complete!, would you like to open the destination?"
                If DialogProxy.ShowDialogYesNo("Processed " & iCount & " Items", "Success", sText, TaskDialogIcon.Information) = WindowsFormsAero.TaskDialog.Result.Yes Then
                    System.Diagnostics.Process.Start(frm.SelectedPath)
                End If

            End If

        Catch ex As Exception
            DialogProxy.ShowDialog(ex.Message, "Error", ex.ToString, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
        Finally
            ' Progress and navigation are restored in Finally, so they recover after an error or a
            ' cancelled folder dialog.
            klblExtractProgress.Text = "Ready..."
            pbOverall.Value = 0
            wpBrowser.AllowCancel = True
            wpBrowser.AllowBack = True
        End Try

    End Sub

    ''' <summary>
    ''' Only disk items are written, one .vhd file per disk.
    ''' </summary>
    Private Sub kbtnCreateVHD_Click(sender As Object, e As EventArgs) Handles kbtnCreateVHD.Click
        ExtractWrapper(Sub(sPath As String, oBinder As ItemBinder, ByRef iCount As Integer)
                           If TypeOf oBinder Is DiskItemBinder Then
                               ExtractDisk(sPath, DirectCast(oBinder, DiskItemBinder), iCount)
                           End If
                       End Sub, "Virtual Hard Disk")
    End Sub

    ''' <summary>
    ''' Dispatches on item type. Disks fall through silently because they are handled by
    ''' kbtnCreateVHD.
    ''' </summary>
    Private Sub kbtnExtract_Click(sender As Object, e As EventArgs) Handles kbtnExtract.Click
        ExtractWrapper(Sub(sPath As String, oBinder As ItemBinder, ByRef iCount As Integer)
                           If TypeOf oBinder Is FileItemBinder Then
                               ExtractFile(sPath, DirectCast(oBinder, FileItemBinder), iCount)
                           ElseIf TypeOf oBinder Is DirectoryItemBinder Then
                               ExtractFolder(sPath, DirectCast(oBinder, DirectoryItemBinder), iCount)
                           ElseIf TypeOf oBinder Is LogicalVolumeItemBinder Then
                               ExtractVolume(sPath, DirectCast(oBinder, LogicalVolumeItemBinder), iCount)
                           End If
                       End Sub, "Extracted Files")
    End Sub

    ''' <summary>
    ''' The final folder is part of the merge target, so a change here discards the prepared image
    ''' and rebuilds the plan.
    ''' </summary>
    Private Sub ktxtFinalXVALocation_TextChanged(sender As Object, e As EventArgs) Handles ktxtFinalXVALocation.TextChanged

        ' This happens on adding a file, after setting up
        ' ready for next page.
        m_sXVAFile = ""
        GenerateFileInformation()

    End Sub

    Private Sub koptGenerateXVA_CheckedChanged(sender As Object, e As EventArgs) Handles koptGenerateXVA.CheckedChanged
        ' Generate-Info
        GenerateFileInformation()
        ' The image is cleared after the plan is rebuilt. GenerateFileInformation does not read
        ' m_sXVAFile, so this order gives the same result.
        m_sXVAFile = ""

        ' Change Control STates
        ktxtFinalXVALocation.Enabled = koptGenerateXVA.Checked
        kbtnXVALocation.Enabled = koptGenerateXVA.Checked
    End Sub

    Private Sub koptExplore_CheckedChanged(sender As Object, e As EventArgs) Handles koptExplore.CheckedChanged
        ' Explore-Info
        m_sXVAFile = ""
        GenerateFileInformation()
    End Sub

#End Region

#Region "wpComplete"

    Private Sub wpComplete_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpComplete.Initialize
        klnkXVAFile.Text = m_sXVAFile
        ' The link is disabled when the action chain did not leave a file at that path.
        klnkXVAFile.Enabled = File.Exists(m_sXVAFile)

    End Sub

    Private Sub klnkXVAFile_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles klnkXVAFile.LinkClicked

        ' Opens the folder that holds the file in the shell, not the file itself.
        System.Diagnostics.Process.Start(Path.GetDirectoryName(klnkXVAFile.Text))

    End Sub

#End Region

#Region "Wizard"

    ''' <summary>
    ''' Asks for confirmation; answering No cancels the wizard's cancel.
    ''' </summary>
    Private Sub wiz_Cancelling(sender As Object, e As CancelEventArgs) Handles wiz.Cancelling
        Dim d As WindowsFormsAero.TaskDialog.Result = DialogProxy.ShowDialogYesNo("Close Extraction Wizard", "Confirm", "Are you sure you wish to exit the extraction Wizard?", TaskDialogIcon.Information)

        If d = WindowsFormsAero.TaskDialog.Result.No Then e.Cancel = True
    End Sub

#End Region

#Region "Extract Folder Methods"

#Region "Extraction Properties/Events"

    ''' <summary>
    ''' Created fresh in ProcessActions and given to each copy as its stop signal. lnkCancel sets
    ''' it.
    ''' </summary>
    Protected m_AbortEvent As AutoResetEvent
    ''' <summary>
    ''' Set by lnkCancel and checked after each copy, so a stopped copy becomes an
    ''' OperationCanceledException.
    ''' </summary>
    Private m_bWasCancelled As Boolean
    ''' <summary>
    ''' The read stream over the prepared image. The form owns it and disposes it on input changes,
    ''' on re-entering the browser page and on close.
    ''' </summary>
    Private m_oXVAStr As IO.Stream
    Private m_oVM As VirtualMachine
    ''' <summary>
    ''' Kept so that GetLocalXVA's Finally can dispose the archive after its entry reader has been
    ''' consumed.
    ''' </summary>
    Private m_oZipFile As ZipFile

#End Region

#Region "Extract Methods"

    ''' <summary>
    ''' Recurses through the folder tree, but always passes the same base destination. Where each
    ''' file lands comes from its own full directory inside the image, so the folder's original path
    ''' is recreated under the target.
    ''' </summary>
    Private Function ExtractFolder(sDestinationPath As String, oItem As DirectoryItemBinder, ByRef iExtractionCount As Integer) As Boolean
        For Each oChild As ItemBinder In oItem.GetChildren
            If TypeOf oChild Is FileItemBinder Then
                ExtractFile(sDestinationPath, DirectCast(oChild, FileItemBinder), iExtractionCount)
            ElseIf TypeOf oChild Is DirectoryItemBinder Then
                ExtractFolder(sDestinationPath, DirectCast(oChild, DirectoryItemBinder), iExtractionCount)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes one file to sDestinationPath plus the file's directory from inside the image.
    ''' Example: "\Users\a\x.txt" goes to "&lt;dest&gt;\Users\a\x.txt". Reparse points are skipped,
    ''' and the function then ends without an explicit return, which gives False.
    ''' </summary>
    Private Function ExtractFile(sDestinationPath As String, oItem As FileItemBinder, ByRef iExtractionCount As Integer) As Boolean

        Dim fiSource As DiscFileInfo = DirectCast(oItem.DiskUtilsObject, DiscFileInfo)
        If Not fiSource.Attributes.HasFlag(FileAttributes.ReparsePoint) Then
            Dim sFolder As String = Path.Combine(sDestinationPath, fiSource.DirectoryName.TrimStart("\"c))
            Dim sFilePath As String = Path.Combine(sFolder, fiSource.Name)

            ' Both the folder and the full file path must resolve inside the destination, so
            ' directory names containing ".." cannot write above it. Such files are skipped
            ' without being counted.
            If Not IsWithinFolder(sDestinationPath, sFolder) OrElse Not IsWithinFolder(sDestinationPath, sFilePath) Then
                Return False
            End If

            IO.Directory.CreateDirectory(sFolder)

            klblExtractProgress.Text = "Extracting : " & fiSource.DirectoryName
            ' Message pumping keeps the label and window responsive during long copies on the UI
            ' thread.
            Application.DoEvents()

            Using destStream As FileStream = File.Create(sFilePath), sourceStream As Stream = fiSource.OpenRead
                sourceStream.CopyTo(destStream)
            End Using

            ' Only files that were actually written are counted.
            iExtractionCount += 1
            Return True
        End If
    End Function

    ''' <summary>
    ''' Both paths are fully resolved and given exactly one trailing separator before the prefix
    ''' test, so a sibling with the same prefix does not match. Example: base "C:\Out" becomes
    ''' "C:\Out\", and "C:\Output\a" becomes "C:\Output\a\", which gives False. The comparison
    ''' ignores case.
    ''' </summary>
    Private Shared Function IsWithinFolder(sBaseFolder As String, sPath As String) As Boolean
        Dim sRoot As String = Path.GetFullPath(sBaseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim sFull As String = Path.GetFullPath(sPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Return sFull.StartsWith(sRoot, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub ExtractVolume(sDestinationPath As String, oVolumeBinder As LogicalVolumeItemBinder, ByRef iExtractionCount As Integer)
        ' Each volume gets its own subfolder named after its cleaned display name, so volumes
        ' extracted together do not mix their files.
        sDestinationPath = Path.Combine(sDestinationPath, FileHelpers.CleanFileName(oVolumeBinder.DisplayName))
        IO.Directory.CreateDirectory(sDestinationPath)

        For Each oBinder As ItemBinder In oVolumeBinder.GetChildren
            ' Volume children are file systems. Their top-level files and folders are extracted
            ' with the same rules as a direct folder extraction.
            If TypeOf oBinder Is FileSystemItemBinder Then
                Dim oFileSystemBinder As FileSystemItemBinder = DirectCast(oBinder, FileSystemItemBinder)
                For Each oChild As ItemBinder In oFileSystemBinder.GetChildren
                    If TypeOf oChild Is FileItemBinder Then
                        ExtractFile(sDestinationPath, DirectCast(oChild, FileItemBinder), iExtractionCount)
                    ElseIf TypeOf oChild Is DirectoryItemBinder Then
                        ExtractFolder(sDestinationPath, DirectCast(oChild, DirectoryItemBinder), iExtractionCount)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies one disk's raw content into a new dynamic VHD named after the disk.
    ''' </summary>
    Private Sub ExtractDisk(sPath As String, oDiskBinder As DiskItemBinder, ByRef iExtractionCount As Integer)
        Dim oDisk As Disk = DirectCast(oDiskBinder.DiskUtilsObject, Disk)
        Dim Params As VirtualDiskParameters = oDisk.Parameters

        Dim info As VirtualDiskTypeInfo = VirtualDisk.GetDiskType("VHD", "dynamic")
        ' The disk parameters are reused, but when the VHD type has fixed geometry rules, the
        ' geometry is recomputed from the capacity to suit that format.
        If info.DeterministicGeometry Then
            Params.Geometry = info.CalcGeometry.Invoke(Params.Capacity)
        End If

        Dim sFile As String = Path.Combine(sPath, FileHelpers.CleanFileName(oDiskBinder.DisplayName) & ".vhd")

        ' An existing file of the same name is replaced, not appended to.
        If File.Exists(sFile) Then
            File.Delete(sFile)
        End If

        ' Create Disk
        Using newDisk As VirtualDisk = VirtualDisk.CreateDisk("VHD", "dynamic", sFile, Params, Nothing, Nothing)

            ' Copy Contents
            Dim dPercent As Double
            Dim oContent As SparseStream = oDisk.Content
            ' SparseCopy is turned off, so the pump copies the content as a whole.
            Dim pump As New StreamPump With {.InputStream = oContent, .OutputStream = newDisk.Content, .SparseCopy = False}
            Dim totalLength As Long = oContent.Length
            Dim dStart As Date = Date.Now
            pbOverall.Value = 0
            pbOverall.Maximum = 100

            ' Copy Disk
            AddHandler pump.ProgressEvent, Sub(o As Object, e As PumpProgressEventArgs)
                                               ' Example: 512 MB written of 2 GB gives 25.0, which
                                               ' is shown with one decimal and truncated into the
                                               ' progress bar value.
                                               dPercent = e.BytesWritten / totalLength * 100
                                               klblExtractProgress.Text = String.Format("Exported {0} of {1} [{2:N1}%].", General.ReduceBytes(e.BytesWritten), General.ReduceBytes(totalLength), dPercent)
                                               pbExtract.Value = CInt(dPercent)
                                               Application.DoEvents()
                                           End Sub
            pump.Run()

        End Using

        ' One disk counts as one item, however large it is.
        iExtractionCount += 1

    End Sub

#End Region

#Region "Cancel Control"

    Private Sub lnkCancel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCancel.LinkClicked
        ' The event is only present after ProcessActions has run. The flag is always set so that
        ' CopyWithProgress can raise the cancellation once the copy stops.
        If Not IsNothing(m_AbortEvent) Then m_AbortEvent.Set()
        m_bWasCancelled = True
        lnkCancel.Enabled = False
    End Sub

#End Region

#Region "Read "

    ''' <summary>
    ''' Formats copy statistics for the status label. Invoke runs the update on the form's thread,
    ''' so the handler may be raised from any thread.
    ''' </summary>
    Private Sub Progress(sender As Object, e As ProgressEventArgs)
        Dim pro As ProgressEventArgs = e

        Invoke(Sub()
                   Try

                       With pro.ProgressStatistic
                           Dim sWritten As String = General.ReduceBytes(.BytesWritten)
                           Dim sTotal As String = General.ReduceBytes(.TotalBytesToTranfer)
                           Dim sSpeed As String = General.ReduceBytes(.CurrentBytesPerSecond)
                           Dim sRemaining As String = General.ReduceTime(.EstimatedDuration.Subtract(.Duration))
                           ' Progress is a fraction, so 0.42 gives 42. A missing value shows as 0.
                           Dim iPercentWriteComplete As Integer = If(.Progress.HasValue, .Progress * 100, 0)
                           lblStatus.Text = String.Format("Extracted {0} of {1} [{2}%]. {3} Remaining @ {4}/s", sWritten, sTotal, iPercentWriteComplete, sRemaining, sSpeed)

                           ' This needs to deal with the processing action 
                           pbOverall.Value = iPercentWriteComplete / m_qActions.Count
                           Application.DoEvents()

                       End With
                   Catch ex As Exception

                   End Try

               End Sub)
    End Sub

#End Region

#End Region

#Region "XVA Extract Control"

    Private Sub kbtnXVALocation_Click(sender As Object, e As EventArgs) Handles kbtnXVALocation.Click

        Dim frm As New FolderBrowserDialog

        With frm
            .Description = "Select final folder"
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ktxtFinalXVALocation.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub btnBrowseTemp_Click(sender As Object, e As EventArgs) Handles btnBrowseTemp.Click

        Dim frm As New FolderBrowserDialog
        With frm
            .Description = "Select working folder"
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtTempFolder.Text = .SelectedPath
            End If
        End With

    End Sub

    ''' <summary>
    ''' Returns "Obmeno Temp" under the chosen temp folder. CreateDirectory does nothing if it
    ''' already exists, so every action can call this freely.
    ''' </summary>
    Private Function GetWorkFolder() As String

        Dim sTmp = Path.Combine(txtTempFolder.Text, "Obmeno Temp")
        Directory.CreateDirectory(sTmp)
        Return sTmp

    End Function

#End Region

#Region "Action Methods"

    Private m_qFilesToDelete As Queue(Of String)

    ''' <summary>
    ''' Runs the queued actions as a pipeline that starts from the selected backup path. With an
    ''' empty queue, such as a local .xva file, that path itself is returned.
    ''' </summary>
    Private Function ProcessActions() As String

        Dim sOutput As String = txtRestoreFile.Text

        ' Delete all files we create
        If IsNothing(m_qFilesToDelete) Then m_qFilesToDelete = New Queue(Of String)

        m_bWasCancelled = False
        ' A fresh, unsignalled stop event for this run. Copies made later read it through
        ' m_AbortEvent, so it must exist before any action runs.
        m_AbortEvent = New AutoResetEvent(False)

        While m_qActions.Count > 0

            ' Peek runs an action without removing it. A failing action therefore stays first in
            ' the queue, and a later call starts again from it with the text box path as input.
            sOutput = m_qActions.Peek.Invoke(sOutput)

            If sOutput = "" Then
                Exit While
            Else
                m_qActions.Dequeue()

            End If

        End While

        Return sOutput

    End Function

#End Region

#Region "Action : Copy Local"

    ''' <summary>
    ''' Copies the diff and the master it refers to into the work folder. It returns the local diff
    ''' path, or "" after showing the error.
    ''' </summary>
    Private Function CopyMasterAndDiffLocal(sDiffFile As String) As String
        Dim sOutput As String = ""
        Try

            ' Get the Full Master file path
            Dim bk As New Core.ObmenoFiles.ObmenoFileInfo(sDiffFile)
            ' The master is located from the diff file's own information, so it can live apart
            ' from the diff.
            Dim sMasterLocation As String = bk.GetObmenoMaster(bk.ObmenoFile)

            ' Set Destination Paths

            Dim sNewMasterFile As String = Path.Combine(GetWorkFolder, Path.GetFileName(sMasterLocation))
            Dim sNewDiffFile As String = Path.Combine(GetWorkFolder, Path.GetFileName(sDiffFile))

            ' Copy Files to Destination
            CopyWithProgress(sMasterLocation, sNewMasterFile)
            CopyWithProgress(sDiffFile, sNewDiffFile)

            ' Queue Both Files for Deletion
            m_qFilesToDelete.Enqueue(sNewMasterFile)
            m_qFilesToDelete.Enqueue(sNewDiffFile)

            ' Output the diff file
            sOutput = sNewDiffFile

        Catch ex As Exception
            DialogProxy.ShowDialog("Title", "Caption", ex.ToString, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
        End Try

        Return sOutput

    End Function

#End Region

#Region "Action : Merge"

    ''' <summary>
    ''' Merges straight into the final folder, then renames tmp.xva after the diff. Example:
    ''' "Server.xdiff" becomes "&lt;final&gt;\Server.xva". The result is not queued for deletion. If
    ''' the merge failed, sOutput is "" and File.Move throws, which makes Commit keep the page.
    ''' </summary>
    Private Function MergeToGenerateFolder(sDiffFile As String) As String

        Dim sOutput As String = MergeToFolder(sDiffFile, ktxtFinalXVALocation.Text)

        ' Move the temp to the new file.
        Dim sNewFile As String = IO.Path.Combine(ktxtFinalXVALocation.Text, IO.Path.GetFileNameWithoutExtension(sDiffFile)) & System.IO.Path.GetExtension(sOutput)
        ' An older output of the same name is replaced.
        If File.Exists(sNewFile) Then File.Delete(sNewFile)
        IO.File.Move(sOutput, sNewFile)

        Return sNewFile

    End Function

    Private Function MergeToWorkFolder(sDiffFile As String) As String

        ' The merged file is only a working copy for browsing, so it is deleted when the form
        ' closes.
        Dim sOutput As String = MergeToFolder(sDiffFile, GetWorkFolder)

        m_qFilesToDelete.Enqueue(sOutput)

        Return sOutput

    End Function

    ''' <summary>
    ''' Rebuilds a full image from a master and a diff by running the external tool. It returns the
    ''' merged file's path, or "" after showing the error.
    ''' </summary>
    Private Function MergeToFolder(sDiffFile As String, sDestinationFolder As String) As String

        Dim sOutput As String = ""
        Try

            Dim bk As New Core.ObmenoFiles.ObmenoFileInfo(sDiffFile)

            Dim sMasterLocation As String = bk.GetObmenoMaster(bk.ObmenoFile)

            Dim sTmpFile As String = Path.Combine(sDestinationFolder, "tmp.xva")
            ' The output name is fixed, so a stale tmp.xva is removed first. Otherwise an old file
            ' would pass the existence check below.
            If File.Exists(sTmpFile) Then File.Delete(sTmpFile)

            ' Generate Command Line
            Dim sCMD As String = Core.Globals.GetXDeltaEXE()
            Dim sArgs As String

            ' The master is passed after -s and the diff and output follow, each path quoted so
            ' that spaces survive on the command line.
            sArgs = " -vv -d -s """ & _
                         sMasterLocation & """ """ & _
                         bk.ObmenoFile & """ """ & _
                         sTmpFile & """"

            General.ShellandWait(sCMD, sArgs, True, Nothing, Nothing, True)

            ' Success is judged only by whether the output file exists.
            If Not File.Exists(sTmpFile) Then
                Throw New ApplicationException("The Merge process failed to create " & sTmpFile)
            End If

            sOutput = sTmpFile

        Catch ex As Exception
            DialogProxy.ShowDialog("Title", "Caption", ex.ToString, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
        End Try

        Return sOutput

    End Function

#End Region

#Region "Action : GetLocalStrem"

    ''' <summary>
    ''' Produces a readable local copy of the image: it unpacks an .obmeno archive entry, or copies
    ''' an .xva/.xmaster file into the work folder. It returns that path, or "" on failure, which
    ''' stops the pipeline.
    ''' </summary>
    Private Function GetLocalXVA(sObmenoFile As String) As String

        Dim sOutput As String = ""
        Dim iCLength As Long = 0

        Dim sLocalFile As String
        Dim bProceed As Boolean = True

        Try

            Using oLocalBu As IO.Stream = GetLocalStream(sObmenoFile, iCLength)

                sLocalFile = Path.Combine(GetWorkFolder, Path.GetFileName(sObmenoFile))

                If File.Exists(sLocalFile) Then

                    Dim fi As New FileInfo(sLocalFile)
                    Dim sExist As String = "A copy of this file was already found in the Working Location with the following details : " & vbNewLine & vbNewLine
                    sExist &= "Size : " & General.ReduceBytes(fi.Length) & vbNewLine
                    sExist &= "Creation Date : " & fi.CreationTime & vbNewLine & vbNewLine
                    sExist &= "Choose 'Yes' to use this exiting file or " & vbNewLine
                    sExist &= "Choose 'No' to copy the file to Working Location again"

                    ' Yes reuses the existing work-folder file as it is. No overwrites it with a
                    ' fresh copy.
                    If DialogProxy.ShowDialogYesNo("Existing file found", "Confirm", sExist, TaskDialogIcon.Information) = Result.Yes Then
                        bProceed = False
                    End If

                End If

                If bProceed Then
                    ' Perform Copy
                    Using oLocalXVA As FileStream = File.Create(sLocalFile)
                        ' The caller supplies the total because, for an archive, it is the entry's
                        ' uncompressed size and not the size of the file on disk.
                        CopyWithProgress(oLocalBu, oLocalXVA, iCLength)
                    End Using
                End If

            End Using

            sOutput = sLocalFile

        Catch ex As OperationCanceledException
            DialogProxy.ShowDialog("Operation Cancelled", "Cancelled", ex.Message, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
            ' A cancelled or failed copy leaves a partial file, which is removed. If opening the
            ' source failed, sLocalFile is still Nothing, and File.Exists returns False for it.
            If IO.File.Exists(sLocalFile) Then File.Delete(sLocalFile)

        Catch ex As Exception
            DialogProxy.ShowDialog(ex.Message, "Error", ex.ToString, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, WindowsFormsAero.TaskDialog.TaskDialogIcon.Stop)
            If IO.File.Exists(sLocalFile) Then File.Delete(sLocalFile)
        Finally
            ' Runs on every path, so the archive opened by GetLocalStream is always released once
            ' its reader has been closed by the Using block.
            If Not IsNothing(m_oZipFile) Then
                m_oZipFile.Dispose()
                m_oZipFile = Nothing
            End If
        End Try

        Return sOutput

    End Function

    ''' <summary>
    ''' Copies one stream into another while reporting through Progress, and stops when m_AbortEvent
    ''' is signalled. The reset flag means only a cancel during this copy raises
    ''' OperationCanceledException.
    ''' </summary>
    Private Sub CopyWithProgress(oSourceStream As System.IO.Stream, oDestStream As System.IO.Stream, Optional niCustomTotalBytes As Long? = Nothing)

        m_bWasCancelled = False

        Dim xFileStats As New ProgressStatistic(Nothing)
        With xFileStats
            .TotalBytesToTranfer = niCustomTotalBytes
            .UsedEstimatingMethod = ProgressStatistic.EstimatingMethod.AverageBytesPerSecond
        End With

        AddHandler xFileStats.Started, AddressOf Progress
        AddHandler xFileStats.Finished, AddressOf Progress
        AddHandler xFileStats.ProgressChanged, AddressOf Progress

        StreamHelper.CopyFrom(oDestStream, oSourceStream, New CopyFromArguments(AddressOf xFileStats.ProgressChange,
                                                                                    TimeSpan.FromSeconds(0.3)) With {.StopEvent = m_AbortEvent})
        ' Finish raises the Finished event, so the label shows final figures even for a stopped
        ' copy.
        xFileStats.Finish()
        If m_bWasCancelled Then
            Throw New OperationCanceledException("The User aborted the Copy Process")
        End If

    End Sub

    ''' <summary>
    ''' Opens the source for reading and creates or truncates the destination, then copies without a
    ''' custom total.
    ''' </summary>
    Private Sub CopyWithProgress(sSrcFile As String, sDestFile As String)

        Using srcStream As IO.FileStream = File.OpenRead(sSrcFile)
            Using destStream As IO.FileStream = File.Create(sDestFile)
                CopyWithProgress(srcStream, destStream)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Opens the image content and reports its length. For .obmeno it reads the first entry of the
    ''' archive; for .xva and .xmaster it reads the file directly. Other extensions return Nothing
    ''' and leave the length unchanged.
    ''' </summary>
    Private Function GetLocalStream(sObmenoFile As String, ByRef lContentLength As Long) As IO.Stream

        Dim sLocalStr As IO.Stream = Nothing

        Select Case IO.Path.GetExtension(sObmenoFile).ToLower
            Case ".obmeno".ToLower

                Dim zf As New ZipFile(sObmenoFile)
                ' The archive is held in a field because the entry reader depends on it.
                ' GetLocalXVA disposes it after the copy.
                m_oZipFile = zf
                Dim ze As ZipEntry = zf.Entries(0)
                lContentLength = ze.UncompressedSize

                ' Disable "smart" threading
                zf.ParallelDeflateThreshold = 0L

                sLocalStr = ze.OpenReader

            Case ".xva".ToLower, ".xmaster".ToLower
                ' This still returns a FileStream
                sLocalStr = File.OpenRead(sObmenoFile)
                lContentLength = sLocalStr.Length
        End Select

        Return sLocalStr

    End Function

#End Region

End Class
End Namespace
