Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPoolUtils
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
        Me.lblPool = New WindowsFormsAero.LabeledDivider()
        Me.lvPatches = New WindowsFormsAero.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblPool
        '
        Me.lblPool.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblPool.DividerPosition = WindowsFormsAero.LabeledDivider.DividerPositions.Right
        Me.lblPool.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPool.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblPool.Location = New System.Drawing.Point(0, 0)
        Me.lblPool.Name = "lblPool"
        Me.lblPool.Size = New System.Drawing.Size(480, 24)
        Me.lblPool.TabIndex = 1
        Me.lblPool.Text = "Pool"
        '
        'lvPatches
        '
        Me.lvPatches.Location = New System.Drawing.Point(107, 221)
        Me.lvPatches.Name = "lvPatches"
        Me.lvPatches.Size = New System.Drawing.Size(122, 91)
        Me.lvPatches.TabIndex = 2
        Me.lvPatches.UseCompatibleStateImageBehavior = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Label1"
        '
        'ucPoolUtils
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvPatches)
        Me.Controls.Add(Me.lblPool)
        Me.Name = "ucPoolUtils"
        Me.Size = New System.Drawing.Size(480, 373)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPool As WindowsFormsAero.LabeledDivider
    Friend WithEvents lvPatches As WindowsFormsAero.ListView
    Friend WithEvents Label1 As Label
End Class
End Namespace
