' Shows a dialog that lets the user pick a remote path through an embedded browser control.
' Callers call Initialize before showing the form; the settings wait in fields until the form is
' shown. After an OK close, SelectedPath and SelectedFile read the choice back from the control.
Imports Obmeno.Core
Imports Obmeno.API.Proxy

Namespace Obmeno
Public Class frmRemoteFolderBrowser

  ' Properties/Fields
  Private m_sPath As String
  Private m_bPathIsFixed As Boolean
  Private m_bFoldersOnly As Boolean
  Private m_oXenAPIProxy As XenAPIProxy
  Private m_oObmenoServerConfig As ObmenoServerConfig

  Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub frmSFTPBrowser_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    ' This runs on Shown, so Initialize must already have been called, or the control receives
    ' Nothing for the config and path.
    Me.ucSSHBrowser.Initialize(m_oObmenoServerConfig, m_sPath, m_sPath, m_bPathIsFixed, m_bFoldersOnly)
  End Sub

  Public Sub Initialize(oObmenoServerConfig As ObmenoServerConfig, sPath As String, bPathIsFixed As Boolean, bFoldersOnly As Boolean)
    m_oObmenoServerConfig = oObmenoServerConfig
    m_oXenAPIProxy = New XenAPIProxy(oObmenoServerConfig)
    m_sPath = sPath
    m_bPathIsFixed = bPathIsFixed
    m_bFoldersOnly = bFoldersOnly
  End Sub

  Public ReadOnly Property SelectedPath As String
    Get
      Return Me.ucSSHBrowser.SelectedPath
    End Get
  End Property

  Public ReadOnly Property SelectedFile As String
    Get
      Return Me.ucSSHBrowser.SelectedFile
    End Get
  End Property

  Private Sub ucSSHBrowser_AfterPopulate() Handles ucSSHBrowser.AfterPopulate
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub ucSSHBrowser_BeforePopulate() Handles ucSSHBrowser.BeforePopulate
    Me.Cursor = Cursors.WaitCursor
    ' DoEvents lets the wait cursor appear before the populate work occupies the UI thread.
    Application.DoEvents()
  End Sub

  Private Sub ucSSHBrowser_FileSelected(sFile As String) Handles ucSSHBrowser.FileSelected
    ' In folders-only mode OK is always enabled; otherwise it stays disabled while sFile is
    ' Nothing or empty.
    If (m_bFoldersOnly) Then
      Me.OK_Button.Enabled = True
    Else
      Me.OK_Button.Enabled = (Not String.IsNullOrEmpty(sFile))
    End If
  End Sub

End Class
End Namespace
