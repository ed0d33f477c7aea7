Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPatchManagment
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucPatchManagment))
        Me.lvPatches = New System.Windows.Forms.ListView()
        Me.colPatchName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colOnServer = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colApplied = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPoolApplied = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.LabeledDivider1 = New WindowsFormsAero.LabeledDivider()
        Me.lnkApplyPatch = New System.Windows.Forms.LinkLabel()
        Me.lnkRemovePatch = New System.Windows.Forms.LinkLabel()
        Me.lnkVisitWebSite = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'lvPatches
        '
        Me.lvPatches.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPatches.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPatchName, Me.colOnServer, Me.colApplied, Me.colPoolApplied})
        Me.lvPatches.FullRowSelect = True
        Me.lvPatches.GridLines = True
        Me.lvPatches.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvPatches.Location = New System.Drawing.Point(8, 31)
        Me.lvPatches.Name = "lvPatches"
        Me.lvPatches.Size = New System.Drawing.Size(342, 124)
        Me.lvPatches.SmallImageList = Me.il16
        Me.lvPatches.TabIndex = 8
        Me.lvPatches.UseCompatibleStateImageBehavior = False
        Me.lvPatches.View = System.Windows.Forms.View.Details
        '
        'colPatchName
        '
        Me.colPatchName.Text = "Patch"
        Me.colPatchName.Width = 92
        '
        'colOnServer
        '
        Me.colOnServer.Text = "On Server"
        Me.colOnServer.Width = 79
        '
        'colApplied
        '
        Me.colApplied.Text = "Applied"
        Me.colApplied.Width = 81
        '
        'colPoolApplied
        '
        Me.colPoolApplied.Text = "Pool Applied"
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "000_Patch_h32bit_16.png")
        '
        'LabeledDivider1
        '
        Me.LabeledDivider1.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.LabeledDivider1.DividerPosition = WindowsFormsAero.LabeledDivider.DividerPositions.Bottom
        Me.LabeledDivider1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabeledDivider1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledDivider1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.LabeledDivider1.Location = New System.Drawing.Point(0, 0)
        Me.LabeledDivider1.Name = "LabeledDivider1"
        Me.LabeledDivider1.Size = New System.Drawing.Size(353, 28)
        Me.LabeledDivider1.TabIndex = 7
        Me.LabeledDivider1.Text = "Patching"
        '
        'lnkApplyPatch
        '
        Me.lnkApplyPatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkApplyPatch.Enabled = False
        Me.lnkApplyPatch.Image = CType(resources.GetObject("lnkApplyPatch.Image"), System.Drawing.Image)
        Me.lnkApplyPatch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkApplyPatch.Location = New System.Drawing.Point(5, 158)
        Me.lnkApplyPatch.Name = "lnkApplyPatch"
        Me.lnkApplyPatch.Size = New System.Drawing.Size(78, 27)
        Me.lnkApplyPatch.TabIndex = 9
        Me.lnkApplyPatch.TabStop = True
        Me.lnkApplyPatch.Text = "Apply Patch"
        Me.lnkApplyPatch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkRemovePatch
        '
        Me.lnkRemovePatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkRemovePatch.Enabled = False
        Me.lnkRemovePatch.Image = CType(resources.GetObject("lnkRemovePatch.Image"), System.Drawing.Image)
        Me.lnkRemovePatch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkRemovePatch.Location = New System.Drawing.Point(89, 158)
        Me.lnkRemovePatch.Name = "lnkRemovePatch"
        Me.lnkRemovePatch.Size = New System.Drawing.Size(94, 27)
        Me.lnkRemovePatch.TabIndex = 10
        Me.lnkRemovePatch.TabStop = True
        Me.lnkRemovePatch.Text = "Remove Patch"
        Me.lnkRemovePatch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkVisitWebSite
        '
        Me.lnkVisitWebSite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkVisitWebSite.Enabled = False
        Me.lnkVisitWebSite.Image = CType(resources.GetObject("lnkVisitWebSite.Image"), System.Drawing.Image)
        Me.lnkVisitWebSite.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lnkVisitWebSite.Location = New System.Drawing.Point(257, 158)
        Me.lnkVisitWebSite.Name = "lnkVisitWebSite"
        Me.lnkVisitWebSite.Size = New System.Drawing.Size(93, 27)
        Me.lnkVisitWebSite.TabIndex = 11
        Me.lnkVisitWebSite.TabStop = True
        Me.lnkVisitWebSite.Text = "Visit Website"
        Me.lnkVisitWebSite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ucPatchManagment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lnkVisitWebSite)
        Me.Controls.Add(Me.lnkRemovePatch)
        Me.Controls.Add(Me.lnkApplyPatch)
        Me.Controls.Add(Me.lvPatches)
        Me.Controls.Add(Me.LabeledDivider1)
        Me.Name = "ucPatchManagment"
        Me.Size = New System.Drawing.Size(353, 185)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvPatches As System.Windows.Forms.ListView
    Friend WithEvents colPatchName As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabeledDivider1 As WindowsFormsAero.LabeledDivider
    Friend WithEvents colOnServer As System.Windows.Forms.ColumnHeader
    Friend WithEvents colApplied As System.Windows.Forms.ColumnHeader
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents lnkApplyPatch As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkRemovePatch As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkVisitWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents colPoolApplied As System.Windows.Forms.ColumnHeader

End Class
End Namespace
