/*
 * Restores a backed-up VM onto a XenServer host through three processors that share
 * BaseVMRestoreProcessor. Each one overrides InternalRestoreMachineAsync to stream an XVA image to
 * the host's VM import URL, check the resulting XenAPI task, and pass it to
 * PerformRestoreFinalization. The differential processor reads zip archives locally: it imports
 * the "xva" entry of a .x2m master, then writes each disk entry of a .x2d file into the matching
 * VDI. The SSH processor mounts the backup location on the server, decompresses there with gunzip
 * or tar, and has the server push the file with curl. The standard processor runs locally, first
 * merging a differential file with its master through xdelta into a temp file. All three log the
 * failure and return null instead of throwing, and their finally blocks release zips, temp files,
 * mounts and pre-existing machines.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using Melvevan.Libraries.VelviTia;
using Ionic.Crc;
using Ionic.Zip;
using Newtonsoft.Json;
using Renci.SshNet;
using XenAPI;
using Obmeno.Core.Artifacts;
using ObmenoStandardFile = Obmeno.Core.ObmenoFiles.ObmenoStandardFile;
using Obmeno.Core.Exceptions;
using Obmeno.Core.Jobs;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.MultiFSBrowser;
using Obmeno.Core.StreamProcessing;
using Task = XenAPI.Task;

namespace Obmeno.Core.VMProcessors.Restore
{
	#region Differential Restore. RCE Client = XAPI, Decompression | Merge Client = N/A, Decompression=Local
	/// <summary>
	/// Works in two stages: the master VM is imported from its archive, then the delta disks are
	/// uploaded into that VM.
	/// </summary>
	public class DifferentialRestoreVMProcessor : BaseVMRestoreProcessor
    {
		/// <summary>
		/// Set by GetZippedStream and disposed in RestoreMasterVMAsync's finally block; the stream
		/// being imported reads from this open archive.
		/// </summary>
		private ZipFile _masterZip;

		public DifferentialRestoreVMProcessor(ObmenoJob oJob, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, JobLogger jobLogger) :
			base(oJob, oSession, oSSHClient, cancellationToken, jobLogger)
		{
		}

		/// <summary>
		/// {0} and {1} are the first two "~"-separated parts of a delta name, so parts "web01" and
		/// "A" give "web01~A.x2m".
		/// </summary>
		public const string MASTER_FILE_MASK = "{0}~{1}.x2m";

		protected override string ActionVerb { get { return "Differential Restore"; } }


		protected override async Task<XenRef<VM>> InternalRestoreMachineAsync()
		{
			XenRef<VM> oRestoredVMRef = null;

			try
			{
				// An empty SubPath becomes "" so that Path.Combine skips it instead of receiving
				// null.
				string fullObmenoFilePath = System.IO.Path.Combine(_job.Restore.BasePath, string.IsNullOrEmpty(_job.Restore.SubPath) ? "" : _job.Restore.SubPath, _job.Restore.ObmenoFileName);

				// A name with no "~" yields a single part, so the .x2d branch's asFileParts[1]
				// throws and the catch below returns null.
				string[] asFileParts = Path.GetFileNameWithoutExtension(fullObmenoFilePath).Split("~".ToCharArray());

				if (string.IsNullOrEmpty(_job.Restore.RestoredVMName)) _job.Restore.RestoredVMName = "ObmenoRestore-" + asFileParts[0];

				// The extension test is case-sensitive, and any extension other than these two
				// falls through and returns null.
				if (fullObmenoFilePath.EndsWith(".x2m"))
				{
					var oMasterVM = await RestoreMasterVMAsync(fullObmenoFilePath);

					oRestoredVMRef = new XenRef<VM>(oMasterVM);
				}
				else if (fullObmenoFilePath.EndsWith(".x2d"))
				{
					// The master is looked up in the same folder as the delta; "web01~A~B.x2d"
					// leads to "web01~A.x2m".
					string sMasterFileToRestore = System.IO.Path.Combine(_job.Restore.BasePath, string.IsNullOrEmpty(_job.Restore.SubPath) ? "" : _job.Restore.SubPath, string.Format(MASTER_FILE_MASK, asFileParts[0], asFileParts[1]));
					// The master is restored first, because the delta's disks are written into the
					// VDIs of the newly imported VM.
					var oTargetVM = await RestoreMasterVMAsync(sMasterFileToRestore);
					
					//Lookup VM Devices

					if (oTargetVM != null)
						await RestoreDeltaVDIsAsync(oTargetVM, fullObmenoFilePath);

					oRestoredVMRef = new XenRef<VM>(oTargetVM);
				}
			}
			catch (Exception ex)
			{
				// The null result is how callers learn that the restore failed.
				oRestoredVMRef = null;

				// On an abort only the message is logged; any other error is logged with the full
				// exception.
				if (Aborted) LogError(ex.Message);
				else LogException(ex);
			}

			return oRestoredVMRef;
		}

		private async Task<VM> RestoreMasterVMAsync(string sFileToRestore)
		{
			VM oNewRestoredVM = null;
			XenRef<VM> oExistingVMRef = null;
			Task oTask = null;

			try
			{
				// Whatever ref this returns goes to KillVMAndStorage in the finally block, whether
				// the import succeeds or fails.
				oExistingVMRef = ManagePreExistingMachine(_session, _job.Restore.RestoredVMName, false);

				RaiseVMAction("Uploading Master File [" + sFileToRestore + "]", true);

				// The import targets the storage repository given by StorageId.
				string sURL = ServerTools.GetVMImportURL(_job.SourceServer, _session.opaque_ref, _job.Restore.StorageId, false);

				// The "xva" entry is decompressed while it streams to the host, so no temp file is
				// written locally.
				using (Stream oStr = GetZippedStream(sFileToRestore, "xva"))
				{
					using (StreamXferManager sm = InitializeStreamManager(""))
					{
						oTask = await sm.ImportStreamToURLAsync(sURL, oStr);
					}
				}

				LogTaskResult(oTask);

				// Pending is handled like success, and both go on to finalization. A status
				// outside these four cases leaves the result null.
				switch (oTask.status)
				{
					case task_status_type.cancelled:
						{
							throw new JobAbortedError();
						}
					case task_status_type.failure:
						{
							string sErr = string.Join(Environment.NewLine, oTask.error_info);

							throw new NonRecoverableProcessingError(sErr);
						}
					case task_status_type.pending:
					case task_status_type.success:
						{
							XenRef<VM> oNewVMRef = PerformRestoreFinalization(oTask, sFileToRestore);
							oNewRestoredVM = XenAPI.VM.get_record(_session, oNewVMRef);
							// The record from get_record is given its opaque_ref because the VDI
							// enumeration and CreateVBD address the VM through
							// oTargetVM.opaque_ref.
							oNewRestoredVM.opaque_ref = oNewVMRef.opaque_ref;

							break;
						}


				}

			}
			catch (Exception ex)
			{
				// oTask is still null if the failure happened before the upload returned.
				CleanUpFailedImport(_session, oTask);
				throw ex;
			}
			finally
			{
				// Disposed only here, after the using block has finished reading the entry stream.
				_masterZip?.Dispose();
				_masterZip = null;

				if (oExistingVMRef != null)
				{
					RaiseVMAction("Removing Pre-existing Machine...", true);
					XenAPITools.KillVMAndStorage(_session, oExistingVMRef, true, false, _jobLogger);
				}
			}

			return oNewRestoredVM;
		}

		//Restore Differential File (VDIs only)
		private async System.Threading.Tasks.Task RestoreDeltaVDIsAsync(VM oTargetVM, string sDeltaFileToRestore)
		{
			// Each entry in the delta archive holds one disk, named "label~userdevice~device". Its
			// JSON comment carries the disk's virtual_size.
			using (ZipFile oZipFile = ZipFile.Read(sDeltaFileToRestore))
			{
				//Enum Existing Virtual Devices
				Dictionary<VBD, VDI> dicDevices = new Dictionary<VBD, VDI>();

				// The map holds the devices present after the master import. VBDs created later in
				// this loop are not added to it.
				XenAPITools.ForEachVDI(_session, oTargetVM.opaque_ref, (oVBD, oVDI) =>
				{
					dicDevices.Add(oVBD, oVDI);
				});

				foreach (ZipEntry oEntry in oZipFile.Entries)
				{
					// An entry name with fewer than three "~" parts throws
					// IndexOutOfRangeException and fails the whole restore.
					string[] asEntryParts = oEntry.FileName.Split("~".ToCharArray());

					string sDiskLabel = asEntryParts[0];
					string sUserDevice = asEntryParts[1];
					string sDeviceName = asEntryParts[2];

					// Disks are matched by userdevice. When there is no match, the default
					// KeyValuePair has a null Key.
					var kvp = dicDevices.FirstOrDefault(x => x.Key.userdevice == sUserDevice);
					if (kvp.Key == null)
					{
						// Only virtual_size is read, parsed as decimal and converted to long. A
						// null entry comment makes the deserializer throw.
						var oTemplateVDI = JsonConvert.DeserializeAnonymousType(oEntry.Comment, new { virtual_size = 0m });

						//Create VDI
						VDI oCreatedVDI = CreateVDI(sDiskLabel, _job.Restore.StorageId, Convert.ToInt64(oTemplateVDI.virtual_size));

						Task oTask = await UploadVDIAsync(oEntry, sDiskLabel, oCreatedVDI.uuid);

						LogTaskResult(oTask);

						switch (oTask.status)
						{
							case task_status_type.cancelled:
								{
									throw new JobAbortedError();
								}
							case task_status_type.failure:
								{
									string sErr = string.Join(Environment.NewLine, oTask.error_info);

									throw new NonRecoverableProcessingError(sErr);
								}
							// Once the upload succeeds, the new VDI is attached to the VM at the
							// userdevice named in the entry.
							case task_status_type.pending:
							case task_status_type.success:
								{
									CreateVBD(oTargetVM, oCreatedVDI, sUserDevice);

									break;
								}
						}
					}
					else //upload to existing device
					{
						// An existing disk is overwritten in place, so no VBD is created, and
						// pending or success needs no further step.
						Task oTask = await UploadVDIAsync(oEntry, sDiskLabel, kvp.Value.uuid);

						LogTaskResult(oTask);

						switch (oTask.status)
						{
							case task_status_type.cancelled:
								{
									throw new JobAbortedError();
								}
							case task_status_type.failure:
								{
									string sErr = string.Join(Environment.NewLine, oTask.error_info);

									throw new NonRecoverableProcessingError(sErr);
								}
						}
					}
				}
			}
		}

		/// <summary>
		/// Streams the entry's decompressed bytes to the import URL of the VDI with the given uuid.
		/// The caller checks the returned task; sDeviceName is used only in the progress message.
		/// </summary>
		private async Task<Task> UploadVDIAsync(ZipEntry oEntry, string sDeviceName, string sVDU_UUID)
		{
			RaiseVMAction("Uploading VDI [" + sDeviceName + "]", true);

			string sURL = ServerTools.GetVDIImportURL(_job.SourceServer, _session.opaque_ref, sVDU_UUID);

			using (CrcCalculatorStream oStr = oEntry.OpenReader())
			{
				using (StreamXferManager sm = InitializeStreamManager(""))
				{
					return await sm.ImportStreamToURLAsync(sURL, oStr);
				}
			}
		}

		/// <summary>
		/// Creates the VDI with XenAPI's async_create and blocks the thread, polling once a second
		/// until the task leaves pending, then loads the VDI from the task result ref.
		/// </summary>
		private VDI CreateVDI(string sDiskLabel, string sSRUUID, long lVirtualSize)
		{
			VDI oVDI = null;

			VDI r = new VDI();
			r.name_label = sDiskLabel;
			// SR.get_by_uuid resolves the storage repository from StorageId.
			r.SR = SR.get_by_uuid(_session, sSRUUID);
			r.virtual_size = lVirtualSize;


			XenRef<Task> oTaskRef = VDI.async_create(_session, r);

			while (Task.get_status(_session, oTaskRef) == task_status_type.pending) System.Threading.Thread.Sleep(1000);

			Task t = Task.get_record(_session, oTaskRef);
			XenRef<VM> oNewVMRef = t.GetResultOpaqueRef();
			oVDI = VDI.get_record(_session, oNewVMRef);
			oVDI.opaque_ref = oNewVMRef;

			return oVDI;
		}

		/// <summary>
		/// Attaches the VDI as a bootable read-write disk at sUserDevice, polls like CreateVDI, and
		/// throws on a cancelled or failed task.
		/// </summary>
		private void CreateVBD(VM oTargetVM, VDI oCreatedVDI, string sUserDevice)
		{
			VBD r = new VBD();
			r.VM = new XenRef<VM>(oTargetVM);
			r.VDI = new XenRef<VDI>(oCreatedVDI.opaque_ref);
			r.type = vbd_type.Disk;
			r.mode = vbd_mode.RW;
			r.bootable = true;
			r.userdevice = sUserDevice;

			XenRef<Task> t = VBD.async_create(_session, r);

			while (Task.get_status(_session, t) == task_status_type.pending) System.Threading.Thread.Sleep(1000);

			Task f = Task.get_record(_session, t);

			if (f.status == task_status_type.cancelled) throw new JobAbortedError();
			if (f.status == task_status_type.failure) throw new NonRecoverableProcessingError(string.Join(Environment.NewLine, f.error_info));
		}

		/// <summary>
		/// The archive is kept in _masterZip instead of a using block, because the returned reader
		/// needs it open. The caller disposes only the reader.
		/// </summary>
		private Stream GetZippedStream(string sSourceFile, string sEntryName)
		{
			Stream oReturn;

			ZipFile oZipFile = _masterZip = ZipFile.Read(sSourceFile);
			//XVAFile
			ZipEntry itemEntry = oZipFile.Entries.FirstOrDefault(e => e.FileName == sEntryName);

			// Entry names are compared exactly, so an archive without an "xva" entry fails the
			// restore.
			if (itemEntry == null) throw new NonRecoverableProcessingError("The File did not contain an " + sEntryName + " Entry");

			oReturn = itemEntry.OpenReader();

			return oReturn;
		}
	}
	#endregion
	#region SSH Restore : RCE Client = Server (SSH), Decompression | Client=Server
	/// <summary>
	/// Runs every file operation on the server over _sshClient, so only commands and the final curl
	/// upload cross the network.
	/// </summary>
	public class SSHRestoreVMProcessor : BaseVMRestoreProcessor
    {
		/// <summary>
		/// Empty or null means nothing is mounted, which KillMount relies on.
		/// </summary>
		private string _tmpMountPoint;

		public SSHRestoreVMProcessor(ObmenoJob oJob, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger) :
				base(oJob, oSession, oSSHClient, cancellationToken, jobLogger)
		{
		}

		protected override string ActionVerb { get { return "Server Controlled Restore"; } }

		protected override async Task<XenRef<VM>> InternalRestoreMachineAsync()
		{
			XenRef<VM> oNewVMRef = null;
			string mountedFilePath = string.Empty;
			bool bCleanUpXVAFile = false;
			Task oTask = null;

			try
			{
				// BasePath and SubPath are joined with no separator, so either BasePath must end
				// with "/" or SubPath must start with it.
				string fullObmenoFilePath = _job.Restore.BasePath + _job.Restore.SubPath + "/" + _job.Restore.ObmenoFileName;

				ObmenoFileInfo oObmenoFI = new ObmenoFileInfo(fullObmenoFilePath);

				//Build up our object
				string sTempVMName = "ObmenoRestore-" + _job.UniqueID + "-" + oObmenoFI.BaseMachineLabel;

				if (string.IsNullOrEmpty(_job.Restore.RestoredVMName)) _job.Restore.RestoredVMName = "ObmenoRestore-" + oObmenoFI.BaseMachineLabel;

				_vmStatus.MachineName = oObmenoFI.BaseMachineLabel;

				// Obtain access to the backup file
				mountedFilePath = SetupAccessToFile(fullObmenoFilePath);

				//In the Restore world, the pre-existing machine can be instantly destroyed since we have the old one intact, no need for this entire caution process
				XenRef<VM> oExistingVMRef = XenAPITools.FindVMRef(null, _session, _job.Restore.RestoredVMName);
				// Here the existing machine is only shut down, not removed.
				if (oExistingVMRef != null) XenAPITools.SafeShutdown(_session, oExistingVMRef, true, _jobLogger);

				// Decompress the previously accessed file's contents
				DoLegacyDecompression(mountedFilePath, oObmenoFI, out mountedFilePath, out bCleanUpXVAFile);

				// Network thrash the decompressed file
				RaiseVMAction("Starting Transfer of " + mountedFilePath, true);

				string sURL = ServerTools.GetVMImportURL(_job.SourceServer, _session.opaque_ref, _job.Restore.StorageId, false);

				using (StreamXferManager sm = InitializeStreamManager("Restore"))
				{
					// curl runs on the server through the SSH client and pushes the file to the
					// import URL.
					oTask = await sm.CurlFileToURLAsync(_sshClient, sURL, mountedFilePath);
				}

				LogTaskResult(oTask);

				switch (oTask.status)
				{
					case task_status_type.cancelled:
						{
							throw new JobAbortedError();
						}
					case task_status_type.failure:
						{
							string sErr = string.Join(Environment.NewLine, oTask.error_info);

							throw new NonRecoverableProcessingError(sErr);
						}
					case task_status_type.pending:
					case task_status_type.success:
						{
							oNewVMRef = PerformRestoreFinalization(oTask, fullObmenoFilePath);

							break;
						}


				}


			}
			catch (Exception ex)
			{
				oNewVMRef = null;

				// CleanUpFailedImport is called even when the failure came before any task
				// existed, in which case oTask is null.
				CleanUpFailedImport(_session, oTask);

				//Note : A disconnection waits until the fail to reconnect before the pool starts to take up and down times
				if (Aborted) LogError(ex.Message);
				else LogException(ex);
			}
			finally
			{
				//Complete File Clean-Up and Reversal of Virtualization...including linked "local.sr" mappings.
				//Must remove decompressed file...which lives in the compressed share and >could< screw up the other processes...
				if (_sshClient != null)
				{
					// DoLegacyDecompression replaced mountedFilePath with the decompressed XVA
					// path, so this removes the temp file and not the backup.
					if (bCleanUpXVAFile)
					{
						LogInfo("Removing temp decompression file [" + mountedFilePath + "]");
						_sshClient.RunCommand(string.Format("rm -f {0}", QuoteForShell(mountedFilePath)));
					}

					// Unmounting happens whether or not the import succeeded.
					KillMount();
				}
			}

			return oNewVMRef;
		}

		/// <summary>
		/// Wraps the value in single quotes and turns each embedded quote into '\'' so the shell
		/// reads it literally; a'b becomes 'a'\''b', and null becomes ''.
		/// </summary>
		private static string QuoteForShell(string sValue)
		{
			return "'" + (sValue ?? "").Replace("'", "'\\''") + "'";
		}

		/// <summary>
		/// Mounts BasePath at a fresh /mnt/obmeno-&lt;guid&gt; directory and returns the file path
		/// with BasePath swapped for that mount point. Replace swaps every occurrence of BasePath.
		/// </summary>
		private string SetupAccessToFile(string fullObmenoFilePath)
		{
			string mountedObmenoFilePath = fullObmenoFilePath;
			//Build Mount Point
			_tmpMountPoint = "/mnt/obmeno-" + Guid.NewGuid().ToString();

			//Mount the Directory
			string sMountCommand = MountPoint.GetMountCommand(_job.Restore.BasePath, _tmpMountPoint, _job.Restore.LocationDomain, _job.Restore.LocationUserName, _job.Restore.LocationPassword, false);

			if (string.IsNullOrEmpty(sMountCommand))
			{
				_tmpMountPoint = "";

				throw new NonRecoverableProcessingError("No Mount command could be determined for the location [" + _job.Restore.BasePath + "]");
			}

			SshCommand oSSHCmd = _sshClient.RunCommand("mkdir " + _tmpMountPoint);

			// The password is masked only in the progress text; the real command still carries it.
			string sShownMountCommand = string.IsNullOrEmpty(_job.Restore.LocationPassword) ? sMountCommand : sMountCommand.Replace(_job.Restore.LocationPassword, "********");

			RaiseVMAction("Mounting Restore Location with " + sShownMountCommand, true);

			var oResult = _sshClient.RunCommand(sMountCommand);

			// On failure the directory is removed and _tmpMountPoint cleared, so KillMount later
			// has nothing to undo.
			if (oResult.ExitStatus != 0)
			{
				_sshClient.RunCommand("rmdir " + _tmpMountPoint);

				_tmpMountPoint = "";

				throw new NonRecoverableProcessingError("Failed to mount the required location: " + oResult.Error);
			}

			// Now point to the file
			mountedObmenoFilePath = fullObmenoFilePath.Replace(_job.Restore.BasePath, _tmpMountPoint);

			return mountedObmenoFilePath;
		}

		/// <summary>
		/// An uncompressed file is returned unchanged with cleanup false. A compressed one is
		/// unpacked to XVAImportTmp.xva next to it, in the mounted share, and cleanup becomes true.
		/// </summary>
		private void DoLegacyDecompression(string sObmenoFile, ObmenoFileInfo oObmenoFI, out string sXVAFileToImport, out bool bCleanUpXVAFile)
		{
			sXVAFileToImport = sObmenoFile;
			bCleanUpXVAFile = false;

			if (ObmenoFileInfo.IsCompressedFormat(sObmenoFile))
			{
				SshCommand oSSHCmd;
				// Keeps the directory part with its trailing "/", converting backslashes to
				// forward slashes.
				string sDecompressionBaseDir = sObmenoFile.Substring(0, sObmenoFile.LastIndexOf('/') + 1).Replace("\\", "/");
				//For embedded SSH, the temp file is in the folder of the XVA
				sXVAFileToImport = sDecompressionBaseDir + "XVAImportTmp.xva";

				RaiseVMAction("Decompressing...", true);
				LogInfo("Decompressing : " + sObmenoFile);

				if (ObmenoFileInfo.IsLegacyGZipFormat(sObmenoFile))
				{
					oSSHCmd = _sshClient.RunCommand(string.Format("gunzip -c --force  --name {0} > {1}", QuoteForShell(sObmenoFile), QuoteForShell(sXVAFileToImport)));

					if (oSSHCmd.ExitStatus != 0) throw new NonRecoverableProcessingError("Error extracting compressed file (Tried GZip). Details : " + oSSHCmd.Error);
				}
				else
				{
					//Tar.....
					//Build up Temp Directory
					string sTempFolder = sDecompressionBaseDir + "xackuptmp";

					// The temp folder is cleared first so that find cannot match a leftover from
					// an earlier extraction.
					oSSHCmd = _sshClient.RunCommand(string.Format("rm -rf {0}", QuoteForShell(sTempFolder)));

					oSSHCmd = _sshClient.RunCommand(string.Format("mkdir {0}", QuoteForShell(sTempFolder)));

					if (oSSHCmd.ExitStatus != 0) throw new NonRecoverableProcessingError("Failed to create Temp folder. Details : " + oSSHCmd.Error);

					// -j expects a bzip2-compressed tar, and -m does not restore file modification
					// times.
					oSSHCmd = _sshClient.RunCommand(string.Format("tar -mxjf {0} --overwrite -C {1}", QuoteForShell(sObmenoFile), QuoteForShell(sTempFolder)));

					if (oSSHCmd.ExitStatus != 0) throw new NonRecoverableProcessingError("Error extracting compressed file (Tried Tar). Details : " + oSSHCmd.Error);

					//Find 
					oSSHCmd = _sshClient.RunCommand(string.Format("find {0} -name {1}", QuoteForShell(sTempFolder), QuoteForShell(_vmStatus.MachineName + ObmenoStandardFile.XVA_EXTENSION)));

					// find exits with 0 even when nothing matches, so an empty Result reaches mv
					// and fails there instead.
					if (oSSHCmd.ExitStatus != 0) throw new NonRecoverableProcessingError("Could not find the extracted file. Details : " + oSSHCmd.Error);

					//Move To Working Area
					string sFoundFile = oSSHCmd.Result.Trim();

					oSSHCmd = _sshClient.RunCommand(string.Format("mv {0} {1}", QuoteForShell(sFoundFile), QuoteForShell(sXVAFileToImport)));

					if (oSSHCmd.ExitStatus != 0) throw new NonRecoverableProcessingError("Failed to move the Extracted file. Details : " + oSSHCmd.Error);

					//Remove Temp Folder
					oSSHCmd = _sshClient.RunCommand(string.Format("rm -rf {0}", QuoteForShell(sTempFolder)));

					// Failing to remove the folder only logs a warning, because the XVA has
					// already been moved out.
					if (oSSHCmd.ExitStatus != 0) LogWarning("Failed to remove the Temp folder. Details : " + oSSHCmd.Error);

				}

				LogInfo("Finished Decompressing");
				// Set only after decompression has fully succeeded.
				bCleanUpXVAFile = true;
			}

		}

		/// <summary>
		/// The results of umount and rmdir are not checked.
		/// </summary>
		private void KillMount()
		{
			if (!string.IsNullOrEmpty(_tmpMountPoint))
			{
				RaiseVMAction("UnMounting Restore Mount", true);

				_sshClient.RunCommand("umount " + _tmpMountPoint);

				_sshClient.RunCommand("rmdir " + _tmpMountPoint);
			}
		}


	}
	#endregion
	#region Standard Restore : RCE Client = XAPI, Decompression | Client=Local
	/// <summary>
	/// Works from the local machine: the file is read from disk or from a zip, and a differential
	/// file is merged with its master before upload.
	/// </summary>
	public class StandardRestoreVMProcessor : BaseVMRestoreProcessor
    {
		/// <summary>
		/// Opened by GetLocalStream for .xbackup files and disposed in the finally block once the
		/// import stream is done.
		/// </summary>
		private ZipFile _restoreZip;

		public StandardRestoreVMProcessor(ObmenoJob oJob, SessionAndInfo oSession, SshClient oSSHClient, CancellationToken cancellationToken, IJobLogger jobLogger) :
				base(oJob, oSession, oSSHClient, cancellationToken, jobLogger)
		{
		}

		protected override string ActionVerb { get { return "Restore"; }}

		protected override async Task<XenRef<VM>> InternalRestoreMachineAsync()
		{
			XenRef<VM> oNewVMRef = null;
			XenRef<VM> oExistingVMRef = null;

			bool bTmpMergeFileCreated = false;
			Task oTask = null;

			string fullObmenoFilePath = string.Empty;

			try
			{
				//1) setup initial variables / record names / decompression

				fullObmenoFilePath = Path.Combine(_job.Restore.BasePath, string.IsNullOrEmpty(_job.Restore.SubPath) ? "" : _job.Restore.SubPath, _job.Restore.ObmenoFileName);

				ObmenoFileInfo oObmenoFI = new ObmenoFileInfo(fullObmenoFilePath);

				//Build up our object
				string sTempVMName = "ObmenoRestore-" + _job.UniqueID + "-" + oObmenoFI.BaseMachineLabel;

				if (string.IsNullOrEmpty(_job.Restore.RestoredVMName)) _job.Restore.RestoredVMName = "ObmenoRestore-" + oObmenoFI.BaseMachineLabel;

				// From here on, fullObmenoFilePath names the merged temp file, so the import, the
				// finalization and the deletion in the finally block all use it.
				if (oObmenoFI.IsDifferentialFile)
				{
					fullObmenoFilePath = PerformXDiffPatch(oObmenoFI);

					bTmpMergeFileCreated = true;
				}
				else
					LogInfo("Selected file was not Differential. Skipping merge process.");

				// The lookup here uses RestoredVMName. Whatever it
				// returns is removed in the finally block.
				oExistingVMRef = ManagePreExistingMachine(_session, _job.Restore.RestoredVMName, false);

				RaiseVMAction("Restoring : " + _job.Restore.RestoredVMName, true);

				//Determine the restore location
				string sURL = ServerTools.GetVMImportURL(_job.SourceServer, _session.opaque_ref, _job.Restore.StorageId, false);

				string machineName = string.Empty;
				using (Stream oStr = GetLocalStream(fullObmenoFilePath, out machineName))
				{
					using (StreamXferManager sm = InitializeStreamManager(""))
					{
						oTask = await sm.ImportStreamToURLAsync(sURL, oStr);
					}
				}

				LogTaskResult(oTask);

				switch (oTask.status)
				{
					case task_status_type.cancelled:
						{
							throw new JobAbortedError();
						}
					case task_status_type.failure:
						{
							string sErr = string.Join(Environment.NewLine, oTask.error_info);

							throw new NonRecoverableProcessingError(sErr);
						}
					case task_status_type.pending:
					case task_status_type.success:
						{
							// For a differential restore, finalization receives the merged temp
							// file's path, not the selected file.
							oNewVMRef = PerformRestoreFinalization(oTask, fullObmenoFilePath);

							break;
						}


				}


			}
			catch (Exception ex)
			{
				oNewVMRef = null;

				CleanUpFailedImport(_session, oTask);

				//Note : A disconnection waits until the fail to reconnect before the pool starts to take up and down times
				if (Aborted) LogError(ex.Message);
				else LogException(ex);
			}
			finally
			{
				_restoreZip?.Dispose();
				_restoreZip = null;

				//Temp File and ShutDown
				if (bTmpMergeFileCreated)
				{
					LogInfo("Removing temp merge file [" + fullObmenoFilePath + "]");
					// Deletes the merged file built by PerformXDiffPatch, never the backup the
					// user selected.
					File.Delete(fullObmenoFilePath);
				}

				if (oExistingVMRef != null)
				{
					RaiseVMAction("Removing Pre-existing Machine...", true);
					XenAPITools.KillVMAndStorage(_session, oExistingVMRef, true, false, _jobLogger);
				}
			}

			return oNewVMRef;
		}

		/// <summary>
		/// A .xbackup file, matched without regard to case, is treated as a zip, and only its first
		/// entry is streamed. Any other file is opened raw.
		/// </summary>
		private Stream GetLocalStream(string sObmenoFile, out string sMachine)
		{
			Stream oReturn = null;
			sMachine = null;

			if (System.IO.Path.GetExtension(sObmenoFile).ToLower() == ObmenoStandardFile.XBACKUP_EXTENSION.ToLower())
			{
				ZipFile zip = _restoreZip = new ZipFile(sObmenoFile);
				ZipEntry itemEntry = zip[0];

				sMachine = itemEntry.FileName;

				oReturn = itemEntry.OpenReader();

			}
			else
			{
				// The splitter is searched for in the whole path, so sMachine includes the
				// directory part before it.
				int i = sObmenoFile.IndexOf(BaseObmenoFile.FILENAME_SPLITTER);

				if (i != -1)
					sMachine = sObmenoFile.Substring(0, i);
				else
					sMachine = Path.GetFileNameWithoutExtension(sObmenoFile);

				oReturn = File.OpenRead(sObmenoFile);
			}

			return oReturn;
		}

		private string PerformXDiffPatch(ObmenoFileInfo oObmenoFI)
		{
			LogInfo("Selected file was Differential. Starting merge process....");
			// GetObmenoMaster returns "" when no master is found, which the check below turns into
			// an error.
			string sMasterXVAFile = oObmenoFI.GetObmenoMaster(oObmenoFI.ObmenoFile);

			// Since its a differential restore, we will have to patch it with the xdelta patching utility. We create a temporary merged file which is later coppied or uploaded and deleted 
			if (sMasterXVAFile == "")
				throw new NonRecoverableProcessingError("The Master file for XDiff file [" + oObmenoFI.ObmenoFile + "] cannot be found in [" + oObmenoFI.BaseMachinePath + "]");

			// The merged file always has the same name in TempFolder.
			string sTempDirtyFile = Path.Combine(_job.Restore.TempFolder, "MergedXVA.processing");

			string sXRdeltaEXE = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Globals.GetXDeltaEXE());

			// Arguments for xdelta: -d decodes the delta file against the -s source, which is the
			// master, and writes the result to sTempDirtyFile. Each path is quoted so spaces
			// survive.
			string sArgs = " -vv -d -s \"" + sMasterXVAFile + "\" \"" + oObmenoFI.ObmenoFile + "\" \"" + sTempDirtyFile + "\"";

			// Merge the 2 files by calling the xdelta EXE with the required arguments

			RaiseVMAction("Generating Merged File. This may take some time...", true);
			LogInfo("Generating Merged File [" + sTempDirtyFile + " ]. Args : " + sArgs);

			General.ShellandWait(sXRdeltaEXE, sArgs, true, null, null, true);

			LogInfo("Merge process complete.");
			// Returns the merged path, which the caller then uses as the file to restore and
			// deletes afterwards.
			return sTempDirtyFile;
		}
	}
	#endregion
}
