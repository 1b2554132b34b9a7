/*
 * Runs a set of AsyncOperation objects together and waits for them with a timeout. Callers
 * register operations with Add and Remove, and those calls skip duplicates and absent items.
 * ExecuteAndWaitAll then starts every registered operation and polls them until all report
 * completion or the time runs out. After a timeout, EndOperation is called on each unfinished
 * operation, and that call can block. The list is locked for add, remove and counting.
 */
using System;
using System.ComponentModel;
using System.Threading;
using System.Collections;
using System.Collections.Generic;

using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    public class MultipleAsyncOperationExecutioner
    {
        /// <summary>
        /// Exposes the internal list itself rather than a snapshot.
        /// </summary>
        public ICollection AsyncOperations
        {
            get { return _operations; }
        }

        #region fields

        private List<AsyncOperation> _operations = new List<AsyncOperation>();

        #endregion fields

        #region constructor

        public MultipleAsyncOperationExecutioner()
        {
        }

        #endregion constructor

        #region Methods

        public void AddAsyncOperation(AsyncOperation asyncOper)
        {
            lock (_operations)
            {
                // Duplicates are ignored, so each operation is started at most once per
                // ExecuteAndWaitAll.
                if (!_operations.Contains(asyncOper))
                {
                    _operations.Add(asyncOper);
                }
            }
        } // EndAddAsyncOperation()

        public void RemoveAsyncOperation(AsyncOperation asyncOper)
        {
            lock (_operations)
            {
                if (_operations.Contains(asyncOper))
                {
                    _operations.Remove(asyncOper);
                }
            }
        } // EndRemoveAsyncOperation()


        /// <summary>
        /// The timeout is in milliseconds. Example: with timeout 1000, the loop sleeps in 250 ms
        /// steps and stops after the first check where more than 1000 ms have passed, which is
        /// about five checks, unless everything completes earlier.
        /// </summary>
        public void ExecuteAndWaitAll(int timeout)
        {
            Trace.Write("MultipleAsyncOperationExecutioner.ExecuteAndWaitAll() entered", TraceLevel.Verbose, "Device", "CDL");
            DateTime beginTime = DateTime.Now;

            foreach (AsyncOperation ao in _operations)
            {
                ao.BeginOperation();
            }

            while (!this.IsCompleted() && !IsTimeElapsed(beginTime, timeout))
            {
                // wait a while...
                Thread.Sleep(250);
            }

            if (!this.IsCompleted())
            {
                // Timeout elapsed. Under the _operation, there will be something not being completed.    
    	        foreach (AsyncOperation ao in _operations)
                {
                    if (!ao.IsCompleted)
                    {
                        Trace.Write("MultipleCheckpointDeactivator.ExecuteAndWaitAll(): uncompleted async operations detected!!", TraceLevel.Verbose, "Device", "CDL");
                        // After the wait loop ends, this is the only place where unfinished
                        // operations are ended, and it may block past the timeout.
                        ao.EndOperation();      // this call halts if the async-op can't terminate....
                    }
                }
            }

            {   // only for statistics....
                // The measured time includes any blocking in EndOperation, so it can be longer
                // than the timeout.
                DateTime endTime = DateTime.Now;
                TimeSpan time = endTime - beginTime;
                Trace.Write("MultipleAsyncOperationExecutioner.ExecuteAndWaitAll() takes " + time.TotalMilliseconds + " milliseconds", TraceLevel.Verbose, "Device", "CDL");
            }
        }

        public bool IsCompleted()
        {
            return (this.CountStillActiveOperations() == 0);
        }
        
        /// <summary>
        /// Counts operations whose IsCompleted is false; an empty list gives 0, so IsCompleted is
        /// true at once.
        /// </summary>
        public int CountStillActiveOperations()
        {
            lock (_operations)
            {
                int count = 0;
                foreach (AsyncOperation ao in _operations)
                {
                    if (!ao.IsCompleted)
                    {
                        ++count;
                    }
                }
                return count;
            }
        }

        private static bool IsTimeElapsed(DateTime start, int timeout)
        {
            DateTime actual = DateTime.Now;
            TimeSpan span = actual - start;

            // A zero or negative span, for example after the system clock is set back, counts as
            // not elapsed.
            if (span.TotalMilliseconds <= 0)
            {
                return false;
            }

            // Strictly greater: a span exactly equal to the timeout is not yet elapsed.
            if (span.TotalMilliseconds > timeout)
            {
                return true;
            }

            return false;
        }

        #endregion Methods


    } // end class MultipleAsyncOperationExecutioner
} // end namespace TorvoZo.Devices
