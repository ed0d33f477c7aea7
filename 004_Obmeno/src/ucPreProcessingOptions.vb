' A user control for editing a VM job's pre-snapshot settings. The control's combo boxes and
' checkbox hold the values, and the properties translate between them and the Core.Jobs.VMSettings
' enums. FixSnapshotType can ask the user to switch away from Disk and Memory snapshots. Changing
' the snapshot type updates a description label through the SelectedIndexChanged handler.
Imports Obmeno.Core
Imports WindowsFormsAero.TaskDialog

Namespace Obmeno
Public Class ucPreProcessingOptions

    Public Property SnapshotType() As Core.Jobs.VMSettings.eSnapshotType
        Get
            ' Indexes 0, 1 and 2 follow the combo's item order. With no selection (-1), the
            ' property returns the enum's default value.
            Select Case cboSnapshotType.SelectedIndex
                Case 0
                    Return Obmeno.Core.Jobs.VMSettings.eSnapshotType.DiskOnly

                Case 1
                    Return Obmeno.Core.Jobs.VMSettings.eSnapshotType.DiskOnly_Quiesced

                Case 2
                    Return Obmeno.Core.Jobs.VMSettings.eSnapshotType.DiskAndMemory
            End Select
        End Get
        Set(value As Core.Jobs.VMSettings.eSnapshotType)
            ' A blank stored setting is shown as Disk Only. Other values not listed below leave
            ' the current selection unchanged.
            If value = Obmeno.Core.Jobs.VMSettings.eSnapshotType.ERROR_Blank Then value = Obmeno.Core.Jobs.VMSettings.eSnapshotType.DiskOnly

            Select Case value
                Case Obmeno.Core.Jobs.VMSettings.eSnapshotType.DiskOnly
                    cboSnapshotType.SelectedIndex = 0
                Case Obmeno.Core.Jobs.VMSettings.eSnapshotType.DiskOnly_Quiesced
                    cboSnapshotType.SelectedIndex = 1
                Case Obmeno.Core.Jobs.VMSettings.eSnapshotType.DiskAndMemory
                    cboSnapshotType.SelectedIndex = 2
            End Select
        End Set
    End Property
    ''' <summary>
    ''' How often a quiesced snapshot is retried (the job's QuiesceSnapshotRetryCount).
    ''' </summary>
    Public Property SnapshotRetryCount As Integer = 2

    ''' <summary>
    ''' True disables the halted-VM checkbox, leaving its checked state as it was.
    ''' </summary>
    Public WriteOnly Property SnapshotOnly As Boolean
        Set(value As Boolean)
            kchkDoNotSnapshotHalted.Enabled = Not value
        End Set
    End Property
    Public Property DoNotSnapshotHalted As Boolean
        Get
            Return kchkDoNotSnapshotHalted.Checked
        End Get
        Set(value As Boolean)
            kchkDoNotSnapshotHalted.Checked = value
        End Set
    End Property
    Public Property ActionBeforeSnapshot As Core.Jobs.VMSettings.eVMActionBeforeSnapshotting
        Get
            ' The selected index is cast directly to the enum, so the enum's numeric values must
            ' match the order of the combo's items.
            Return cboSnapShotPowerState.SelectedIndex
        End Get
        Set(value As Core.Jobs.VMSettings.eVMActionBeforeSnapshotting)
            ' ShutdownForced is stored as Shutdown only when the list has no "Allow forced shutdown"
            ' item at that index.
            If value = Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.ShutdownForced AndAlso cboSnapShotPowerState.Items.Count <= CInt(value) Then value = Obmeno.Core.Jobs.VMSettings.eVMActionBeforeSnapshotting.Shutdown
            ' Assigning an index outside the item list fails in the ComboBox. The fallback above
            ' guards only the ShutdownForced case.
            cboSnapShotPowerState.SelectedIndex = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The warning is shown only for non-snapshot-only jobs with Disk and Memory (index 2)
    ''' selected. Answering No keeps the selection.
    ''' </summary>
    Public Sub FixSnapshotType(bIsSnapshotOnly As Boolean)
        If bIsSnapshotOnly = False Then
            If cboSnapshotType.SelectedIndex = 2 Then
                Dim sMessage As New System.Text.StringBuilder
                sMessage.AppendLine("You have Disk and Memory type Snapshotting selected.")
                sMessage.AppendLine("Please be aware that a VM saved to a storage location cannot be restored its previous running state and can have a greater performance impact on a system while they are being taken.")
                sMessage.AppendLine("")
                sMessage.AppendLine("Would you like to revert to Disk Only type snapshots?")

                If DialogProxy.ShowDialogYesNo("Non-optimal settings detected", "Warning", sMessage.ToString, TaskDialogIcon.Warning) = Result.Yes Then
                    ' Setting the index raises SelectedIndexChanged, which also switches the
                    ' description label to the Disk Only text.
                    cboSnapshotType.SelectedIndex = 0
                End If
            End If

        End If
    End Sub

    Private Sub cboSnapshotType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSnapshotType.SelectedIndexChanged
        ' An index of -1 matches no case, so the label keeps its previous text.
        Select Case cboSnapshotType.SelectedIndex
            Case 0
                klblSnapshotType.Text = My.Resources.SNAPSHOT_DISKONLY

            Case 1
                klblSnapshotType.Text = My.Resources.SNAPSHOT_QUIESCED

            Case 2
                klblSnapshotType.Text = My.Resources.SNAPSHOT_DISKMEM
        End Select
    End Sub
End Class
End Namespace
