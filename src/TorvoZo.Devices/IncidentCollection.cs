using System;
using System.Collections.ObjectModel;

namespace TorvoZo.Devices {
	/// <summary>
	/// A generic strong typed collection which is enhanced by events used to signal removing and adding items.
	/// </summary>
	/// <typeparam name="T">Type of element used in generic collection.</typeparam>
	public class IncidentCollection<T> : Collection<T> where T : Incident
	{
		#region Member variables
		/// <summary>
		/// Represents the event handler for "IncidentAdded" events.
		/// </summary>
		private EventHandler<IncidentEventArgs<T>> _addedEvent;
		/// <summary>
		/// Represents the event handler for "IncidentRemoved" events.
		/// </summary>
		private EventHandler<IncidentEventArgs<T>> _removedEvent;
		/// <summary>
		/// A value indicating whether event should be raised asynchronously: true - fire event asynchonously, 
		/// false - fire event synchronously. Default is true.
		/// </summary>
		/// <remarks>
		/// Synchronous invocation should be used rarely because event handlers can block your program for as long 
		/// as it takes to execute them. This means that uninterrupted driver activity may break. Use the following 
		/// settings be aware: true - secure working driver (fire asynchronously), false - risk broken driver activity
		/// (consider synchonously firing only for test cases).
		/// </remarks>
		private bool _raiseEventsAsynchronously = true;
		/// <summary>
		/// Synchronize access to "Added" event handler list.
		/// </summary>
		private Synchronizer _addedEventSynchronizer = new Synchronizer();
		/// <summary>
		/// Synchronize access to "Removed" event handler list.
		/// </summary>
		private Synchronizer _removedEventSynchronizer = new Synchronizer();
		#endregion

		#region Constructors
		/// <summary>
		/// Standard constructor exposed.
		/// </summary>
		public IncidentCollection()
		{
		}
		#endregion

		#region Internal/protected/private virtual/abstract methods and events
		/// <summary>
		/// Clones all items and return a new collection.
		/// </summary>
		/// <returns>A new collection with cloned items.</returns>
		public IncidentCollection<T> Clone() 
		{
			lock (this) 
			{
				IncidentCollection<T> ret = new IncidentCollection<T>();
				// Copies the item references, not the items. The new collection has no handlers,
				// so its Adds raise no events.
				foreach (T inc in this.Items) 
				{
					ret.Add(inc);
				}
				return ret;
			}
		}
		/// <summary>
		/// Added event implementation to fire handlers thread safe.
		/// </summary>
		public event EventHandler<IncidentEventArgs<T>> Added 
		{
			add 
			{
				// Each event has its own lock object, so changing Added handlers never waits on
				// Removed.
				lock (_addedEventSynchronizer) 
				{
					_addedEvent += value;
				}
			}
			remove 
			{
				lock (_addedEventSynchronizer) 
				{
					_addedEvent -= value;
				}
			}
		}
		/// <summary>
		/// Fires the "Added" event.
		/// </summary>
		protected void OnAdded(T item)
		{
			EventHandler<IncidentEventArgs<T>> evt;
			// Snapshot the handler list under the lock and invoke it outside. Handlers added or
			// removed meanwhile don't affect this round.
			lock (_addedEventSynchronizer) 
			{
				evt = _addedEvent;
			}
			if (evt != null) 
			{
				IncidentEventArgs<T> e = new IncidentEventArgs<T>(item);
				Delegate[] sinks = evt.GetInvocationList();
				foreach(Delegate sink in sinks) 
				{
					EventHandler<IncidentEventArgs<T>> safeSink = (EventHandler<IncidentEventArgs<T>>)sink;
					if (_raiseEventsAsynchronously) 
					{
						// Each handler runs on a thread-pool thread through BeginInvoke, and this
						// method doesn't wait for it. All handlers share one args instance.
						safeSink.BeginInvoke(this, e, null, null);
					} 
					else 
					{
						// In synchronous mode a throwing handler ends the loop, so later handlers
						// are skipped and the exception reaches the caller of Add or Remove.
						try 
						{
							safeSink(this, e);
						} 
						catch
						{
							throw;
						}
					}
				}
			}
		}
		/// <summary>
		/// Removed event implementation to fire handlers thread safe.
		/// </summary>
		public event EventHandler<IncidentEventArgs<T>> Removed 
		{
			add 
			{
				lock (_removedEventSynchronizer) 
				{
					_removedEvent += value;
				}
			}
			remove 
			{
				lock (_removedEventSynchronizer) 
				{
					_removedEvent -= value;
				}
			}
		}
		/// <summary>
		/// Fires the "Removed" event.
		/// </summary>
		protected void OnRemoved(T incident) 
		{
			EventHandler<IncidentEventArgs<T>> evt;
			lock (_removedEventSynchronizer) 
			{
				evt = _removedEvent;
			}
			if (evt != null) 
			{
				IncidentEventArgs<T> ie = new IncidentEventArgs<T>(incident);
				Delegate[] sinks = evt.GetInvocationList();
				foreach(Delegate sink in sinks) 
				{
					EventHandler<IncidentEventArgs<T>> safeSink = (EventHandler<IncidentEventArgs<T>>)sink;
					if (_raiseEventsAsynchronously) 
					{
						safeSink.BeginInvoke(this, ie, null, null);
					} 
					else 
					{
						try 
						{
							safeSink(this, ie);	
						}
						catch
						{
							throw;
						}
					}
				}
			}
		}

		/// <summary>
		/// Removes all elements in the collection and clears it.
		/// </summary>
		protected override void ClearItems() 
		{
			lock (this) 
			{
				// Remove from the end one item at a time, so indexes stay valid and Removed fires
				// once per item. The lock inside RemoveItem is the same monitor and re-enters.
				for (int i = this.Count; i > 0; i--) 
				{
					this.RemoveItem(i-1);
				}
			}
		}
		/// <summary>
		/// Insert element at specified position in collection.
		/// </summary>
		/// <param name="index">Position.</param>
		/// <param name="item">Element to insert.</param>
		protected override void InsertItem(int index, T item) 
		{
			lock (this) 
			{
				// A duplicate is ignored silently: nothing is inserted and Added is not raised.
				if (!this.Contains(item)) 
				{
					base.InsertItem(index, item);
					// Raised while this collection's lock is held, so synchronous handlers block
					// other writers until they return.
					this.OnAdded(item);
				}
			}
		}
		/// <summary>
		/// Remove element at specified position from collection.
		/// </summary>
		/// <param name="index">Position</param>
		protected override void RemoveItem(int index) 
		{
			lock (this) 
			{
				// Fetch the item before removal so the event can carry it.
				T incident = this[index];
				base.RemoveItem(index);
				this.OnRemoved(incident);
			}
		}
		#endregion
	}
}
