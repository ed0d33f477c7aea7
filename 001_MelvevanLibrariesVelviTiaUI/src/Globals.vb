''' <summary>
''' Program-wide helpers of the screens.
''' </summary>
Public NotInheritable Class Globals
    ''' <summary>
    ''' A stable id of this machine, for the licensing's device GUID callback: the hardware UUID the
    ''' licensing reads.
    ''' </summary>
    Public Shared Function GetWindowsGUIDMethod() As String
        Return Global.Melvevan.Libraries.VelviTia.Licensing.LicensingManager.GetUUID()
    End Function
End Class
