/*
 * Lets derived components announce the start, updates and completion of long work. Each call
 * builds one ProgressReporterEventArgs and raises it on the instance's Progress event first, then
 * on the static GlobalProgress event, so direct listeners and an application-wide listener share
 * the same object. Overloads with a ref abort flag read Abort back after both events return, so
 * any handler can ask the work to stop; the caller must still check the flag. Because
 * GlobalProgress is static, its handlers receive events from every reporter until they
 * unsubscribe.
 */
using System;

namespace Melvevan.Libraries.VelviTia.Progress;

/// <summary>
/// Simple base progress reporting class
/// </summary>
public abstract class ProgressReporterBase
{
	/// <summary>
	/// Global progress event handler.  Containing web application/service should bubble this up for 'global' feedback to UI
	/// </summary>
	/// <remarks>Anytime ANY submodule of the running application causes an event to bubble through the GlobalProgress event</remarks>
	public static event EventHandler<ProgressReporterEventArgs> GlobalProgress;

	/// <summary>
	/// Providing event handler for those callers using a component directly, ie not through an event proxy
	/// </summary>
	public event EventHandler<ProgressReporterEventArgs> Progress;

	protected void StartProgress(string message)
	{
		var args = ProgressReporterEventArgs.Start(message);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	protected void StartProgress(string message, int? totalWork)
	{
		var args = ProgressReporterEventArgs.Start(message, totalWork);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	protected void UpdateProgress(string message, ref bool abort)
	{
		var args = ProgressReporterEventArgs.Update(message);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
		// Handlers run synchronously in order, so a later handler can overwrite an Abort value
		// that an earlier one set.
		abort = args.Abort;
	}


	protected void UpdateProgress(string message)
	{
		var args = ProgressReporterEventArgs.Update(message);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	/// <summary>
	/// Sends only the completed count; without TotalWork the args report no percentage.
	/// </summary>
	protected void UpdateProgress(string message, int? completedWork, ref bool abort)
	{
		var args = ProgressReporterEventArgs.Update(message, completedWork);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
		abort = args.Abort;
	}

	protected void UpdateProgress(string message, int? completedWork)
	{
		var args = ProgressReporterEventArgs.Update(message, completedWork);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	/// <summary>
	/// Total comes before completed here, matching the order of the factory's parameters.
	/// </summary>
	protected void UpdateProgress(string message, int? totalWork, int? completedWork)
	{
		var args = ProgressReporterEventArgs.Update(message, totalWork, completedWork);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	protected void UpdateProgress(string message, int? totalWork, int? completedWork, ref bool abort)
	{
		var args = ProgressReporterEventArgs.Update(message, totalWork, completedWork);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
		abort = args.Abort;
	}

	protected void CompleteProgress(string message, int? completedWork)
	{
		var args = ProgressReporterEventArgs.Stop(message, completedWork);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	/// <summary>
	/// Overloads without a success argument leave Success false, so this reports an unsuccessful
	/// stop.
	/// </summary>
	protected void CompleteProgress(string message)
	{
		var args = ProgressReporterEventArgs.Stop(message);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	protected void CompleteProgress(string message, bool success)
	{
		var args = ProgressReporterEventArgs.Stop(message, success);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}

	protected void CompleteProgress(string message, int? completedWork, bool success)
	{
		var args = ProgressReporterEventArgs.Stop(message, completedWork, success);
		Progress?.Invoke(this, args);
		GlobalProgress?.Invoke(this, args);
	}
}
