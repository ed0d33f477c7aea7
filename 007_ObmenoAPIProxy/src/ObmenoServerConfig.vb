Namespace Global.Obmeno.Core
''' <summary>
''' An Obmeno API server that the desktop program works with: where its Web API listens (Host,
''' Port), and what the last check of it found (RemoteJobsProxy.ResolveServerDetailsAsync). Where
''' a proxy is given Nothing instead, it works on this machine, in-process (ProxyFactory).
''' </summary>
Public Class ObmenoServerConfig

    ''' <summary>
    ''' The image that the server lists show for the server.
    ''' </summary>
    Public Enum ImageIndexes
        Connected = 0
        NotConnected = 1
    End Enum

    Public Property Host As String
    Public Property Port As Integer

    Public Property LastTested As Date
    Public Property Version As String
    Public Property JobCount As Integer?
    Public Property LicenseInfo As String
    Public Property IsLicensed As Boolean?
    Public Property ErrorMessage As String
    Public Property ImageIndex As ImageIndexes = ImageIndexes.NotConnected

    Public Sub SetLastTested(dtValue As Date)
        LastTested = dtValue
    End Sub

    Public Sub SetVersion(sValue As String)
        Version = sValue
    End Sub

    Public Sub SetJobCount(iValue As Integer?)
        JobCount = iValue
    End Sub

    Public Sub SetLicenseInfo(sValue As String)
        LicenseInfo = sValue
    End Sub

    Public Sub SetIsLicensed(bValue As Boolean?)
        IsLicensed = bValue
    End Sub

    Public Sub SetErrorMessage(sValue As String)
        ErrorMessage = sValue
    End Sub

    Public Sub SetImageIndex(eValue As ImageIndexes)
        ImageIndex = eValue
    End Sub

End Class
End Namespace
