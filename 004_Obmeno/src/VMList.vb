' A Windows Forms control that loads the virtual machines and templates of one XenServer host into
' a tree list view and tracks which of them are included. ListVMs fetches the VMs through a XenAPI
' proxy and sets each item's inclusion from either the dynamic filter text or a saved selection.
' It then fills the view and raises DynamicFilterChanged. While filter text is present, manual
' check changes are reverted, and every edit of the text recomputes inclusion for all items. Menu
' items choose which item types are shown, and a row hyperlink opens a disk selector after a
' one-time warning.
Imports Obmeno.Core
Imports System.Windows.Forms
Imports Obmeno.Core.Jobs
Imports Obmeno.API.Proxy
Imports BrightIdeasSoftware

Namespace Obmeno
Public Class VMList

#Region "Event Declarations"

    Public Event ItemCheck(ByVal sender As Object, ByVal e As ItemCheckedEventArgs)
    Public Event DynamicFilterChanged()

#End Region

#Region "Private Member Variables"

    Private m_lstSavedSelection As List(Of VMInfo)
    Private m_lstVMs As List(Of VMItem)
    Private m_oXenAPIProxy As XenAPIProxy
    Private m_oXenServerDetails As SavedServer

    Private m_bSorting As Boolean

#End Region

#Region "Private Methods"

    Private Sub InitTreeView()

        Me.tlvVMs.ConfigureStandardOptions(Nothing, Me.cmnuMain)

        olvcName.ImageGetter = Function(o)
                                   ' The returned numbers are image indices. A template always
                                   ' gets 4 whatever its power state. Halted and Paused both map
                                   ' to 0, and any state not listed keeps the starting value 3.
                                   Dim returnvalue As Int32 = 3 ' VM icon - Virtual Machine
                                   Dim oVMItem As VMItem = CType(o, VMItem)
                                   If oVMItem.VMType = VMItem.VMTypeEnum.Template Then
                                       returnvalue = 4 'User Template icon
                                   Else
                                       Select Case oVMItem.StateEnum
                                           Case XenAPI.vm_power_state.Halted
                                               returnvalue = 0
                                           Case XenAPI.vm_power_state.Suspended
                                               returnvalue = 1
                                           Case XenAPI.vm_power_state.Running
                                               returnvalue = 2
                                           Case XenAPI.vm_power_state.Paused
                                               returnvalue = 0
                                           Case XenAPI.vm_power_state.unknown
                                               returnvalue = 3
                                       End Select
                                   End If

                                   Return returnvalue
                               End Function


    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The order matters here. SetSelection runs on every item before the view is filled, so
    ''' inclusion is settled first. VMTypeFilterChange is then called directly with Nothing
    ''' arguments to apply the current menu check states before PopulateObjects runs. An item
    ''' without a filter match or a saved entry keeps whatever inclusion state the proxy returned.
    ''' </summary>
    Public Sub ListVMs(ByVal oObmenoServerConfig As ObmenoServerConfig, ByVal oXenServerDetails As SavedServer, ByVal lstSavedSelection As List(Of VMInfo))

        m_oXenAPIProxy = New XenAPIProxy(oObmenoServerConfig)
        m_oXenServerDetails = oXenServerDetails
        m_lstSavedSelection = lstSavedSelection
        m_lstVMs = m_oXenAPIProxy.ListVMs(oXenServerDetails.Server, oXenServerDetails.Port, oXenServerDetails.Username, oXenServerDetails.Password)

        For Each oVMItem In m_lstVMs
            SetSelection(oVMItem)
        Next

        Me.tlvVMs.ClearObjects()
        Me.InitTreeView()

        Me.VMTypeFilterChange(Nothing, Nothing)

        Me.tlvVMs.PopulateObjects(Me.m_lstVMs, olvcName, SortOrder.Ascending, ColumnHeaderAutoResizeStyle.ColumnContent)
        Me.tlvVMs.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

        ' RaiseEvent here to ensure that the right process (Export or Copy VMs) will execute
        RaiseEvent DynamicFilterChanged()

    End Sub

    ''' <summary>
    ''' ListVMs for this machine's XenAPI proxy, with the job's dynamic filter, for callers that
    ''' await it.
    ''' </summary>
    Public Function ListVMsAsync(ByVal oServer As Core.Jobs.ServerDetails, ByVal lstSavedSelection As List(Of VMInfo), ByVal sDynamicFilter As String, ByVal bFailOnNoVMs As Boolean) As Task
        ' The filter is set before ListVMs so that SetSelection sees it. Setting the text also
        ' fires txtDynamicFilter_TextChanged, which at that moment still works on the previously
        ' loaded list, if any. All of the work runs synchronously, and an already completed task
        ' is returned.
        Me.DynamicFilter = sDynamicFilter
        ListVMs(Nothing, New SavedServer(oServer), lstSavedSelection)
        Return Task.CompletedTask
    End Function

    Public ReadOnly Property CheckedVMs() As List(Of VMItem)
        Get
            ' Cast throws if any checked object in the view is not a VMItem.
            Return Me.tlvVMs.CheckedObjects.Cast(Of VMItem).ToList()
        End Get
    End Property

    Public ReadOnly Property UseDynamicFilter() As Boolean
        Get
            ' Only an empty string disables the dynamic filter, so text made only of spaces still
            ' counts as a filter.
            Return (Me.txtDynamicFilter.Text <> "")
        End Get
    End Property

    Public Property DynamicFilter() As String
        Get
            Return Me.txtDynamicFilter.Text
        End Get
        Set(ByVal value As String)
            Me.txtDynamicFilter.Text = value
        End Set
    End Property

