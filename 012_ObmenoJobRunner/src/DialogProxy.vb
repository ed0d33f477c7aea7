' Shows a message to the user through one entry point that picks the dialog kind by operating
' system. On Vista or later every argument goes straight to the Aero task dialog. Otherwise the
' task-dialog button flags and icon are mapped onto a standard MessageBox, and the button the user
' pressed is mapped back to a task-dialog result. ShowDialogOK and ShowDialogYesNo only fix the
' button set before calling ShowDialog.
Imports WindowsFormsAero
Public Class DialogProxy
	Public Shared Function ShowDialog(sTitle As String, sCaption As String, sBody As String, eButton As TaskDialog.TaskDialogButton, eIcon As TaskDialog.TaskDialogIcon) As TaskDialog.Result
		Dim eRetMsg As MessageBoxIcon
		' Starts as Nothing, so a DialogResult not listed in the final Select Case returns the
		' enum's default value.
		Dim eRet As TaskDialog.Result = Nothing
		If OsSupport.IsVistaOrBetter Then
			eRet = TaskDialog.TaskDialog.Show(sTitle, sCaption, sBody, eButton, eIcon)
		Else
			' Flag combinations that reach no assignment below keep this plain OK button, for
			' example Yes without No, or Cancel with Yes but no No.
			Dim eButtonNoAero As MessageBoxButtons = MessageBoxButtons.OK
			Dim eDialogResult As DialogResult = DialogResult.None
			'default for no matches
			If eButton.HasFlag(TaskDialog.TaskDialogButton.Cancel) Then
				' OK is checked before Retry and Yes, so OK|Retry|Cancel becomes OKCancel.
				If eButton.HasFlag(TaskDialog.TaskDialogButton.OK) Then
					eButtonNoAero = MessageBoxButtons.OKCancel
				ElseIf eButton.HasFlag(TaskDialog.TaskDialogButton.Retry) Then
					eButtonNoAero = MessageBoxButtons.RetryCancel
				ElseIf eButton.HasFlag(TaskDialog.TaskDialogButton.Yes) Then
					If eButton.HasFlag(TaskDialog.TaskDialogButton.No) Then
						eButtonNoAero = MessageBoxButtons.YesNoCancel
					End If
				Else
					' Cancel without OK, Retry or Yes still gets an OK button beside it.
					eButtonNoAero = MessageBoxButtons.OKCancel
				End If
			Else
				'no cancel
				If eButton.HasFlag(TaskDialog.TaskDialogButton.OK) Then
					eButtonNoAero = MessageBoxButtons.OK
				ElseIf eButton.HasFlag(TaskDialog.TaskDialogButton.Yes) Then
					If eButton.HasFlag(TaskDialog.TaskDialogButton.No) Then
						eButtonNoAero = MessageBoxButtons.YesNo
					End If
				End If
			End If
			' SecuritySuccess and any unlisted icon assign nothing, leaving eRetMsg at its zero
			' default, which is MessageBoxIcon.None.
			Select Case eIcon
				Case TaskDialog.TaskDialogIcon.Information
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Information
				Case TaskDialog.TaskDialogIcon.None
					eRetMsg = System.Windows.Forms.MessageBoxIcon.None
				Case TaskDialog.TaskDialogIcon.SecurityError
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Error
				Case TaskDialog.TaskDialogIcon.SecurityShield
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Question
				Case TaskDialog.TaskDialogIcon.SecurityShieldBlue
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Question
				Case TaskDialog.TaskDialogIcon.SecurityShieldGray
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Question
				Case TaskDialog.TaskDialogIcon.SecuritySuccess
				Case TaskDialog.TaskDialogIcon.SecurityWarning
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Warning
				Case TaskDialog.TaskDialogIcon.Stop
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Error
				Case TaskDialog.TaskDialogIcon.Warning
					eRetMsg = System.Windows.Forms.MessageBoxIcon.Warning
			End Select
			' MessageBox has no separate heading line, so the title goes above the body with a
			' blank line between them, and sCaption becomes the window caption.
			eDialogResult = MessageBox.Show(sTitle & vbCrLf & vbCrLf & sBody, sCaption, eButtonNoAero, eRetMsg)
			Select Case eDialogResult
				Case DialogResult.Abort
					eRet = TaskDialog.Result.Abort
				Case DialogResult.Cancel
					eRet = TaskDialog.Result.Cancel
				Case DialogResult.Ignore
					eRet = TaskDialog.Result.Ignore
				Case DialogResult.No
					eRet = TaskDialog.Result.No
				Case DialogResult.None
					eRet = TaskDialog.Result.None
				Case DialogResult.OK
					eRet = TaskDialog.Result.OK
				Case DialogResult.Retry
					eRet = TaskDialog.Result.Retry
				Case DialogResult.Yes
					eRet = TaskDialog.Result.Yes
			End Select
		End If
		Return eRet
	End Function
	Public Shared Function ShowDialogOK(sTitle As String, sCaption As String, sBody As String, eIcon As TaskDialog.TaskDialogIcon) As TaskDialog.Result
		Return ShowDialog(sTitle, sCaption, sBody, WindowsFormsAero.TaskDialog.TaskDialogButton.OK, eIcon)
	End Function
	Public Shared Function ShowDialogYesNo(sTitle As String, sCaption As String, sBody As String, eIcon As TaskDialog.TaskDialogIcon) As TaskDialog.Result
		' On the MessageBox path this Yes|No pair maps to MessageBoxButtons.YesNo.
		Return ShowDialog(sTitle, sCaption, sBody, WindowsFormsAero.TaskDialog.TaskDialogButton.Yes Or _
			WindowsFormsAero.TaskDialog.TaskDialogButton.No, eIcon)
	End Function
End Class
