Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPreProcessingOptions
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucPreProcessingOptions))
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboSnapShotPowerState = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.Label5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cboSnapshotType = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
        Me.ButtonSpecAny1 = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.btnTip = New ComponentFactory.Krypton.Toolkit.ButtonSpecAny()
        Me.KryptonWrapLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.klblSnapshotType = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.kchkDoNotSnapshotHalted = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        CType(Me.cboSnapShotPowerState, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboSnapshotType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(282, 20)
        Me.Label1.TabIndex = 76
        Me.Label1.Values.Text = "Set the VM(s) to this State whilst Snapshotting"
        '
        'cboSnapShotPowerState
        '
        Me.cboSnapShotPowerState.AllowButtonSpecToolTips = True
        Me.cboSnapShotPowerState.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSnapShotPowerState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSnapShotPowerState.DropDownWidth = 329
        Me.cboSnapShotPowerState.FormattingEnabled = True
        Me.cboSnapShotPowerState.Items.AddRange(New Object() {"No Change", "Halted", "Halted [Allow forced shutdown]", "Suspended"})
        Me.cboSnapShotPowerState.Location = New System.Drawing.Point(18, 26)
        Me.cboSnapShotPowerState.Name = "cboSnapShotPowerState"
        Me.cboSnapShotPowerState.Size = New System.Drawing.Size(472, 21)
        Me.cboSnapShotPowerState.TabIndex = 75
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.Label5.Location = New System.Drawing.Point(0, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(215, 20)
        Me.Label5.TabIndex = 80
        Me.Label5.Values.Text = "Use the following type of Snapshot"
        '
        'cboSnapshotType
        '
        Me.cboSnapshotType.AllowButtonSpecToolTips = True
        Me.cboSnapshotType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSnapshotType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSnapshotType.DropDownWidth = 329
        Me.cboSnapshotType.FormattingEnabled = True
        Me.cboSnapshotType.Items.AddRange(New Object() {"Snapshot the Virtual Machines disks", "Quiesce the VM and then snapshot the virtual machine's disks", "Snapshot the virtual machine's disks and memory"})
        Me.cboSnapshotType.Location = New System.Drawing.Point(15, 172)
        Me.cboSnapshotType.Name = "cboSnapshotType"
        Me.cboSnapshotType.Size = New System.Drawing.Size(472, 21)
        Me.cboSnapshotType.TabIndex = 81
        '
        'ButtonSpecAny1
        '
        Me.ButtonSpecAny1.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.ButtonSpecAny1.Image = My.Resources.Resources.light_bulb
        Me.ButtonSpecAny1.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.ButtonSpec
        Me.ButtonSpecAny1.ToolTipBody = resources.GetString("ButtonSpecAny1.ToolTipBody")
        Me.ButtonSpecAny1.ToolTipStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.ButtonSpecAny1.ToolTipTitle = "Virtual Machine State"
        Me.ButtonSpecAny1.UniqueName = "33A90D41FFE6460188A9C36A670A8A08"
        '
        'btnTip
        '
        Me.btnTip.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        Me.btnTip.Image = My.Resources.Resources.light_bulb
        Me.btnTip.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.ButtonSpec
        Me.btnTip.ToolTipBody = resources.GetString("btnTip.ToolTipBody")
        Me.btnTip.ToolTipStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
        Me.btnTip.ToolTipTitle = "Virtual Machine State"
        Me.btnTip.UniqueName = "33A90D41FFE6460188A9C36A670A8A08"
        '
        'KryptonWrapLabel1
        '
        Me.KryptonWrapLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonWrapLabel1.AutoSize = False
        Me.KryptonWrapLabel1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.KryptonWrapLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.KryptonWrapLabel1.Location = New System.Drawing.Point(18, 50)
        Me.KryptonWrapLabel1.Name = "KryptonWrapLabel1"
        Me.KryptonWrapLabel1.Size = New System.Drawing.Size(472, 50)
        Me.KryptonWrapLabel1.Text = resources.GetString("KryptonWrapLabel1.Text")
        '
        'klblSnapshotType
        '
        Me.klblSnapshotType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.klblSnapshotType.AutoSize = False
        Me.klblSnapshotType.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.klblSnapshotType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.klblSnapshotType.Location = New System.Drawing.Point(15, 196)
        Me.klblSnapshotType.Name = "klblSnapshotType"
        Me.klblSnapshotType.Size = New System.Drawing.Size(472, 72)
        Me.klblSnapshotType.Text = "Big info here..."
        '
        'kchkDoNotSnapshotHalted
        '
        Me.kchkDoNotSnapshotHalted.CheckPosition = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
        Me.kchkDoNotSnapshotHalted.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.kchkDoNotSnapshotHalted.Location = New System.Drawing.Point(0, 109)
        Me.kchkDoNotSnapshotHalted.Name = "kchkDoNotSnapshotHalted"
        Me.kchkDoNotSnapshotHalted.Size = New System.Drawing.Size(395, 20)
        Me.kchkDoNotSnapshotHalted.TabIndex = 83
        Me.kchkDoNotSnapshotHalted.Text = "Do not Snapshot Halted, Paused or Suspended Virtual Machines"
        Me.kchkDoNotSnapshotHalted.Values.Text = "Do not Snapshot Halted, Paused or Suspended Virtual Machines"
        '
        'ucPreProcessingOptions
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.KryptonWrapLabel1)
        Me.Controls.Add(Me.cboSnapShotPowerState)
        Me.Controls.Add(Me.cboSnapshotType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.kchkDoNotSnapshotHalted)
        Me.Controls.Add(Me.klblSnapshotType)
        Me.Name = "ucPreProcessingOptions"
        Me.Size = New System.Drawing.Size(507, 268)
        CType(Me.cboSnapShotPowerState, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboSnapshotType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cboSnapShotPowerState As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents Label5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents cboSnapshotType As ComponentFactory.Krypton.Toolkit.KryptonComboBox
    Friend WithEvents ButtonSpecAny1 As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents btnTip As ComponentFactory.Krypton.Toolkit.ButtonSpecAny
    Friend WithEvents KryptonWrapLabel1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents klblSnapshotType As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents kchkDoNotSnapshotHalted As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
End Namespace
