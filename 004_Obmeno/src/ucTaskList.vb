' A user control that keeps an ordered list of programs to launch, each with a path, arguments,
' working folder and wait flag, shown as one ListView row per program. The host loads and reads
' the list only through Processes, which turns rows to and from strings joined by "*". Every edit
' the user makes (add, edit, remove, clean, reorder) raises ListChanged so the host can read
' Processes again. SetUI must run after any change to the selection or the rows, so the toolbar
' buttons match what is selected.
Namespace Obmeno
Public Class ucTaskList

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Row order is kept, so the returned list has the same order the user arranged with the up and
    ''' down buttons.
    ''' </summary>
    Public Property Processes As List(Of String)
        Get
            Dim lstProcesses As New List(Of String)

            Dim sProcess As String
            For Each lvItem As ListViewItem In lvTasks.Items
                ' The Boolean joins as "True" or "False", so a row becomes for example
                ' "C:\a.exe*-x*C:\*True".
                sProcess = lvItem.Text & "*" & lvItem.SubItems(1).Text & "*" & lvItem.SubItems(2).Text & "*" & (lvItem.SubItems(3).Text = "Yes")
                lstProcesses.Add(sProcess)
            Next
            Return lstProcesses
        End Get
        Set(ByVal value As List(Of String))
            ' SetUI runs after the rows are rebuilt because clearing the rows also drops any
            ' selection.
            PopulateProcesses(value)
            SetUI()
        End Set
    End Property

    Private Sub PopulateProcesses(ByVal lstProcesses As List(Of String))
        lvTasks.Items.Clear()
        Dim sTaskParts As String()
        For Each sProcess As String In lstProcesses
            sTaskParts = sProcess.Split("*")
            ' Each string needs at least four "*"-separated parts, or indexing throws. The flag is
            ' lowered before the compare, so both "True" from the getter and "true" load as
            ' waiting.
            PopulateProcess(sTaskParts(0), sTaskParts(1), sTaskParts(2), sTaskParts(3).ToLower = "true")
        Next
    End Sub

    Private Sub PopulateProcess(ByVal sPath As String, ByVal sArgs As String, ByVal sFolder As String, ByVal bWaitFor As Boolean)
        Dim lvItem As ListViewItem = lvTasks.Items.Add(sPath)
        lvItem.SubItems.Add(sArgs)
        lvItem.SubItems.Add(sFolder)
        lvItem.SubItems.Add(IIf(bWaitFor, "Yes", "No"))

        ' A path that is not an existing file is greyed out, using the same test that
        ' tsCLeanInvalid_Click uses to remove rows.
        If Not IO.File.Exists(sPath) Then
            lvItem.ForeColor = Color.Gray
        End If

    End Sub

    Private Sub tsbAdd_Click(sender As Object, e As EventArgs) Handles tsbAdd.Click
        Dim frmProcess As New frmProcess
        If frmProcess.ShowDialog() = DialogResult.OK Then
            PopulateProcess(frmProcess.ProcessPath, frmProcess.Arguments, frmProcess.WorkingFolder, frmProcess.WaitFor)
            RaiseEvent ListChanged()
        End If

    End Sub

    Private Sub SetUI()
        ' Edit buttons need exactly one selected row; remove works on one or more.
        Dim bOne As Boolean = (lvTasks.SelectedItems.Count = 1)

        tsEdit.Enabled = bOne
        tsbRemove.Enabled = (lvTasks.SelectedItems.Count > 0)
        tsbEdit.Enabled = bOne

        If bOne Then
            Dim lvItem As ListViewItem = lvTasks.SelectedItems(0)
            ' The first row cannot move up and the last cannot move down, so the move handlers
            ' never get an index outside the list.
            tsUp.Enabled = lvItem.Index > 0
            tsDown.Enabled = lvItem.Index < lvTasks.Items.Count - 1
        Else
            tsUp.Enabled = False
            tsDown.Enabled = False
        End If
    End Sub

    Private Sub tsCLeanInvalid_Click(sender As Object, e As EventArgs) Handles tsCLeanInvalid.Click
        If MsgBox("This remove all items that do not have valid Paths. Are you sure?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirm") = MsgBoxResult.Yes Then
            For Each lvItem As ListViewItem In lvTasks.Items
                If Not IO.File.Exists(lvItem.Text) Then
                    lvItem.Remove()
                End If
            Next
            RaiseEvent ListChanged()
            SetUI()
        End If
    End Sub

    Private Sub lvTasks_DoubleClick(sender As Object, e As EventArgs) Handles lvTasks.DoubleClick
        If lvTasks.SelectedItems.Count = 1 Then
            EditItem(lvTasks.SelectedItems(0))
        End If
    End Sub

    Private Sub lvTasks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTasks.SelectedIndexChanged
        SetUI()
    End Sub

    Private Sub tsEdit_Click(sender As Object, e As EventArgs) Handles tsEdit.Click
        If lvTasks.SelectedItems.Count = 1 Then
            EditItem(lvTasks.SelectedItems(0))
        End If
    End Sub

    Private Sub EditItem(lvItem As ListViewItem)
        Dim frmProcess As New frmProcess
        frmProcess.ProcessPath = lvItem.Text
        frmProcess.Arguments = lvItem.SubItems(1).Text
        frmProcess.WorkingFolder = lvItem.SubItems(2).Text
        ' The column holds "Yes" or "No", so only "Yes" counts as true.
        frmProcess.WaitFor = lvItem.SubItems(3).Text = "Yes"

        If frmProcess.ShowDialog() = DialogResult.OK Then
            lvItem.Text = frmProcess.ProcessPath
            lvItem.SubItems(1).Text = frmProcess.Arguments
            lvItem.SubItems(2).Text = frmProcess.WorkingFolder
            lvItem.SubItems(3).Text = IIf(frmProcess.WaitFor, "Yes", "No")
            RaiseEvent ListChanged()
        End If
    End Sub

    Private Sub tsbRemove_Click(sender As Object, e As EventArgs) Handles tsbRemove.Click
        If lvTasks.SelectedItems.Count > 0 Then
            If MsgBox("Are you sure you wish to remove the " & lvTasks.SelectedItems.Count & " selected items?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirm Delete") = MsgBoxResult.Yes Then
                For Each lvItem As ListViewItem In lvTasks.SelectedItems
                    lvItem.Remove()
                Next
                RaiseEvent ListChanged()
                SetUI()
            End If
        End If
    End Sub

    Private Sub tsUp_Click(sender As Object, e As EventArgs) Handles tsUp.Click
        If lvTasks.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvTasks.SelectedItems(0)
            ' The target index is taken before Remove. For a row at 2, the index is 1, and the row
            ' is reinserted there after removal.
            Dim iIndex As Integer = lvItem.Index - 1
            lvItem.Remove()
            lvTasks.Items.Insert(iIndex, lvItem)
            RaiseEvent ListChanged()
            SetUI()
        End If
    End Sub

    Private Sub tsDown_Click(sender As Object, e As EventArgs) Handles tsDown.Click
        If lvTasks.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvTasks.SelectedItems(0)
            ' For a row at 1 in four rows, the index is 2; after removal three rows remain, so
            ' inserting at 2 places it after its former neighbour.
            Dim iIndex As Integer = lvItem.Index + 1
            lvItem.Remove()
            lvTasks.Items.Insert(iIndex, lvItem)
            RaiseEvent ListChanged()
            SetUI()
        End If
    End Sub

    Private Sub tsbEdit_Click(sender As Object, e As EventArgs) Handles tsbEdit.Click
        If lvTasks.SelectedItems.Count = 1 Then
            Dim sPath As String = lvTasks.SelectedItems(0).Text
            ' The system folder's parent holds notepad.exe, so C:\Windows\System32 gives
            ' C:\Windows\notepad.exe. The path is quoted so spaces in it survive as one argument.
            Process.Start(IO.Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.System)) & "\notepad.exe", """" & sPath & """")
        End If
    End Sub

    Private Sub tsbExecute_Click(sender As Object, e As EventArgs) Handles tsbExecute.Click
        If lvTasks.SelectedItems.Count = 1 Then
            Dim lvItem As ListViewItem = lvTasks.SelectedItems(0)
            Dim sPath As String = lvItem.Text
            Try
                ' Only the path and arguments are used here, not the working folder or wait flag.
                ' A launch failure such as a missing file shows as a message instead of escaping
                ' the handler.
                Process.Start(sPath, lvItem.SubItems(1).Text)
            Catch ex As System.ComponentModel.Win32Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Execute")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The event carries no data; handlers must read Processes to see the new list.
    ''' </summary>
    Public Event ListChanged()

End Class
End Namespace
