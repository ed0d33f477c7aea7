''' <summary>
''' Program-wide helpers of the screens.
''' </summary>
Public NotInheritable Class Globals
    ''' <summary>
    ''' A stable id of this machine, for the licensing's device GUID callback: the system's machine
    ''' id where the OS keeps one (/etc/machine-id), else the hardware UUID the licensing reads.
    ''' </summary>
    Public Shared Function GetWindowsGUIDMethod() As String
        If General.IsLinux() Then
            For Each sFile As String In {"/etc/machine-id", "/var/lib/dbus/machine-id"}
                If IO.File.Exists(sFile) Then
                    Dim sId As String = IO.File.ReadAllText(sFile).Trim()
                    If sId <> "" Then Return sId
                End If
            Next
        End If
        Return Global.Melvevan.Libraries.VelviTia.Licensing.LicensingManager.GetUUID()
    End Function
End Class
