Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NoftifyPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblTitleText = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblMessage = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblTitleText
        '
        Me.lblTitleText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitleText.AutoSize = False
        Me.lblTitleText.LabelStyle = CType(10, ComponentFactory.Krypton.Toolkit.LabelStyle)
        Me.lblTitleText.Location = New System.Drawing.Point(3, 3)
        Me.lblTitleText.Name = "lblTitleText"
        Me.lblTitleText.Size = New System.Drawing.Size(321, 25)
        Me.lblTitleText.TabIndex = 0
        Me.lblTitleText.Values.Text = "Please Wait"
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.AutoSize = False
        Me.lblMessage.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(91, Byte), Integer))
        Me.lblMessage.Location = New System.Drawing.Point(15, 32)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(298, 36)
        Me.lblMessage.Text = "Things are loading..."
        '
        'NoftifyPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblTitleText)
        Me.Name = "NoftifyPanel"
        Me.Size = New System.Drawing.Size(327, 81)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents lblTitleText As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblMessage As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Friend WithEvents ToolTip1 As ToolTip
End Class
End Namespace
