Namespace Licensing
Partial Class ucFungusLic
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents txtExpiry As System.Windows.Forms.TextBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents lnkDeactivate As System.Windows.Forms.LinkLabel
    Friend WithEvents chkUseProxy As System.Windows.Forms.CheckBox

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFungusLic))
        Me.pnlRego = New System.Windows.Forms.Panel()
        Me.chkUseProxy = New System.Windows.Forms.CheckBox()
        Me.lnkDeactivate = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtExpiry = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lnkAuth = New System.Windows.Forms.LinkLabel()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.lnkPurchase = New System.Windows.Forms.LinkLabel()
        Me.pnlRego.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlRego
        '
        Me.pnlRego.Controls.Add(Me.chkUseProxy)
        Me.pnlRego.Controls.Add(Me.lnkDeactivate)
        Me.pnlRego.Controls.Add(Me.Label2)
        Me.pnlRego.Controls.Add(Me.txtExpiry)
        Me.pnlRego.Controls.Add(Me.Label1)
        Me.pnlRego.Controls.Add(Me.lnkAuth)
        Me.pnlRego.Controls.Add(Me.txtSerialNo)
        Me.pnlRego.Controls.Add(Me.Label39)
        Me.pnlRego.Controls.Add(Me.lnkPurchase)
        Me.pnlRego.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRego.Location = New System.Drawing.Point(0, 0)
        Me.pnlRego.Name = "pnlRego"
        Me.pnlRego.Size = New System.Drawing.Size(510, 187)
        Me.pnlRego.TabIndex = 0
        '
        'chkUseProxy
        '
        Me.chkUseProxy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUseProxy.AutoSize = True
        Me.chkUseProxy.Location = New System.Drawing.Point(294, 116)
        Me.chkUseProxy.Name = "chkUseProxy"
        Me.chkUseProxy.Size = New System.Drawing.Size(208, 17)
        Me.chkUseProxy.TabIndex = 8
        Me.chkUseProxy.Text = "My connection requires a Proxy Server"
        Me.chkUseProxy.UseVisualStyleBackColor = True
        '
        'lnkDeactivate
        '
        Me.lnkDeactivate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkDeactivate.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkDeactivate.Image = CType(resources.GetObject("lnkDeactivate.Image"), System.Drawing.Image)
        Me.lnkDeactivate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkDeactivate.Location = New System.Drawing.Point(175, 143)
        Me.lnkDeactivate.Name = "lnkDeactivate"
        Me.lnkDeactivate.Size = New System.Drawing.Size(167, 40)
        Me.lnkDeactivate.TabIndex = 7
        Me.lnkDeactivate.TabStop = True
        Me.lnkDeactivate.Text = "Deactivate License"
        Me.lnkDeactivate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(510, 39)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'txtExpiry
        '
        Me.txtExpiry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExpiry.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExpiry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExpiry.Location = New System.Drawing.Point(100, 90)
        Me.txtExpiry.Name = "txtExpiry"
        Me.txtExpiry.ReadOnly = True
        Me.txtExpiry.Size = New System.Drawing.Size(402, 20)
        Me.txtExpiry.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Expires"
        '
        'lnkAuth
        '
        Me.lnkAuth.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAuth.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkAuth.Image = CType(resources.GetObject("lnkAuth.Image"), System.Drawing.Image)
        Me.lnkAuth.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkAuth.Location = New System.Drawing.Point(348, 143)
        Me.lnkAuth.Name = "lnkAuth"
        Me.lnkAuth.Size = New System.Drawing.Size(154, 40)
        Me.lnkAuth.TabIndex = 3
        Me.lnkAuth.TabStop = True
        Me.lnkAuth.Text = "Activate License"
        Me.lnkAuth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSerialNo
        '
        Me.txtSerialNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerialNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSerialNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerialNo.Location = New System.Drawing.Point(100, 64)
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSerialNo.Size = New System.Drawing.Size(402, 20)
        Me.txtSerialNo.TabIndex = 4
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(0, 64)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(73, 13)
        Me.Label39.TabIndex = 5
        Me.Label39.Text = "Serial Number"
        '
        'lnkPurchase
        '
        Me.lnkPurchase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkPurchase.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkPurchase.Image = CType(resources.GetObject("lnkPurchase.Image"), System.Drawing.Image)
        Me.lnkPurchase.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkPurchase.Location = New System.Drawing.Point(13, 147)
        Me.lnkPurchase.Name = "lnkPurchase"
        Me.lnkPurchase.Size = New System.Drawing.Size(156, 32)
        Me.lnkPurchase.TabIndex = 6
        Me.lnkPurchase.TabStop = True
        Me.lnkPurchase.Text = "Request A License"
        Me.lnkPurchase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ucFungusLic
        '
        Me.Controls.Add(Me.pnlRego)
        Me.MinimumSize = New System.Drawing.Size(510, 157)
        Me.Name = "ucFungusLic"
        Me.Size = New System.Drawing.Size(510, 187)
        Me.pnlRego.ResumeLayout(False)
        Me.pnlRego.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents pnlRego As System.Windows.Forms.Panel
    Private WithEvents lnkAuth As System.Windows.Forms.LinkLabel
    Private WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Private WithEvents Label39 As System.Windows.Forms.Label
    Private WithEvents lnkPurchase As System.Windows.Forms.LinkLabel

End Class
End Namespace
