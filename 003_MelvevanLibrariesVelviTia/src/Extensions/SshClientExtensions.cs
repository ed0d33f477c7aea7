using System;
using System.Collections.Generic;
using System.Linq;
using Renci.SshNet;

namespace Melvevan.Libraries.VelviTia.Extensions
{
    /// <summary>
    /// File housekeeping on the host an SshClient is connected to, through its shell.
    /// </summary>
    public static class SshClientExtensions
    {
        /// <summary>
        /// The full paths of the files directly in the folder whose names match the mask (* and ?).
        /// A folder that does not exist gives an empty list.
        /// </summary>
        public static List<string> GetFiles(this SshClient client, string folder, string mask)
        {
            var cmd = client.RunCommand($"find {Quote(folder.TrimEnd('/') + "/")} -maxdepth 1 -type f -name {Quote(mask)} 2>/dev/null");
            return cmd.Result.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries).Select(f => f.TrimEnd('\r')).ToList();
        }

        /// <summary>
        /// Deletes the file; throws when the host reports a failure.
        /// </summary>
        public static void DeleteFile(this SshClient client, string path)
        {
            var cmd = client.RunCommand("rm -f " + Quote(path));
            if (cmd.ExitStatus != 0)
                throw new ApplicationException($"Could not delete {path}: {cmd.Error}");
        }

        private static string Quote(string value) => "'" + value.Replace("'", @"'\''") + "'";
    }
}
