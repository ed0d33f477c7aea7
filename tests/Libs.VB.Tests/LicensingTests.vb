Imports System.IO
Imports Melvevan.Libraries.VelviTia.Licensing
Imports Xunit

Public Class LicensingTests
    Private Const PRODUCT As String = "Obmeno-Elite"

    ''' <summary>
    ''' This runs once for the class. It points XDG_DATA_HOME at a new temp folder named with a
    ''' 32-digit GUID that has no hyphens, and deletes that folder and its contents when the process
    ''' exits.
    ''' </summary>
    Shared Sub New()
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), "libs-vb-tests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", sRoot)
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Directory.Exists(sRoot) Then Directory.Delete(sRoot, True)
    End Sub

    <Fact>
    Public Sub AnAbsentLicenceFileIsRefused()
        ' Both tests share PRODUCT and the data root, so any licence left by the other test is
        ' removed first.
        LicensingManager.DeleteLicense(PRODUCT)

        Dim oInfo As LicenseInfo = LicensingManager.GetLicenseInformation(PRODUCT)

        Assert.False(oInfo.IsValid)
        ' The match is case-sensitive, so the message must contain this exact casing.
        Assert.Contains("could Not be found", oInfo.StatusMessage)
        Assert.False(cLicensing.IsFullProduct(PRODUCT))
    End Sub

    <Fact>
    Public Sub AnAlteredLicenceFileIsRefused()
        ' A licence of this machine that ran out yesterday is refused as expired...
        Dim sText As String = CommonLicensing.Lib.LicensingManager.CreateLicenseString(PRODUCT, "Name", "Company", "a@b.example",
            LicensingManager.MachineAuthorizationCode(PRODUCT), "SER-1", Date.Today.AddDays(-1), "")
        LicensingManager.SaveLicenseData(PRODUCT, Text.Encoding.Default.GetBytes(sText))
        Dim oExpired As cLicenseInformation = New cLicensing(PRODUCT).GetLicenseInfo()
        Assert.False(oExpired.IsValid)
        Assert.Contains("Expired", oExpired.Message)

        ' ...and moving its expiry date on by editing the file does not make it valid.
        Dim sFile As String = LicensingManager.GetFullLicenseFileName(PRODUCT)
        Dim aLines As String() = File.ReadAllLines(sFile)
        ' Date.Today has no time part, so ToOADate is already a whole day count and CInt only
        ' converts it. The text from the first '|' onward is kept; a line without '|' makes
        ' Substring throw.
        aLines(6) = CInt(Date.Today.AddYears(1).ToOADate()).ToString() & aLines(6).Substring(aLines(6).IndexOf("|"c))
        File.WriteAllLines(sFile, aLines)

        Assert.False(cLicensing.IsFullProduct(PRODUCT))
        ' Refusal must come from the mismatch check rather than from the new date being read as
        ' valid.
        Assert.Contains("Do Not match", LicensingManager.GetLicenseInformation(PRODUCT).StatusMessage)
        ' This leaves no licence behind for the other test.
        LicensingManager.DeleteLicense(PRODUCT)
    End Sub
End Class
