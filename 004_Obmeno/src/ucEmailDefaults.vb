' A user control for editing SMTP settings that can also send a test message with them. Each
' property setter writes into its child control and then calls SetUI, which enables the test
' button only when both the server and the sender address are filled in; text-change handlers keep
' that rule live while the user types. The password stays as plain text in its box and is exposed
' only through Encrypt and Decrypt calls. A test send raises SendingEmail before sending and
' SendingComplete afterwards, and the defaults button only raises ReloadDefaults, so the host must
' refill the properties itself.
Imports WindowsFormsAero
Namespace Obmeno
Public Class ucEmailDefaults

    ''' <summary>
    ''' The control reloads nothing on its own, so a handler has to assign the properties for any
    ''' change to appear.
    ''' </summary>
    Public Event ReloadDefaults()
    Public Event SendingEmail()
    ''' <summary>
    ''' On success bStatus is True and sMessage is empty; on failure bStatus is False and sMessage
    ''' carries the exception message.
    ''' </summary>
    Public Event SendingComplete(bStatus As Boolean, sMessage As String)

    Public Property ShowDefaultsButton() As Boolean
        Get
            Return kbtnDefaults.Visible
        End Get
        Set(ByVal value As Boolean)
            kbtnDefaults.Visible = value
        End Set
    End Property
    Public Property SMTPServer As String
        Get
            Return txtSMTPServer.Text
        End Get
        Set(value As String)
            txtSMTPServer.Text = value
            SetUI()
        End Set
    End Property
    Public Property FromAddress As String
        Get
            Return txtFromAddress.Text
        End Get
        Set(value As String)
            txtFromAddress.Text = value
            SetUI()
        End Set
    End Property
    Public Property Port As Integer
        Get
            Return CType(knudEmailPort.Value, Integer)
        End Get
        Set(value As Integer)
            knudEmailPort.Value = value
            SetUI()
        End Set
    End Property
    Public Property UserName As String
        Get
            Return txtEmailUserName.Text
        End Get
        Set(value As String)
            txtEmailUserName.Text = value
            SetUI()
        End Set
    End Property
    Public Property EncryptedPassword As String
        Get
            ' Each read encrypts the current box text, and the setter decrypts back into the box,
            ' so a get followed by a set restores the same password.
            Return Melvevan.Libraries.VelviTia.Encryption.Utils.Encrypt(txtEmailPassword.Text)
        End Get
        Set(value As String)
            txtEmailPassword.Text = Melvevan.Libraries.VelviTia.Encryption.Utils.Decrypt(value)
            SetUI()
        End Set
    End Property
    Public Property UseSSL As Boolean
        Get
            Return chkSSL.Checked
        End Get
        Set(value As Boolean)
            chkSSL.Checked = value
            SetUI()
        End Set
    End Property

    Private Sub txtEmailUserName_TextChanged(sender As Object, e As EventArgs) Handles txtEmailUserName.TextChanged
        ' The password box is only disabled, not cleared, so any text already in it is still used
        ' by the test send and still returned by EncryptedPassword.
        lblPassword.Enabled = txtEmailUserName.Text <> ""
        txtEmailPassword.Enabled = txtEmailUserName.Text <> ""
    End Sub
    Private Sub txtSMTPServer_TextChanged(sender As Object, e As EventArgs) Handles txtSMTPServer.TextChanged
        SetUI()
    End Sub
    Private Sub SetUI()
        ' Port, user name, password and SSL have no effect here, so a test can run with no
        ' credentials.
        kbtnTestEmail.Enabled = txtSMTPServer.Text <> "" AndAlso txtFromAddress.Text <> ""
    End Sub
    Private Sub txtFromAddress_TextChanged(sender As Object, e As EventArgs) Handles txtFromAddress.TextChanged
        SetUI()
    End Sub
    Private Sub kbtnTestEmail_Click(sender As Object, e As EventArgs) Handles kbtnTestEmail.Click
        Try
            Dim tomail As String = InputBox("Enter Email address to receive Test Email", "Test Email")
            ' InputBox returns an empty string on Cancel, so cancelling and leaving the box blank
            ' both skip the send without raising any event.
            If tomail <> "" Then
                RaiseEvent SendingEmail()
                ' The live control values are passed here, not the properties, so the plain-text
                ' password goes straight to SendEmail.
                Melvevan.Libraries.VelviTia.General.SendEmail("Obmeno has sent a Test Email to : " & tomail, "", tomail, "", txtFromAddress.Text, _
                                                                        "Obmeno Test Email", txtSMTPServer.Text, CType(knudEmailPort.Value, Integer), _
                                                                        txtEmailUserName.Text, txtEmailPassword.Text, chkSSL.Checked, System.Net.Mail.MailPriority.Normal)
                ' Reached only if nothing above threw. An exception from a SendingEmail handler
                ' also ends up in the Catch and is reported as a send failure.
                RaiseEvent SendingComplete(True, "")
                DialogProxy.ShowDialogOK("Email Sent", "Success", "Your email settings have been validated.", WindowsFormsAero.TaskDialog.TaskDialogIcon.SecuritySuccess)
            End If
        Catch ex As Exception
            RaiseEvent SendingComplete(False, ex.Message)
            DialogProxy.ShowDialogOK("Email Error", "Error", "There was error while sending the email" & vbCrLf & vbCrLf & "Details :" & vbCrLf & ex.Message, WindowsFormsAero.TaskDialog.TaskDialogIcon.SecurityError)

        End Try
    End Sub
    Private Sub kbtnDefaults_Click(sender As Object, e As EventArgs) Handles kbtnDefaults.Click
        RaiseEvent ReloadDefaults()
        ' Re-checks the test button after handlers have had a chance to change the server or
        ' sender fields.
        SetUI()
    End Sub
    Private Sub ucEmailDefaults_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
