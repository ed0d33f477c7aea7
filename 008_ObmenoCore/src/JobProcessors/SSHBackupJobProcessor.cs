/*
 * Backs up VMs to a share that the remote host mounts over SSH. Before the job, the location is
 * mounted at a fresh /mnt/obmeno-<guid> directory. Each VM processor gets a delegate that reads
 * MountedPath when it is called. After the job the mount is undone and the directory removed.
 */
using System;
using System.Net.Sockets;

using Obmeno.Core.Exceptions;
using Obmeno.Core.Jobs;
using Obmeno.Core.MultiFSBrowser;
using Obmeno.Core.Settings;
using Obmeno.Core.VMProcessors.Backup;
using Obmeno.Core.VMProcessors.Base;

using XenAPI;


namespace Obmeno.Core.JobProcessors;

public class SSHBackupJobProcessor : BaseExportJobProcessor
{
    private string _tmpMountPoint = null;
    private string MountedPath { get; set; }
    /// <summary>
    /// Turns a Windows-style path into UNIX form, so \\srv\share becomes //srv/share.
    /// </summary>
    private string UNIXBackupLocation => _savedLocation.RootPath.Replace(@"\", "/");

    protected override BaseVMExportProcessor VMProcessorFactory(VMInfo oVMInfo)
    {
        return new SSHBackupVMProcessor(m_oJob, oVMInfo, m_oSession, _sshHClient, () => MountedPath, _cancellationTokenSource.Token, _jobLogger);
    }

    protected override void PerformPostJobProcessingTasks()
    {
        KillMount(_tmpMountPoint);
    }

    protected override void PerformPreJobProcessingTasks()
    {
        MountedPath = SetupAccessToBackupPath();
    }

    private string SetupAccessToBackupPath()
    {
        var newFilePath = UNIXBackupLocation;
        _tmpMountPoint = "/mnt/obmeno-" + Guid.NewGuid().ToString();
        // The mount templates of the settings, which the VM processors only copy in later.
        MountPoint.MountNFS = ObmenoCoreSettings.Instance.MountNFS;
        MountPoint.MountCIFS = ObmenoCoreSettings.Instance.MountCIFS;
        MountPoint.MountOther = ObmenoCoreSettings.Instance.MountOther;

        var mountCommand = MountPoint.GetMountCommand(UNIXBackupLocation, _tmpMountPoint,
            _savedLocation.Domain, _savedLocation.Username, _savedLocation.Password, false);
        
        if (string.IsNullOrEmpty(mountCommand))
        {
            // Cleared before throwing so the post-job cleanup skips unmounting; no directory has
            // been created at this point.
            _tmpMountPoint = "";
            throw new NonRecoverableProcessingError($"No Mount command could be determined for the location [{UNIXBackupLocation}]");
        }

        _sshHClient.RunCommand($"mkdir {_tmpMountPoint}");
        // The command built with the last flag true is used only for the log line; the command
        // actually run is the one built with false.
        var secMountCommand = MountPoint.GetMountCommand(UNIXBackupLocation, _tmpMountPoint, _savedLocation.Domain, _savedLocation.Username, _savedLocation.Password, true);
        _jobLogger.Info($"Mounting Backup Location with {secMountCommand}");
        var commandDuo = _sshHClient.RunCommand(mountCommand);
        if (commandDuo.ExitStatus != 0)
        {
            // Undoes the mkdir and clears the field, so the cleanup after the job does not unmount
            // or remove the directory again.
            _sshHClient.RunCommand($"rmdir {_tmpMountPoint}");
            _tmpMountPoint = "";
            throw new NonRecoverableProcessingError("Failed to mount the required location: " + commandDuo.Error);
        }

        // Since newFilePath starts out equal to UNIXBackupLocation, this returns just the mount
        // point, for example /mnt/obmeno-<guid>.
        newFilePath = newFilePath.Replace(UNIXBackupLocation, _tmpMountPoint);
        return newFilePath;
    }

    private void KillMount(string path)
    {
        // A null or empty path means nothing was mounted, so no command is run.
        if (!string.IsNullOrEmpty(path))
        {
            RaiseUpdate("UnMounting Backup Mount", true);
            _sshHClient.RunCommand($"umount {path}");
            _sshHClient.RunCommand($"rmdir {path}");
        }
    }
}
