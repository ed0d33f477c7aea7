' Supports manual license activation. On load, the form shows the machine authorization code and
' the serial number passed to the constructor, and it offers links that copy them or open the
' activation web page. The user then types or pastes the response code, and OK closes the form
' with an OK result. Callers read ResponseCode after the dialog returns.
Imports Melvevan.Libraries.VelviTia.Licensing

Namespace Licensing
Public Class frmLicResponseForm

    'Used to store the Products Code
    Private m_sProductCode As String
    Private m_sSerialNumber As String

    Public Sub New(ByVal sProductCode As String, ByVal sSerialNumber As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_sProductCode = sProductCode
        Me.m_sSerialNumber = sSerialNumber

    End Sub


    ''' <summary>
    ''' Reads the textbox directly, so the value is whatever was in it when OK was clicked.
    ''' </summary>
    Public ReadOnly Property ResponseCode() As String
        Get
            Return Me.txtResponse.Text
        End Get
    End Property

    Private Sub txtResponse_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResponse.TextChanged
        ' Keeps OK disabled whenever the response box is empty. Pasting through lnkPaste also
        ' raises this event.
        OK.Enabled = (txtResponse.Text <> "")
    End Sub

    Private Sub frmLicResponseForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The cLicensing instance is only used to get the authorization code for this product
        ' code.
        Dim pLic As New cLicensing(m_sProductCode, Nothing)

        txtMAC.Text = pLic.MachineAuthorizationCode()

        txtSerialNo.Text = m_sSerialNumber

    End Sub

    Private Sub lnkCopyToCLipboard_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCopyMACToCLipboard.LinkClicked
        System.Windows.Forms.Clipboard.SetText(txtMAC.Text)
    End Sub

    Private Sub lnkCopySerialToClipBoard_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCopySerialToClipBoard.LinkClicked
        System.Windows.Forms.Clipboard.SetText(txtSerialNo.Text)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWebPage.LinkClicked
        Dim sWebSite As String = "http://www.vendor.example/product-registration/manual-product-activation/"

        'Open Licensing Page on Melvevan Website
        Try
            ' Copies the code before opening the page so the user can paste it there. The Finally
            ' block restores the cursor even if the clipboard or the launch fails.
            System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            'Stick the MAC in the clipboard
            System.Windows.Forms.Clipboard.SetText(txtMAC.Text)
            'Start the process
            System.Diagnostics.Process.Start(sWebSite)
        Catch ex As Exception
            MessageBox.Show("Cannot launch the Melvevan website. The actual error was : " & vbNewLine & vbTab & ex.Message, "Website Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lnkPaste_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPaste.LinkClicked
        ' Overwrites any typed text with the clipboard contents.
        txtResponse.Text = System.Windows.Forms.Clipboard.GetText
    End Sub

End Class
End Namespace
