' A job's e-mail notification options: a send switch, an only-on-errors flag, primary and
' secondary recipients, and an embedded ucEmailDefaults control holding the server details. Each
' property reads and writes its control directly, so the control itself is the only store of these
' values. Events from the embedded control are raised again here, so a host can follow a test send
' without reaching into the inner control. ValidateSettings checks for missing required fields and
' lets the user choose to keep incomplete settings.
Imports WindowsFormsAero.TaskDialog

Namespace Obmeno
Public Class ucJobEmailSettings

    ''' <summary>
    ''' Raised around the test e-mail of the server settings.
    ''' </summary>
    Public Event SendingEmail()
    ''' <summary>
    ''' Passes on the status and message from the embedded control unchanged.
    ''' </summary>
    Public Event SendingComplete(bStatus As Boolean, sMessage As String)

    Private Sub ucEmailDefaults_SendingEmail() Handles ucEmailDefaults.SendingEmail
        RaiseEvent SendingEmail()
    End Sub

    Private Sub ucEmailDefaults_SendingComplete(bStatus As Boolean, sMessage As String) Handles ucEmailDefaults.SendingComplete
        RaiseEvent SendingComplete(bStatus, sMessage)
    End Sub

    ''' <summary>
    ''' Returns True when sending is off, when the required fields are filled, or when the user
    ''' answers Yes to the warning. It returns False only when the user declines.
    ''' </summary>
    Public Function ValidateSettings() As Boolean
        ValidateSettings = False

        Dim sError As String = ""
        If chkSendEmails.Checked Then
            ' The primary address is checked before the server fields, so only one problem is
            ' reported at a time. The secondary address is never required.
            If txtPrimaryEmailAddress.Text = "" Then
                sError = "You have opted to send Emails but you have not specified Primary Email address."
            ElseIf ucEmailDefaults.SMTPServer = "" OrElse ucEmailDefaults.FromAddress = "" Then
                sError = "You have opted to send Emails but you have not configured all of the required Default mail sending details."
            End If
            If sError <> "" Then
                If DialogProxy.ShowDialogYesNo("Email Check", "Warning", sError & ControlChars.CrLf & ControlChars.CrLf & "Are you sure you wish to continue", TaskDialogIcon.Warning) = Result.Yes Then
                    ValidateSettings = True
                End If
            Else
                ValidateSettings = True
            End If
        Else
            ValidateSettings = True
        End If

    End Function

    Public Property SendEmails() As Boolean
        Get
            Return chkSendEmails.Checked
        End Get
        Set(ByVal value As Boolean)
            chkSendEmails.Checked = value
        End Set
    End Property

    Public Property EmailOnlyOnError() As Boolean
        Get
            Return chkOnlyOnErrors.Checked
        End Get
        Set(ByVal value As Boolean)
            chkOnlyOnErrors.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the embedded control itself, so callers can change the server settings directly.
    ''' </summary>
    Public ReadOnly Property EmailSettings() As ucEmailDefaults
        Get
            Return ucEmailDefaults
        End Get
    End Property

    Public Property PrimaryEmailAddress() As String
        Get
            Return txtPrimaryEmailAddress.Text
        End Get
        Set(ByVal value As String)
            txtPrimaryEmailAddress.Text = value
        End Set
    End Property

    Public Property SecondaryEmailAddress() As String
        Get
            Return txtSecondaryEmailAddress.Text
        End Get
        Set(ByVal value As String)
            txtSecondaryEmailAddress.Text = value
        End Set
    End Property

    Private Sub cmdLoadDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kbtnRecipDefaults.Click
        ' Overwrites both recipient boxes, even when a saved default is empty.
        txtPrimaryEmailAddress.Text = My.Settings.DefaultPrimaryRecipient
        txtSecondaryEmailAddress.Text = My.Settings.DefaultSecondaryRecipient
    End Sub

    Private Sub ucEmailDefaults_ReloadDefaults() Handles ucEmailDefaults.ReloadDefaults
        With ucEmailDefaults
            .SMTPServer = My.Settings.DefaultSMTPServer
            .FromAddress = My.Settings.DefaultFromAddress
            .Port = Convert.ToInt32(My.Settings.DefaultEmailPort)
            .UserName = My.Settings.DefaultEmailUserName
            ' The password is copied in its stored encrypted form.
            .EncryptedPassword = My.Settings.DefaultEmailPassword
            .UseSSL = My.Settings.DefaultEmailUseSSL
        End With
    End Sub

    Private Sub chkSendEmails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSendEmails.CheckedChanged
        ' Unchecking only disables the panel, so the values in it are kept and still returned by
        ' the properties.
        pnlEmails.Enabled = chkSendEmails.Checked
    End Sub

End Class
End Namespace
