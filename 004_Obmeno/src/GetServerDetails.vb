' Dialog for entering server details that enables OK only after a successful test of those
' details. While the embedded details control runs a test, the form disables both panels and shows
' a busy cursor. The result then fills the results panel, re-enables the panels and sets OK from
' the result's status. Any edit clears the results and disables OK again. After the dialog closes,
' callers read the entered values through GetServerDetails.
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Models

Namespace Obmeno
Public Class GetServerDetails
    Public Sub New(ByVal server As ServerDetails)
        ' This call is required by the designer.
        InitializeComponent()

        Me.ucServerDetails.Initialize(server, My.Application.SavedServers)
        ' Add any initialization after the InitializeComponent() call.

    End Sub


#Region " Event Code "

#Region " OKClicked Event/Handler "
    Private Sub dlgControl_OKClicked() Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
#End Region
#Region " CancelClicked Event/Handler "
    Private Sub dlgControl_CancelClicked() Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#End Region
    Friend Function GetServerDetails() As ServerDetails
        Return Me.ucServerDetails.GetServerDetails
    End Function

    Private Sub ucServerDetails_ServerTested(ByVal result As XenServerTestResult) Handles ucServerDetails.ServerTested
        Me.ucResults.Populate(result)
        ' OK tracks only the latest test, so a failed or non-success status leaves the dialog
        ' unable to return OK.
        Me.OK_Button.Enabled = result.Status = XenServerTestResult.ResultStatus.Success
        Me.ucServerDetails.Enabled = True
        Me.ucResults.Enabled = True
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub ucServerDetails_ServerDetailsChanged() Handles ucServerDetails.ServerDetailsChanged
        ' An edit makes the earlier result stale, so both the results and OK are reset until the
        ' next test.
        Me.ucResults.Reset()
        Me.OK_Button.Enabled = False
    End Sub

    Private Sub GetServerDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ucServerDetails.Silent = True
    End Sub

    Private Sub ucServerDetails_ServerTestStarted() Handles ucServerDetails.ServerTestStarted
        Me.ucServerDetails.Enabled = False
        Me.ucResults.Enabled = False
        Cursor.Current = Cursors.AppStarting
    End Sub
End Class
End Namespace
