' A dialog that collects a program path, arguments, working folder and a wait flag. Its properties
' read and write the controls directly, so values set before showing appear in the fields and
' values read after closing reflect the user's edits. SetUI enables OK only when both the path and
' the folder are filled in. It reruns whenever either text box changes, including changes made by
' the browse buttons through the properties. OK and Cancel set DialogResult before closing so the
' caller can tell how the dialog ended.
Namespace Obmeno
Public Class frmProcess

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult before Close is what makes ShowDialog return OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Property ProcessPath() As String
        Get
            Return txtProcess.Text
        End Get
        Set(value As String)
            txtProcess.Text = value
        End Set
    End Property

    Public Property Arguments() As String
        Get
            Return txtArgs.Text
        End Get
        Set(value As String)
            txtArgs.Text = value
        End Set
    End Property

    Public Property WorkingFolder() As String
        Get
            Return txtWorkingFolder.Text
        End Get
        Set(value As String)
            txtWorkingFolder.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors the checkbox only; the form itself takes no action based on this flag.
    ''' </summary>
    Public Property WaitFor() As Boolean
        Get
            Return chkWait.Checked
        End Get
        Set(value As Boolean)
            chkWait.Checked = value
        End Set
    End Property

    Private Sub cmdBrowse_Click(sender As Object, e As EventArgs) Handles cmdBrowse.Click
        Dim ofd As Windows.Forms.OpenFileDialog
        ofd = New OpenFileDialog
        ofd.Title = "Select Script, Executable, Batch File or Other"
        ofd.Filter = "Executables (*.exe)|*.exe|Batch Files (*.bat)|*.bat|Scripts (*.vbs)|*.vbs|All files (*.*)|*.*"
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Setting ProcessPath raises txtProcess.TextChanged, which reruns SetUI.
            ProcessPath = ofd.FileName
            ' Defaults the folder to the chosen file's directory only while it is blank, so
            ' C:\Tools\run.bat gives C:\Tools and a folder already entered is kept.
            If WorkingFolder = "" Then WorkingFolder = IO.Path.GetDirectoryName(ProcessPath)
        End If
    End Sub

    Private Sub txtProcess_TextChanged(sender As Object, e As EventArgs) Handles txtProcess.TextChanged
        SetUI()
    End Sub

    Private Sub SetUI()
        ' Arguments are optional; only path and folder are checked, and text made only of spaces
        ' still counts as filled.
        OK_Button.Enabled = ProcessPath <> "" And WorkingFolder <> ""
    End Sub

    Private Sub txtWorkingFolder_TextChanged(sender As Object, e As EventArgs) Handles txtWorkingFolder.TextChanged
        SetUI()
    End Sub

    Private Sub cmdBrowseFolder_Click(sender As Object, e As EventArgs) Handles cmdBrowseFolder.Click
        Dim fld As Windows.Forms.FolderBrowserDialog
        fld = New FolderBrowserDialog
        ' Opens the browser at the folder already entered, if there is one.
        fld.SelectedPath = WorkingFolder
        If fld.ShowDialog = Windows.Forms.DialogResult.OK Then
            WorkingFolder = fld.SelectedPath
        End If
    End Sub

    Private Sub frmProcess_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Runs once on display so the OK state is correct even when no TextChanged event has
        ' fired, for example when both fields start empty.
        SetUI()
    End Sub

    Private Sub frmProcess_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
End Namespace
