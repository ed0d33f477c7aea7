' A user control that wraps three option controls and exposes each one's checked state as a
' read/write Boolean property, so callers can read or preset which option is chosen.
Namespace Obmeno
Public Class ucBackupLocationType

    Public Event LocationTypedChanged()

    ''' <summary>
    ''' No backing field is kept, so this property and the two below always report the control's
    ''' current on-screen state.
    ''' </summary>
    Public Property ObmenoExportedFile As Boolean
        Get
            Return optObmenoExportToFile.Checked
        End Get
        Set(value As Boolean)
            optObmenoExportToFile.Checked = value
        End Set
    End Property

    Public Property XenServerExportedFile As Boolean
        Get
            Return optServerExportToFile.Checked
        End Get
        Set(value As Boolean)
            optServerExportToFile.Checked = value
        End Set
    End Property

    Public Property SnapshotOnly As Boolean
        Get
            Return optSnapshotOnly.Checked
        End Get
        Set(value As Boolean)
            optSnapshotOnly.Checked = value
        End Set
    End Property

    Private Sub ucBackupLocationType_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


End Class
End Namespace
