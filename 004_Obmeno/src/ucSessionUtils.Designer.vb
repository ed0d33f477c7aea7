Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSessionUtils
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
        Me.lblHost = New WindowsFormsAero.LabeledDivider()
        Me.SuspendLayout()
        '
        'lblHost
        '
        Me.lblHost.DividerColor = System.Drawing.Color.FromArgb(CType(CType(176, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.lblHost.DividerPosition = WindowsFormsAero.LabeledDivider.DividerPositions.Right
        Me.lblHost.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHost.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblHost.Location = New System.Drawing.Point(0, 0)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(419, 24)
        Me.lblHost.TabIndex = 0
        Me.lblHost.Text = "Session"
        '
        'ucSessionUtils
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblHost)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucSessionUtils"
        Me.Size = New System.Drawing.Size(419, 356)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHost As WindowsFormsAero.LabeledDivider

End Class
End Namespace
