/*
 * Checks that licence checking refuses a missing file, an expired licence and a file whose expiry
 * was edited by hand, in a fresh per-run data folder chosen before any licence call.
 */
using System;
using System.IO;
using CommonLicensing.Lib;
using Xunit;

namespace Libs.Tests
{
    public class LicenceFileTests
    {
        const string PRODUCT = "Obmeno";

        static LicenceFileTests()
        {
            TestFolder.Use();
            // As the desktop program starts (004 Program.cs).
            LicensingManager.GetDeviceGUIDMethod = Melvevan.Libraries.VelviTia.UI.Globals.GetWindowsGUIDMethod;
        }

        [Fact]
        public void AnAbsentLicenceFileIsRefused()
        {
            // Deleting first makes sure no licence file exists, whatever an earlier test left.
            LicensingManager.DeleteLicense(PRODUCT);

            var lic = LicensingManager.GetLicenseInformation(PRODUCT);

            Assert.False(lic.IsValid);
            Assert.Contains("could Not be found", lic.StatusMessage);
        }

        [Fact]
        public void AnAlteredLicenceFileIsRefused()
        {
            // A licence of this machine that ran out yesterday is refused as expired...
            string text = LicensingManager.CreateLicenseString(PRODUCT, "Name", "Company", "a@b.example",
                LicensingManager.MachineAuthorizationCode(PRODUCT), "SER-1", DateTime.Today.AddDays(-1), "");
            LicensingManager.SaveLicenseData(PRODUCT, text, null);
            var expired = LicensingManager.GetLicenseInformation(PRODUCT);
            Assert.False(expired.IsValid);
            Assert.Contains("Expired", expired.StatusMessage);

            // ...and moving its expiry date on by editing the file does not make it valid.
            var lines = File.ReadAllLines(LicensingManager.GetFullLicenseFileName(PRODUCT));
            // Swaps the text before the first '|' on the seventh line for a whole OLE Automation
            // date a year from today, keeping the rest of the line.
            lines[6] = ((int)DateTime.Today.AddYears(1).ToOADate()) + lines[6].Substring(lines[6].IndexOf('|'));
            File.WriteAllLines(LicensingManager.GetFullLicenseFileName(PRODUCT), lines);

            var altered = LicensingManager.GetLicenseInformation(PRODUCT);
            Assert.False(altered.IsValid);
            // The check reports a mismatch instead of accepting the later date.
            Assert.Contains("Do Not match", altered.StatusMessage);
            // Removes the licence so no later test sees it.
            LicensingManager.DeleteLicense(PRODUCT);
        }
    }
}
