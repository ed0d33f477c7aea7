using System;
using System.Collections.Concurrent;
using System.Collections.Generic;

namespace Melvevan.Libraries.VelviTia.GenericEventBus;

/// <summary>
/// Passes messages to handlers by exact type; a handler for a base type or interface does not
/// receive derived messages.
/// </summary>
public class EventBus : IEventBus
{
	public static IEventBus Instance { get; } = new EventBus();

	private readonly
   ConcurrentDictionary<Type, List<object>> _subscriptions =
   new ConcurrentDictionary<Type, List<object>>();

	public void Dispose()
	{
		_subscriptions.Clear();
	}

	public void Publish<T>(T message) where T : IBusEvent
	{
		if (_subscriptions.TryGetValue(typeof(T), out var subscriptions))
		{
			// The list is copied under the lock and the copy is walked, so subscribing or
			// unsubscribing during a publish takes effect on the next publish.
			object[] snapshot;
			lock (subscriptions)
			{
				snapshot = subscriptions.ToArray();
			}
			foreach (var subscription in snapshot)
			{
				((Action<T>)subscription).Invoke(message);
			}
		}
	}

	/// <summary>
	/// The same action added twice is called twice.
	/// </summary>
	public void Subscribe<T>(Action<T> action) where T : IBusEvent
	{
		var subscriptions =
		   _subscriptions.GetOrAdd(typeof(T), t => new List<object>());

		lock (subscriptions)
		{
			subscriptions.Add(action);
		}
	}

	public void Unsubscribe<T>(Action<T> action) where T : IBusEvent
	{
		if (_subscriptions.TryGetValue(typeof(T), out var subscriptions))
		{
			lock (subscriptions)
			{
				// Removes just one matching entry.
				subscriptions.Remove(action);
			}
		}
	}
}