#End Region

#Region "Control Events"

    Private Sub tlvVMs_HyperlinkClicked(ByVal sender As System.Object, ByVal e As BrightIdeasSoftware.HyperlinkClickedEventArgs) Handles tlvVMs.HyperlinkClicked

        If Not My.Settings.DetachWarningConfirmed Then

            Using frmDetachWarning As New frmDetachWarning()

                frmDetachWarning.ShowDialog()

            End Using

        End If

        ' The setting is read again after the warning dialog closes. The disk selector therefore
        ' opens only if the setting is true by then.
        If My.Settings.DetachWarningConfirmed Then

            Using frmVBDSelector As New frmVBDSelector(m_oXenAPIProxy, m_oXenServerDetails, CType(e.Model, VMItem))

                frmVBDSelector.ShowDialog(Me.ParentForm)
                ' The row is refreshed after the modal selector closes, since the selector was
                ' given this same item.
                Me.tlvVMs.UpdateObject(e.Model)

            End Using

        End If

    End Sub

    Private Sub lvVMs_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles tlvVMs.ItemChecked

        RaiseEvent ItemCheck(sender, e)

    End Sub

    Private Sub tlvVMs_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles tlvVMs.ItemCheck

        If Me.UseDynamicFilter() Then

            ' Restoring the current value cancels the user's click. As long as filter text exists,
            ' inclusion is decided by the filter alone.
            e.NewValue = e.CurrentValue

        End If

    End Sub

    Private Sub txtDynamicFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDynamicFilter.TextChanged

        ' The list is Nothing until the first ListVMs call, so text edits before then do nothing.
        If m_lstVMs IsNot Nothing Then

            ' BeginUpdate and EndUpdate wrap the per-item refreshes so the view redraws once
            ' rather than once per item.
            Me.tlvVMs.BeginUpdate()

            For Each oVMItem In m_lstVMs

                Me.SetSelection(oVMItem)
                Me.tlvVMs.UpdateObject(oVMItem)

            Next

            Me.tlvVMs.EndUpdate()

            RaiseEvent DynamicFilterChanged()

        End If

    End Sub

    Private Sub SetSelection(ByVal oVMItem As VMItem)

        If Me.UseDynamicFilter() Then

            ' Here the filter sets Included to either True or False. Any earlier saved or manual
            ' inclusion is overwritten.
            oVMItem.Included = JobProcessors.BaseExportJobProcessor.IsFilterMatch(Me.txtDynamicFilter.Text, oVMItem)

        Else

            If Not (IsNothing(m_lstSavedSelection)) Then

                ' Items are matched by UUID, and only the first saved entry is used. When nothing
                ' matches, Included and the exclusion settings are left unchanged rather than
                ' cleared.
                Dim oVMInfo As VMInfo = m_lstSavedSelection.FirstOrDefault(Function(v) v.UUID = oVMItem.UUID)

                If oVMInfo IsNot Nothing Then

                    oVMItem.Included = True
                    oVMItem.ExcludedVDIs = oVMInfo.ExcludedVDIs
                    oVMItem.ExcludeBeforeSnapshot = oVMInfo.ExcludeBeforeSnapshot

                End If

            End If

        End If

    End Sub

    Private Sub VMTypeFilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles MachinesToolStripMenuItem.Click, TemplatesToolStripMenuItem.Click

        ' All four combinations of the two menu items are covered. For example, with only
        ' Templates checked, just templates are shown, and with neither checked, NothingFilter
        ' hides every row.
        If MachinesToolStripMenuItem.Checked AndAlso TemplatesToolStripMenuItem.Checked Then

            tlvVMs.ModelFilter = Nothing

        ElseIf Not MachinesToolStripMenuItem.Checked AndAlso TemplatesToolStripMenuItem.Checked Then

            tlvVMs.ModelFilter = New TemplateFilter()

        ElseIf MachinesToolStripMenuItem.Checked AndAlso Not TemplatesToolStripMenuItem.Checked Then

            tlvVMs.ModelFilter = New MachineFilter()

        Else

            tlvVMs.ModelFilter = New NothingFilter()

        End If

    End Sub

#End Region

#Region "Classes"

    Private Class TemplateFilter
        Implements IModelFilter

        Public Function Filter(modelObject As Object) As Boolean _
          Implements IModelFilter.Filter

            ' Objects that are not VMItem pass this filter, so only VMItem rows are narrowed to
            ' templates.
            If (TypeOf modelObject Is VMItem) Then
                Return (CType(modelObject, VMItem)).VMType = VMItem.VMTypeEnum.Template

            Else
                Return True
            End If
        End Function
    End Class

    Private Class MachineFilter
        Implements IModelFilter

        Public Function Filter(modelObject As Object) As Boolean _
          Implements IModelFilter.Filter

            If (TypeOf modelObject Is VMItem) Then
                ' Every VMItem type other than Template counts as a machine, and non-VMItem
                ' objects pass through.
                Return (CType(modelObject, VMItem)).VMType <> VMItem.VMTypeEnum.Template

            Else
                Return True
            End If
        End Function
    End Class

    Private Class NothingFilter
        Implements IModelFilter

        Public Function Filter(modelObject As Object) As Boolean _
          Implements IModelFilter.Filter

            ' Rejecting every object leaves the view empty when both type menu items are
            ' unchecked.
            Return False

        End Function
    End Class


#End Region

End Class
End Namespace
