Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JobsTree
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobsTree))
        Me.klblEmptyListMessage = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.SuspendLayout()
        '
        'klblEmptyListMessage
        '
        Me.klblEmptyListMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.klblEmptyListMessage.AutoSize = False
        Me.klblEmptyListMessage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.klblEmptyListMessage.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.klblEmptyListMessage.Location = New System.Drawing.Point(0, 244)
        Me.klblEmptyListMessage.Name = "klblEmptyListMessage"
        Me.klblEmptyListMessage.Size = New System.Drawing.Size(695, 20)
        Me.klblEmptyListMessage.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Me.klblEmptyListMessage.TabIndex = 2
        Me.klblEmptyListMessage.Values.Image = CType(resources.GetObject("klblJobName.Values.Image"), System.Drawing.Image)
        Me.klblEmptyListMessage.Values.Text = "There are no Items to Display"
        '
        'JobsTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.klblEmptyListMessage)
        Me.Name = "JobsTree"
        Me.Size = New System.Drawing.Size(695, 525)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents klblEmptyListMessage As ComponentFactory.Krypton.Toolkit.KryptonLabel

End Class
End Namespace
