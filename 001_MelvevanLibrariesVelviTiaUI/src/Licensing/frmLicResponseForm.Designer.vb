Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicResponseForm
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
        Me.Cancel = New System.Windows.Forms.Button
        Me.OK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtMAC = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lnkCopyMACToCLipboard = New System.Windows.Forms.LinkLabel
        Me.lnkWebPage = New System.Windows.Forms.LinkLabel
        Me.txtResponse = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lnkPaste = New System.Windows.Forms.LinkLabel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lnkCopySerialToClipBoard = New System.Windows.Forms.LinkLabel
        Me.txtSerialNo = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(398, 435)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(94, 23)
        Me.Cancel.TabIndex = 7
        Me.Cancel.Text = "&Cancel"
        '
        'OK
        '
        Me.OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK.Enabled = False
        Me.OK.Location = New System.Drawing.Point(295, 435)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(94, 23)
        Me.OK.TabIndex = 6
        Me.OK.Text = "&OK"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(215, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "1) Your Manual Licensing information is"
        '
        'txtMAC
        '
        Me.txtMAC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMAC.Location = New System.Drawing.Point(37, 99)
        Me.txtMAC.Name = "txtMAC"
        Me.txtMAC.ReadOnly = True
        Me.txtMAC.Size = New System.Drawing.Size(344, 22)
        Me.txtMAC.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(372, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "2) Complete the information found at the Manual Licensing web page"
        '
        'lnkCopyMACToCLipboard
        '
        Me.lnkCopyMACToCLipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkCopyMACToCLipboard.AutoSize = True
        Me.lnkCopyMACToCLipboard.Location = New System.Drawing.Point(387, 102)
        Me.lnkCopyMACToCLipboard.Name = "lnkCopyMACToCLipboard"
        Me.lnkCopyMACToCLipboard.Size = New System.Drawing.Size(101, 13)
        Me.lnkCopyMACToCLipboard.TabIndex = 11
        Me.lnkCopyMACToCLipboard.TabStop = True
        Me.lnkCopyMACToCLipboard.Text = "Copy to Clipboard"
        '
        'lnkWebPage
        '
        Me.lnkWebPage.AutoSize = True
        Me.lnkWebPage.Location = New System.Drawing.Point(34, 177)
        Me.lnkWebPage.Name = "lnkWebPage"
        Me.lnkWebPage.Size = New System.Drawing.Size(103, 13)
        Me.lnkWebPage.TabIndex = 12
        Me.lnkWebPage.TabStop = True
        Me.lnkWebPage.Text = "Visit the web page"
        '
        'txtResponse
        '
        Me.txtResponse.Location = New System.Drawing.Point(37, 255)
        Me.txtResponse.Multiline = True
        Me.txtResponse.Name = "txtResponse"
        Me.txtResponse.Size = New System.Drawing.Size(455, 170)
        Me.txtResponse.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 215)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(236, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "3) Enter the response code in the box below"
        '
        'lnkPaste
        '
        Me.lnkPaste.AutoSize = True
        Me.lnkPaste.Location = New System.Drawing.Point(36, 239)
        Me.lnkPaste.Name = "lnkPaste"
        Me.lnkPaste.Size = New System.Drawing.Size(115, 13)
        Me.lnkPaste.TabIndex = 15
        Me.lnkPaste.TabStop = True
        Me.lnkPaste.Text = "Paste from Clipboard"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(155, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Machine Authorization Code"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Serial Number"
        '
        'lnkCopySerialToClipBoard
        '
        Me.lnkCopySerialToClipBoard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkCopySerialToClipBoard.AutoSize = True
        Me.lnkCopySerialToClipBoard.Location = New System.Drawing.Point(387, 56)
        Me.lnkCopySerialToClipBoard.Name = "lnkCopySerialToClipBoard"
        Me.lnkCopySerialToClipBoard.Size = New System.Drawing.Size(101, 13)
        Me.lnkCopySerialToClipBoard.TabIndex = 18
        Me.lnkCopySerialToClipBoard.TabStop = True
        Me.lnkCopySerialToClipBoard.Text = "Copy to Clipboard"
        '
        'txtSerialNo
        '
        Me.txtSerialNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerialNo.Location = New System.Drawing.Point(37, 53)
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.ReadOnly = True
        Me.txtSerialNo.Size = New System.Drawing.Size(344, 22)
        Me.txtSerialNo.TabIndex = 17
        '
        'frmLicResponseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(502, 466)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lnkCopySerialToClipBoard)
        Me.Controls.Add(Me.txtSerialNo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lnkPaste)
        Me.Controls.Add(Me.txtResponse)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lnkWebPage)
        Me.Controls.Add(Me.lnkCopyMACToCLipboard)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMAC)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.Name = "frmLicResponseForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manual Licensing"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents Cancel As System.Windows.Forms.Button
    Protected WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMAC As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lnkCopyMACToCLipboard As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkWebPage As System.Windows.Forms.LinkLabel
    Friend WithEvents txtResponse As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lnkPaste As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lnkCopySerialToClipBoard As System.Windows.Forms.LinkLabel
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
End Class
End Namespace
