''' <summary>
''' A user control for editing mail settings. Each property reads or writes a child control
''' directly, so the values live only in those controls. Any change to a field or to the send
''' checkbox raises the argument-less PropertyChanged event, including changes made through the
''' property setters, so a host can react to edits. The test button sends a message built from the
''' values currently on screen.
''' </summary>
Public Class ucEmailSettings
    Public Delegate Sub PropertyChangedEventHandler()
    Public Event PropertyChanged As PropertyChangedEventHandler

    Private Sub chkSendMail_CheckedChanged(sender As Object, e As EventArgs) Handles chkSendMail.CheckedChanged
        ' The panel follows the checkbox, so the fields can only be edited while sending is on;
        ' their values are kept while the panel is disabled.
        pnlEmailSettings.Enabled = chkSendMail.Checked
        RaiseEvent PropertyChanged()
    End Sub

    Property Password As String
        Get
            Return txtPassword.Text
        End Get
        Set(value As String)
            txtPassword.Text = value
        End Set
    End Property
    Property SMTPServer As String
        Get
            Return txtSMTPServer.Text
        End Get
        Set(value As String)
            txtSMTPServer.Text = value
        End Set
    End Property
    Property SendEmails As Boolean
        Get
            Return chkSendMail.Checked
        End Get
        Set(value As Boolean)
            chkSendMail.Checked = value
        End Set
    End Property
    Property FromAddress As String
        Get
            Return txtFromAddress.Text
        End Get
        Set(value As String)
            txtFromAddress.Text = value
        End Set
    End Property
    Property UserName As String
        Get
            Return txtUserName.Text
        End Get
        Set(value As String)
            txtUserName.Text = value
        End Set
    End Property
    Property Port As Decimal
        Get
            ' The type is Decimal because NumericUpDown.Value is Decimal; a setter value outside
            ' the control's Minimum and Maximum throws.
            Return nudPort.Value
        End Get
        Set(value As Decimal)
            nudPort.Value = value
        End Set
    End Property
    Private Sub cmdTestEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestEmail.Click
        Dim TestEmail As String
        Try
            ' InputBox returns an empty string on Cancel, so the check below skips sending.
            TestEmail = InputBox("Enter Email address to receive Test Email", "Test Email")
            If TestEmail <> "" Then
                ' CInt rounds any fractional port to the nearest integer, with halves going to
                ' even.
                General.SendEmail("LojiklSweep has sent a Test Email to : " & TestEmail, "", TestEmail, "", FromAddress, _
                          "LojiklSweep Test Email", SMTPServer, CInt(Port), UserName, Password, False, Net.Mail.MailPriority.Normal)
            End If
        Catch ex As Exception
            ' Any failure, including a send error, is shown here instead of being raised to the
            ' caller.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Email Error")
        End Try
    End Sub

    Private Sub txtSMTPServer_TextChanged(sender As Object, e As EventArgs) Handles txtSMTPServer.TextChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub nudPort_ValueChanged(sender As Object, e As EventArgs) Handles nudPort.ValueChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub txtFromAddress_TextChanged(sender As Object, e As EventArgs) Handles txtFromAddress.TextChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub txtUserName_TextChanged(sender As Object, e As EventArgs) Handles txtUserName.TextChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        RaiseEvent PropertyChanged()
    End Sub
End Class
