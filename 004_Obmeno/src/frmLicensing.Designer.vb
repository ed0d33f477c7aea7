Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicensing
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicensing))
        Me.wzLicensing = New AeroWizard.WizardControl()
        Me.wpLic = New AeroWizard.WizardPage()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.klblReset = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.klnlCheck = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.txtLicType = New WindowsFormsAero.TextBox()
        Me.chkManualLicense = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.lblExpiring = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label16 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label15 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkUseProxy = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Label11 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LinkLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.lnklblDeactivate = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.txtSerNo = New WindowsFormsAero.TextBox()
        Me.lnkAuth = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.Label39 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtCompany = New WindowsFormsAero.TextBox()
        Me.Label8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtREgistrantName = New WindowsFormsAero.TextBox()
        Me.Label7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtExpiry = New WindowsFormsAero.TextBox()
        CType(Me.wzLicensing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpLic.SuspendLayout()
        Me.SuspendLayout()
        '
        'wzLicensing
        '
        Me.wzLicensing.BackColor = System.Drawing.Color.White
        Me.wzLicensing.CancelButtonText = "&Close"
        Me.wzLicensing.ClassicStyle = AeroWizard.WizardClassicStyle.Automatic
        Me.wzLicensing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzLicensing.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.wzLicensing.Location = New System.Drawing.Point(0, 0)
        Me.wzLicensing.Name = "wzLicensing"
        Me.wzLicensing.Pages.Add(Me.wpLic)
        Me.wzLicensing.Size = New System.Drawing.Size(705, 470)
        Me.wzLicensing.TabIndex = 0
        Me.wzLicensing.Title = "Licensing"
        Me.wzLicensing.TitleIcon = CType(resources.GetObject("wzLicensing.TitleIcon"), System.Drawing.Icon)
        '
        'wpLic
        '
        Me.wpLic.Controls.Add(Me.KryptonLabel1)
        Me.wpLic.Controls.Add(Me.klblReset)
        Me.wpLic.Controls.Add(Me.klnlCheck)
        Me.wpLic.Controls.Add(Me.txtLicType)
        Me.wpLic.Controls.Add(Me.chkManualLicense)
        Me.wpLic.Controls.Add(Me.lblExpiring)
        Me.wpLic.Controls.Add(Me.Label16)
        Me.wpLic.Controls.Add(Me.Label15)
        Me.wpLic.Controls.Add(Me.chkUseProxy)
        Me.wpLic.Controls.Add(Me.Label11)
        Me.wpLic.Controls.Add(Me.LinkLabel1)
        Me.wpLic.Controls.Add(Me.lnklblDeactivate)
        Me.wpLic.Controls.Add(Me.txtSerNo)
        Me.wpLic.Controls.Add(Me.lnkAuth)
        Me.wpLic.Controls.Add(Me.Label39)
        Me.wpLic.Controls.Add(Me.txtCompany)
        Me.wpLic.Controls.Add(Me.Label8)
        Me.wpLic.Controls.Add(Me.txtREgistrantName)
        Me.wpLic.Controls.Add(Me.Label7)
        Me.wpLic.Controls.Add(Me.txtExpiry)
        Me.wpLic.IsFinishPage = True
        Me.wpLic.Name = "wpLic"
        Me.wpLic.ShowNext = False
        Me.wpLic.Size = New System.Drawing.Size(658, 316)
        Me.wpLic.TabIndex = 0
        Me.wpLic.Text = "Licensing Options"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 77)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(68, 20)
        Me.KryptonLabel1.TabIndex = 49
        Me.KryptonLabel1.Values.Text = "Advanced"
        '
        'klblReset
        '
        Me.klblReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.klblReset.Enabled = False
        Me.klblReset.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.klblReset.Location = New System.Drawing.Point(425, 32)
        Me.klblReset.Name = "klblReset"
        Me.klblReset.Size = New System.Drawing.Size(57, 20)
        Me.klblReset.TabIndex = 48
        Me.klblReset.Values.Image = CType(resources.GetObject("klblReset.Values.Image"), System.Drawing.Image)
        Me.klblReset.Values.Text = "Reset"
        '
        'klnlCheck
        '
        Me.klnlCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.klnlCheck.Enabled = False
        Me.klnlCheck.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.klnlCheck.Location = New System.Drawing.Point(113, 32)
        Me.klnlCheck.Name = "klnlCheck"
        Me.klnlCheck.Size = New System.Drawing.Size(60, 20)
        Me.klnlCheck.TabIndex = 46
        Me.klnlCheck.Values.Image = CType(resources.GetObject("klnlCheck.Values.Image"), System.Drawing.Image)
        Me.klnlCheck.Values.Text = "Check"
        '
        'txtLicType
        '
        Me.txtLicType.CueBannerText = "You expiry Date will be shown here."
        Me.txtLicType.Location = New System.Drawing.Point(113, 112)
        Me.txtLicType.Name = "txtLicType"
        Me.txtLicType.ReadOnly = True
        Me.txtLicType.Size = New System.Drawing.Size(337, 23)
        Me.txtLicType.TabIndex = 45
        '
        'chkManualLicense
        '
        Me.chkManualLicense.Enabled = False
        Me.chkManualLicense.Location = New System.Drawing.Point(113, 77)
        Me.chkManualLicense.Name = "chkManualLicense"
        Me.chkManualLicense.Size = New System.Drawing.Size(142, 20)
        Me.chkManualLicense.TabIndex = 44
        Me.chkManualLicense.Values.Text = "Use Manual Licensing"
        '
        'lblExpiring
        '
        Me.lblExpiring.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpiring.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblExpiring.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.lblExpiring.Location = New System.Drawing.Point(456, 201)
        Me.lblExpiring.Name = "lblExpiring"
        Me.lblExpiring.Size = New System.Drawing.Size(168, 19)
        Me.lblExpiring.StateCommon.ShortText.Color1 = System.Drawing.Color.Red
        Me.lblExpiring.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpiring.TabIndex = 43
        Me.lblExpiring.Values.Text = "Only {0} Days remaining !"
        Me.lblExpiring.Visible = False
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ItalicControl
        Me.Label16.Location = New System.Drawing.Point(113, 265)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(459, 20)
        Me.Label16.TabIndex = 42
        Me.Label16.Values.Text = "This page provides access to Product Information and Licensing (New and Renewals)" & _
    ""
        '
        'Label15
        '
        Me.Label15.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label15.Location = New System.Drawing.Point(1, 200)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(47, 20)
        Me.Label15.TabIndex = 41
        Me.Label15.Values.Text = "Expiry"
        '
        'chkUseProxy
        '
        Me.chkUseProxy.Enabled = False
        Me.chkUseProxy.Location = New System.Drawing.Point(279, 77)
        Me.chkUseProxy.Name = "chkUseProxy"
        Me.chkUseProxy.Size = New System.Drawing.Size(115, 20)
        Me.chkUseProxy.TabIndex = 40
        Me.chkUseProxy.Values.Text = "Use Proxy Server"
        '
        'Label11
        '
        Me.Label11.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label11.Location = New System.Drawing.Point(1, 113)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(84, 20)
        Me.Label11.TabIndex = 36
        Me.Label11.Values.Text = "License Type"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(113, 239)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(281, 20)
        Me.LinkLabel1.TabIndex = 35
        Me.LinkLabel1.Values.Text = "Click here to visit the Obmeno Product Page online"
        '
        'lnklblDeactivate
        '
        Me.lnklblDeactivate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnklblDeactivate.Enabled = False
        Me.lnklblDeactivate.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblDeactivate.Location = New System.Drawing.Point(309, 32)
        Me.lnklblDeactivate.Name = "lnklblDeactivate"
        Me.lnklblDeactivate.Size = New System.Drawing.Size(85, 20)
        Me.lnklblDeactivate.TabIndex = 34
        Me.lnklblDeactivate.Values.Image = CType(resources.GetObject("lnklblDeactivate.Values.Image"), System.Drawing.Image)
        Me.lnklblDeactivate.Values.Text = "Deactivate"
        '
        'txtSerNo
        '
        Me.txtSerNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerNo.CueBannerText = "Enter your serial number here. Then click Activate."
        Me.txtSerNo.Location = New System.Drawing.Point(113, 3)
        Me.txtSerNo.Name = "txtSerNo"
        Me.txtSerNo.Size = New System.Drawing.Size(510, 23)
        Me.txtSerNo.TabIndex = 26
        '
        'lnkAuth
        '
        Me.lnkAuth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAuth.Enabled = False
        Me.lnkAuth.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkAuth.Location = New System.Drawing.Point(207, 32)
        Me.lnkAuth.Name = "lnkAuth"
        Me.lnkAuth.Size = New System.Drawing.Size(71, 20)
        Me.lnkAuth.TabIndex = 27
        Me.lnkAuth.Values.Image = CType(resources.GetObject("lnkAuth.Values.Image"), System.Drawing.Image)
        Me.lnkAuth.Values.Text = "Activate"
        '
        'Label39
        '
        Me.Label39.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label39.Location = New System.Drawing.Point(1, 4)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(94, 20)
        Me.Label39.TabIndex = 28
        Me.Label39.Values.Text = "Serial Number"
        '
        'txtCompany
        '
        Me.txtCompany.CueBannerText = "Registered company name will be shown here."
        Me.txtCompany.Location = New System.Drawing.Point(113, 170)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.ReadOnly = True
        Me.txtCompany.Size = New System.Drawing.Size(510, 23)
        Me.txtCompany.TabIndex = 32
        '
        'Label8
        '
        Me.Label8.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label8.Location = New System.Drawing.Point(1, 171)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 20)
        Me.Label8.TabIndex = 33
        Me.Label8.Values.Text = "Company Name"
        '
        'txtREgistrantName
        '
        Me.txtREgistrantName.CueBannerText = "Full name of the Registrant shown here."
        Me.txtREgistrantName.Location = New System.Drawing.Point(113, 141)
        Me.txtREgistrantName.Name = "txtREgistrantName"
        Me.txtREgistrantName.ReadOnly = True
        Me.txtREgistrantName.Size = New System.Drawing.Size(510, 23)
        Me.txtREgistrantName.TabIndex = 30
        '
        'Label7
        '
        Me.Label7.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.Label7.Location = New System.Drawing.Point(1, 142)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(108, 20)
        Me.Label7.TabIndex = 31
        Me.Label7.Values.Text = "Registrant Name"
        '
        'txtExpiry
        '
        Me.txtExpiry.CueBannerText = "You expiry Date will be shown here."
        Me.txtExpiry.Location = New System.Drawing.Point(113, 199)
        Me.txtExpiry.Name = "txtExpiry"
        Me.txtExpiry.ReadOnly = True
        Me.txtExpiry.Size = New System.Drawing.Size(337, 23)
        Me.txtExpiry.TabIndex = 29
        '
        'frmLicensing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(705, 470)
        Me.Controls.Add(Me.wzLicensing)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicensing"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Licensing"
        CType(Me.wzLicensing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpLic.ResumeLayout(False)
        Me.wpLic.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wzLicensing As AeroWizard.WizardControl
    Friend WithEvents wpLic As AeroWizard.WizardPage
    Private WithEvents lblExpiring As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Label16 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Label15 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents chkUseProxy As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Label11 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents LinkLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Private WithEvents lnklblDeactivate As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Friend WithEvents txtSerNo As WindowsFormsAero.TextBox
    Private WithEvents lnkAuth As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Private WithEvents Label39 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtCompany As WindowsFormsAero.TextBox
    Private WithEvents Label8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtREgistrantName As WindowsFormsAero.TextBox
    Private WithEvents Label7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents txtExpiry As WindowsFormsAero.TextBox
    Friend WithEvents chkManualLicense As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents txtLicType As WindowsFormsAero.TextBox
    Private WithEvents klnlCheck As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Private WithEvents klblReset As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
