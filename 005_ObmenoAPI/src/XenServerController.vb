Imports Melvevan.Libraries.VelviTia.General
Imports System.Web.Http
Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Models

Namespace Obmeno.API
<RoutePrefix("xen")>
Public Class XenServerController
    Inherits BaseObmenoController


#Region " Public Methods "

#Region " HTTP GET Methods "

    ''' <summary>
    ''' Test if xen server detials connect or not, and if the server is XCP/XenServer
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to test</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <param name="iSSHPort">TCP port to connect to server via SSH</param>
    ''' <param name="sSSHUsername">username to connect to server via SSH at <paramref name="sServer"/></param>
    ''' <param name="sSSHPassword">password for <paramref name="sSSHUsername"/></param>
    ''' <returns>XenServerTestResult that indicates connected/not and if the server is XCP/XenServer</returns>
    <HttpGet, Route("testxenserver")>
    Public Function TestXenServer(<FromUri(Name:="server")> sServer As String,
                                  <FromUri(Name:="port")> iPort As Integer,
                                  <FromUri(Name:="username")> sUsername As String,
                                  <FromUri(Name:="password")> sPassword As String,
                                  <FromUri(Name:="sshport")> iSSHPort As Integer,
                                  <FromUri(Name:="sshusername")> sSSHUsername As String,
                                  <FromUri(Name:="sshpassword")> sSSHPassword As String) As XenServerTestResult
        Trace()
        Return ServerTools.TestServer(sServer, iPort, sUsername, sPassword, iSSHPort, sSSHUsername, sSSHPassword)
    End Function

    ''' <summary>
    ''' Get list of the pool slaves so that we can try and connect to them if pool master is not avalible
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to test</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <returns></returns>
    <HttpGet, Route("getpoolslaves")>
    Public Function GetPoolSlaves(<FromUri(Name:="server")> sServer As String,
                                  <FromUri(Name:="port")> iPort As Integer,
                                  <FromUri(Name:="username")> sUsername As String,
                                  <FromUri(Name:="password")> sPassword As String) As List(Of String)
        Trace()
        Return ServerTools.GetPoolSlaves(sServer, iPort, sUsername, sPassword)
    End Function

    ''' <summary>
    ''' Checks if obmeno can mount the backup locaiton
    ''' </summary>
    ''' <param name="sServer">For SMB/CIFS this is the server to connect to</param>
    ''' <param name="iSSHPort">TCP port for SSH connection</param>
    ''' <param name="sSSHUsername">SSH username for this connection</param>
    ''' <param name="sSSHPassword">SSH password for username</param>
    ''' <param name="iLocationType">Type of backup location</param>
    ''' <param name="sLocationUserName">Username for location</param>
    ''' <param name="sLocationPassword">Password<paramref name="sLocationUserName"></paramref></param>
    ''' <param name="sLocation">Full path to retreve the backups from</param>
    ''' <returns>XenServerTestResult that indicates connected/not and if the server is XCP/XenServer</returns>
    <HttpGet, Route("testmount")>
    Public Function TestMount(<FromUri(Name:="server")> sServer As String,
                              <FromUri(Name:="sshport")> iSSHPort As Integer,
                              <FromUri(Name:="sshusername")> sSSHUsername As String,
                              <FromUri(Name:="sshpassword")> sSSHPassword As String,
                              <FromUri(Name:="type")> iLocationType As Integer,
                              <FromUri(Name:="pathusername")> sLocationUserName As String,
                              <FromUri(Name:="pathpassword")> sLocationPassword As String,
                              <FromUri(Name:="path")> sLocation As String) As XenServerTestResult
        Trace()

        Return ServerTools.MountTest(iLocationType, sServer, iSSHPort, sSSHUsername, sSSHPassword, sLocationUserName, sLocationPassword, sLocation)
    End Function

    ''' <summary>
    ''' Retrieve list of all SRs, optionally on a specific host/pool member
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to lookup SRs on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <param name="sForHostUUID">Optional UUID to show SRs only on a specific Pool member</param>
    ''' <returns>List of SRItem's on the XenServer</returns>
    <HttpGet, Route("listsrs")>
    Public Function ListSRs(<FromUri(Name:="server")> sServer As String,
                            <FromUri(Name:="port")> iPort As Integer,
                            <FromUri(Name:="username")> sUsername As String,
                            <FromUri(Name:="password")> sPassword As String,
                            <FromUri(Name:="forhostuuid")> sForHostUUID As String) As List(Of SRItem)
        Trace()

        Return PerformOnSession(sServer, iPort, sUsername, sPassword,
                        Function(s As XenAPI.Session) As List(Of SRItem)
                            Dim lstSrs As New List(Of SRItem)

                            For Each kvpHost As KeyValuePair(Of XenAPI.XenRef(Of XenAPI.Host), XenAPI.Host) In XenAPI.Host.get_all_records(s)

                                If sForHostUUID <> "" AndAlso kvpHost.Value.uuid <> sForHostUUID Then Continue For

                                Dim oHost As XenAPI.Host = kvpHost.Value
                                For Each oPBDRef As XenAPI.XenRef(Of XenAPI.PBD) In oHost.PBDs
                                    Dim oPBD As XenAPI.PBD = XenAPI.PBD.get_record(s, oPBDRef)
                                    Dim oSR As XenAPI.SR = XenAPI.SR.get_record(s, oPBD.SR.opaque_ref)

                                    Select Case oSR.type
                                        Case "iso", "udev"
                                            Continue For
                                    End Select

                                    Dim oSRItem As New SRItem
                                    oSRItem.Name = oSR.name_label
                                    oSRItem.Host = oHost.name_label
                                    oSRItem.PhysicalSize = oSR.physical_size
                                    oSRItem.PhysicalUtilisation = oSR.physical_utilisation
                                    oSRItem.Type = oSR.type
                                    oSRItem.UUID = oSR.uuid

                                    lstSrs.Add(oSRItem)
                                Next
                            Next
                            Return lstSrs
                        End Function)
    End Function

    ''' <summary>
    ''' Lists all available VMs on a XenServer
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to lookup VMs on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <returns>List of VMItems</returns>
    <HttpGet, Route("listvms")>
    Public Function ListVMs(<FromUri(Name:="server")> sServer As String,
                        <FromUri(Name:="port")> iPort As Integer,
                        <FromUri(Name:="username")> sUsername As String,
                        <FromUri(Name:="password")> sPassword As String) As List(Of VMItem)
        Trace()
        Return PerformOnSession(sServer, iPort, sUsername, sPassword,
                        Function(s As XenAPI.Session) As List(Of VMItem)
                            Dim kvpVMs As Dictionary(Of XenAPI.XenRef(Of XenAPI.VM), XenAPI.VM) = XenAPI.VM.get_all_records(s)
                            Dim lstVMs As New List(Of VMItem)

                            For Each kvpVM As KeyValuePair(Of XenAPI.XenRef(Of XenAPI.VM), XenAPI.VM) In kvpVMs
                                Dim oVM As XenAPI.VM = kvpVM.Value
                                oVM.opaque_ref = kvpVM.Key
                                If oVM.is_control_domain OrElse oVM.is_a_snapshot Then Continue For
                                Dim oVmItem As VMItem = VMItem.Create(oVM)
                                lstVMs.Add(oVmItem)
                            Next

                            Return lstVMs
                        End Function)
    End Function

    ''' <summary>
    ''' List all networks on XenServer
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to lookup networks on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <returns>List of NetworkItems</returns>
    <HttpGet, Route("listnetworks")>
    Public Function ListNetworks(<FromUri(Name:="server")> sServer As String,
                            <FromUri(Name:="port")> iPort As Integer,
                            <FromUri(Name:="username")> sUsername As String,
                            <FromUri(Name:="password")> sPassword As String) As List(Of NetworkItem)
        Trace()
        Return PerformOnSession(sServer, iPort, sUsername, sPassword,
                        Function(s As XenAPI.Session) As List(Of NetworkItem)
                            Dim kvpNetworks As Dictionary(Of XenAPI.XenRef(Of XenAPI.Network), XenAPI.Network) = XenAPI.Network.get_all_records(s)

                            Return kvpNetworks.Values.Select(Function(n) New NetworkItem With {.DisplayName = n.name_label, .UUID = n.uuid}).ToList
                        End Function)
    End Function

    ''' <summary>
    ''' List all networks attached to a VMItem on a Xenserver
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to lookup VM networks on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <param name="sVMRef">Reference of VM to work on</param>
    ''' <returns>List of NetworkItem</returns>
    <HttpGet, Route("listvmnetworks")>
    Public Function ListVMNetworks(<FromUri(Name:="server")> sServer As String,
                                   <FromUri(Name:="port")> iPort As Integer,
                                   <FromUri(Name:="username")> sUsername As String,
                                   <FromUri(Name:="password")> sPassword As String,
                                   <FromUri(Name:="vmref")> sVMRef As String) As List(Of NetworkItem)
        Trace()

        Return PerformOnSession(sServer, iPort, sUsername, sPassword,
                        Function(s As XenAPI.Session) As List(Of NetworkItem)
                            Dim lstNetworks As New List(Of NetworkItem)

                            Dim oVM As XenAPI.VM = XenAPI.VM.get_record(s, sVMRef)
                            For Each oVifRef As XenAPI.XenRef(Of XenAPI.VIF) In oVM.VIFs
                                Dim oVif As XenAPI.VIF = XenAPI.VIF.get_record(s, oVifRef)
                                Dim oNetwork As XenAPI.Network = XenAPI.Network.get_record(s, oVif.network)
                                lstNetworks.Add(New NetworkItem With {.DisplayName = oNetwork.name_label,
                                                                      .UUID = oNetwork.uuid})

                            Next
                            Return lstNetworks.ToList
                        End Function)
    End Function

    ''' <summary>
    ''' Get list of VBDs and VDIs attached to a VMItem on a XenServer, that are not snapshots
    ''' </summary>
    ''' <param name="oVMItem">VM to lookup, Excluded VDI names are expected to be in ExcludedVDIs property</param>
    ''' <param name="sServer">Server/Pool master to lookup VM networks on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <returns>List of List VBDItems - check each VBDs VDI if it is excluded using we the Excluded property</returns>
    <HttpPost, Route("getvbditems")>
    Public Function GetVBDItems(<FromBody> oVMItem As VMItem,
                                <FromUri(Name:="server")> sServer As String,
                                <FromUri(Name:="port")> iPort As Integer,
                                <FromUri(Name:="username")> sUsername As String,
                                <FromUri(Name:="password")> sPassword As String) As List(Of VBDItem)
        Trace()

        Return PerformOnSession(sServer, iPort, sUsername, sPassword,
                        Function(s As XenAPI.Session) As List(Of VBDItem)
                            Dim lstVBDs As New List(Of VBDItem)
                            For Each oVBDRef As XenAPI.XenRef(Of XenAPI.VBD) In XenAPI.VM.get_VBDs(s, oVMItem.Ref)
                                Dim oVBD As XenAPI.VBD = XenAPI.VBD.get_record(s, oVBDRef)
                                oVBD.opaque_ref = oVBDRef
                                If oVBD.type <> XenAPI.vbd_type.Disk OrElse XenAPI.Helper.IsNullOrEmptyOpaqueRef(oVBD.VDI) Then Continue For

                                Dim oVDI As XenAPI.VDI = XenAPI.VDI.get_record(s, oVBD.VDI)
                                oVDI.opaque_ref = oVBD.VDI
                                If oVDI.is_a_snapshot Then Continue For

                                Dim oVBDItem As VBDItem = VBDItem.Create(oVBD, oVDI)
                                oVBDItem.Excluded = oVMItem.ExcludedVDIs IsNot Nothing AndAlso oVMItem.ExcludedVDIs.Contains(oVDI.uuid)
                                lstVBDs.Add(oVBDItem)
                            Next
                            Return lstVBDs
                        End Function)
    End Function

    ''' <summary>
    ''' Mounts a midway mount point on a XenServer so that user can browse for backup path
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to mount lookup VM networks on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <param name="iSSHPort">TCP port to draw SSH connection for mounting</param>
    ''' <param name="sSSHUsername">username for <paramref name="iSSHPort"/> for SSH Connection</param>
    ''' <param name="sSSHPassword">password for <paramref name="sSSHUsername"/></param>
    ''' <returns>List of MountPointInfo describing type and mount path</returns>
    <HttpGet, Route("getmountpointpaths")>
    Public Function GetMountPointPaths(<FromUri(Name:="server")> sServer As String,
                            <FromUri(Name:="port")> iPort As Integer,
                            <FromUri(Name:="username")> sUsername As String,
                            <FromUri(Name:="password")> sPassword As String,
                            <FromUri(Name:="sshport")> iSSHPort As Integer,
                            <FromUri(Name:="sshusername")> sSSHUsername As String,
                            <FromUri(Name:="sshpassword")> sSSHPassword As String) As List(Of MountPointInfo)
        Trace()
        Return PerformOnSession(sServer, iPort, sUsername, sPassword, Function(s) ServerTools.GetMountPointPaths(s, sServer, iSSHPort, sSSHUsername, sSSHPassword))
    End Function

    ''' <summary>
    ''' Safely start back up VM
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to lookup VM networks on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <param name="sVMRef">Reference of VM to work on</param>
    ''' <param name="bThrowOnError">Indicates if we rethrow errors that are not XenServer failures</param>
    ''' <returns>True if started or already running, False on other errors</returns>
    <HttpGet, Route("safestart")>
    Public Function SafeStart(<FromUri(Name:="server")> sServer As String,
                              <FromUri(Name:="port")> iPort As Integer,
                              <FromUri(Name:="username")> sUsername As String,
                              <FromUri(Name:="password")> sPassword As String,
                              <FromUri(Name:="vmref")> sVMRef As String,
                              <FromUri(Name:="throw")> bThrowOnError As Boolean) As Boolean

        Dim bResult As Boolean
        Try
            bResult = PerformOnSession(sServer, iPort, sUsername, sPassword,
                                    Function(s As XenAPI.Session) As Boolean
                                        XenAPI.VM.start(s, sVMRef, False, False)
                                        Return True
                                    End Function)
        Catch ex As XenAPI.Failure
            bResult = ex.ErrorDescription(0) = "VM_BAD_POWER_STATE" AndAlso ex.ErrorDescription.Last = "running" 'Just ignore, the VM might already be started
        Catch ex As Exception
            If bThrowOnError Then Throw ex
        End Try
        Return bResult
    End Function

#End Region

#Region " HTTP POST Methods "

    ''' <summary>
    ''' Set the VIFs (network links) for a restored VM
    ''' </summary>
    ''' <param name="sServer">Server/Pool master to lookup VM networks on</param>
    ''' <param name="iPort">TCP port to connect to server on, usually 443</param>
    ''' <param name="sUsername">Username to connenct with</param>
    ''' <param name="sPassword">Password for username</param>
    ''' <param name="sRestoredVMRef">Restored VM to work on</param>
    ''' <param name="lstMapping">Networks from the backup to map to</param>
    ''' <returns></returns>
    <HttpPost, Route("setvifs")>
    Public Function SetVIFs(<FromUri(Name:="server")> sServer As String,
                            <FromUri(Name:="port")> iPort As Integer,
                            <FromUri(Name:="username")> sUsername As String,
                            <FromUri(Name:="password")> sPassword As String,
                            <FromUri(Name:="vmref")> sRestoredVMRef As String,
                            <FromBody> lstMapping As List(Of Jobs.NetworkMapping)) As Boolean
        Trace()
        Return PerformOnSession(sServer, iPort, sUsername, sPassword,
                        Function(s As XenAPI.Session) As Boolean

                            If lstMapping.Count > 0 Then
                                For Each oVIFRef As XenAPI.XenRef(Of XenAPI.VIF) In XenAPI.VM.get_VIFs(s, sRestoredVMRef)
                                    Dim oVIF As XenAPI.VIF = XenAPI.VIF.get_record(s, oVIFRef)
                                    Dim oNetwork As XenAPI.Network = XenAPI.Network.get_record(s, oVIF.network)

                                    Dim oMapping As Jobs.NetworkMapping = lstMapping.FirstOrDefault(Function(n) n.SrcNetworkUUID = oNetwork.uuid)
                                    If IsNothing(oMapping) = False Then
                                        If oNetwork.uuid <> oMapping.DestNetworkUUID Then
                                            oVIF.network = XenAPI.Network.get_by_uuid(s, oMapping.DestNetworkUUID)
                                            XenAPI.VIF.destroy(s, oVIFRef)
                                            XenAPI.VIF.create(s, oVIF)
                                        End If
                                    End If
                                Next
                            End If
                            Return True
                        End Function)

    End Function

#End Region

#End Region

#Region " Private Methods "

    Private Function PerformOnSession(Of T)(sServer As String, iPort As Integer, sUsername As String, sPassword As String, fAction As PerformOnSession_Delegate(Of T)) As T

        Dim oSession As XenAPI.Session = Nothing
        Dim oResult As T = Nothing
        Try
            oSession = New XenAPI.Session(sServer, iPort)
            oSession.login_with_password(sUsername, sPassword)

            oResult = fAction(oSession)
        Finally
            If IsNothing(oSession) = False Then oSession.logout()
        End Try
        Return oResult
    End Function

    Private Delegate Function PerformOnSession_Delegate(Of T)(oSession As XenAPI.Session) As T

#End Region

End Class
End Namespace
