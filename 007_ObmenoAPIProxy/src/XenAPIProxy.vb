Imports Obmeno.Core
Imports Obmeno.Core.Jobs
Imports Obmeno.Core.Models
''' <summary>
''' Exposes XenServer operations that each run either through a remote HTTP API or directly on a
''' local XenServerController, chosen per call by the inherited UseRemoteAPI flag; both paths take
''' the same arguments and return the same result types.
''' </summary>
Public Class XenAPIProxy
    Inherits BaseAPIProxy


    ''' <summary>
    ''' Local controller used whenever UseRemoteAPI is false; it is created in the constructor even
    ''' when calls go remote, so it is never Nothing.
    ''' </summary>
    Private m_oServer As XenServerController

    ''' <summary>
    ''' Overrides the base class's route prefix; the relative URIs built below, such as
    ''' "listvms/?...", do not include it themselves.
    ''' </summary>
    Protected Overrides ReadOnly Property RoutePrefix As String
        Get
            Return "xen"
        End Get
    End Property

    Public Sub New(oObmenoServerConfig As ObmenoServerConfig)
        MyBase.New(oObmenoServerConfig, Nothing)

        m_oServer = New XenServerController()
    End Sub

    ''' <summary>
    ''' Percent-encodes a value so characters such as &amp; or = inside passwords or paths cannot
    ''' split the query, e.g. "p&amp;w=1" becomes "p%26w%3D1"; Nothing becomes an empty string,
    ''' giving an empty parameter such as "forhostuuid=".
    ''' </summary>
    Private Shared Function EncodeQueryValue(sValue As String) As String
        If (sValue Is Nothing) Then
            Return String.Empty
        End If
        Return Uri.EscapeDataString(sValue)
    End Function

    ''' <summary>
    ''' Checks the XenServer API login and the SSH login in one call; in remote mode the seven
    ''' values become query parameters, with the integer ports inserted unencoded since their text
    ''' holds only digits and an optional minus sign.
    ''' </summary>
    Public Function TestXenServer(sServer As String, iPort As Integer, sUsername As String, sPassword As String, iSSHPort As Integer, sSSHUsername As String, sSSHPassword As String) As XenServerTestResult
        If (UseRemoteAPI) Then
            Dim sURI As String = "testxenserver/?server={0}&port={1}&username={2}&password={3}&sshport={4}&sshusername={5}&sshpassword={6}"
            Return GetAPIObject(Of XenServerTestResult)(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword), iSSHPort, EncodeQueryValue(sSSHUsername), EncodeQueryValue(sSSHPassword)))
        Else
            Return m_oServer.TestXenServer(sServer, iPort, sUsername, sPassword, iSSHPort, sSSHUsername, sSSHPassword)
        End If

    End Function

    ''' <summary>
    ''' Returns the pool slaves as a list of strings, taken from the remote endpoint or the local
    ''' controller.
    ''' </summary>
    Public Function GetPoolSlaves(sServer As String, iPort As Integer, sUsername As String, sPassword As String) As List(Of String)

        If (UseRemoteAPI) Then
            Dim sURI As String = "getpoolslaves/?server={0}&port={1}&username={2}&password={3}"
            Return GetAPIObject(Of List(Of String))(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword)))
        Else
            Return m_oServer.GetPoolSlaves(sServer, iPort, sUsername, sPassword)
        End If

    End Function


    ''' <summary>
    ''' sForHostUUID is encoded like the other strings, so Nothing is sent remotely as an empty
    ''' forhostuuid parameter, while the local path receives Nothing unchanged.
    ''' </summary>
    Public Function ListSRs(sServer As String, iPort As Integer, sUsername As String, sPassword As String, sForHostUUID As String) As List(Of Obmeno.Core.Models.SRItem)
        If (UseRemoteAPI) Then
            Dim sURI As String = "listsrs/?server={0}&port={1}&username={2}&password={3}&forhostuuid={4}"
            Return GetAPIObject(Of List(Of SRItem))(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword), EncodeQueryValue(sForHostUUID)))
        Else
            Return m_oServer.ListSRs(sServer, iPort, sUsername, sPassword, sForHostUUID)
        End If
    End Function

    Public Function ListVMs(sServer As String, iPort As Integer, sUsername As String, sPassword As String) As List(Of Obmeno.Core.Models.VMItem)
        If (UseRemoteAPI) Then
            Dim sURI As String = "listvms/?server={0}&port={1}&username={2}&password={3}"
            Return GetAPIObject(Of List(Of VMItem))(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword)))
        Else
            Return m_oServer.ListVMs(sServer, iPort, sUsername, sPassword)
        End If
    End Function

    Public Function ListNetworks(sServer As String, iPort As Integer, sUsername As String, sPassword As String) As List(Of Obmeno.Core.Models.NetworkItem)
        If (UseRemoteAPI) Then
            Dim sURI As String = "listnetworks/?server={0}&port={1}&username={2}&password={3}"
            Return GetAPIObject(Of List(Of NetworkItem))(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword)))
        Else
            Return m_oServer.ListNetworks(sServer, iPort, sUsername, sPassword)
        End If
    End Function

    ''' <summary>
    ''' Overload distinguished by sVMRef: unlike the four-argument ListNetworks, it calls the
    ''' "listvmnetworks" endpoint or the controller's ListVMNetworks, so the two overloads reach
    ''' different operations.
    ''' </summary>
    Public Function ListNetworks(sServer As String, iPort As Integer, sUsername As String, sPassword As String, sVMRef As String) As List(Of Obmeno.Core.Models.NetworkItem)
        If (UseRemoteAPI) Then
            Dim sURI As String = "listvmnetworks/?server={0}&port={1}&username={2}&password={3}&vmref={4}"
            Return GetAPIObject(Of List(Of NetworkItem))(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword), EncodeQueryValue(sVMRef)))
        Else
            Return m_oServer.ListVMNetworks(sServer, iPort, sUsername, sPassword, sVMRef)
        End If
    End Function


    ''' <summary>
    ''' In remote mode the VM item travels as the POST body, typed by the first generic argument
    ''' VMItem, while the connection details stay in the URI; the second generic argument, the VBD
    ''' list, is the response type.
    ''' </summary>
    Public Function GetVBDItems(oVMItem As Obmeno.Core.Models.VMItem, sServer As String, iPort As Integer, sUsername As String, sPassword As String) As List(Of Obmeno.Core.Models.VBDItem)
        If (UseRemoteAPI) Then
            Dim sURI As String = "getvbditems/?server={0}&port={1}&username={2}&password={3}"
            Dim lstVBDs As List(Of Obmeno.Core.Models.VBDItem)
            lstVBDs = PostAPIObject(Of VMItem, List(Of Obmeno.Core.Models.VBDItem))(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword)), oVMItem)
            Return lstVBDs
        Else
            Return m_oServer.GetVBDItems(oVMItem, sServer, iPort, sUsername, sPassword)
        End If
    End Function

    ''' <summary>
    ''' Needs both API and SSH credentials, sent exactly as in TestXenServer.
    ''' </summary>
    Public Function GetMountPointPaths(sServer As String, iPort As Integer, sUsername As String, sPassword As String, iSSHPort As Integer, sSSHUsername As String, sSSHPassword As String) As List(Of Core.Models.MountPointInfo)
        If (UseRemoteAPI) Then
            Dim sURI As String = "getmountpointpaths/?server={0}&port={1}&username={2}&password={3}&sshport={4}&sshusername={5}&sshpassword={6}"
            Dim lstMPPs As List(Of Obmeno.Core.Models.MountPointInfo)

            lstMPPs = GetAPIObject(Of List(Of MountPointInfo))(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword), iSSHPort, EncodeQueryValue(sSSHUsername), EncodeQueryValue(sSSHPassword)))
            Return lstMPPs
        Else
            Return m_oServer.GetMountPointPaths(sServer, iPort, sUsername, sPassword, iSSHPort, sSSHUsername, sSSHPassword)
        End If
    End Function

    ''' <summary>
    ''' Unlike the other calls it takes no API port or API credentials, only the SSH login plus the
    ''' backup location and that location's own credentials; it reports through the same
    ''' XenServerTestResult type as TestXenServer.
    ''' </summary>
    Public Function MountTest(sServer As String, iSSHPort As Integer, sSSHUsername As String, sSSHPassword As String, eLocationType As BackupSettings.eLocationType,
                              sLocationUserName As String, sLocationPassword As String, sLocation As String) As XenServerTestResult

        If (UseRemoteAPI) Then
            Dim sURI As String = "testmount/?server={0}&sshport={1}&sshusername={2}&sshpassword={3}&type={4}&pathusername={5}&pathpassword={6}&path={7}"
            ' The location type is sent as its underlying integer via CInt, so the remote side
            ' must map the number back to the same BackupSettings.eLocationType member; changing
            ' that enum's numeric values changes what is sent.
            Return GetAPIObject(Of XenServerTestResult)(String.Format(sURI, EncodeQueryValue(sServer), iSSHPort, EncodeQueryValue(sSSHUsername), EncodeQueryValue(sSSHPassword), CInt(eLocationType), EncodeQueryValue(sLocationUserName), EncodeQueryValue(sLocationPassword), EncodeQueryValue(sLocation)))
        Else
            Return m_oServer.TestMount(sServer, iSSHPort, sSSHUsername, sSSHPassword, eLocationType, sLocationUserName, sLocationPassword, sLocation)
        End If
    End Function

    ''' <summary>
    ''' Applies a network mapping to the VM given by sRestoredVMRef; remotely the mapping list is
    ''' POSTed as the body and the endpoint's Boolean reply is returned.
    ''' </summary>
    Public Function SetVIFs(sServer As String, iPort As Integer, sUsername As String, sPassword As String, sRestoredVMRef As String, lstMapping As List(Of Jobs.NetworkMapping)) As Boolean
        If (UseRemoteAPI) Then
            Dim sURI As String = "setvifs/?server={0}&port={1}&username={2}&password={3}&vmref={4}"
            Return PostAPIObject(Of List(Of Jobs.NetworkMapping), Boolean)(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword), EncodeQueryValue(sRestoredVMRef)), lstMapping)
        Else
            Return m_oServer.SetVIFs(sServer, iPort, sUsername, sPassword, sRestoredVMRef, lstMapping)
        End If
    End Function

    Public Function SafeStart(sServer As String, iPort As Integer, sUsername As String, sPassword As String, sVMRef As String, bThrowOnError As Boolean) As Boolean
        If (UseRemoteAPI) Then
            Dim sURI As String = "safestart/?server={0}&port={1}&username={2}&password={3}&vmref={4}&throw={5}"
            ' Goes through MakeAPICall instead of GetAPIObject and returns its result as the
            ' Boolean; bThrowOnError is written by String.Format as "True" or "False" in the throw
            ' parameter.
            Return MakeAPICall(String.Format(sURI, EncodeQueryValue(sServer), iPort, EncodeQueryValue(sUsername), EncodeQueryValue(sPassword), EncodeQueryValue(sVMRef), bThrowOnError))
        Else
            Return m_oServer.SafeStart(sServer, iPort, sUsername, sPassword, sVMRef, bThrowOnError)
        End If
    End Function

End Class
