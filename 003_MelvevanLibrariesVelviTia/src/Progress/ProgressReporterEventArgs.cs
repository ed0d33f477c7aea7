/*
 * Carries one progress report: its kind (start, update or stop), a message, optional work counts,
 * a success flag, and an Abort flag that handlers may set and the raiser reads back. The static
 * factories fill only the fields their parameters name and leave the rest at defaults, so Success
 * is false and the counts are null unless they are given.
 */
using System;

namespace Melvevan.Libraries.VelviTia.Progress;

public class ProgressReporterEventArgs : EventArgs
{
	public string Message { get; set; }
	public int? TotalWork { get; set; }
	public int? CompletedWork { get; set; }
	public ProgressTypeEnum ReportType { get; set; }
	public bool Success { get; set; }
	public bool Abort { get; set; }
	/// <summary>
	/// A percentage exists whenever TotalWork is set, even when CompletedWork is null.
	/// </summary>
	public bool HasPercentage { get => TotalWork.HasValue; }
	/// <summary>
	/// Missing completed work counts as 0; for example, 30 of 120 gives 25. A TotalWork of 0 uses
	/// float division, giving NaN for 0/0 and positive infinity otherwise.
	/// </summary>
	public float? PercentComplete { get => TotalWork.HasValue ? (float)CompletedWork.GetValueOrDefault(0) / (float)TotalWork.Value * 100f : null; }

	public enum ProgressTypeEnum
	{
		Start,
		Update,
		Stop
	}

	/// <summary>
	/// These builders take the kind as a parameter, while the Start, Update and Stop builders below
	/// fix it.
	/// </summary>
	public static ProgressReporterEventArgs Create(ProgressTypeEnum reportType, string message)
		=> new ProgressReporterEventArgs
		{
			ReportType = reportType,
			Message = message
		};

	public static ProgressReporterEventArgs Create(ProgressTypeEnum reportType, string message, int? totalWork)
		=> new ProgressReporterEventArgs
		{
			ReportType = reportType,
			Message = message,
			TotalWork = totalWork
		};

	public static ProgressReporterEventArgs Create(ProgressTypeEnum reportType, string message, int? totalWork, int? completedWork)
		=> new ProgressReporterEventArgs
		{
			ReportType = reportType,
			Message = message,
			TotalWork = totalWork,
			CompletedWork = completedWork
		};

	public static ProgressReporterEventArgs Start(string message) 
		=> new ProgressReporterEventArgs
		{
			ReportType = ProgressTypeEnum.Start,
			Message = message
		};

	public static ProgressReporterEventArgs Start(string message, int? totalWork)
		=> new ProgressReporterEventArgs
		{
			ReportType = ProgressTypeEnum.Start,
			Message = message,
			TotalWork = totalWork
		};

	public static ProgressReporterEventArgs Update(string message) 
		=> new ProgressReporterEventArgs 
		{ 
			ReportType = ProgressTypeEnum.Update, 
			Message = message 
		};

	public static ProgressReporterEventArgs Update(string message, int? completedWork)
		=> new ProgressReporterEventArgs
		{
			ReportType = ProgressTypeEnum.Update,
			Message = message,
			CompletedWork = completedWork
		};

	public static ProgressReporterEventArgs Update(string message, int? totalWork, int? completedWork)
		=> new ProgressReporterEventArgs
		{
			ReportType = ProgressTypeEnum.Update,
			Message = message,
			TotalWork = totalWork,
			CompletedWork = completedWork
		};

	public static ProgressReporterEventArgs Stop(string message)
		=> new ProgressReporterEventArgs
		{
			ReportType = ProgressTypeEnum.Stop,
			Message = message
		};

	/// <summary>
	/// No Stop builder sets TotalWork, so a stop report never carries a percentage.
	/// </summary>
	public static ProgressReporterEventArgs Stop(string message, int? completedWork)
	=> new ProgressReporterEventArgs
	{
		ReportType = ProgressTypeEnum.Stop,
		Message = message,
		CompletedWork = completedWork
	};

	public static ProgressReporterEventArgs Stop(string message, bool success)
	=> new ProgressReporterEventArgs
	{
		ReportType = ProgressTypeEnum.Stop,
		Message = message,
		Success = success
	};

	public static ProgressReporterEventArgs Stop(string message, int? completedWork, bool success)
	=> new ProgressReporterEventArgs
	{
		ReportType = ProgressTypeEnum.Stop,
		Message = message,
		CompletedWork = completedWork,
		Success = success
	};
}
