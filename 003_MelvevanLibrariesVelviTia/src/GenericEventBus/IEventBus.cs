using System;
using Microsoft.Extensions.Logging;

namespace Melvevan.Libraries.VelviTia.GenericEventBus;

/// <summary>
/// A message that can travel on an <see cref="IEventBus"/>.
/// </summary>
public interface IBusEvent
{
}

/// <summary>
/// Publish/subscribe by message type (EventBus).
/// </summary>
public interface IEventBus : IDisposable
{
	void Publish<T>(T message) where T : IBusEvent;
	void Subscribe<T>(Action<T> action) where T : IBusEvent;
	void Unsubscribe<T>(Action<T> action) where T : IBusEvent;
}

/// <summary>
/// A log line carried on the bus (LogEvent).
/// </summary>
public interface ILogEvent : IBusEvent
{
	LogLevel Level { get; }
	string Message { get; }
	DateTime TimeStamp { get; }
}

/// <summary>
/// A progress report carried on the bus (ProgressEvent).
/// </summary>
public interface IProgressEvent : IBusEvent
{
	string Message { get; }
	float? Percentage { get; }
	long? WorkDone { get; }
	long? TotalWork { get; }
}
