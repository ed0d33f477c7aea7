/*
 * Defines immutable event payloads: a log entry stamped with local time at construction, and a
 * progress event whose percentage is either given directly or derived from work done over total
 * work.
 */
using System;
using Microsoft.Extensions.Logging;

namespace Melvevan.Libraries.VelviTia.GenericEventBus;

public class LogEvent : ILogEvent
{
	public LogEvent(LogLevel level, string message)
	{
		Level = level;
		Message = message;
	}

	public LogLevel Level { get; }
	public string Message { get; }
	public DateTime TimeStamp { get; } = DateTime.Now;
}

public class ProgressEvent : IProgressEvent
{
	public ProgressEvent(string message)
	{
		Message = message;
	}

	public ProgressEvent(string message, float? percentage)
	{
		Message = message;
		Percentage = percentage;
	}

	public ProgressEvent(string message, long? workDone, long? totalWork)
	{
		Message = message;
		WorkDone = workDone;
		TotalWork = totalWork;
		// A missing or non-positive total gives 0; otherwise 25 of 200 gives 12.5. The
		// message-only constructor leaves Percentage null.
		Percentage = (float?)((totalWork ?? 0) <= 0 ? 0 : ((workDone ?? 0) / (float)totalWork) * 100);
	}

	public string Message { get; }
	public float? Percentage { get; }
	public long? WorkDone { get; }
	public long? TotalWork { get; }
}
