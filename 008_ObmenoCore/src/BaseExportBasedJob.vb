Namespace Obmeno.Core


    ''' <summary>
    ''' base class used by BaseBackupJob and BaseMigrationJob. 
    ''' It contains most of the info that is needed to run and export based job. 
    ''' UI sets most of these properties.
    '''
    ''' Only XenServerBackupJob is using this. (deprecated so no problem)
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public MustInherit Class BaseExportBasedJob
        Inherits BaseJob

        ''' <summary>
        ''' Gets or sets a value indicating what happens to the VM, shutdown or suspend etc before we process with it. The default value is VMActionBeforeSnapshottingEnum.None.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property VMActionBeforeProcessing As eVMActionBeforeSnapshotting = eVMActionBeforeSnapshotting.None


        ''' <summary>
        ''' Gets or sets a value for the What the Virtual Machine does before we snapshot the disk.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property VMActionBeforeSnapshotting As eVMActionBeforeSnapshotting = eVMActionBeforeSnapshotting.None

        ''' <summary>
        ''' Gets or sets a list of UUIDs of  VM's, to backup in this backup job.  (may be null)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property IncludedMachineUUIDs As List(Of String) = New List(Of String)()

        ''' <summary>
        ''' gets or the storage reclaimation value (default false.) https://docs.citrix.com/content/dam/docs/en-us/xenserver/current-release/downloads/xenserver-backup-restore.pdf#G8.14122
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks> 
        Public Property StorageReclaimation As Boolean

        ''' <summary>
        ''' gets or sets a value indicating if a dynamic filter was used to determin the list of vm'sto export. (no longer used ever)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property UseDynamicFilter As Boolean

        ''' <summary>
        ''' gets a sets a Dynamic Filter that determines which vm's will be selected to export. should not be used. (unsure if only UUIDD's are now saved.)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property DynamicFilter As String

        ''' <summary>
        ''' Used only for the new import based methods, contains a list of the vms to be backed up (or exported) This is also used to create the list of vm to be migrated in the Migration Job.
        ''' It is set from a list of Machine details (possibly just its UUID and future version, may also contain VDIsUUIDs to be excluded.
        ''' </summary>
        ''' <value>a list of Machine UUIDs</value>
        ''' <remarks></remarks>
        Public Property IncludedVMs As List(Of VMInfo) = New List(Of VMInfo)()

        ''' <summary>
        ''' The list of machines to export.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property IncludedMachineNames As List(Of String) = New List(Of String)

        Public Sub New()
            ' This runs after the property initializers, so every new job, and every job before
            ' XML loading, starts with an empty IncludedVMs.
            IncludedVMs = New List(Of VMInfo)
        End Sub

        ''' <summary>
        ''' gets a semicolon sparrow separated list of machines names
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property MachinesString As String
            Get
                ' This is not stored, because it is read-only. An empty name list gives "".
                ' IncludedMachineNames must not be Nothing here.
                Return String.Join(";", IncludedMachineNames.ToArray)
            End Get
        End Property


        ''' <summary>
        ''' clears the lists of uuids and machine names, and creates a new empty list for the IncludedVMs
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearVMLists()
            ' New list instances are made instead of clearing the old ones. A reference to an old
            ' list held elsewhere keeps its contents and is no longer linked to the job.
            IncludedMachineUUIDs = New List(Of String)
            IncludedMachineNames = New List(Of String)
            IncludedVMs = New List(Of VMInfo)
        End Sub


        ''' <summary>
        ''' converts the IncludedMachineUUIDs list into a list of VMinfos in the IncludedVMS.
        ''' name is not saved.
        ''' </summary>
        ''' <returns>false if nothing had to be converted.</returns>
        ''' <remarks></remarks>
        Public Function ConvertVMLists() As Boolean
            ' This only acts when there are UUIDs. The current IncludedVMs is then thrown away and
            ' rebuilt from the UUID list alone, so VMs already in it are lost.
            If IncludedMachineUUIDs.Count > 0 Then
                IncludedVMs = New List(Of VMInfo)
                For iItem As Integer = 0 To IncludedMachineUUIDs.Count - 1
                    ' Names are paired with UUIDs by position only when both lists have exactly
                    ' the same length. For example, 3 UUIDs and 3 names give three named VMInfos.
                    ' 3 UUIDs and 2 names give three VMInfos with no DisplayName.
                    If IncludedMachineUUIDs.Count = IncludedMachineNames.Count Then
                        IncludedVMs.Add(New VMInfo With {.UUID = IncludedMachineUUIDs(iItem), .DisplayName = IncludedMachineNames(iItem)})
                    Else
                        IncludedVMs.Add(New VMInfo With {.UUID = IncludedMachineUUIDs(iItem)})
                    End If
                Next
                ' Both source lists are emptied afterwards. A second call then returns False and
                ' leaves IncludedVMs as it is.
                IncludedMachineUUIDs.Clear()
                IncludedMachineNames.Clear()
                Return True
            End If
            Return False
        End Function


        ''' <summary>
        ''' what happens to a Virtual Machine before a snapshot.
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum eVMActionBeforeSnapshotting
            ''' <summary>
            ''' machine runs smoothly with no action
            ''' </summary>
            ''' <remarks></remarks>
            None

            ''' <summary>
            ''' Machines are shutdown
            ''' </summary>
            ''' <remarks></remarks>
            ShutDown

            ''' <summary>
            ''' deprecated, used Machines are shutdown by force (doesn't seem to exist in later versions of XenServer.
            ''' </summary>
            ''' <remarks></remarks>
            ShutDownWithForce

            ''' <summary>
            ''' Machines are suspended (which one? doesn't matter as they are not used anymore. usually suspends(eSuspend)
            ''' </summary>
            ''' <remarks></remarks>
            Suspend

            ''' <summary>
            ''' machines are paused(not implemented)
            ''' </summary>
            ''' <remarks></remarks>
            Pause
        End Enum


        ''' <summary>
        ''' Contains the info for a VM. may also contain a list of VDIs that should be ignored
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()>
        Public Class VMInfo
            ''' <summary>
            ''' These are public fields, not properties; XmlSerializer still writes them. Each
            ''' instance gets its own empty ExcludedVDIs list.
            ''' </summary>
            Public UUID As String
            Public DisplayName As String
            Public ExcludedVDIs As New List(Of String)
        End Class


    End Class
End Namespace
