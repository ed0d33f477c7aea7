/*
 * Runs an export job over a set of Xen VMs, with a subclass supplying the per-VM processor.
 * InternalProcessJobAsync picks the VMs from one of three sources: last run's failures, a dynamic
 * filter, or an explicit list. It resolves the saved location, runs the pre-processing hook, then
 * starts one task per VM. A semaphore caps how many VMs are processed at once. VMs that fail
 * without being aborted are re-queued through a callback and picked up on a later pass, up to
 * three passes. The post-processing hook always runs at the end, even when the job throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Melvevan.Libraries.VelviTia.Extensions;
using Renci.SshNet.Common;
using Obmeno.Core.Jobs;
using Obmeno.Core.Models;
using Obmeno.Core.Settings;
using Obmeno.Core.VMProcessors;
using Obmeno.Core.VMProcessors.Base;

namespace Obmeno.Core.JobProcessors
{
    public abstract class BaseExportJobProcessor : BaseJobProcessor
    {
        protected abstract BaseVMExportProcessor VMProcessorFactory(VMInfo oVMInfo);

		protected virtual void PerformPreJobProcessingTasks()
		{
			// Overridable
		}

		protected virtual void PerformPostJobProcessingTasks()
		{
			// Overridable
		}

		/// <summary>
		/// Set by InternalProcessJobAsync before the pre-processing hook runs; stays null when the
		/// job has no Backup settings or is snapshot-only.
		/// </summary>
		protected SavedLocation _savedLocation;

        /// <summary>
        /// Created fresh for each run with the clamped concurrency limit; ProcessOneVMAsync waits
        /// on it and releases it.
        /// </summary>
        private SemaphoreSlim _pool=null;

		private bool IsFilterMatch(string sFilter, XenAPI.VM vm)
		{
			var vmItem = VMItem.Create(vm);
			return IsFilterMatch(sFilter, vmItem);
		}

		/// <summary>
		/// An empty filter matches every VM. A filter containing '=' is read as clauses separated
		/// by ';', each "field=value" or "field!=value", checked against name, description,
		/// status/state, type or tag. Clauses are checked in order and the loop stops at the first
		/// one that fails, so all must hold. A filter without '=' is free text matched against
		/// name, description or any tag. The whole filter is lowercased, so field names and values
		/// ignore case.
		/// </summary>
		public static bool IsFilterMatch(string sFilter, VMItem vmItem)
        {
	        bool isMatch = false;
			if (!string.IsNullOrEmpty(sFilter))
			{
				if (sFilter.Contains("="))
				{
					isMatch = true;

					// Since '!' can be part of a name, change to '~'
					sFilter = sFilter.Replace("!=", "~");

					// Example: "Name=web*;tag!=test" becomes "name=web*;tag~test", giving clauses
					// "name=web*" and "tag~test".
					var filters = sFilter.ToLower().Split(";".ToCharArray());
					foreach (var filter in filters)
					{
						var parts = filter.Split("=~".ToCharArray());
						// Clauses that don't split into exactly two parts, or have an empty value,
						// change nothing; an unknown field name also leaves the previous result in
						// place.
						if (parts.Count() == 2)
						{
							var field = parts[0].ToLower();
							var sValue = parts[1].ToLower();
							if (sValue != "")
							{
								switch (field)
								{
									case "name":
										isMatch = vmItem.DisplayName.ToLower().Like(sValue);
										break;
									case "description":
										isMatch = vmItem.Description.ToLower().Like(sValue);
										break;
									case "status":
									case "state":
										isMatch = vmItem.State.ToLower().Like(sValue);
										break;
									case "type":
										isMatch = vmItem.VMType.ToString().ToLower().Like(sValue);
										break;
									case "tag":
										isMatch = vmItem.Tags.Any(tag => tag.ToLower().Like(sValue));
										break;
								}

								// The '~' marker left by a "!=" clause inverts the comparison, so
								// "tag!=test" matches VMs with no tag like "test".
								if (filter.Contains("~"))
									isMatch = !isMatch;
							}
						}

						isMatch &= isMatch;
						if (!isMatch)
						{
							break;
						}
					}
				}
				else
				{
					var filterText = GetFilterText(sFilter);
					isMatch = vmItem.DisplayName.ToLower().Like(filterText.ToLower()) ||
					          vmItem.Description.ToLower().Like(filterText.ToLower()) ||
					          vmItem.Tags.Any(tag => tag.ToLower().Like(filterText.ToLower()));
				}
			}
			else
				isMatch = true;

            return isMatch;
        }

        public static string GetFilterText(string sFilter)
        {
	        // Text that already holds '*' or '?' is used as given; otherwise "web" becomes
	        // "*web*".
	        if (sFilter.Contains("*") || sFilter.Contains("?"))
		        return sFilter;
	        else
		        return "*" + sFilter + "*";
        }

		private Queue<VMInfo> GatherVMsToProcess()
		{
			var vmsProcess = new List<VMInfo>();

			// Retrying last run's failures takes priority over the filter and the included list,
			// but only when there are failures to retry. UUIDs that resolve to a null reference
			// are skipped.
			if (m_oJob.VMs.ProcessFailedVMs && (m_oJob.LastRun.FailedVMs.Count > 0))
			{
				foreach (string sVMUUID in m_oJob.LastRun.FailedVMs)
				{
					var vmRef = XenAPI.VM.get_by_uuid(m_oSession, sVMUUID);
					if (vmRef != null)
					{
						var vm = XenAPI.VM.get_record(m_oSession, vmRef);
						vmsProcess.Add(new VMInfo
						{
							DisplayName = vm.name_label,
							UUID = sVMUUID
						});
					}
				}
			}
			else if (m_oJob.VMs.UseDynamicFilter)
			{
				_jobLogger.Info($"Finding VMs based on Dynamic Filter : {m_oJob.VMs.DynamicFilter}");

				var allVMs = XenAPI.VM.get_all_records(m_oSession);
				foreach (var keyVMPair in allVMs)
				{
					// Snapshots, templates and the control domain are never picked by the dynamic
					// filter.
					if (!keyVMPair.Value.is_a_snapshot && !keyVMPair.Value.is_a_template &&
					    !keyVMPair.Value.is_control_domain)
					{
						if (IsFilterMatch(m_oJob.VMs.DynamicFilter, keyVMPair.Value))
							vmsProcess.Add(new VMInfo
							{
								DisplayName = keyVMPair.Value.name_label,
								UUID = keyVMPair.Value.uuid
							});
					}
				}
			}
			else
			{
				m_oJob.VMs.IncludedVMs.ForEach(vmInfo => vmsProcess.Add(vmInfo));
			}

			// Resets the retry request so the next run goes back to the normal VM selection.
			m_oJob.VMs.ProcessFailedVMs = false;
			// OrderBy is stable, so VMs with equal BackupOrder keep their source order.
			var allVMs2 = new Queue<VMInfo>(vmsProcess.OrderBy(x => x.BackupOrder));

			return allVMs2;
		}

        protected override async Task InternalProcessJobAsync()
        {
	        try
	        {
				var allVMs = GatherVMsToProcess();
				if (allVMs.Count == 0 && m_oJob.VMs.FailOnNoVMs)
					throw new ApplicationException("The Job did not contain any VMs to process. Please check your settings, the UUIDs may have changed.");

				// Every queued UUID is recorded as failed up front; GatherVMsToProcess reads this
				// list when ProcessFailedVMs is set.
				m_oJob.LastRun.FailedVMs = (allVMs.Count == 0) ? new List<string>() : allVMs.Select(x => x.UUID).ToList();

				_jobStatus.TotalVMs = allVMs.Count;

				if (m_oJob.Backup != null && !m_oJob.Backup.SnapshotOnly)
				{
					_savedLocation = ObmenoCoreSettings.Instance.SavedLocations.FirstOrDefault(x => x.Id == m_oJob.Backup.SavedLocationId);
					if (_savedLocation == null)
						throw new ApplicationException("The Job refers to a Saved Location that does not exist.");
				}

                // Must come after _savedLocation is resolved, because the backup subclass opens
                // its network connection from it.
                this.PerformPreJobProcessingTasks();

                // Clamped between 1 and the VM count: 10 VMs with a limit of 4 gives 4; 2 VMs
                // gives 2; a limit of 0 gives 1.
                int maxTasks = Math.Max(1, Math.Min(m_oJob.Transfer.MaxConncurrentActions, allVMs.Count));
                RaiseUpdate($"Processing [{allVMs.Count}] Virtual Machines", true);
                _pool = new SemaphoreSlim(maxTasks, maxTasks); // Max Task Count from Job File

                var lstRunningTasks = new List<Task>();
                const int maxAttempts = 3;
                // Each pass drains the queue, then waits for all started tasks. A VM re-queued
                // after the drain runs on the next pass. Anything re-queued during the third pass
                // is not processed.
                for (int i = 0; i < maxAttempts; i++)
                {
	                while (allVMs.Count > 0)
	                {
		                VMInfo vmInfo = null;
		                // The queue is locked because worker tasks re-enqueue failed VMs while
		                // this loop is dequeuing.
		                lock (allVMs)
		                {
			                vmInfo = allVMs.Dequeue();
		                }

		                var oTask = Task.Run(async () =>
		                {
			                await ProcessOneVMAsync(vmInfo, v =>
			                {
				                lock (allVMs)
				                {
					                allVMs.Enqueue(v);
				                }
			                });
		                });

		                lstRunningTasks.Add(oTask);
	                }

	                await Task.WhenAll(lstRunningTasks);
                }

                RaiseUpdate("Complete", false);
	        }
	        finally
	        {
		        // Errors from the post-processing hook are only logged, so they don't replace an
		        // exception already thrown by the job.
		        try
		        {
			        this.PerformPostJobProcessingTasks();
		        }
		        catch (Exception ex)
		        {
			        _jobLogger.Exception(ex);
		        }
			}
        }

        /// <summary>
        /// Blocks on the semaphore inside the worker task, so at most maxTasks VMs are processed at
        /// once; the finally releases the slot even if processing throws. Exceptions are not
        /// retried and surface through Task.WhenAll.
        /// </summary>
        private async Task ProcessOneVMAsync(VMInfo vmInfo, Action<VMInfo> actionOnRetry)
        {
	        _pool.Wait();
	        try
	        {
		        var vmProcessor = this.CreateVMProcessor(vmInfo);
                var result = await vmProcessor.ProcessVMAsync();

                // A VM reported as aborted is not retried.
                if (!result && !vmProcessor.Aborted)
                {
                    _jobLogger.Warning($"A Virtual Machine [{vmInfo.DisplayName}] failed to backup correctly, it will be added to the Retry list.");
                    _jobStatus.Retries++;
                    actionOnRetry?.Invoke(vmInfo);
                }
	        }
	        finally
	        {
		        _pool.Release();
	        }
        }

        /// <summary>
        /// Connects the subclass's processor events to this job's Raise methods, so per-VM start,
        /// progress and completion reach the job's listeners.
        /// </summary>
        private BaseVMExportProcessor CreateVMProcessor(VMInfo oVMInfo)
        {
            var newProcessor = this.VMProcessorFactory(oVMInfo);
            newProcessor.VMStarted += this.RaiseVMStarted;
            newProcessor.VMProgress += this.RaiseVMProgress;
            newProcessor.VMComplete += this.RaiseVMComplete;

            return newProcessor;
        }
    }
}
