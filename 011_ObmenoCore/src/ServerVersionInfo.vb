Public Class ServerVersionInfo

    Public Version As String
    Public CompanyName As String
    Public LegalCopyright As String
    Public LicenseInfo As String
    Public IsLicensed As Boolean?
    Public Id As String

    Public JobCount As Integer

    ''' <summary>
    ''' Read from the current process's OS on every call rather than stored.
    ''' </summary>
    Public ReadOnly Property Platform As String
        Get
            Return Environment.OSVersion.VersionString
        End Get
    End Property

    ''' <summary>
    ''' JobCount and IsLicensed are not part of this text.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim sb As New System.Text.StringBuilder

        sb.AppendLine("Platform : " + Platform)
        sb.AppendLine("Server Id : " + Id)
        sb.AppendLine("Version   : " + Version)
        sb.AppendLine("Company   : " + CompanyName)
        sb.AppendLine("Legal     : " + LegalCopyright)
        sb.AppendLine("License   : " + LicenseInfo)

        Return sb.ToString

    End Function

End Class
