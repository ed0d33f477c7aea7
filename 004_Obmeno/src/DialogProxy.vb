' Shows modal message dialogs, choosing between an Aero task dialog and a classic message box.
' ShowDialog does the main work: on Vista or later it passes everything to TaskDialog.Show. On
' older systems it translates the task-dialog button flags and icon into MessageBox equivalents,
' then converts the answer back into a Result. The OK and Yes/No helpers fix the button set, while
' the CommonIcon and MessageBoxIcon helpers call the task dialog directly, using two private
' mappers for icons in and results out.
Imports WindowsFormsAero
Imports WindowsFormsAero.TaskDialog

Namespace Obmeno
Public Class DialogProxy

    Public Shared Function ShowDialog(sTitle As String, sCaption As String, sBody As String, eButton As TaskDialogButton, eIcon As TaskDialogIcon) As Result

        ' eResult starts as Nothing, so a DialogResult not matched in the final Select Case is
        ' returned as the default Result.
        Dim eResult As Result = Nothing

        If WindowsFormsAero.OsSupport.IsVistaOrBetter Then
            eResult = WindowsFormsAero.TaskDialog.TaskDialog.Show(sTitle, sCaption, sBody, eButton, eIcon)
        Else
            ' Buttons default to OK, so flag combinations with no MessageBox equivalent fall
            ' through to a plain OK box, for example Yes|Cancel without No, or Yes alone.
            Dim eKryptonMessageBoxButtons As MessageBoxButtons = MessageBoxButtons.OK
            ' If eIcon matches no case below, this stays at the enum default, which is
            ' MessageBoxIcon.None.
            Dim eKryptonMessageBoxIcon As MessageBoxIcon
            Dim eDialogResult As DialogResult = DialogResult.None
            ' Cancel is checked first because it selects the two- and three-button boxes. OK is
            ' tested before Retry, so OK|Retry|Cancel gives OKCancel.
            If eButton.HasFlag(TaskDialogButton.Cancel) Then
                If eButton.HasFlag(TaskDialogButton.OK) Then
                    eKryptonMessageBoxButtons = MessageBoxButtons.OKCancel
                ElseIf eButton.HasFlag(TaskDialogButton.Retry) Then
                    eKryptonMessageBoxButtons = MessageBoxButtons.RetryCancel
                ElseIf eButton.HasFlag(TaskDialogButton.Yes) Then
                    If eButton.HasFlag(TaskDialogButton.No) Then
                        eKryptonMessageBoxButtons = MessageBoxButtons.YesNoCancel
                    End If
                Else
                    ' Cancel with none of OK, Retry or Yes still gets OKCancel, so the box keeps a
                    ' Cancel button.
                    eKryptonMessageBoxButtons = MessageBoxButtons.OKCancel
                End If
            Else
                If eButton.HasFlag(TaskDialogButton.OK) Then
                    eKryptonMessageBoxButtons = MessageBoxButtons.OK
                ElseIf eButton.HasFlag(TaskDialogButton.Yes) Then
                    If eButton.HasFlag(TaskDialogButton.No) Then
                        eKryptonMessageBoxButtons = MessageBoxButtons.YesNo
                    End If
                End If
            End If

            Select Case eIcon
                Case TaskDialogIcon.None
                    eKryptonMessageBoxIcon = MessageBoxIcon.None
                Case TaskDialogIcon.Error, TaskDialogIcon.SecurityError
                    eKryptonMessageBoxIcon = MessageBoxIcon.Error
                Case TaskDialogIcon.Information
                    eKryptonMessageBoxIcon = MessageBoxIcon.Information
                ' Shield icons have no message-box counterpart and are shown with the question
                ' icon.
                Case TaskDialogIcon.Shield, TaskDialogIcon.SecurityShieldBlue, TaskDialogIcon.SecurityShieldGray
                    eKryptonMessageBoxIcon = MessageBoxIcon.Question
                Case TaskDialogIcon.Warning, TaskDialogIcon.SecurityWarning
                    eKryptonMessageBoxIcon = MessageBoxIcon.Warning
            End Select

            ' A message box has no separate heading, so the title leads the text, followed by an
            ' empty line and then the body. The caption becomes the window title.
            eDialogResult = MessageBox.Show(sTitle + vbCrLf + vbCrLf + sBody, sCaption, eKryptonMessageBoxButtons, eKryptonMessageBoxIcon)

            ' Translates the answer name for name, so clicking No on a YesNo box gives
            ' DialogResult.No and then Result.No.
            Select Case eDialogResult
                Case DialogResult.Abort
                    eResult = Result.Abort
                Case DialogResult.Cancel
                    eResult = Result.Cancel
                Case DialogResult.Ignore
                    eResult = Result.Ignore
                Case DialogResult.No
                    eResult = Result.No
                Case DialogResult.None
                    eResult = Result.None
                Case DialogResult.OK
                    eResult = Result.OK
                Case DialogResult.Retry
                    eResult = Result.Retry
                Case DialogResult.Yes
                    eResult = Result.Yes
            End Select

        End If

        Return eResult

    End Function

    ''' <summary>
    ''' Goes through ShowDialog, so before Vista it falls back to a message box.
    ''' </summary>
    Public Shared Function ShowDialogOK(sTitle As String, sCaption As String, sBody As String, eIcon As TaskDialogIcon) As Result
        Return ShowDialog(sTitle, sCaption, sBody, TaskDialogButton.OK, eIcon)
    End Function

    Public Shared Function ShowDialogYesNo(sTitle As String, sCaption As String, sBody As String, eIcon As TaskDialogIcon) As Result
        Return ShowDialog(sTitle, sCaption, sBody, TaskDialogButton.Yes Or TaskDialogButton.No, eIcon)
    End Function

    ''' <summary>
    ''' Unlike the Result overloads, this calls the task dialog without the OS check that ShowDialog
    ''' makes.
    ''' </summary>
    Public Shared Function ShowDialogOK(sTitle As String, sCaption As String, sBody As String, eIcon As CommonIcon) As CommonButtonResult
        Return WindowsFormsAero.TaskDialog.TaskDialog.Show(sTitle, sCaption, sBody, CommonButton.OK, eIcon)
    End Function

    Public Shared Function ShowDialogYesNo(sTitle As String, sCaption As String, sBody As String, eIcon As CommonIcon) As CommonButtonResult
        Return WindowsFormsAero.TaskDialog.TaskDialog.Show(sTitle, sCaption, sBody, CommonButton.Yes Or CommonButton.No, eIcon)
    End Function

    ''' <summary>
    ''' The message box form of ShowDialogOK: the icon of a message box, the answer as a DialogResult.
    ''' </summary>
    Public Shared Function ShowOK(sTitle As String, sCaption As String, sBody As String, eIcon As MessageBoxIcon) As DialogResult
        Return AsDialogResult(WindowsFormsAero.TaskDialog.TaskDialog.Show(sTitle, sCaption, sBody, CommonButton.OK, AsCommonIcon(eIcon)))
    End Function

    ''' <summary>
    ''' With MessageBoxIcon.Question the task dialog shows the information icon, and a Yes click
    ''' comes back as DialogResult.Yes.
    ''' </summary>
    Public Shared Function ShowYesNo(sTitle As String, sCaption As String, sBody As String, eIcon As MessageBoxIcon) As DialogResult
        Return AsDialogResult(WindowsFormsAero.TaskDialog.TaskDialog.Show(sTitle, sCaption, sBody, CommonButton.Yes Or CommonButton.No, AsCommonIcon(eIcon)))
    End Function

    ''' <summary>
    ''' Reports an unexpected error (the program's error handler) in the library's error dialog.
    ''' </summary>
    Public Shared Sub ShowError(ex As Exception)
        ' ex must not be Nothing, because ex.ToString() is evaluated to build the message text.
        Melvevan.Libraries.VelviTia.UI.frmError.DefaultVisualErrorHandler(New Melvevan.Libraries.VelviTia.ErrorHandling.ErrorHandlerEventArgs With {.E = ex, .ExceptionMessageText = ex.ToString()})
    End Sub

    ''' <summary>
    ''' Maps only Error, Warning, Information and Question to task-dialog icons, and all other
    ''' values give no icon. Question has no task-dialog counterpart, so it borrows the information
    ''' icon.
    ''' </summary>
    Private Shared Function AsCommonIcon(eIcon As MessageBoxIcon) As CommonIcon
        Select Case eIcon
            Case MessageBoxIcon.Error
                Return CommonIcon.Error
            Case MessageBoxIcon.Warning
                Return CommonIcon.Warning
            Case MessageBoxIcon.Information, MessageBoxIcon.Question
                Return CommonIcon.Information
            Case Else
                Return CommonIcon.None
        End Select
    End Function

    ''' <summary>
    ''' Any result outside OK, Yes, No and Cancel comes back as DialogResult.None.
    ''' </summary>
    Private Shared Function AsDialogResult(eResult As CommonButtonResult) As DialogResult
        Select Case eResult
            Case CommonButtonResult.OK
                Return DialogResult.OK
            Case CommonButtonResult.Yes
                Return DialogResult.Yes
            Case CommonButtonResult.No
                Return DialogResult.No
            Case CommonButtonResult.Cancel
                Return DialogResult.Cancel
            Case Else
                Return DialogResult.None
        End Select
    End Function


End Class
End Namespace
