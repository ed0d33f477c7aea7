' Wraps a XenAPI VBD and its VDI as one displayable disk row. Name and size come from the VDI,
' while state, reference and UUID come from the VBD. Excluded is the only writable value and is
' set by the caller.
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno
Public Class VBDItem

	Private m_oXenVBD As XenAPI.VBD
	Private m_oXenVDI As XenAPI.VDI

	Public ReadOnly Property DisplayName As String
		Get
			Return m_oXenVDI.name_label
		End Get
	End Property
	Public ReadOnly Property State As String
		Get
			If (m_oXenVBD.currently_attached = True) Then
				Return "Attached"
			Else
				Return "Detached"
			End If
		End Get
	End Property
	Public ReadOnly Property Size As String
		Get
			' virtual_size is in bytes; General.ReduceBytes turns it into the displayed size text.
			Return General.ReduceBytes(m_oXenVDI.virtual_size)
		End Get
	End Property
	Public Property Excluded As Boolean
	Public ReadOnly Property Ref As String
		Get
			Return m_oXenVBD.opaque_ref
		End Get
	End Property
	Public ReadOnly Property UUID As String
		Get
			Return m_oXenVBD.uuid
		End Get
	End Property
	Public ReadOnly Property XenVBD As XenAPI.VBD
		Get
			Return m_oXenVBD
		End Get
	End Property
	Public ReadOnly Property XenVDI As XenAPI.VDI
		Get
			Return m_oXenVDI
		End Get
	End Property

	Public Sub New(ByVal oXenVBD As XenAPI.VBD, ByVal oXenVDI As XenAPI.VDI)
		m_oXenVBD = oXenVBD
		m_oXenVDI = oXenVDI
	End Sub

End Class
End Namespace
