' Notification panel that shows a titled message while waiting or on an error, and hides itself
' when cleared.
Namespace Obmeno
Public Class NoftifyPanel
    Friend Sub SetWaiting(title As String, message As String)
        Me.lblTitleText.Text = title
        Me.lblMessage.Text = message
        ' Blanking the tooltip stops full exception text left by an earlier SetException from
        ' appearing over a waiting message.
        Me.ToolTip1.SetToolTip(Me.lblMessage, String.Empty)

        Me.Visible = True
    End Sub

    Friend Sub SetException(ex As Exception)
        Me.lblTitleText.Text = "An Error Occured"
        Me.lblMessage.Text = ex.Message
        Me.ToolTip1.SetToolTip(Me.lblMessage, ex.ToString)
        Me.Visible = True
    End Sub

    Friend Sub Clear()
        Me.Visible = False
    End Sub


End Class
End Namespace
