/*
 * Classifies a path string in two ways: as local, remote or unknown to this host, and by protocol.
 * GetProtocolType first calls GetAccessibilityType and then refines that answer. The path
 * constructor stores both results, and the parameterless one leaves both Unknown.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using System;
using System.Linq;

namespace Obmeno.Core.Models.MultiFSBrowser
{
    public class PathInfo
    {
        public PathInfo()
        {
            AccessibilityType = AccessibilityTypeEnum.Unknown;
            Protocol = ProtocolTypeEnum.Unknown;
        }

        public PathInfo(string path)
        {
            AccessibilityType = GetAccessibilityType(path);
            Protocol = GetProtocolType(path);
        }

        public AccessibilityTypeEnum AccessibilityType { get; set; }

        public ProtocolTypeEnum Protocol { get; set; }
        public string AccessibilityTypeName
        { get => AccessibilityType.GetDescription(); }
        public string ProtocolName { get => Protocol.GetDescription(); }

        /// <summary>
        /// The result depends on the host's separator, so the same string can be classified
        /// differently on Windows and on Unix; a null or empty path is Unknown.
        /// </summary>
        public static AccessibilityTypeEnum GetAccessibilityType(string path)
        {
            if (string.IsNullOrEmpty(path)) return AccessibilityTypeEnum.Unknown;
            var separatorChar = System.IO.Path.DirectorySeparatorChar;
            var separator = separatorChar.ToString();
            //windows host
            if (separator == "\\")
            {
                if (path.StartsWith(@"\\")) return AccessibilityTypeEnum.Local; // windows shared folder
                if (path.Contains(@":\")) return AccessibilityTypeEnum.Local;//eg C:\temp

                if (path.StartsWith(@"\")) return AccessibilityTypeEnum.Unknown; // \temp without a drive

                // Any other path on Windows, such as server:/export, counts as Remote.
                return AccessibilityTypeEnum.Remote;
            }
            else
            {
                if (path.StartsWith(@"\")) return AccessibilityTypeEnum.Unknown; // \temp but on a unix based machine
                if (path.StartsWith("//")) return AccessibilityTypeEnum.Remote; // //server/share, a CIFS share
                if (path.StartsWith("/")) return AccessibilityTypeEnum.Local;
                // Any other Unix path, such as server:/export, counts as Remote.
                return AccessibilityTypeEnum.Remote;
            }
        }

        public static ProtocolTypeEnum GetProtocolType(string path)
        {
            var type = GetAccessibilityType(path);
            switch (type)
            {
                case AccessibilityTypeEnum.Remote:
                    // For a remote path, //server/share is CIFS, a path containing :/ is NFS, and
                    // anything else, such as data/share, is Mount.
                    if (path.StartsWith(@"//")) return ProtocolTypeEnum.CIFS;
                    if (path.Contains(":/")) return ProtocolTypeEnum.NFS;
                    return ProtocolTypeEnum.Mount;

                case AccessibilityTypeEnum.Local:
                    // A \\server\share path gives SMB. This case arises only on Windows, because
                    // on Unix a leading backslash is Unknown.
                    if (path.StartsWith(@"\\")) return ProtocolTypeEnum.SMB;
                    return ProtocolTypeEnum.LocalFileSystem;

            }
            // Reached for Unknown, which includes null or empty paths.
            return ProtocolTypeEnum.Unknown;
        }
    }
}
