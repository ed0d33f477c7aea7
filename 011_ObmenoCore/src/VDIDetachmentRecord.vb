' Immutable record tying a virtual machine's reference and UUID to a VDI UUID and its XenAPI VBD.
Imports XenAPI

Public Class VDIDetachmentRecord

    Public ReadOnly Property VM_Ref As String

    Public ReadOnly Property VM_UUID As String

    Public ReadOnly Property VDI_UUID As String

    Public ReadOnly Property VBD As VBD

    ''' <summary>
    ''' Writes the backing fields of the read-only properties. No argument is checked.
    ''' </summary>
    Public Sub New(ByVal sVM_Ref As String, ByVal sVM_UUID As String, ByVal sVDI_UUID As String, ByVal oVBD As VBD)

        Me._VM_Ref = sVM_Ref
        Me._VM_UUID = sVM_UUID
        Me._VDI_UUID = sVDI_UUID
        Me._VBD = oVBD

    End Sub

End Class
