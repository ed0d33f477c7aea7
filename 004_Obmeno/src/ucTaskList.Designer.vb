Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTaskList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucTaskList))
        Me.lvTasks = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsEdit = New System.Windows.Forms.ToolStripButton()
        Me.tsbEdit = New System.Windows.Forms.ToolStripButton()
        Me.tsbExecute = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbRemove = New System.Windows.Forms.ToolStripButton()
        Me.tsCLeanInvalid = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsUp = New System.Windows.Forms.ToolStripButton()
        Me.tsDown = New System.Windows.Forms.ToolStripButton()
        Me.tsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvTasks
        '
        Me.lvTasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader3})
        Me.lvTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvTasks.HideSelection = False
        Me.lvTasks.Location = New System.Drawing.Point(0, 25)
        Me.lvTasks.Name = "lvTasks"
        Me.lvTasks.Size = New System.Drawing.Size(541, 254)
        Me.lvTasks.TabIndex = 5
        Me.lvTasks.UseCompatibleStateImageBehavior = False
        Me.lvTasks.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Path"
        Me.ColumnHeader1.Width = 199
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Arguments"
        Me.ColumnHeader2.Width = 119
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Working Folder"
        Me.ColumnHeader4.Width = 190
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Wait For Close"
        Me.ColumnHeader3.Width = 91
        '
        'tsMain
        '
        Me.tsMain.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAdd, Me.tsEdit, Me.tsbEdit, Me.tsbExecute, Me.ToolStripSeparator1, Me.tsbRemove, Me.tsCLeanInvalid, Me.ToolStripSeparator2, Me.tsUp, Me.tsDown})
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.tsMain.Size = New System.Drawing.Size(541, 25)
        Me.tsMain.TabIndex = 6
        '
        'tsbAdd
        '
        Me.tsbAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAdd.Image = CType(resources.GetObject("tsbAdd.Image"), System.Drawing.Image)
        Me.tsbAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAdd.Name = "tsbAdd"
        Me.tsbAdd.Size = New System.Drawing.Size(23, 22)
        Me.tsbAdd.Text = "Add a Process"
        '
        'tsEdit
        '
        Me.tsEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsEdit.Image = CType(resources.GetObject("tsEdit.Image"), System.Drawing.Image)
        Me.tsEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsEdit.Name = "tsEdit"
        Me.tsEdit.Size = New System.Drawing.Size(23, 22)
        Me.tsEdit.Text = "Edit Process"
        '
        'tsbEdit
        '
        Me.tsbEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEdit.Image = CType(resources.GetObject("tsbEdit.Image"), System.Drawing.Image)
        Me.tsbEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEdit.Name = "tsbEdit"
        Me.tsbEdit.Size = New System.Drawing.Size(23, 22)
        Me.tsbEdit.Text = "Edit this item"
        Me.tsbEdit.ToolTipText = "Opens the task in a text editor."
        '
        'tsbExecute
        '
        Me.tsbExecute.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbExecute.Image = CType(resources.GetObject("tsbExecute.Image"), System.Drawing.Image)
        Me.tsbExecute.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExecute.Name = "tsbExecute"
        Me.tsbExecute.Size = New System.Drawing.Size(23, 22)
        Me.tsbExecute.Text = "ToolStripButton1"
        Me.tsbExecute.ToolTipText = "Execute the select Process"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbRemove
        '
        Me.tsbRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRemove.Image = CType(resources.GetObject("tsbRemove.Image"), System.Drawing.Image)
        Me.tsbRemove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRemove.Name = "tsbRemove"
        Me.tsbRemove.Size = New System.Drawing.Size(23, 22)
        Me.tsbRemove.Text = "Delete Process"
        Me.tsbRemove.ToolTipText = "Remove Selected Folder"
        '
        'tsCLeanInvalid
        '
        Me.tsCLeanInvalid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCLeanInvalid.Image = CType(resources.GetObject("tsCLeanInvalid.Image"), System.Drawing.Image)
        Me.tsCLeanInvalid.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCLeanInvalid.Name = "tsCLeanInvalid"
        Me.tsCLeanInvalid.Size = New System.Drawing.Size(23, 22)
        Me.tsCLeanInvalid.Text = "Removes invalid Processes"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsUp
        '
        Me.tsUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsUp.Image = CType(resources.GetObject("tsUp.Image"), System.Drawing.Image)
        Me.tsUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsUp.Name = "tsUp"
        Me.tsUp.Size = New System.Drawing.Size(23, 22)
        Me.tsUp.Text = "Move Up"
        '
        'tsDown
        '
        Me.tsDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDown.Image = CType(resources.GetObject("tsDown.Image"), System.Drawing.Image)
        Me.tsDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDown.Name = "tsDown"
        Me.tsDown.Size = New System.Drawing.Size(23, 22)
        Me.tsDown.Text = "Move Down"
        '
        'ucTaskList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvTasks)
        Me.Controls.Add(Me.tsMain)
        Me.Name = "ucTaskList"
        Me.Size = New System.Drawing.Size(541, 279)
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvTasks As System.Windows.Forms.ListView
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCLeanInvalid As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tsUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tsEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbExecute As System.Windows.Forms.ToolStripButton

End Class
End Namespace
