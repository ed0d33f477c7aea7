Module Globals

    'We need some key to encrypt passwords
    Friend Const ENC_KEY As String = "125908-009803498ABEEA3230983235"

    Public Function GetXDeltaEXE() As String
        If Environment.Is64BitOperatingSystem Then
            Return "xdelta3x64.exe"
        Else
            Return "xdelta3.exe"
        End If
    End Function

End Module
