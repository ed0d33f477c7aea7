' Shows a warning dialog whose acknowledgement checkbox is loaded from application settings and
' written back when the close button is clicked.
Namespace Obmeno
Public Class frmDetachWarning
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Unchecking the box here clears any earlier acknowledgement.
        My.Settings.DetachWarningConfirmed = chkAck.Checked
        Me.Close()
    End Sub

    Private Sub frmDetachWarning_Load(sender As Object, e As EventArgs) Handles Me.Load
        chkAck.Checked = My.Settings.DetachWarningConfirmed
    End Sub
End Class
End Namespace
