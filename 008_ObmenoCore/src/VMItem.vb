' Defines simple view-model types for XenServer storage repositories, mount points, virtual disks
' and virtual machines, plus an abstract backup-processor base. The VBDItem and VMItem factories
' copy selected fields from XenAPI objects, formatting sizes with General.ReduceBytes and power
' states as text. VMItem also records whether a VM is included and which disk images are excluded.
Imports XenAPI
Imports Melvevan.Libraries.VelviTia

Namespace Obmeno.Core
Public Class SRItem
    Public Property DisplayName As String
    Public Property Type As String
    Public Property UUID As String
End Class

Public Class MountPointInfo
    Public Property RemotePath As String
    Public Property MountPoint As String
    Public Property RepositoryName As String
    ''' <summary>
    ''' Prefixes the bracketed repository name when one is set. For example, RemotePath "/srv/x"
    ''' with RepositoryName "Repo" gives "[Repo] /srv/x"; otherwise the bare path is returned.
    ''' </summary>
    ReadOnly Property DisplayName As String
        Get
            Dim sVal As String = RemotePath

            If Not String.IsNullOrEmpty(RepositoryName) Then
                sVal = "[" & RepositoryName & "] " & sVal
            End If

            Return sVal
        End Get
    End Property
End Class

Public Class VBDItem
    Public Property DisplayName As String
    Public Property State As String
    Public Property Size As String
    Public Property Excluded As Boolean
    Public Property Ref As String
    Public Property UUID As String
    Public Property VDIUUID As String

    Public Shared Function Create(oXenVBD As VBD, oXenVDI As VDI) As VBDItem
        Dim sVal As New VBDItem

        sVal.DisplayName = oXenVDI.name_label
        sVal.Size = General.ReduceBytes(oXenVDI.virtual_size)
        ' State comes only from the VBD's attachment flag. Name and size come from the VDI.
        If oXenVBD.currently_attached Then
            sVal.State = "Attached"
        Else
            sVal.State = "Detached"
        End If

        sVal.Ref = oXenVBD.opaque_ref
        sVal.UUID = oXenVBD.uuid
        sVal.VDIUUID = oXenVDI.uuid

        Return sVal
    End Function
End Class

Public Class VMItem
    Public Property Included As Boolean?
    Public Property ExcludedVDIs As New List(Of String)
    Public Property ExcludeBeforeSnapshot As Boolean
    Public Property DisplayName As String
    Public Property Description As String
    Public Property State As String
    Public Property StateEnum As Integer
    Public Property Tags As New List(Of String)
    Public Property IsTemplate As Boolean
    Public Property Ref As String
    Public Property UUID As String

    ReadOnly Property DiskLink As String
        Get
            ' A null Included is treated as False here, so the caption is empty unless the VM is
            ' explicitly included. With three excluded UUIDs it reads "3 Disks Excluded. Edit".
            If Included Then
                Return ExcludedVDIs.Count & " Disks Excluded. Edit"
            Else
                Return ""
            End If
        End Get
    End Property

    Public Shared Function Create(oXenVM As VM) As VMItem
        ' StateEnum keeps the power state's numeric value, while State holds its enum name.
        Dim sVal As New VMItem With {.DisplayName = oXenVM.name_label,
                                     .Description = oXenVM.name_description,
                                     .State = oXenVM.power_state.ToString,
                                     .StateEnum = oXenVM.power_state,
                                     .Ref = oXenVM.opaque_ref,
                                     .UUID = oXenVM.uuid,
                                     .IsTemplate = oXenVM.is_a_template}

        ' Tags is already initialised to an empty list by its declaration, so the VM's tags are
        ' appended to it.
        sVal.Tags.AddRange(oXenVM.tags)

        Return sVal
    End Function
End Class

Public Class XenServerTestResult
    Public Property Status As Boolean
    Public Property Message As String
    Public Property ProductVersion As String
End Class

Public MustInherit Class BaseBackupProcessor
    Inherits BaseExportProcessor

    ''' <summary>
    ''' Concrete processors must implement both hooks, each taking the file info and returning a
    ''' Boolean.
    ''' </summary>
    Protected MustOverride Function PerformPostProcessingTasks(oObmenoFI As ObmenoFileInfo) As Boolean
    Protected MustOverride Function PerformPreProcessingTasks(oObmenoFI As ObmenoFileInfo) As Boolean
End Class
End Namespace
