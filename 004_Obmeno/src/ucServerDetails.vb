Imports Obmeno.Core
Imports ComponentFactory.Krypton.Toolkit
Imports Obmeno.API.Proxy
Imports WindowsFormsAero.TaskDialog

Namespace Obmeno
''' <summary>
''' The XenServer login panel of the VB wizards: a saved-server picker, the API and SSH logins and a
''' connection test through the XenAPI proxy of the chosen Obmeno server (this machine when Nothing).
''' </summary>
Public Class ucServerDetails
    Inherits UserControl

    ''' <summary>
    ''' Only edits of the server, port, user name or password raise this event. The SSH fields do
    ''' not, and nothing raises it while Initialize binds the list.
    ''' </summary>
    Public Event ServerDetailsChanged()
    ''' <summary>
    ''' Raised after every test, passing or failing, once any message dialog has closed.
    ''' </summary>
    Public Event ServerTested(bResult As Boolean)

    ''' <summary>
    ''' Set by Initialize. While it is Nothing, the XenAPI proxy works in-process on this machine.
    ''' </summary>
    Private m_oObmenoServerConfig As ObmenoServerConfig
    ''' <summary>
    ''' True only while the saved servers are being bound. It stops the binding's
    ''' SelectedIndexChanged from copying a server into the fields and from raising
    ''' ServerDetailsChanged.
    ''' </summary>
    Private m_bLoading As Boolean

    Friend WithEvents cboSavedServers As New KryptonComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents txtServer As New KryptonTextBox
    ''' <summary>
    ''' The range 0 to 65535 covers every TCP port. 80 is the default until a saved server gives
    ''' another.
    ''' </summary>
    Friend WithEvents nudPort As New KryptonNumericUpDown With {.Maximum = 65535, .Value = 80}
    Friend WithEvents txtUserName As New KryptonTextBox
    Friend WithEvents txtPassword As New KryptonTextBox With {.UseSystemPasswordChar = True}
    Friend WithEvents nudSSHPort As New KryptonNumericUpDown With {.Maximum = 65535, .Value = 22}
    Friend WithEvents txtSSHUserName As New KryptonTextBox
    Friend WithEvents txtSSHPassword As New KryptonTextBox With {.UseSystemPasswordChar = True}
    Friend WithEvents kbtnTest As New KryptonButton

    Public Sub New()
        ' Four columns form two label and field pairs. The labels get 110 pixels each, and the two
        ' fields share the rest of the width equally.
        Dim tlp As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 4, .RowCount = 5}
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 110))
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 110))
        tlp.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        AddRow(tlp, 0, "Saved Servers", cboSavedServers, Nothing, Nothing)
        AddRow(tlp, 1, "Server", txtServer, "Port", nudPort)
        AddRow(tlp, 2, "User", txtUserName, "SSH Port", nudSSHPort)
        AddRow(tlp, 3, "Password", txtPassword, "SSH User", txtSSHUserName)
        ' Row 4 has no left field, which leaves cell (1, 4) free for the Test button added below.
        AddRow(tlp, 4, "", Nothing, "SSH Password", txtSSHPassword)
        kbtnTest.Values.Text = "Test"
        tlp.Controls.Add(kbtnTest, 1, 4)
        Controls.Add(tlp)
        Size = New Size(507, 180)
    End Sub

    ''' <summary>
    ''' A label always goes in column 0, even when its text is empty. Columns 2 and 3 get filled
    ''' only when a second control is given, so row 0 leaves them empty.
    ''' </summary>
    Private Shared Sub AddRow(tlp As TableLayoutPanel, iRow As Integer, sLabel As String, oCtrl As Control, sLabel2 As String, oCtrl2 As Control)
        tlp.Controls.Add(New KryptonLabel With {.Text = sLabel}, 0, iRow)
        ' The colon makes both statements part of the single-line If, so a Nothing control is
        ' neither docked nor added.
        If oCtrl IsNot Nothing Then oCtrl.Dock = DockStyle.Fill : tlp.Controls.Add(oCtrl, 1, iRow)
        If oCtrl2 IsNot Nothing Then
            tlp.Controls.Add(New KryptonLabel With {.Text = sLabel2}, 2, iRow)
            oCtrl2.Dock = DockStyle.Fill
            tlp.Controls.Add(oCtrl2, 3, iRow)
        End If
    End Sub

#Region "Properties"
    Public Property Server As String
        Get
            Return txtServer.Text
        End Get
        Set(value As String)
            txtServer.Text = value
        End Set
    End Property

    Public Property Port As Integer
        Get
            Return CInt(nudPort.Value)
        End Get
        Set(value As Integer)
            nudPort.Value = value
        End Set
    End Property

    Public Property SSHPort As Integer
        Get
            Return CInt(nudSSHPort.Value)
        End Get
        Set(value As Integer)
            nudSSHPort.Value = value
        End Set
    End Property

    Public Property Username As String
        Get
            Return txtUserName.Text
        End Get
        Set(value As String)
            txtUserName.Text = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return txtPassword.Text
        End Get
        Set(value As String)
            txtPassword.Text = value
        End Set
    End Property

    Public Property SSHUsername As String
        Get
            Return txtSSHUserName.Text
        End Get
        Set(value As String)
            txtSSHUserName.Text = value
        End Set
    End Property

    Public Property SSHPassword As String
        Get
            Return txtSSHPassword.Text
        End Get
        Set(value As String)
            txtSSHPassword.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The other hosts of the pool, found by the last successful test.
    ''' </summary>
    Public Property AlternateServers As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Builds a new SavedServer from the current fields on each read. Server is passed in both the
    ''' first and the sixth place.
    ''' </summary>
    Public ReadOnly Property XenServerDetails As SavedServer
        Get
            Return New SavedServer(Server, Port, SSHPort, Username, Password, Server, SSHUsername, SSHPassword, Nothing, Nothing)
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Call this before TestServerConnection, so the test goes through the chosen Obmeno server.
    ''' </summary>
    Public Sub Initialize(oObmenoServerConfig As ObmenoServerConfig, lstServers As List(Of SavedServer))
        m_oObmenoServerConfig = oObmenoServerConfig
        m_bLoading = True
        cboSavedServers.DataSource = lstServers
        ' After binding, no saved server is chosen until one is picked below or by the user.
        cboSavedServers.SelectedIndex = -1
        m_bLoading = False
        ' A saved server fills the fields only when none are filled yet: the default one, or the
        ' only one.
        If String.IsNullOrEmpty(Server) AndAlso lstServers.Count > 0 Then
            ' With one saved server, that server is chosen even if it is not the default. With
            ' three servers and none marked IsDefault, nothing is chosen and the fields stay
            ' empty. Choosing a server here fills the fields through SelectedIndexChanged, because
            ' loading has already ended.
            Dim oDefault = If(lstServers.Count = 1, lstServers(0), lstServers.FirstOrDefault(Function(o) o.IsDefault))
            If oDefault IsNot Nothing Then cboSavedServers.SelectedItem = oDefault
        End If
    End Sub

    ''' <summary>
    ''' Tests the login; True when the server answered. A success is shown unless bSilentSuccess,
    ''' an error unless bSilentErrors.
    ''' </summary>
    Public Function TestServerConnection(bSilentSuccess As Boolean, Optional bSilentErrors As Boolean = False) As Boolean
        Dim bResult As Boolean
        Dim sMessage As String
        Try
            Dim oProxy As New XenAPIProxy(m_oObmenoServerConfig)
            Dim oResult = oProxy.TestXenServer(Server, Port, Username, Password, SSHPort, SSHUsername, SSHPassword)
            ' Only the Success status counts; any other status gives False with the server's
            ' message.
            bResult = oResult.Status = XenServerTestResult.ResultStatus.Success
            sMessage = oResult.Message
            ' The pool's other hosts are fetched only after a successful login. If this fetch
            ' throws, the Catch turns the result into False even though the login worked. A failed
            ' test leaves AlternateServers as the last success set it.
            If bResult Then AlternateServers = oProxy.GetPoolSlaves(Server, Port, Username, Password)
        Catch ex As Exception
            bResult = False
            sMessage = ex.Message
        End Try

        If bResult AndAlso Not bSilentSuccess Then
            DialogProxy.ShowDialogOK("Connection Successful", "Success", "Obmeno connected to " & Server & ".", TaskDialogIcon.Information)
        ElseIf Not bResult AndAlso Not bSilentErrors Then
            DialogProxy.ShowDialogOK("Connection Error", "Error", sMessage, TaskDialogIcon.Stop)
        End If

        RaiseEvent ServerTested(bResult)
        Return bResult
    End Function
#End Region

#Region "Event Handlers"
    Private Sub cboSavedServers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSavedServers.SelectedIndexChanged
        Dim oServer = TryCast(cboSavedServers.SelectedItem, SavedServer)
        ' The cast comes first, so a cleared selection (Nothing) or a non-SavedServer item is
        ' simply ignored.
        If m_bLoading OrElse oServer Is Nothing Then Return
        Server = oServer.Server
        ' A saved port of 0 keeps the port already shown, for example the default 80. The SSH port
        ' works the same way with 22.
        If oServer.Port <> 0 Then Port = oServer.Port
        If oServer.SSHPort <> 0 Then SSHPort = oServer.SSHPort
        Username = oServer.Username
        Password = oServer.Password
        SSHUsername = oServer.SSHUsername
        SSHPassword = oServer.SSHPassword
    End Sub

    Private Sub DetailsChanged(sender As Object, e As EventArgs) Handles txtServer.TextChanged, nudPort.ValueChanged, txtUserName.TextChanged, txtPassword.TextChanged
        ' IsNullOrEmpty counts spaces as text, so a server of " " still enables Test.
        kbtnTest.Enabled = Not String.IsNullOrEmpty(Server)
        If Not m_bLoading Then RaiseEvent ServerDetailsChanged()
    End Sub

    Private Sub kbtnTest_Click(sender As Object, e As EventArgs) Handles kbtnTest.Click
        ' The test runs on the UI thread, so the form blocks until it ends. The cursor is reset
        ' only after the test returns.
        Cursor = Cursors.WaitCursor
        TestServerConnection(False)
        Cursor = Cursors.Default
    End Sub
#End Region

End Class
End Namespace
