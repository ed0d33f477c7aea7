Imports XenAPI
Public Class VMOrSnapshotInfo

    Private m_oRef As XenRef(Of VM) = Nothing
    Public Property IsSnapshot As Boolean

    'Setting the is info member variable in this constructor is intentionally a different variable from the public one
    'This avoids subtle bugs later in code
    Public Sub New(ByVal oRef As XenRef(Of VM), ByVal sUUID As String, ByVal bIsSnapshot As Boolean)
        m_oRef = oRef
        m_sUUID = sUUID
        ' _IsSnapshot is the auto-property's backing field, so IsSnapshot reads back this same
        ' value.
        _IsSnapshot = bIsSnapshot
    End Sub

    Private m_sUUID As String = Nothing
    Public Property OriginalName As String
    Public Property PreProcessingState As vm_power_state
    Public Property PostProcessingState As vm_power_state

    Public Property Ref As XenRef(Of VM)
        Get
            Return m_oRef
        End Get
        Set(value As XenRef(Of VM))
            m_oRef = value
        End Set
    End Property

    Public Property UUID() As String
        Get
            Return m_sUUID
        End Get
        Set(value As String)
            m_sUUID = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves Ref and UUID as Nothing and IsSnapshot False until a caller sets them.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
