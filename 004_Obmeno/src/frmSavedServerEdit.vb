' Creates or edits a saved server entry through a wizard. On show, the fields are filled from
' SelectedServer, or from a new entry if none was given. Committing the details page tests the
' connection and routes to either a success page or a failure page. The success page logs in again
' to show pool, host and version details. Finishing copies every field back into SelectedServer
' and returns OK.
Imports Obmeno.Core

Namespace Obmeno
Public Class frmSavedServerEdit

    ''' <summary>
    ''' Assign this before showing the form to edit an existing entry. If it is left Nothing, a new
    ''' entry is created on show. Finish writes into this same object.
    ''' </summary>
    Public SelectedServer As SavedServer

    ''' <summary>
    ''' TestServer blocks, so the wait cursor stays up during the test. Whichever result page is
    ''' chosen is marked as a finish page, so the wizard ends there.
    ''' </summary>
    Private Sub wpLic_Commit(sender As Object, e As AeroWizard.WizardPageConfirmEventArgs) Handles wpDetails.Commit
        Cursor.Current = Cursors.WaitCursor


        Dim State As XenServerTestResult = ServerTools.TestServer(txtServer.Text, CInt(nudPort.Value), txtUserName.Text, txtPassword.Text, CInt(nudSSHPort.Value), txtSSHUserName.Text, txtSSHPassword.Text)
        If State.Status Then
            wpConnected.NextPage = Nothing
            wpConnected.IsFinishPage = True
            ktxtLog.Text = State.Message
            e.Page.NextPage = wpConnected
        Else
            wpNotConnected.NextPage = Nothing
            wpNotConnected.IsFinishPage = True
            ktxtErrorLog.Text = State.Message
            e.Page.NextPage = wpNotConnected
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub wpConnected_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpConnected.Initialize
        klblSuccess.Text = "Successfully connected to " & txtServer.Text
        Dim XenSession As XenAPI.Session = New XenAPI.Session(txtServer.Text, CInt(nudPort.Value))

        Try
            XenSession.login_with_password(txtUserName.Text, txtPassword.Text)

            ' Only the first pool record is read. If there are none, First throws and the Catch
            ' below handles it.
            Dim p As XenAPI.Pool = XenAPI.Pool.get_all_records(XenSession).First.Value
            If String.IsNullOrEmpty(p.name_label) Then
                txtPoolName.Text = "Un-Named or Single Host Pool"
            Else
                txtPoolName.Text = p.name_label
            End If

            Dim h As XenAPI.Host = XenAPI.Host.get_record(XenSession, p.master)
            Dim CPU As String
            ' If the key is missing, CPU stays Nothing and the brackets appear empty.
            h.cpu_info.TryGetValue("modelname", CPU)
            ktxtHostName.Text = h.hostname &
                "  [" & CPU & "]"

            Dim AllHosts As List(Of XenAPI.XenRef(Of XenAPI.Host)) = XenAPI.Host.get_all(XenSession)
            Dim Version As String
            ' The version is read from the first host returned, which may not be the master used
            ' above.
            XenAPI.Host.get_software_version(XenSession, AllHosts.First).TryGetValue("xs:main", Version)
            ktxtVersion.Text = Version

        Catch ex As Exception
            ' The error message is shown in the pool name box and the other fields are cleared.
            txtPoolName.Text = ex.Message
            ktxtHostName.Text = ""
            ktxtVersion.Text = ""
        Finally
            XenSession.logout()
        End Try


    End Sub

    Private Sub wpNotConnected_Initialize(sender As Object, e As AeroWizard.WizardPageInitEventArgs) Handles wpNotConnected.Initialize
        klblFailure.Text = "Failed connecting to " & txtServer.Text
    End Sub

    ''' <summary>
    ''' Every field is copied, changed or not, so an existing entry is updated in place.
    ''' </summary>
    Private Sub wzLicensing_Finished(sender As Object, e As EventArgs) Handles wzSavedServer.Finished
        SelectedServer.Description = txtSelectionName.Text
        SelectedServer.Server = txtServer.Text
        SelectedServer.Port = CInt(nudPort.Value)
        SelectedServer.SSHPort = CInt(nudSSHPort.Value)
        SelectedServer.Username = txtUserName.Text
        SelectedServer.Password = txtPassword.Text
        SelectedServer.SSHUsername = txtSSHUserName.Text
        SelectedServer.SSHPassword = txtSSHPassword.Text

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub frmSavedServerEdit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If SelectedServer Is Nothing Then
            ' A new entry defaults the API user name to root.
            SelectedServer = New SavedServer With {.Username = "root"}
        End If

        With SelectedServer
            txtSelectionName.Text = .Description
            txtServer.Text = .Server
            nudPort.Value = .Port
            nudSSHPort.Value = .SSHPort
            txtUserName.Text = .Username
            txtPassword.Text = .Password
            txtSSHUserName.Text = .SSHUsername
            txtSSHPassword.Text = .SSHPassword
        End With
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtSelectionName.TextChanged, txtServer.TextChanged
        ' Next is enabled only when both the name and the server are non-empty.
        wpDetails.AllowNext = txtSelectionName.Text <> "" AndAlso txtServer.Text <> ""
    End Sub

    Private Sub wzSavedServer_Cancelling(sender As Object, e As ComponentModel.CancelEventArgs) Handles wzSavedServer.Cancelling
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
