' Wraps DiscUtils disk-image objects in a tree of nodes that a UI can show, each node giving a
' name, a type text, a size, an image index and the wrapped object. Children are built lazily: the
' first read of HasChildren or GetChildren calls the subclass's InitChildren, which fills
' m_lstChildren once and leaves it cached. The path runs from a disk, through the logical volumes
' found by a VolumeManager, to the file systems detected on each volume, to each root's
' directories and files, and then down through nested directories. Disk property failures become
' "!!!"-prefixed text, and a file system that fails to open records its message, which is shown
' next to its name.
Imports DiscUtils
Imports DiscUtils.Vhd
Imports DiscUtils.Xva
Imports Melvevan.Libraries.VelviTia
Imports Obmeno.Core.Model

Namespace Obmeno.Extraction

    Public MustInherit Class ItemBinder


        ''' <summary>
        ''' Nothing means the children have not been built yet. Each subclass tests for Nothing
        ''' before building, so the work runs once and the same list is reused afterwards.
        ''' </summary>
        Protected m_lstChildren As List(Of ItemBinder)
        Public MustOverride ReadOnly Property DisplayName As String
        Public MustOverride ReadOnly Property DisplayType As String
        Public MustOverride ReadOnly Property DiskUtilsObject As Object
        Public MustOverride ReadOnly Property ImageIndex As Integer

        ''' <summary>
        ''' Runs on every read of HasChildren and GetChildren, so an override must do nothing when
        ''' m_lstChildren is already set.
        ''' </summary>
        Protected MustOverride Sub InitChildren()

        ''' <summary>
        ''' Reading this builds the full child list, so for a file system it opens the volume and
        ''' lists its root. A list that is Nothing or has zero items gives False.
        ''' </summary>
        Public ReadOnly Property HasChildren As Boolean
            Get
                InitChildren()
                Return IsNothing(m_lstChildren) = False AndAlso m_lstChildren.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the cached list itself, not a copy, so a caller that adds or removes items
        ''' changes this node's children.
        ''' </summary>
        Public ReadOnly Property GetChildren As List(Of ItemBinder)
            Get
                InitChildren()
                Return m_lstChildren
            End Get
        End Property

        ''' <summary>
        ''' The base returns an empty string for Size, LastModified and Created. Only the disk and
        ''' file nodes override Size, and no subclass here overrides the other two.
        ''' </summary>
        Public Overridable ReadOnly Property Size As String
            Get
                Return ""
            End Get
        End Property

        Public Overridable ReadOnly Property LastModified As String
            Get
                Return ""
            End Get
        End Property

        Public Overridable ReadOnly Property Created As String
            Get
                Return ""
            End Get
        End Property

    End Class


    '###################################» NORMAL DISK
    Public Class DiskItemBinder
        Inherits ItemBinder

        ''' <summary>
        ''' The XVA disk that all of this node's properties read from and that the volume search
        ''' runs on.
        ''' </summary>
        Private m_oDisk As Xva.Disk


        Sub New(ByVal oDisk As Xva.Disk)
            m_oDisk = oDisk
        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get

                ' If the call below throws, the property returns the error message instead.
                ' The same holds for DisplayType and Size.
                Dim sResult As String

                Try
                    sResult = m_oDisk.DisplayName
                Catch ex As Exception
                    Debugger.Break()
                    sResult = "!!!" & ex.Message
                End Try

                Return sResult

            End Get
        End Property

        Public Overrides ReadOnly Property DisplayType As String
            Get

                Dim sResult As String

                Try
                    sResult = m_oDisk.DiskTypeInfo.Name
                Catch ex As Exception
                    Debugger.Break()
                    sResult = "!!!" & ex.Message
                End Try
                Return sResult

            End Get
        End Property

        Public Overrides ReadOnly Property Size As String
            Get

                Dim sResult As String

                Try
                    ' Capacity is handed straight to General.ReduceBytes to produce the shown
                    ' text.
                    sResult = General.ReduceBytes(m_oDisk.Capacity)
                Catch ex As Exception
                    Debugger.Break()
                    sResult = "!!!" & ex.Message
                End Try
                Return sResult

            End Get

        End Property

        Public Overrides ReadOnly Property DiskUtilsObject As Object
            Get
                Return m_oDisk
            End Get
        End Property

        ''' <summary>
        ''' Produces one LogicalVolumeItemBinder per logical volume the manager reports for this
        ''' single disk. The list is assigned before the manager runs, so an exception goes to the
        ''' caller, and later calls return whatever was added rather than trying again.
        ''' </summary>
        Protected Overrides Sub InitChildren()

            If IsNothing(m_lstChildren) Then

                m_lstChildren = New List(Of ItemBinder)


                'ADD MANAGER AND GET ALL LOGICAL VOLUMES
                Dim oManager = New VolumeManager()
                ' The manager has to be given the disk before GetLogicalVolumes can report its
                ' volumes.
                oManager.AddDisk(m_oDisk)
                Dim arBuffer As LogicalVolumeInfo() = _
                    oManager.GetLogicalVolumes()

                For Each oLV As LogicalVolumeInfo In arBuffer
                    m_lstChildren.Add(New LogicalVolumeItemBinder(oLV))
                Next
            End If

        End Sub

        Public Overrides ReadOnly Property ImageIndex As Integer
            Get
                Return 0
            End Get
        End Property

    End Class


    '###################################» LOGICALVOLUME
    Public Class LogicalVolumeItemBinder
        Inherits ItemBinder

        Private m_oLV As LogicalVolumeInfo



        Sub New(ByVal oLV As LogicalVolumeInfo)
            m_oLV = oLV
        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return m_oLV.Identity
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayType As String
            Get
                Return "Logical Volume"
            End Get
        End Property


        Public Overrides ReadOnly Property DiskUtilsObject As Object
            Get
                Return m_oLV
            End Get
        End Property

        ''' <summary>
        ''' Adds one FileSystemItemBinder for each file system detected on the volume. The volume
        ''' travels with each child because FileSystemInfo.Open needs it later.
        ''' </summary>
        Protected Overrides Sub InitChildren()

            Dim arBuffer As DiscUtils.FileSystemInfo()

            If IsNothing(m_lstChildren) Then

                m_lstChildren = New List(Of ItemBinder)

                arBuffer = FileSystemManager.DetectFileSystems(m_oLV)

                For Each oFSI In arBuffer
                    m_lstChildren.Add(New FileSystemItemBinder(oFSI, m_oLV))
                Next
            End If

        End Sub

        Public Overrides ReadOnly Property ImageIndex As Integer
            Get
                Return 1
            End Get
        End Property

    End Class

    '###################################» PHYSICAL VOLUME
    Public Class PhysicalVolumeItemBinder
        Inherits ItemBinder

        ''' <summary>
        ''' Works like LogicalVolumeItemBinder but wraps a PhysicalVolumeInfo. FileSystemItemBinder
        ''' takes the VolumeInfo base type, so it accepts either kind.
        ''' </summary>
        Private m_oPV As PhysicalVolumeInfo



        Sub New(ByVal oPV As PhysicalVolumeInfo)
            m_oPV = oPV
        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return m_oPV.Identity
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayType As String
            Get
                Return "Physical Volume"
            End Get
        End Property


        Public Overrides ReadOnly Property DiskUtilsObject As Object
            Get
                Return m_oPV
            End Get
        End Property

        Protected Overrides Sub InitChildren()

            Dim arBuffer As DiscUtils.FileSystemInfo()

            If IsNothing(m_lstChildren) Then

                m_lstChildren = New List(Of ItemBinder)

                arBuffer = FileSystemManager.DetectFileSystems(m_oPV)

                For Each oFSI In arBuffer
                    m_lstChildren.Add(New FileSystemItemBinder(oFSI, m_oPV))
                Next
            End If

        End Sub

        Public Overrides ReadOnly Property ImageIndex As Integer
            Get
                Return 1
            End Get
        End Property

    End Class

    '###################################» FILESYSTEM
    Public Class FileSystemItemBinder
        Inherits ItemBinder

        Private m_oFSI As FileSystemInfo
        Private m_oVI As VolumeInfo
        ''' <summary>
        ''' Message from a failed open. It is set only inside InitChildren, so DisplayName shows it
        ''' only after children have been requested. For example, Name "NTFS" with message "bad"
        ''' displays "NTFS !!!bad".
        ''' </summary>
        Private m_sError As String


        Sub New(ByVal oFSI As FileSystemInfo, ByVal oVI As VolumeInfo)
            m_oFSI = oFSI
            m_oVI = oVI
        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                If String.IsNullOrEmpty(m_sError) Then
                    Return m_oFSI.Name
                Else
                    Return m_oFSI.Name & " !!!" & m_sError
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayType As String
            Get
                Return m_oFSI.Description
            End Get
        End Property

        Public Overrides ReadOnly Property DiskUtilsObject As Object
            Get
                Return m_oFSI
            End Get
        End Property

        ''' <summary>
        ''' Subdirectories are added before files, so every directory comes before every file in the
        ''' list. When opening or listing fails, items already added stay, the error is recorded,
        ''' and no retry happens because the list is no longer Nothing.
        ''' </summary>
        Protected Overrides Sub InitChildren()

            If IsNothing(m_lstChildren) Then

                m_lstChildren = New List(Of ItemBinder)

                ' Cleared before the attempt, so a successful open leaves DisplayName showing the
                ' plain name.
                m_sError = Nothing
                Try
                    ' Opens the file system on the same volume it was detected on.
                    Dim oDFS As DiscFileSystem = m_oFSI.Open(m_oVI)
                    For Each oDSI In oDFS.Root.GetDirectories

                        m_lstChildren.Add(New DirectoryItemBinder(oDSI))

                    Next

                    For Each oDFI In oDFS.Root.GetFiles

                        m_lstChildren.Add(New FileItemBinder(oDFI))
                    Next

                Catch ex As Exception
                    m_sError = ex.Message
                End Try

            End If

        End Sub

        Public Overrides ReadOnly Property ImageIndex As Integer
            Get
                Return 2
            End Get
        End Property

    End Class

    '###################################» DIRECTORY
    Public Class DirectoryItemBinder
        Inherits ItemBinder

        Private m_oDI As DiscDirectoryInfo

        Sub New(ByVal oDI As DiscDirectoryInfo)
            m_oDI = oDI

        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return m_oDI.Name
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayType As String
            Get
                Return "Directory"
            End Get
        End Property

        Public Overrides ReadOnly Property DiskUtilsObject As Object
            Get
                Return m_oDI
            End Get
        End Property

        ''' <summary>
        ''' Keeps the same directories-then-files order as the file system root. With no Try here, a
        ''' listing exception reaches the caller of HasChildren or GetChildren.
        ''' </summary>
        Protected Overrides Sub InitChildren()

            If IsNothing(m_lstChildren) Then

                m_lstChildren = New List(Of ItemBinder)

                For Each oDSI In m_oDI.GetDirectories

                    m_lstChildren.Add(New DirectoryItemBinder(oDSI))

                Next

                For Each oDFI In m_oDI.GetFiles

                    m_lstChildren.Add(New FileItemBinder(oDFI))
                Next
            End If

        End Sub

        Public Overrides ReadOnly Property ImageIndex As Integer
            Get
                Return 3
            End Get
        End Property
    End Class


    '###################################» FILE
    Public Class FileItemBinder
        Inherits ItemBinder

        Private m_oFI As DiscFileInfo

        Sub New(ByVal oFI As DiscFileInfo)
            m_oFI = oFI

        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return m_oFI.Name
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayType As String
            Get
                ' Removes every dot from the extension, so ".txt" becomes "txt", and a file with
                ' no extension gets an empty type.
                Return m_oFI.Extension.Replace(".", "")
            End Get
        End Property

        Public Overrides ReadOnly Property Size As String
            Get
                ' Length is converted to a nullable Long before it is passed to
                ' General.ReduceBytes.
                Return General.ReduceBytes(CType(m_oFI.Length, Long?))
            End Get
        End Property

        Public Overrides ReadOnly Property DiskUtilsObject As Object
            Get
                Return m_oFI
            End Get
        End Property

        ''' <summary>
        ''' Left empty because files have no children. m_lstChildren stays Nothing, so HasChildren
        ''' is False and GetChildren returns Nothing.
        ''' </summary>
        Protected Overrides Sub InitChildren()

        End Sub

        ''' <summary>
        ''' Each node kind returns its own index (disk 0, volumes 1, file system 2, directory 3,
        ''' file 4). Logical and physical volumes share the same one.
        ''' </summary>
        Public Overrides ReadOnly Property ImageIndex As Integer
            Get
                Return 4
            End Get
        End Property
    End Class


End Namespace
