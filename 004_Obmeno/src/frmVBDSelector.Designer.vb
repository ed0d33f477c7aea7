Namespace Obmeno
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmVBDSelector
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVBDSelector))
        Me.olvDisks = New BrightIdeasSoftware.ObjectListView()
        Me.olvcName = New BrightIdeasSoftware.OLVColumn()
        Me.olvcSize = New BrightIdeasSoftware.OLVColumn()
        Me.olvcState = New BrightIdeasSoftware.OLVColumn()
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkExcludeBeforeSnapshot = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.cmdCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.cmdOK = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.olvDisks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'olvDisks
        '
        Me.olvDisks.AllColumns.Add(Me.olvcName)
        Me.olvDisks.AllColumns.Add(Me.olvcSize)
        Me.olvDisks.AllColumns.Add(Me.olvcState)
        Me.olvDisks.CellEditUseWholeCell = False
        Me.olvDisks.CheckBoxes = True
        Me.olvDisks.CheckedAspectName = "Excluded"
        Me.olvDisks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.olvcName, Me.olvcSize, Me.olvcState})
        Me.olvDisks.Cursor = System.Windows.Forms.Cursors.Default
        Me.olvDisks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.olvDisks.FullRowSelect = True
        Me.olvDisks.HighlightBackgroundColor = System.Drawing.Color.Empty
        Me.olvDisks.HighlightForegroundColor = System.Drawing.Color.Empty
        Me.olvDisks.Location = New System.Drawing.Point(0, 0)
        Me.olvDisks.Name = "olvDisks"
        Me.olvDisks.RowHeight = 24
        Me.olvDisks.ShowGroups = False
        Me.olvDisks.ShowImagesOnSubItems = True
        Me.olvDisks.Size = New System.Drawing.Size(298, 306)
        Me.olvDisks.SmallImageList = Me.il16
        Me.olvDisks.TabIndex = 39
        Me.olvDisks.TintSortColumn = True
        Me.olvDisks.UseCellFormatEvents = True
        Me.olvDisks.UseCompatibleStateImageBehavior = False
        Me.olvDisks.UseFiltering = True
        Me.olvDisks.UseHyperlinks = True
        Me.olvDisks.View = System.Windows.Forms.View.Details
        '
        'olvcName
        '
        Me.olvcName.AspectName = "DisplayName"
        Me.olvcName.Text = "Name"
        Me.olvcName.Width = 129
        '
        'olvcSize
        '
        Me.olvcSize.AspectName = "Size"
        Me.olvcSize.DisplayIndex = 2
        Me.olvcSize.Text = "Size"
        '
        'olvcState
        '
        Me.olvcState.AspectName = "State"
        Me.olvcState.DisplayIndex = 1
        Me.olvcState.Text = "State"
        Me.olvcState.Width = 98
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "hdd.png")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkExcludeBeforeSnapshot)
        Me.Panel1.Controls.Add(Me.cmdCancel)
        Me.Panel1.Controls.Add(Me.cmdOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 306)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(298, 64)
        Me.Panel1.TabIndex = 40
        '
        'chkExcludeBeforeSnapshot
        '
        Me.chkExcludeBeforeSnapshot.AutoSize = True
        Me.chkExcludeBeforeSnapshot.Location = New System.Drawing.Point(8, 6)
        Me.chkExcludeBeforeSnapshot.Name = "chkExcludeBeforeSnapshot"
        Me.chkExcludeBeforeSnapshot.Size = New System.Drawing.Size(159, 17)
        Me.chkExcludeBeforeSnapshot.TabIndex = 2
        Me.chkExcludeBeforeSnapshot.Text = "Exclude BEFORE snapshot."
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(205, 36)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Values.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(109, 36)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Values.Text = "&OK"
        '
        'frmVBDSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 370)
        Me.Controls.Add(Me.olvDisks)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmVBDSelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VBDSelector"
        CType(Me.olvDisks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents olvDisks As BrightIdeasSoftware.ObjectListView
    Private WithEvents olvcName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents olvcState As BrightIdeasSoftware.OLVColumn
    Friend WithEvents olvcSize As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents cmdOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents il16 As System.Windows.Forms.ImageList
    Friend WithEvents chkExcludeBeforeSnapshot As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
End Namespace
