' Shows the saved servers from the shared settings in an ObjectListView and tests each one in the
' background. Every test writes its outcome onto the SavedServer object, and a continuation on the
' UI thread then refreshes that row. The selection decides which buttons are enabled. Add and Edit
' open a modal editor and save the settings when it returns OK. Remove asks for confirmation, then
' rebuilds the list.
Imports Obmeno.Core
Imports BrightIdeasSoftware
Imports WindowsFormsAero

Namespace Obmeno
''' <summary>
''' Lists the saved servers from ObmenoCoreSettings.Instance.SavedServers and tests each one in the background to
''' fill in its version or error.
''' </summary>
Public Class ucSavedServers

	''' <summary>
	''' Set to True only while the selection handler runs, and reset to False when it finishes.
	''' </summary>
	Private m_bInItializing As Boolean


	Public Sub Initialize()

		olvSavedServers.ConfigureStandardOptions(Nothing, Nothing)
		olvSavedServers.SetMinimumColumnWidths(50)
		olvcDisplayName.MinimumWidth = 100

		' Add fancy "in-cell" formatting
		olvSavedServers.HeaderFormatStyle = New HeaderFormatStyle
		olvSavedServers.HeaderFormatStyle.SetBackColor(Color.FromArgb(246, 248, 252))

		' Gives image index 1 when LastContacted has a value and 0 when it does not. The tooltip
		' handler treats index 0 as an error row.
		olvcLastContacted.ImageGetter = Function(o) If(DirectCast(o, SavedServer).LastContacted.HasValue, 1, 0)

		BuildList()

		' Runs after BuildList so the columns are sized to the rows that are already loaded.
		olvSavedServers.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

	End Sub


	Private Sub BuildList()

		kbtnRemove.Enabled = False

		' Rows are sorted descending on the display name column.
		olvSavedServers.PopulateObjects(ObmenoCoreSettings.Instance.SavedServers, olvcDisplayName, Windows.Forms.SortOrder.Descending, ColumnHeaderAutoResizeStyle.None)
		' Starts one background test per server, so the list appears at once and each row fills in
		' when its own test finishes.
		For Each ss As SavedServer In ObmenoCoreSettings.Instance.SavedServers
			' Populate Server details
			ResolveServerDetails(ss)
		Next

	End Sub


	Private Sub ResolveServerDetails(oSavedServer As SavedServer)

		Task.Factory.StartNew(
			Sub()
				Dim oResult As XenServerTestResult

				' Runs on a pool thread. On failure, Version is given the error message and
				' LastContacted is cleared, so the same field feeds both tooltip texts.
				oResult = ServerTools.TestServer(oSavedServer.Server, oSavedServer.Port, oSavedServer.Username, oSavedServer.Password, oSavedServer.SSHPort, oSavedServer.SSHUsername, oSavedServer.SSHPassword)
				If oResult.Status Then

					oSavedServer.Version = oResult.ProductVersion
					oSavedServer.LastContacted = Now

				Else

					oSavedServer.Version = oResult.Message
					oSavedServer.LastContacted = Nothing

				End If

			End Sub).ContinueWith(
				Sub(prevTask)

					' Scheduled on the synchronization context of the calling thread, so
					' ResolveServerDetails must be called from the UI thread. The IsDisposed check
					' covers a control closed before the test ends.
					If Not olvSavedServers.IsDisposed Then
						olvSavedServers.UpdateObject(oSavedServer)
						olvSavedServers.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
					End If

				End Sub, TaskScheduler.FromCurrentSynchronizationContext)

	End Sub


	Private ReadOnly Property SelectedServer As SavedServer
		Get

			' Return selected Repository
			If olvSavedServers.SelectedIndices.Count = 1 Then
				' Nothing unless exactly one row is selected, so a multi-row selection disables
				' Edit, Remove and Test.
				Return DirectCast(olvSavedServers.SelectedObject, SavedServer)
			Else
				Return Nothing
			End If

		End Get
	End Property


	Private Sub olvSavedServers_SelectionChanged(sender As Object, e As EventArgs) Handles olvSavedServers.SelectionChanged

		' Track initialization state, to prevent excessive triggering of other event hander code.
		m_bInItializing = True

		If SelectedServer IsNot Nothing Then

			kbtnRemove.Enabled = True
			kbtnEdit.Enabled = True
			kbtnInlineTest.Enabled = True

		Else

			kbtnEdit.Enabled = False
			kbtnRemove.Enabled = False
			kbtnInlineTest.Enabled = False

		End If

		m_bInItializing = False

	End Sub


	Private Sub kbtnEdit_Click(sender As Object, e As EventArgs) Handles kbtnEdit.Click

		' Initialize Server Editor
		Using oServerEditor As New frmSavedServerEdit

			' The editor receives the selected SavedServer object, and the same reference is
			' refreshed and reselected below.
			oServerEditor.SelectedServer = SelectedServer

			' Capture result of repository edit.
			If oServerEditor.ShowDialog() = Windows.Forms.DialogResult.OK Then
				' Update display
				olvSavedServers.UpdateObject(oServerEditor.SelectedServer)
				olvSavedServers.SelectedObject = oServerEditor.SelectedServer
				ObmenoCoreSettings.Instance.Save()
			End If

		End Using

	End Sub


	Private Sub kbtnAdd_Click(sender As Object, e As EventArgs) Handles kbtnAdd.Click

		' Initialize Server Editor
		Using oServerEditor As New frmSavedServerEdit

			' Capture result of repository edit.
			If oServerEditor.ShowDialog() = Windows.Forms.DialogResult.OK Then

				' Add New Server
				ObmenoCoreSettings.Instance.SavedServers.Add(oServerEditor.SelectedServer)
				' Saved before the rebuild. BuildList retests every server, not only the new one.
				ObmenoCoreSettings.Instance.Save()
				BuildList()
				olvSavedServers.SelectedObject = oServerEditor.SelectedServer

			End If

		End Using

	End Sub


	Private Sub kbtnInlineTest_Click(sender As Object, e As EventArgs) Handles kbtnInlineTest.Click

		If SelectedServer IsNot Nothing Then
			' Retests only this server, and its row refreshes when the test completes.
			ResolveServerDetails(SelectedServer)
		End If

	End Sub


	Private Sub kbtnRemove_Click(sender As Object, e As EventArgs) Handles kbtnRemove.Click

		If olvSavedServers.SelectedIndices.Count > 0 Then

			Dim oSelectedServer As SavedServer
			oSelectedServer = DirectCast(olvSavedServers.SelectedObject, SavedServer)

			If DialogProxy.ShowDialogYesNo("Remove '" & oSelectedServer.Description & "'", "Confirm Remove",
					"Are you sure you wish to remove the selected Obmeno Server.", TaskDialog.TaskDialogIcon.Warning) = TaskDialog.Result.Yes Then

				' Remove Server
				ObmenoCoreSettings.Instance.SavedServers.Remove(oSelectedServer)
				' Rebuilding also clears the selection state and starts a fresh test of every
				' remaining server.
				BuildList()

			End If

		Else

			DialogProxy.ShowDialogOK("Nothing Selected", "Error", "Please select a server before continuing.", TaskDialog.TaskDialogIcon.Stop)

		End If

	End Sub


	Private Sub olvSavedServers_CellToolTipShowing(sender As Object, e As ToolTipShowingEventArgs) Handles olvSavedServers.CellToolTipShowing

		Dim oSavedServer As SavedServer
		oSavedServer = DirectCast(e.Model, SavedServer)

		' Is this an error?
		If DirectCast(e.Item, System.Windows.Forms.ListViewItem).ImageIndex = 0 Then
			' We have an error
			e.StandardIcon = ToolTipControl.StandardIcons.Error
			e.Title = "Errors Occured"
			e.Text = oSavedServer.Version
		Else
			' No error
			e.StandardIcon = ToolTipControl.StandardIcons.Info
			e.Title = "Server is Valid"
			e.Text = "Version : " & oSavedServer.Version
		End If

	End Sub

End Class
End Namespace
