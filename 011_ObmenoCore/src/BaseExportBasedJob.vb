''' <summary>
''' Abstract, serializable base that records which virtual machines a job covers and what is done to
''' them before processing and snapshotting; BaseBackupJob inherits it. Machines are held both as a
''' UUID list and as a name list, each starting empty, and MachinesString renders the names as one
''' string.
''' </summary>
<Serializable()> _
Public MustInherit Class BaseExportBasedJob
    Inherits BaseJob


    ''' <summary>
    ''' One enum serves both VMActionBeforeProcessing and VMActionBeforeSnapshotting, and both
    ''' default to None.
    ''' </summary>
    Public Enum eVMActionBeforeSnapshotting
        None
        ShutDown
        ShutDownWithForce
        Suspend
        Pause
    End Enum
    Private _VMActionBeforeProcessing As eVMActionBeforeSnapshotting = eVMActionBeforeSnapshotting.None
    Public Property VMActionBeforeProcessing() As eVMActionBeforeSnapshotting
        Get
            Return _VMActionBeforeProcessing
        End Get
        Set(ByVal value As eVMActionBeforeSnapshotting)
            _VMActionBeforeProcessing = value
        End Set
    End Property

    Private _VMActionBeforeSnapshotting As eVMActionBeforeSnapshotting = eVMActionBeforeSnapshotting.None
    Public Property VMActionBeforeSnapshotting() As eVMActionBeforeSnapshotting
        Get
            Return _VMActionBeforeSnapshotting
        End Get
        Set(ByVal value As eVMActionBeforeSnapshotting)
            _VMActionBeforeSnapshotting = value
        End Set
    End Property

    ''' <summary>
    ''' The UUID list and the name list are independent, and nothing in this class keeps them
    ''' aligned.
    ''' </summary>
    Private _IncludedMachineUUIDs As New List(Of String)
    Public Property IncludedMachineUUIDs() As List(Of String)
        Get
            Return _IncludedMachineUUIDs
        End Get
        Set(ByVal value As List(Of String))
            _IncludedMachineUUIDs = value
        End Set
    End Property
    Private _StorageReclaimation As Boolean
    Public Property StorageReclaimation() As Boolean
        Get
            Return _StorageReclaimation
        End Get
        Set(ByVal value As Boolean)
            _StorageReclaimation = value
        End Set
    End Property
    Private _UseDynamicFilter As Boolean
    Public Property UseDynamicFilter() As Boolean
        Get
            Return _UseDynamicFilter
        End Get
        Set(ByVal value As Boolean)
            _UseDynamicFilter = value
        End Set
    End Property
    ''' <summary>
    ''' Stored independently of UseDynamicFilter, so a filter string can stay saved while the flag
    ''' is False.
    ''' </summary>
    Private _DynamicFilter As String
    Public Property DynamicFilter() As String
        Get
            Return _DynamicFilter
        End Get
        Set(ByVal value As String)
            _DynamicFilter = value
        End Set
    End Property

    Private _IncludedMachineNames As New List(Of String)
    Public Property IncludedMachineNames As List(Of String)
        Get
            Return _IncludedMachineNames
        End Get
        Set(ByVal value As List(Of String))
            _IncludedMachineNames = value
        End Set
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Joins the names with semicolons using VB's Join: web and db give web;db, and an empty list
    ''' gives an empty string.
    ''' </summary>
    Public ReadOnly Property MachinesString() As String
        Get
            Return Join(Me.IncludedMachineNames.ToArray, ";")
        End Get
    End Property
End Class
