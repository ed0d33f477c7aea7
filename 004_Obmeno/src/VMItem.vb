' Wraps a XenAPI VM as a selectable row. It exposes the VM's fields read-only and holds the user's
' backup choices: whether the VM is included, which disks are excluded and the
' ExcludeBeforeSnapshot flag.
Namespace Obmeno
Public Class VMItem

	Private m_oXenVM As XenAPI.VM

	Public ReadOnly Property DisplayName As String
		Get
			Return m_oXenVM.name_label
		End Get
	End Property
	Public ReadOnly Property Description As String
		Get
			Return m_oXenVM.name_description
		End Get
	End Property
	Public ReadOnly Property State As String
		Get
			Return m_oXenVM.power_state.ToString
		End Get
	End Property
	Public ReadOnly Property DiskLink As String
		Get
			' Text appears only when Included is True; Nothing or False gives "". For example, two
			' excluded entries give "2 Disks Excluded. Edit".
			If (Me.Included = True) Then
				Return Me.ExcludedVDIs.Count & " Disks Excluded. Edit"
			End If
			Return ""
		End Get
	End Property
	Public Property Included As Boolean?
	Public Property ExcludedVDIs As List(Of String)
	Public Property ExcludeBeforeSnapshot As Boolean
	Public ReadOnly Property IsTemplate As Boolean
		Get
			Return m_oXenVM.is_a_template
		End Get
	End Property
	Public ReadOnly Property Ref As String
		Get
			Return m_oXenVM.opaque_ref
		End Get
	End Property
	Public ReadOnly Property UUID As String
		Get
			Return m_oXenVM.uuid
		End Get
	End Property
	Public ReadOnly Property XenVM As XenAPI.VM
		Get
			Return m_oXenVM
		End Get
	End Property

	Public Sub New(ByVal oXenVM As XenAPI.VM)
		m_oXenVM = oXenVM
		' Created here so DiskLink's Count does not meet Nothing unless the setter replaces the
		' list.
		Me.ExcludedVDIs = New List(Of String)
	End Sub

End Class
End Namespace
