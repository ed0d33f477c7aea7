/*
 * Lists file system protocols with display descriptions, numbered from 1: CIFS, NFS, Mount,
 * Unknown, SMB and LocalFileSystem take 1 to 6, and HTTP is 7.
 */
namespace Obmeno.Core.Models.MultiFSBrowser
{
    public enum ProtocolTypeEnum
    {
        [System.ComponentModel.Description("Common Internet File System (CIFS)")]
        CIFS = 1,
        [System.ComponentModel.Description("Network File System (NFS)")]
        NFS,
        [System.ComponentModel.Description("Mount Points")]
        Mount,
        [System.ComponentModel.Description("Not Detected")]
        Unknown,
        [System.ComponentModel.Description("Windows SMB")]
        SMB,
        [System.ComponentModel.Description("Local File System")]
        LocalFileSystem,
        /// <summary>
        /// These aliases reuse existing values: SSHFS equals Mount, LocalDir equals LocalFileSystem
        /// and UNC equals SMB.
        /// </summary>
        SSHFS = Mount, LocalDir = LocalFileSystem, UNC = SMB,
        /// <summary>
        /// Without the explicit 7, HTTP would follow UNC and get 6, the same value as
        /// LocalFileSystem.
        /// </summary>
        [System.ComponentModel.Description("HTTP")]
        HTTP = 7
        
    }
}
