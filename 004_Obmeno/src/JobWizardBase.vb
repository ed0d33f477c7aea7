' Base class for job wizard forms that tracks background work and validates wizard input before a
' job is saved or run. StartWork and EndWork adjust a shared counter of outstanding tasks, so they
' must be called in pairs. After each change the counter shows or hides the working panel and is
' passed to the overridable AmountOfWork hook. Selection, schedule, licence and server checks all
' return True when the user may proceed. Each check shows its problem through WarnAndRespond or
' WarnAboutLicense.
Imports Obmeno.Core.Jobs
Imports WindowsFormsAero
Imports Obmeno.Core
Imports Obmeno.Core.Models

Namespace Obmeno
Public Class JobWizardBase

    ''' <summary>
    ''' Added to a warning only when the user may override it, which turns the message into a yes/no
    ''' question.
    ''' </summary>
    Private _continueAnyway As String = Environment.NewLine + Environment.NewLine + "Are you sure you wish to continue?"
    ''' <summary>
    ''' Count of outstanding tasks; an unbalanced StartWork or EndWork leaves the panel showing, or
    ''' hides it while work is still running.
    ''' </summary>
    Private _workLoad As Integer = 0

    ''' <summary>
    ''' Empty by default; derived classes override it to receive the current task count after every
    ''' change.
    ''' </summary>
    Protected Overridable Sub AmountOfWork(tasks As Integer)

    End Sub

    Protected Sub StartWork()
        _workLoad += 1
        UpdateWork()
    End Sub
    Protected Sub EndWork()
        _workLoad -= 1
        UpdateWork()
    End Sub
    Private Sub UpdateWork()
        If (_workLoad > 0) Then
            lblPleaseWait.Text = $"Waiting for {_workLoad} task(s) to complete..."
            ' Placed near the lower right of the form, using the form's current size each time.
            pnlWorking.Left = Me.Width - pnlWorking.Width - 24
            pnlWorking.Top = Me.Height - pnlWorking.Height - 90
            pnlWorking.Visible = True
            pnlWorking.BringToFront()
        Else
            lblPleaseWait.Text = "Complete"
            pnlWorking.Visible = False
        End If
        ' Called in both branches, so an override also sees 0 when the last task ends.
        AmountOfWork(_workLoad)
    End Sub

    Protected Function WarnAndRespond(caption As String, message As String, allowOverride As Boolean) As Boolean
        ' Yes by default, so an empty message counts as a pass with no dialog shown.
        Dim result = TaskDialog.Result.Yes

        If Not String.IsNullOrEmpty(message) Then
            If (allowOverride) Then
                message += _continueAnyway
                result = DialogProxy.ShowDialogYesNo(caption, "Warning", message, TaskDialog.TaskDialogIcon.Warning)
            Else
                DialogProxy.ShowDialogOK(caption, "Warning", message, TaskDialog.TaskDialogIcon.Warning)
                ' Without an override the user can only acknowledge the warning, so the check
                ' fails.
                result = TaskDialog.Result.No
            End If
        End If
        ' Ok also counts as success; for example, an empty message gives Yes and True, while a
        ' non-overridable warning gives No and False.
        Return (result = TaskDialog.Result.Yes Or result = TaskDialog.Result.Ok)
    End Function

    Protected Function CheckSRSelection(srList As SRList, allowOverride As Boolean, Optional silent As Boolean = False) As Boolean
        If srList.SelectedItem Is Nothing Then
            If (Not silent) Then
                Return WarnAndRespond("Nothing Selected", $"You have not selected a Storage Location to use.", allowOverride)
            End If
        Else
            Return True
        End If
        ' Reached only when nothing is selected and silent is True, so the check fails without a
        ' dialog.
        Return False
    End Function
    Protected Function CheckVMSelection(vmList As VMList, allowOverride As Boolean) As Boolean
        Const message = "You have not selected any Virtual Machines or Templates to backup."
        Dim notice As String = String.Empty

        ' With a dynamic filter, an empty filter string counts as no selection; otherwise the
        ' checked machines are counted.
        If (vmList.UseDynamicFilter) Then
            If (String.IsNullOrEmpty(vmList.DynamicFilter)) Then notice = message
        Else
            If (vmList.CheckedVMs.Count = 0) Then notice = message
        End If

        Return WarnAndRespond("Nothing Selected", notice, allowOverride)
    End Function
    Protected Function CheckVMSelectionLicense(vmList As VMList, eLicMode As LegacyLicensingHelper.LicenseMode) As Boolean
        Dim sReason As String = String.Empty

        If (vmList.UseDynamicFilter) Then
            ' Relies on the enum order: every mode ranked below Elite rejects dynamic filters.
            If eLicMode < LegacyLicensingHelper.LicenseMode.Elite Then
                sReason = "Dynamic Filters are only available In the Elite versions of {0}."
            End If
        Else
            If (vmList.CheckedVMs.Count > 1) Then
                ' For example, two checked machines in Free mode set a reason, and the check
                ' returns False.
                If eLicMode = LegacyLicensingHelper.LicenseMode.Free Then sReason = "Only one Machine can be selected in the free version of {0}."
            End If
        End If

        Return WarnAboutLicense(sReason)
    End Function
    Protected Function WarnAboutLicense(reason As String) As Boolean
        If (Not String.IsNullOrEmpty(reason)) Then
            ' The {0} placeholder in the reason is filled with the application's product name.
            reason = String.Format(reason, My.Application.Info.ProductName)
            DialogProxy.ShowDialogOK("License restriction encountered.", "Not Licensed", reason, TaskDialog.TaskDialogIcon.Error)
            Return False
        Else
            Return True
        End If
    End Function

    Protected Function CheckSchedule(schedule As JobSchedule, allowOverride As Boolean) As Boolean
        If (Not schedule.IsSetupValid()) Then Return WarnAndRespond("Location Check", "The Schedule settings do not appear to be correct. If you have selected 'Weekly' Backups, make sure at least one day is selected.", allowOverride)

        Return True
    End Function
    Protected Async Function CheckServerConnectionAsync(serverSetup As ServerDetails, allowOverride As Boolean) As Task(Of Boolean)
        ' Any status other than OK shows the test's own message as the warning.
        Dim result = Await ServerTools.TestServer(serverSetup, False)

        If (result.Status <> XenServerTestResult.ResultStatus.OK) Then
            Return WarnAndRespond("Server is Invalid", result.Message, allowOverride)
        End If

        Return True
    End Function
End Class
End Namespace
