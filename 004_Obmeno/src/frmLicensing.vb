' Drives a licensing form that lets the user activate, deactivate, look up and reset activations
' for a serial number through a LicensingManager, and keeps the controls in step with the stored
' license. The Shown handler creates the manager and calls SetLicenseUI, and every button handler
' depends on that manager existing first. Each action calls the manager, reports the outcome
' through DialogProxy, and then calls SetLicenseUI to redraw the form from the saved license data.
' My.Settings SerialNumber and ProductCode carry the active license from activation to a later
' deactivation.
Imports Melvevan.Api.Proxy
Imports Melvevan.Libraries.VelviTia.UI.Licensing
Imports Melvevan.Libraries.VelviTia.Licensing
Imports ComponentFactory.Krypton.Toolkit
Imports WindowsFormsAero
Imports Obmeno.Core

Namespace Obmeno
Public Class frmLicensing

    ''' <summary>
    ''' Proxy details kept from the last OK in the proxy dialog, so reopening the dialog starts from
    ''' the previous values.
    ''' </summary>
    Private m_oCachedProxyInfo As ProxyInfo
    ''' <summary>
    ''' Created in the Shown handler, and used by every activation, deactivation, check and reset
    ''' handler.
    ''' </summary>
    Private m_oLicMan As LicensingManager

    Private Sub lnkAuth_LinkClicked(sender As Object, e As EventArgs) Handles lnkAuth.LinkClicked
        Try
            Cursor.Current = Cursors.WaitCursor

            ' An empty serial number skips every server call and shows only the missing-number
            ' dialog.
            If txtSerNo.Text <> "" Then
                If chkManualLicense.Checked Then
                    'Must be a manual License activation then
                    Throw New NotImplementedException("Manual Licensing is not yet available.")
                Else
                    Dim fullList = m_oLicMan.GetLicenseInfo(txtSerNo.Text)
                    ' Keeps only licenses whose product code this application accepts. For
                    ' example, a serial with three licenses of which one is accepted takes the
                    ' Case 1 path.
                    Dim allowed = fullList.Where(Function(l) LegacyLicensingHelper.AllowableProductCodes.Contains(l.ProductCode))
                    Select Case allowed.Count
                        Case 0
                            'No Valid Licenses found for this Serial Number
                            DialogProxy.ShowDialogOK("Activation Error", "Error", LicensingManager.NoLicenseMessage(txtSerNo.Text), TaskDialog.TaskDialogIcon.SecurityError)

                        ' With exactly one accepted license, activation uses that license's
                        ' product code.
                        Case 1
                            'Found exactly 1 License for the given Serial Number
                            Dim license = allowed.FirstOrDefault()
                            Dim oRes = m_oLicMan.ActivateLicense(txtSerNo.Text, license.ProductCode)
                            If oRes.Success Then
                                'If it Activated successfully then it is available for immediate use.
                                'Set the Values of LicenseType,Name,Company,Expiry

                                LicensingManager.SaveLicenseData(license.ProductCode, oRes.Value)
                                ' Persisting serial and product code here lets the deactivate
                                ' handler find them later without reading the text box.
                                My.Settings.SerialNumber = txtSerNo.Text
                                My.Settings.ProductCode = license.ProductCode

                                Dim sbMessage As New Text.StringBuilder
                                sbMessage.AppendLine("All features of " & My.Application.Info.ProductName & " are now available.")
                                sbMessage.AppendLine()
                                sbMessage.AppendLine("If you wish to reuse this Serial Number on a different machine, be sure to 'Deactivate' it here first.")
                                DialogProxy.ShowDialogOK("Activation Successful", "Success", sbMessage.ToString, TaskDialog.TaskDialogIcon.SecuritySuccess)
                            Else
                                DialogProxy.ShowDialogOK("Activation Error", "Error", "The following error occurred while Activating :" & vbCrLf & vbCrLf & oRes.Message, TaskDialog.TaskDialogIcon.SecurityError)
                            End If

                        ' The exception is caught below, so SetLicenseUI is not called for this
                        ' case.
                        Case Else
                            'Found more than 1 License to chose from for this Serial Number
                            Throw New NotImplementedException("Activating multi product Serial Numbers is not yet available.")
                    End Select
                    ' Reached after the 0 and 1 cases, so the form reflects whatever
                    ' SaveLicenseData stored.
                    SetLicenseUI()
                End If
            Else
                DialogProxy.ShowDialogOK("Serial Number Missing", "Error", "You must enter a Serial Number to Activate this Product", TaskDialog.TaskDialogIcon.SecurityError)
            End If
        Catch nie As NotImplementedException
            DialogProxy.ShowDialogOK("Activation Error", "Error", "The following error occurred while Activating :" & vbCrLf & vbCrLf & nie.Message, TaskDialog.TaskDialogIcon.Stop)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Deactivation works from the values in settings, not from whatever is typed in the serial
    ''' box.
    ''' </summary>
    Private Sub lnklblDeactivate_LinkClicked(sender As Object, e As EventArgs) Handles lnklblDeactivate.LinkClicked
        Try
            Cursor.Current = Cursors.WaitCursor

            Dim oRes = m_oLicMan.DeactivateLicense(My.Settings.SerialNumber, My.Settings.ProductCode)
            If oRes.Success Then
                ' Local license data is removed only after the server reports success, or below if
                ' the user agrees to a forced removal.
                LicensingManager.DeleteLicense(My.Settings.ProductCode)
                DialogProxy.ShowDialogOK("Deactivation Successful", "Success", "All paid for features of " & My.Application.Info.ProductName & " are now disabled.", TaskDialog.TaskDialogIcon.Warning)
            Else
                Dim sbMsg As New Text.StringBuilder
                sbMsg.AppendLine("The folowing error occured while Deactivating :")
                sbMsg.AppendLine()
                sbMsg.AppendLine(oRes.Message)
                sbMsg.AppendLine()
                sbMsg.AppendLine("Would you like to forcefully remove your License from the Product?")
                ' The serial number is used as the dialog title; answering No leaves the local
                ' license in place.
                Dim oResponse = DialogProxy.ShowDialogYesNo(My.Settings.SerialNumber, "Error", sbMsg.ToString, TaskDialog.TaskDialogIcon.Warning)
                If oResponse = TaskDialog.Result.Yes Then
                    LicensingManager.DeleteLicense(My.Settings.ProductCode)
                End If
            End If
            ' Refreshes in both branches; if the license was deleted, SetLicenseUI then clears the
            ' stored serial and product code.
            SetLicenseUI()
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As EventArgs) Handles LinkLabel1.LinkClicked
        Try
            Cursor.Current = Cursors.AppStarting
            ' Opens the product URL with the shell; on failure the URL is shown in the message so
            ' the user can visit it by hand.
            Process.Start(My.Settings.ProductURL)
        Catch ex As Exception
            DialogProxy.ShowDialog("Cannot launch the Melvevan website. Please visit " & My.Settings.ProductURL & " for more information.", "Website Error", "The actual error was : " & vbCrLf & vbTab & ex.Message, TaskDialog.TaskDialogButton.OK, TaskDialog.TaskDialogIcon.Warning)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored license for the product code in settings. A valid license fills the fields,
    ''' locks the serial box and offers only deactivation; otherwise settings and fields are cleared
    ''' and activation is offered.
    ''' </summary>
    Private Sub SetLicenseUI()
        Dim oLic = LicensingManager.GetLicenseInformation(My.Settings.ProductCode)

        If oLic.IsValid Then
            ' DaysToExpiry may be empty; an empty value counts as 0 here, so the expired message
            ' still appears.
            If oLic.DaysToExpiry.GetValueOrDefault(0) <= 0 Then
                MessageBox.Show(oLic.StatusMessage, "Expired", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' Rewrites settings from the stored license so they match what the form shows.
            My.Settings.SerialNumber = oLic.SerialNumber
            My.Settings.ProductCode = oLic.ProductCode

            txtLicType.Text = oLic.ProductCode
            txtSerNo.Text = oLic.SerialNumber
            txtREgistrantName.Text = oLic.FullName
            txtCompany.Text = oLic.Company
            txtExpiry.Text = oLic.ExpiryDate.Value.ToLongDateString

            'manual licensing not yet implemented
            chkManualLicense.Enabled = False

            ' The proxy choice is locked while a license is active.
            chkUseProxy.Enabled = False
            txtSerNo.ReadOnly = True

            lnklblDeactivate.Enabled = True
            ' Disabling this link also disables the reset link through lnkAuth_EnabledChanged.
            lnkAuth.Enabled = False

            ' A value below 15 shows the warning; with 10 days the label reads "Only 10 Days
            ' remaining !". An empty DaysToExpiry matches no case, and otherwise the label keeps
            ' its previous state.
            Select Case oLic.DaysToExpiry
                Case Is < 15
                    lblExpiring.Visible = True
                    lblExpiring.Text = String.Format("Only {0} Days remaining !", oLic.DaysToExpiry)

            End Select
        Else

            ' Clearing both settings means the next refresh or deactivation finds no stored
            ' license.
            My.Settings.SerialNumber = ""
            My.Settings.ProductCode = ""
            txtSerNo.Text = ""
            txtREgistrantName.Text = ""
            txtCompany.Text = ""
            txtExpiry.Text = ""

            'manual licensing not yet implemented
            chkManualLicense.Enabled = False

            chkUseProxy.Enabled = True
            txtSerNo.ReadOnly = False

            lnklblDeactivate.Enabled = False
            lnkAuth.Enabled = True

            ' Hides any expiry warning left over from a previously valid license.
            lblExpiring.Visible = False

        End If
        
    End Sub

    ''' <summary>
    ''' The manager is created only once the form is first displayed, so handlers must not run
    ''' before this point.
    ''' </summary>
    Private Sub frmLicensing_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        m_oLicMan = New LicensingManager
        SetLicenseUI()
    End Sub

    Public Function ManuallyActivateLicense(sSerialNumber As String, eMode As LegacyLicensingHelper.LicenseMode, ByRef sMsg As String) As Boolean
        Dim oTrial As New cLicensing(LegacyLicensingHelper.ProductCode(eMode), Nothing)
        Throw New NotImplementedException("Manual Licensing is not yet Implemented")
    End Function

    ''' <summary>
    ''' Lists the accepted licenses for the typed serial without activating anything.
    ''' </summary>
    Private Sub klblCheck_LinkClicked(sender As Object, e As EventArgs) Handles klnlCheck.LinkClicked
        Try
            Cursor.Current = Cursors.AppStarting

            'Check if we have any valid licenses for the Serial number entered
            Dim fullList = m_oLicMan.GetLicenseInfo(txtSerNo.Text)
            Dim allowed = fullList.Where(Function(l) LegacyLicensingHelper.AllowableProductCodes.Contains(l.ProductCode))

            If allowed.Count > 0 Then
                Dim sbMsg As New Text.StringBuilder
                sbMsg.AppendLine("The following Licenses were found for this Serial Number")
                For Each lic In allowed
                    sbMsg.AppendLine()
                    sbMsg.AppendLine("Name : " & lic.FullName)
                    sbMsg.AppendLine("Company : " & lic.Company)
                    sbMsg.AppendLine("Product : " & lic.ProductCode)
                    sbMsg.AppendLine("Expires : " & lic.ExpiryDate)
                    sbMsg.AppendLine("Remaining Activations : " & lic.AvailableCount)
                Next
                ' The title carries the count, for example "Found 2 Licenses" when two accepted
                ' licenses match.
                DialogProxy.ShowDialogOK("Found " & allowed.Count & " Licenses", "License found", sbMsg.ToString, TaskDialog.TaskDialogIcon.SecuritySuccess)
            Else
                DialogProxy.ShowDialogOK("Incorrect Serial Number", "No License", LicensingManager.NoLicenseMessage(txtSerNo.Text), TaskDialog.TaskDialogIcon.SecurityError)
            End If
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub txtSerNo_TextChanged(sender As Object, e As EventArgs) Handles txtSerNo.TextChanged
        ' The check link stays disabled while the serial box is empty.
        klnlCheck.Enabled = Not String.IsNullOrEmpty(txtSerNo.Text)
    End Sub

    Private Sub lnkAuth_EnabledChanged(sender As Object, e As EventArgs) Handles lnkAuth.EnabledChanged
        ' Reset is available exactly when activation is, that is while no valid license is shown.
        klblReset.Enabled = lnkAuth.Enabled
    End Sub

    ''' <summary>
    ''' Resets the activation count for the typed serial on the server.
    ''' </summary>
    Private Sub klblReset_LinkClicked(sender As Object, e As EventArgs) Handles klblReset.LinkClicked

        Try
            Cursor.Current = Cursors.AppStarting

            Dim allLicenses = m_oLicMan.GetLicenseInfo(txtSerNo.Text)
            ' Unlike activation and checking, this counts every license returned, not only the
            ' accepted product codes.
            Select Case allLicenses.Count
                Case 0
                    'No Valid Licenses found for this Serial Number
                    DialogProxy.ShowDialogOK("No Licenses", "Error", LicensingManager.NoLicenseMessage(txtSerNo.Text), TaskDialog.TaskDialogIcon.SecurityError)
                Case 1
                    Dim licToReset = allLicenses.FirstOrDefault
                    'Found exactly 1 License for the given Serial Number
                    Dim oRes = m_oLicMan.ResetActivations(txtSerNo.Text, licToReset.ProductCode)
                    If oRes.Success Then
                        DialogProxy.ShowDialogOK("Activation Reset", "License found", oRes.Message, TaskDialog.TaskDialogIcon.SecuritySuccess)
                    Else
                        DialogProxy.ShowDialogOK("Activation Reset Failed", "Warning", oRes.Message, TaskDialog.TaskDialogIcon.SecurityWarning)
                    End If
                Case Else
                    'Found more than 1 License to chose from for this Serial Number
                    Throw New NotImplementedException("Resetting multi product Serial Numbers is not yet available.")
            End Select

        Catch nie As NotImplementedException
            ' The multi-product case lands here, so the user sees the exception's message in a
            ' dialog.
            DialogProxy.ShowDialogOK("Unexpected Error", "Error", nie.Message, TaskDialog.TaskDialogIcon.Stop)
        Finally
            Cursor.Current = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Checking the box opens the proxy dialog; only OK updates the cache and the manager, and
    ''' Cancel leaves both as they were while the box stays checked. Unchecking removes the proxy
    ''' from the manager but keeps the cached values for the next time.
    ''' </summary>
    Private Sub chkUseProxy_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseProxy.CheckedChanged
        If chkUseProxy.Checked Then
            If chkUseProxy.Checked Then
                Using frm As New frmProxy
                    frm.ProxyInfo = m_oCachedProxyInfo
                    If frm.ShowDialog = DialogResult.OK Then
                        m_oCachedProxyInfo = frm.ProxyInfo
                        m_oLicMan.ProxyInfo = m_oCachedProxyInfo
                    End If
                End Using
            End If
        Else
            m_oLicMan.ProxyInfo = Nothing
        End If
    End Sub

End Class
End Namespace
