using System;
using System.Collections.Generic;
using System.Threading;

namespace TorvoZo.Devices
{
    /// <summary>Event data naming the incident that appeared or disappeared.</summary>
    public class IncidentEventArgs<T> : EventArgs where T : Incident
    {
        private readonly T _incident;

        public IncidentEventArgs(T incident)
        {
            _incident = incident;
        }

        public T Incident
        {
            get { return _incident; }
        }
    }

    /// <summary>A queue whose readers wait until an item arrives.</summary>
    public class BlockingQueue<T>
    {
        private readonly Queue<T> _queue = new Queue<T>();

        public void Enqueue(T item)
        {
            lock (_queue)
            {
                _queue.Enqueue(item);
                Monitor.PulseAll(_queue);
            }
        }

        /// <summary>Takes the oldest item; throws TimeoutException when none arrives within <paramref name="timeout"/> ms.</summary>
        public T Dequeue(int timeout)
        {
            lock (_queue)
            {
                DateTime end = DateTime.Now.AddMilliseconds(timeout);
                while (_queue.Count == 0)
                {
                    int left = (int)(end - DateTime.Now).TotalMilliseconds;
                    if (left <= 0 || !Monitor.Wait(_queue, left))
                    {
                        if (_queue.Count == 0)
                            throw new TimeoutException("no item within " + timeout + " ms");
                    }
                }
                return _queue.Dequeue();
            }
        }
    }
}
