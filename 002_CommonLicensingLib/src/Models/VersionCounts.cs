/*
 * Pairs a version string with its count, as returned by VersionCounts.
 */
namespace CommonLicensing.Lib.Models
{
    public class VersionCounts
    {
        public string Version { get; set; }
        public int Count { get; set; }
    }
}
