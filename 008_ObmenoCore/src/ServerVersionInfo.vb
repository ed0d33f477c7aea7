' Holds descriptive, licensing and job-count fields for a server, filled directly by callers, and
' renders them as a fixed, column-aligned multi-line text report.
Namespace Obmeno.Core
Public Class ServerVersionInfo
    Public Version As String
    Public CompanyName As String
    Public LegalCopyright As String
    Public LicenseInfo As String
    Public IsLicensed As Boolean?
    Public Id As String
    Public JobCount As Integer
    Public RunningJobs As Integer

    ''' <summary>
    ''' Computed on every read from the OS of the process that evaluates it, so it reflects the host
    ''' running this code.
    ''' </summary>
    ReadOnly Property Platform As String
        Get
            Return Environment.OSVersion.VersionString
        End Get
    End Property

    ''' <summary>
    ''' Null fields concatenate as empty text. IsLicensed is not printed, and the integer counts are
    ''' converted to strings by the &amp; operator.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sVal As New Text.StringBuilder

        sVal.AppendLine("Platform : " & Platform)
        sVal.AppendLine("Server Id : " & Id)
        sVal.AppendLine("Version   : " & Version)
        sVal.AppendLine("Company   : " & CompanyName)
        sVal.AppendLine("Legal     : " & LegalCopyright)
        sVal.AppendLine("License   : " & LicenseInfo)
        sVal.AppendLine("Jobs      : " & JobCount)
        sVal.AppendLine("Running   : " & RunningJobs)

        Return sVal.ToString
    End Function
End Class
End Namespace
