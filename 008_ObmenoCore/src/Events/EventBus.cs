/*
 * Implements a process-wide publish/subscribe bus keyed by message type. Handlers are stored as
 * objects in one list per type and cast back to Action<T> when published. The key is the generic
 * argument typeof(T), so a message published as a base type or interface does not reach handlers
 * subscribed for its concrete type.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using Melvevan.Libraries.VelviTia.GenericEventBus;

namespace Obmeno.Core.Events
{
    public class EventBus : IEventBus
    {
        /// <summary>
        /// Because this is a shared instance, calling Dispose on it removes every subscription for
        /// all users.
        /// </summary>
        public static IEventBus Instance { get; } = new EventBus();

        private readonly ConcurrentDictionary<Type, List<object>> subscriptions = new ConcurrentDictionary<Type, List<object>>();

        public void Dispose()
        {
            subscriptions.Clear();
        }

        public void Publish<T>(T message) where T : IBusEvent
        {
            if (subscriptions.TryGetValue(typeof(T), out List<object> subscribers))
            {
                // Invoked on a copy taken under the same lock that Subscribe and Unsubscribe take
                // on the list.
                List<object> snapshot;
                lock (subscribers) { snapshot = new List<object>(subscribers); }
                // Handlers run synchronously on the publisher's thread and outside the lock, so a
                // handler can subscribe or unsubscribe without deadlocking. An exception from one
                // handler stops the handlers after it.
                snapshot.ForEach(action => ((Action<T>)action).Invoke(message));
            }
        }

        public void Subscribe<T>(Action<T> action) where T : IBusEvent
        {
            // When several threads subscribe first at the same time, GetOrAdd still returns the
            // single list that was stored, so no subscription is lost.
            var subscribers = subscriptions.GetOrAdd(typeof(T), t => new List<object>());
            // Duplicates are kept, so adding the same action twice makes it run twice per publish.
            lock (subscribers) { subscribers.Add(action); }
        }

        public void Unsubscribe<T>(Action<T> action) where T : IBusEvent
        {
            if (subscriptions.TryGetValue(typeof(T), out List<object> subscribers))
            {
                // List.Remove drops only the first equal delegate, so each Subscribe call needs
                // its own Unsubscribe call.
                lock (subscribers) { subscribers.Remove(action); }
            }
        }
    }
}
