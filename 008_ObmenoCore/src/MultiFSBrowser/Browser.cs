/*
 * Lists and tests file-system locations described by BrowseCredentials, choosing a route by the
 * PathInfo accessibility type. A remote location is reached by having MountPoint mount it on an
 * SSH host under a temporary /mnt/obmeno-<guid> directory. That directory is then listed over a
 * separate SFTP session that uses the same SSH credentials. Everything else is read with System.IO
 * inside a NetworkConnection scope built from the UNC credentials. The test methods record each
 * step's outcome as a TestResult in a shared PathTestResult, in a fixed order, instead of
 * throwing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Obmeno.Core.Models.MultiFSBrowser;
using Renci.SshNet;
using System.IO;
using Renci.SshNet.Common;
using Renci.SshNet.Sftp;
using Melvevan.Libraries.VelviTia.Files;

namespace Obmeno.Core.MultiFSBrowser
{
    public class Browser
    {
        /// <summary>
        /// Run a GetDirectories request against a file system
        /// </summary>
        /// <param name="creds"></param>
        /// <returns></returns>
        public static async Task<FileSystemEntries> BrowseAsync(BrowseCredentials creds)
        {
            // We need this one to test for the location we're connecting to ...
            FileSystemEntries result = new FileSystemEntries();

            result.Info = new PathInfo(creds.Path);
            result.Path = creds.Path;

            // Only Remote goes over SSH; Local, Unknown and any other value fall through to the
            // local listing.
            switch (result.Info.AccessibilityType)
            {
                case AccessibilityTypeEnum.Remote:
                    result.Items = await BrowseRemoteFileSystem(creds);

                    break;
                default:
                    result.Items = await BrowseLocalFileSystem(creds);
                    break;

            }


            return result;
        }

        private static async Task<List<FileSystemEntry>> BrowseRemoteFileSystem(BrowseCredentials creds)
        {
            List<FileSystemEntry> results = new List<FileSystemEntry>();

            // Connect must come before Mount, and the mount must exist before SFTP can list
            // TempMountPoint. Disposing the MountPoint unmounts only if a mount is still marked
            // complete, so after the explicit UnMount below, Dispose does not repeat it.
            using (var mountPoint = new MountPoint(creds))
            {
                mountPoint.Connect();

                mountPoint.Mount();

                using (var sftp = new SftpClient(creds.SSHHost, creds.SSHPort, creds.SSHUserName, creds.SSHPassword))
                {
                    sftp.Connect();

                    // FromAsync wraps SSH.NET's BeginListDirectory/EndListDirectory pair in a
                    // Task; the trailing null passes no per-entry progress callback.
                    var items = await Task.Factory.FromAsync<IEnumerable<ISftpFile>>(
                        (callback, stateObject) => sftp.BeginListDirectory(mountPoint.TempMountPoint, callback, stateObject, null),
                        sftp.EndListDirectory,
                        null);

                    // Keeps only directories and regular files, and drops the "." and ".."
                    // entries.
                    foreach (ISftpFile sFile in items.Where(d=> d.IsDirectory || d.IsRegularFile).Where(d=> d.Name != "." && d.Name != ".."))
                    {
                        FileSystemEntry fsi = new FileSystemEntry();

                        // FullPath joins the caller's original path rather than the temporary
                        // mount directory, so returned paths stay meaningful after the unmount.
                        fsi.FullPath = Path.Combine(creds.Path, sFile.Name);
                        fsi.IsFolder = sFile.IsDirectory;
                        fsi.Name = sFile.Name;
                        fsi.Size = sFile.Attributes.Size;

                        results.Add(fsi);
                    }

                    // If the listing throws, this line is skipped and disposing the MountPoint
                    // performs the unmount instead.
                    mountPoint.UnMount();
                }


            }


            return results;
        }

        /// <summary>
        /// Returns a PathInfo object based on the path
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static PathInfo PathInfo(string path)
        {
            return new PathInfo(path);
        }

        /// <summary>
        /// Run a path test (Is it Network, if we are credentialed, etc)
        /// </summary>
        /// <param name="creds"></param>
        /// <returns></returns>
        public static async Task<PathTestResult> TestPathAsync(BrowseCredentials creds)
        {
            PathInfo pathInfo = new PathInfo(creds.Path);
            PathTestResult result = new PathTestResult();

            // An Unknown path yields one failed test and no connection attempt. The synchronous
            // Local and Remote tests run on the thread pool and fill result in place.
            switch (pathInfo.AccessibilityType)
            {
                case AccessibilityTypeEnum.Unknown:
                    // Not sure what this is ...
                    var unkInfoTest = new TestResult("Valid path supplied for Testing");
                    unkInfoTest.SetResult(false, "The path accessibility could not be determined");
                    result.Tests.Add(unkInfoTest);

                    break;
                case AccessibilityTypeEnum.Local:
                    await Task.Run(() => TestLocalPath(result, creds));

                    break;
                case AccessibilityTypeEnum.Remote:
                    await Task.Run(() => TestRemotePath(result, creds));

                    break;
            }

            return await Task.FromResult(result);
        }

        /// <summary>
        /// Run the tests for a local path
        /// </summary>
        /// <param name="result"></param>
        /// <param name="creds"></param>
        private static void TestLocalPath(PathTestResult result, BrowseCredentials creds)
        {
            // Check accessibility
            var netTest = new TestResult("Network test [" + creds.Path + "]");
            var accessTest = new TestResult("Existence test [" + creds.Path + "]");
            var writeTest = new TestResult("Write test [" + creds.Path + "]");
            var overall = new TestResult("Test Sequence completion [" + creds.Path + "]");
            // All four results are created up front so the finally block can add every one of
            // them, in the same order, whichever step fails. A result whose step was never reached
            // is added without SetResult having been called.
            try
            {
                // If building the NetworkConnection throws, the outer catch records the message on
                // the network test, and the other three tests stay unset.
                using (var net = new NetworkConnection(creds.Path, creds.UNCUserName, creds.UNCPassword, creds.UNCDomain))
                {
                    netTest.SetResult(true, "Success");

                    if(!Directory.Exists(creds.Path))
                    {
                        accessTest.SetResult(false, "Failed to connect to " + creds.Path + ". It may not exist or you may not have permission.");
                    }
                    else
                    {
                        accessTest.SetResult(true, "Success");


                    }


                    // The write test runs even when the existence test failed. It creates and
                    // deletes a TestFolder subdirectory, so any exception from either call becomes
                    // the write test's message.
                    try
                    {
                        var newPath = Path.Combine(creds.Path, "TestFolder");
                        Directory.CreateDirectory(newPath);
                        Directory.Delete(newPath);
                        writeTest.SetResult(true, "Succes");

                    }
                    catch (Exception ex)
                    {
                        writeTest.SetResult(false, ex.Message);
                    }

                    overall.SetResult(true, "All test have been executed");
                }
            }
            catch(Exception ex)
            {
                netTest.SetResult(false, ex.Message);

            }
            finally
            {
                result.Tests.Add(netTest);
                result.Tests.Add(accessTest);
                result.Tests.Add(writeTest);
                result.Tests.Add(overall);
            }

        }

        /// <summary>
        /// Tests the remote path
        /// </summary>
        /// <param name="result"></param>
        /// <param name="creds"></param>
        internal static PathTestResult TestRemotePath(PathTestResult result, BrowseCredentials creds)
        {
            var sshNetTest = new TestResult("Connecting to " + creds.SSHHost + ":" + creds.SSHPort);
            var mountTest = new TestResult("Mounting Remote Directory : " + creds.Path);
            var unmountTest = new TestResult("Un-Mounting Remote Directory");
            var overall = new TestResult("Test Sequence completion");

            // Connect, mount and unmount are each caught separately, so a failed step is recorded
            // and the next one still runs. The outer catch sees only errors from building or
            // disposing the MountPoint, such as GetMountCommand rejecting a LocalDir or UNC path,
            // and records them on the overall result.
            try
            {
                using (var mountPoint = new MountPoint(creds))
                {
                    try
                    {
                        mountPoint.Connect();
                        sshNetTest.SetResult(true, "Success");

                    }
                    catch (Exception ex)
                    {
                        sshNetTest.SetResult(false, ex.Message);
                    }

                    try
                    {
                        // Mount runs mkdir for TempMountPoint, then runs the mount command. On a
                        // nonzero exit status it removes the directory and throws with the
                        // command's error output, which becomes this test's message.
                        mountPoint.Mount();
                        mountTest.SetResult(true, "Success");

                    }
                    catch (Exception ex)
                    {
                        mountTest.SetResult(false, ex.Message);

                    }

                    try
                    {
                        // UnMount does nothing unless Mount succeeded, so after a failed mount
                        // this step still records Success.
                        mountPoint.UnMount();
                        unmountTest.SetResult(true, "Success");

                    }
                    catch (Exception ex)
                    {
                        unmountTest.SetResult(false, ex.Message);
                    }

                }

                overall.SetResult(true, "All test have been executed");
            }
            catch(Exception ex)
            {
                overall.SetResult(false, ex.Message);
            }
            finally
            {
                result.Tests.Add(sshNetTest);
                result.Tests.Add(mountTest);
                result.Tests.Add(unmountTest);
                result.Tests.Add(overall);
            }

            // Returns the same object that was passed in, now with four more tests appended.
            return result;
        }

        /// <summary>
        /// Navigate a path
        /// </summary>
        /// <param name="creds"></param>
        /// <returns></returns>
        internal static async Task<List<FileSystemEntry>> BrowseLocalFileSystem(BrowseCredentials creds)
        {
            // We need this one to test for the location we're connecting to ...
            List<FileSystemEntry> results = new List<FileSystemEntry>();

            // A null or empty path lists drive roots instead of a directory. Drives that are not
            // ready are skipped, because reading their sizes would throw.
            if (string.IsNullOrEmpty(creds.Path))
            {
                foreach (DriveInfo drive in DriveInfo.GetDrives())
                {
                    if (!drive.IsReady)
                        continue;

                    // Size is used space, total minus available: a 500 GB drive with 120 GB free
                    // reports 380 GB.
                    FileSystemEntry fsi = new FileSystemEntry()
                    {
                        FullPath = drive.RootDirectory.FullName,
                        Name = drive.RootDirectory.FullName,
                        Size = drive.TotalSize - drive.AvailableFreeSpace,
                        IsFolder = true
                    };

                    results.Add(fsi);
                }
            }
            else
            {
                // Directories are added before files, each group in the order Directory returns
                // them. Folders carry no Size, while each file's Size is its length in bytes from
                // FileInfo.
                using (var net = new NetworkConnection(creds.Path, creds.UNCUserName, creds.UNCPassword, creds.UNCDomain))
                {
                    foreach (string dir in Directory.GetDirectories(creds.Path))
                    {
                        FileSystemEntry fsi = new FileSystemEntry()
                        {
                            FullPath = dir,
                            Name = Path.GetFileName(dir),
                            IsFolder = true
                        };

                        results.Add(fsi);
                    }

                    foreach (string file in Directory.GetFiles(creds.Path))
                    {
                        FileSystemEntry fsi = new FileSystemEntry()
                        {
                            FullPath = file,
                            Name = Path.GetFileName(file),
                            Size = new FileInfo(file).Length
                        };

                        results.Add(fsi);
                    }
                }
            }
            // All the work above is synchronous; Task.FromResult only adapts the list to the async
            // signature.
            return await Task.FromResult(results);
        }
    }
}
