' An About dialog that fills its labels when the form loads and opens targets when links are
' clicked. On load it builds a version line from cDebugInfo.GetVersionInfo, then writes four
' caption lines into lblInfoLabels and four matching value lines into lblInfo, pairing them by
' line order. The URL and DebugFile properties only store strings for the lnkURL and lnkDebugFile
' handlers, so callers set them before the user clicks; the other links start the string held in
' their Tag.
Imports System.Windows.Forms
Imports System.Text
Imports Melvevan.Libraries.VelviTia.ErrorHandling

Public Class frmAbout
    Private m_sURL As String
    Private m_sDebugFile As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Read the info from the assembly
        Dim sTitle As String
        Dim sbFont As New StringBuilder
        Dim oVerInfo As FileVersionInfo = VelviTia.ErrorHandling.cDebugInfo.GetVersionInfo

        'Version Box
        sTitle = oVerInfo.ProductName & "  Build " & oVerInfo.FileVersion & " by " & oVerInfo.CompanyName & vbNewLine
        sTitle = sTitle & oVerInfo.LegalCopyright

        lblVersion.Text = sTitle
        oVerInfo = Nothing

        ' Keep these captions in the same order as the values appended for lblInfo, since each
        ' caption lines up with the value on the same line.
        sbFont.AppendLine("OS Name")
        sbFont.AppendLine("Windows Version")
        sbFont.AppendLine("OS Architecture")
        sbFont.AppendLine("App Architecture")

        lblInfoLabels.Text = sbFont.ToString

        'System Info
        sbFont = New StringBuilder
        sbFont.AppendLine(Environment.OSVersion.Platform.ToString)
        sbFont.AppendLine(Environment.OSVersion.VersionString)
        ' IIf returns Object, so CType turns the chosen "x64" or "x86" back into a String; a
        ' 32-bit process on a 64-bit OS shows x64 here and x86 on the next line.
        sbFont.AppendLine(CType(IIf(Environment.Is64BitOperatingSystem = True, "x64", "x86"), String))
        sbFont.AppendLine(CType(IIf(Environment.Is64BitProcess = True, "x64", "x86"), String))

        lblInfo.Text = sbFont.ToString
    End Sub

    'This opens the URL in the default internet browser
    Private Sub lnkURL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkURL.LinkClicked
        System.Diagnostics.Process.Start(m_sURL)
    End Sub

    Public WriteOnly Property DebugFile() As String
        Set(ByVal value As String)
            m_sDebugFile = value
        End Set
    End Property

    Public WriteOnly Property URL() As String
        Set(ByVal value As String)
            m_sURL = value
        End Set
    End Property

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        'This opens the URL in the default internet browser
        System.Diagnostics.Process.Start(CType(LinkLabel1.Tag, String))
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start(CType(LinkLabel2.Tag, String))
    End Sub

    Private Sub LinkLabel6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel6.LinkClicked
        System.Diagnostics.Process.Start(CType(LinkLabel6.Tag, String))
    End Sub

    Private Sub lnkDebugFile_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDebugFile.LinkClicked
        ' Starts whatever path was last assigned through DebugFile.
        System.Diagnostics.Process.Start(m_sDebugFile)
    End Sub
End Class
