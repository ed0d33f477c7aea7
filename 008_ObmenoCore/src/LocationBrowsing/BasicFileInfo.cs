/*
 * Plain mutable record of one browsed entry: names, kind flags and length, none of them set or
 * checked here.
 */
namespace Obmeno.Core.LocationBrowsing
{
    public class BasicFileInfo
    {
        public string Name { get; set; }
        public string FullName { get; set;  }
        public bool IsDirectory { get; set; }
        public bool IsDrive { get; set; }
        public bool IsRegularFile { get; set; }
        public long Length { get; set; }
        public string DisplayName { get; set; }
    }
}
