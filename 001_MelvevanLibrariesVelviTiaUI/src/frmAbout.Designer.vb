Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lnkURL = New System.Windows.Forms.LinkLabel()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lnkDebugFile = New System.Windows.Forms.LinkLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblInfoLabels = New System.Windows.Forms.Label()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(511, 290)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "&Close"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'lnkURL
        '
        Me.lnkURL.BackColor = System.Drawing.Color.Transparent
        Me.lnkURL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkURL.ForeColor = System.Drawing.Color.White
        Me.lnkURL.Image = My.Resources.Resources.Link_16
        Me.lnkURL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkURL.LinkColor = System.Drawing.Color.LightGray
        Me.lnkURL.Location = New System.Drawing.Point(447, 324)
        Me.lnkURL.Name = "lnkURL"
        Me.lnkURL.Size = New System.Drawing.Size(139, 20)
        Me.lnkURL.TabIndex = 15
        Me.lnkURL.TabStop = True
        Me.lnkURL.Text = "Visit Melvevan"
        Me.lnkURL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lnkURL.VisitedLinkColor = System.Drawing.Color.Black
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.lblVersion.Location = New System.Drawing.Point(148, 3)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(438, 50)
        Me.lblVersion.TabIndex = 17
        Me.lblVersion.Text = "Version XXXXX"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkDebugFile
        '
        Me.lnkDebugFile.AutoSize = True
        Me.lnkDebugFile.BackColor = System.Drawing.Color.Transparent
        Me.lnkDebugFile.ForeColor = System.Drawing.Color.White
        Me.lnkDebugFile.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lnkDebugFile.LinkColor = System.Drawing.Color.Gainsboro
        Me.lnkDebugFile.Location = New System.Drawing.Point(340, 62)
        Me.lnkDebugFile.Name = "lnkDebugFile"
        Me.lnkDebugFile.Size = New System.Drawing.Size(246, 13)
        Me.lnkDebugFile.TabIndex = 18
        Me.lnkDebugFile.TabStop = True
        Me.lnkDebugFile.Tag = ""
        Me.lnkDebugFile.Text = "Click here to view the Application's debug file."
        Me.lnkDebugFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lnkDebugFile.VisitedLinkColor = System.Drawing.Color.Black
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.LinkLabel3)
        Me.GroupBox2.Controls.Add(Me.LinkLabel6)
        Me.GroupBox2.Controls.Add(Me.LinkLabel2)
        Me.GroupBox2.Controls.Add(Me.LinkLabel1)
        Me.GroupBox2.Location = New System.Drawing.Point(28, 202)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(558, 66)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Melvevan uses the following excellent FREE Controls and Libraries"
        '
        'LinkLabel6
        '
        Me.LinkLabel6.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel6.ForeColor = System.Drawing.Color.White
        Me.LinkLabel6.Image = CType(resources.GetObject("LinkLabel6.Image"), System.Drawing.Image)
        Me.LinkLabel6.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel6.LinkColor = System.Drawing.Color.Black
        Me.LinkLabel6.Location = New System.Drawing.Point(425, 17)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.LinkLabel6.Size = New System.Drawing.Size(127, 20)
        Me.LinkLabel6.TabIndex = 21
        Me.LinkLabel6.TabStop = True
        Me.LinkLabel6.Tag = "http://dotnetzip.codeplex.com/"
        Me.LinkLabel6.Text = "DotNetZip by Ionic"
        Me.LinkLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkLabel6.VisitedLinkColor = System.Drawing.Color.Black
        '
        'LinkLabel2
        '
        Me.LinkLabel2.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel2.ForeColor = System.Drawing.Color.White
        Me.LinkLabel2.Image = CType(resources.GetObject("LinkLabel2.Image"), System.Drawing.Image)
        Me.LinkLabel2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkLabel2.LinkColor = System.Drawing.Color.Black
        Me.LinkLabel2.Location = New System.Drawing.Point(7, 37)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(223, 20)
        Me.LinkLabel2.TabIndex = 17
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Tag = "http://www.componentfactory.com/products.php#toolkit"
        Me.LinkLabel2.Text = "Krypton Toolkit by Component Factory"
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel2.VisitedLinkColor = System.Drawing.Color.Black
        '
        'LinkLabel1
        '
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel1.ForeColor = System.Drawing.Color.White
        Me.LinkLabel1.Image = My.Resources.Resources.Link_16
        Me.LinkLabel1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Black
        Me.LinkLabel1.Location = New System.Drawing.Point(7, 17)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(278, 20)
        Me.LinkLabel1.TabIndex = 16
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Tag = "http://www.codeproject.com/KB/tree/treeviewadv.aspx"
        Me.LinkLabel1.Text = "Advanced TreeView for .NET By Andrey Gliznetsov"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel1.VisitedLinkColor = System.Drawing.Color.Black
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblInfo.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(307, 91)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(279, 86)
        Me.lblInfo.TabIndex = 19
        Me.lblInfo.Text = "Lots of space right here."
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInfoLabels
        '
        Me.lblInfoLabels.BackColor = System.Drawing.Color.Transparent
        Me.lblInfoLabels.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfoLabels.Location = New System.Drawing.Point(152, 91)
        Me.lblInfoLabels.Name = "lblInfoLabels"
        Me.lblInfoLabels.Size = New System.Drawing.Size(149, 86)
        Me.lblInfoLabels.TabIndex = 21
        Me.lblInfoLabels.Text = "Info Labels go here"
        Me.lblInfoLabels.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LinkLabel3
        '
        Me.LinkLabel3.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel3.ForeColor = System.Drawing.Color.White
        Me.LinkLabel3.Image = CType(resources.GetObject("LinkLabel3.Image"), System.Drawing.Image)
        Me.LinkLabel3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LinkLabel3.LinkColor = System.Drawing.Color.Black
        Me.LinkLabel3.Location = New System.Drawing.Point(472, 37)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(80, 20)
        Me.LinkLabel3.TabIndex = 22
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Tag = "http://sharpbox.codeplex.com/"
        Me.LinkLabel3.Text = "SharpBox"
        Me.LinkLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkLabel3.VisitedLinkColor = System.Drawing.Color.Black
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(598, 344)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblInfoLabels)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lnkDebugFile)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.lnkURL)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmAbout"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lnkURL As System.Windows.Forms.LinkLabel
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDebugFile As System.Windows.Forms.LinkLabel
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblInfoLabels As System.Windows.Forms.Label
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
End Class
