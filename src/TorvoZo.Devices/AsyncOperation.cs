namespace TorvoZo.Devices
{
    using System;
	using System.Threading;
    using System.Diagnostics.CodeAnalysis;
    using TorvoZo.Diagnostics;
    using System.Globalization;

  /// <summary>Base class for operations which are executed asynchronously on a background worker thread</summary>
  public abstract class AsyncOperation : IAsyncOperation
  {
  /// <summary>This method must be overridden by concrete implementation to do the real work.
  /// <param name="state"> parameters passed as an argument to BeginInvoke and EndInvoke
  /// </param></summary>
    protected abstract void DoTheWork(Object state);

    #region Private Variable Operatior
    /// <summary>
    /// Default name used when the constructor without a thread name is called.
    /// </summary>
    private String              _workerThreadName   = "async operation worker thread";
    // Multi Access
    private Thread              _workerThread;  
    /// <summary>
    /// Each shared field group has its own lock object. No method takes two of these locks at once,
    /// so the worker and the caller cannot deadlock on them.
    /// </summary>
    private Synchronizer        _workerThreadSynchronizer = new Synchronizer();

     // Multi Access
    private bool                _cancellationPending;
    private Synchronizer        _cancellationPendingSynchronizer = new Synchronizer();

    private Synchronizer        _exceptionSychronizer = new Synchronizer();
    private Exception           _exception;

    // Multi Access
    private ManualResetEvent    _startedEvent   = new ManualResetEvent(false);

    // Write once by local thread only. Caller may async access
    private CultureInfo         _cultureInfo;

     // Multi Access
    private Boolean             _completed;
    /// <summary>
    /// MaxValue means "not completed yet". FinalizeOperation replaces it with local time when the
    /// worker ends.
    /// </summary>
    private DateTime            _completedTimestamp = DateTime.MaxValue;
    private ManualResetEvent    _completedEvent = new ManualResetEvent(false);
    private Synchronizer        _completedSynchronizer = new Synchronizer();
    private AsyncCallback       _completedeCallback;
    private Object              _state;

    private bool                _disposed;
    #endregion

    #region Public - IAsyncResult Members
    // ***************************************************************************
    /// <summary>
    /// <para>Get the current state of the operation. True if operation is completed, otherwise false</para>
    /// </summary>
    /// <seealso cref="IsCompleted"/>
    /// <returns>True if operation is completed, otherwise false</returns> 
    // ***************************************************************************
    Boolean IAsyncResult.IsCompleted
    {
        get 
        {
            return IsCompleted;
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Get the current state of the operation. True if operation is completed, otherwise false</para>
    /// </summary>
    /// <returns>True if operation is completed, otherwise false</returns>
    /// <seealso cref="AsyncWaitHandle"/> 
    // ***************************************************************************      
    public Boolean IsCompleted
    {
        get 
        {
            bool isCompleted;
            lock(_completedSynchronizer)
            {
                isCompleted = _completed;
            }
            return isCompleted;
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Get the wait handle assosiated with this operation</para>
    /// </summary>
    /// <seealso cref="AsyncWaitHandle"/>
    /// <returns>The wait handle assosiated with this operation</returns>
    // ***************************************************************************
    WaitHandle IAsyncResult.AsyncWaitHandle
    {
        get 
        {
            return AsyncWaitHandle;
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Get the wait handle assosiated with this operation</para>
    /// </summary>
    /// <seealso cref="IsCompleted"/>
    /// <returns>The wait handle assosiated with this operation</returns>
    // ***************************************************************************
    public WaitHandle AsyncWaitHandle
    {
        get 
        { 
            WaitHandle completedEvent;
            lock(_completedSynchronizer)
            {
                // Returns null once Dispose has closed the event, so callers must not wait on the
                // handle after disposing.
                completedEvent = _completedEvent;
            }
            return completedEvent;
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Get the object which was passed as an argument when the operation was initiated</para>
    /// </summary>
    /// <returns>Object which was passed as an argument when the operation was initiated</returns>
    // ***************************************************************************
    object IAsyncResult.AsyncState
    {
        get 
        {
            return _state;
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Get the object which was passed as an argument when the operation was initiated</para>
    /// </summary>
    /// <returns>Object which was passed as an argument when the operation was initiated</returns>
    // ***************************************************************************
    public object AsyncState
    {
        get { return _state; }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Get true if operation was executed syncron, otherwise false</para> 
    /// </summary>
    /// <remarks>
    /// <para>Operation were async are always false.</para>
    /// </remarks>
    /// <returns>True if executed synchronous, otherwise false</returns>
    // ***************************************************************************
    Boolean IAsyncResult.CompletedSynchronously
    {
        get
        {
            // The work always runs on a separate thread, and the completion callback always comes
            // from that thread, never from the caller.
            return false; // all sessions are async!
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Get true if operation was executed syncron, otherwise false</para> 
    /// </summary>
    /// <remarks>
    /// <para>Operation were async are always false.</para>
    /// </remarks>
    /// <returns>True if executed synchronous, otherwise false</returns>
    // ***************************************************************************
    public Boolean CompletedSynchronously
    {
        get { return false; } // all sessions are async!
    }
    #endregion


    #region Public - IDisposable Members
        /// <summary>Get true if this operation has been disposed, otherwise false</summary>
        public bool Disposed
        {
            get { return _disposed; }
        }

        /// <summary>Call this method to free allocated resources manual</summary>
        /// <remarks>Don't override this methode but the methode <see cref="Dispose(bool)"/></remarks>
        public void Dispose()
        {
            this.Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>Real method to free allocated resources manual</summary>
        /// <param name="disposing">True, if this mehtod is called manually</param>
        protected virtual void Dispose(bool disposing)
        {
            // if the class has been disposed, don't dispose it twice
            if (!_disposed)
            {
                if (disposing)
                {
                    // Cancelling only sets a flag. The worker gets up to 7000 ms to notice it
                    // through IsAbortedByCaller, after which WaitUntilThreadFinished aborts the
                    // thread.
                    if (!IsCompleted)
                    {
                        CancelAsnyc();
                        WaitUntilThreadFinished(7000);
                    }

                    lock(_completedSynchronizer)
                    {
                        if(_completedEvent != null)
                        {
                            // After this, FinalizeOperation skips signalling because it finds the
                            // field null.
                            _completedEvent.Close();
                            _completedEvent = null;
                        }
                    }

                    if(_startedEvent != null)
                    {
                        _startedEvent.Close();
                        _startedEvent = null;
                    }

                    if(_completedeCallback != null)
                    {
                        _completedeCallback = null;
                    }
                }
            }
            // Also set on the finalizer path, where nothing is released. The wait handles are
            // closed only when Dispose is called explicitly.
            _disposed = true;
        }

        /// <summary>
        /// Finalizer, calls <see cref="Dispose(bool)"/> with false
        /// </summary>
        ~AsyncOperation()
        {
            // Passes false so the finalizer does not touch the other managed objects, which may
            // already have been finalized.
            Dispose(false);
        }       

        #endregion

    #region Public - Constructor/Destructors
    // ***************************************************************************
    /// <summary>
    /// <para>Create a AsyncOperation object which represent an API  operation executed for a destination async</para>
    /// </summary>
    /// <param name="completedCallback">callback to notify caller that operation has completed</param>
    /// <param name="parameters">parameters passed as an argument to the DoTheWork methode</param>
    // ***************************************************************************
    protected AsyncOperation(AsyncCallback completedCallback, Object parameters)
    {
        _completedeCallback = completedCallback;
        _state              = parameters;
        // The creating thread's UI culture is captured here and applied to the worker, so resource
        // lookups in DoTheWork use the caller's language.
        _cultureInfo        = System.Threading.Thread.CurrentThread.CurrentUICulture;
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Create a AsyncOperation object which represent an API  operation executed for a destination async</para>
    /// </summary>
    /// <param name="threadName">name of the thread created e.g. sample code</param>
    /// <param name="completedCallback">callback to notify caller that operation has completed</param>
    /// <param name="parameters">parameters passed as an argument to the DoTheWork methode</param>
    // ***************************************************************************
    protected AsyncOperation(String threadName, AsyncCallback completedCallback, Object parameters)
    {
        _workerThreadName   = threadName;
        _completedeCallback = completedCallback;
        _state              = parameters;
        _cultureInfo        = System.Threading.Thread.CurrentThread.CurrentUICulture;
    }
    #endregion

    #region Public
    // ***************************************************************************
    /// <summary>
    /// <para>Get the timestamp acquired by system</para>
    /// </summary>
    /// <returns>The timestsamp is set when the operation is completed</returns>
    // ***************************************************************************
    public DateTime CompletedTimeStamp
    {
        get
        {
            DateTime completedTimeStamp;
            lock(_completedSynchronizer)
            {
                completedTimeStamp = _completedTimestamp;
            }
            return completedTimeStamp;
        }
    }


    // ***************************************************************************
    /// <summary>
    /// <para>Request the operation to cancle</para>
    /// </summary>
    /// <seealso cref="CancellationPending"/>
    // ***************************************************************************
    public void CancelAsnyc()
    {
        // Does not stop the thread. DoTheWork must poll IsAbortedByCaller or CancellationPending
        // and return by itself.
        lock(_cancellationPendingSynchronizer)
        {
            _cancellationPending = true;
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Retrieves the current state concerning the cancellation request</para>
    /// </summary>
    /// <returns>If operation has been requested to cancel, the result is true, otherwise false</returns>
    /// <seealso cref="CancelAsnyc"/>
    // ***************************************************************************
    public Boolean CancellationPending
    {
        get 
        {
            bool cancellationPending;
            lock(_cancellationPendingSynchronizer)
            {
                cancellationPending = _cancellationPending;
            }
            return cancellationPending;
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Test wether an operation has been cancellation by caller in order to raise intrusive code 
    /// resulting in shorter operation termination delay
    /// </para>
    /// </summary>
    /// <remarks>
    /// <para>This methode must be called during <see cref="DoTheWork"/> only</para>
    /// </remarks>
    /// <returns>
    /// <para>Returns true if cancellation has been requested by API caller, otherwise false</para>
    /// </returns>
    // ***************************************************************************    
    public Boolean IsAbortedByCaller()
    {
        // Same value as CancellationPending. It is offered as a method for calls from inside
        // DoTheWork.
        bool cancellationPending;
        lock(_cancellationPendingSynchronizer)
        {
            cancellationPending = _cancellationPending;
        }
        return cancellationPending;
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Wait until the thread has been terminated</para>
    /// </summary>
    /// <remarks>
    /// <para>This methode is used by concerning abort operations</para>
    /// </remarks>
    /// <param name="timeout">time in milliseconds to wait for thread termination</param>
    /// <seealso cref="System.Threading.Thread.Join()"/>
    /// <seealso cref="System.Threading.Thread.Abort()"/>
    // ***************************************************************************
    void WaitUntilThreadFinished(int timeout)
    {
        lock(_workerThreadSynchronizer)
        {
            // Join on a thread that was never started throws ThreadStateException, hence the
            // Unstarted check.
            if(_workerThread != null && _workerThread.ThreadState != System.Threading.ThreadState.Unstarted)
            {
                // The timeout is in milliseconds. The lock is held during Join, but the worker
                // never takes this lock, so it can still finish.
                bool isTerminated = _workerThread.Join(timeout);
                if(!isTerminated)
                {
                    Trace.Write("Worker thread aborting!", TraceLevel.Info, "Device", "CDL");
                    // Raises ThreadAbortException in the worker. Its finally block still runs, so
                    // completion is signalled even for an aborted run.
                    _workerThread.Abort();
                }
                // Cleared so a second wait, e.g. from Dispose after EndOperation, does nothing.
                _workerThread = null;
            }
        }
    }
    // ***************************************************************************
    /// <summary>
    /// <para>Wait until the thread has been terminated</para>
    ///<para>Don't apply a timeout on joining since we cannot return
    ///before we have a valid COM response</para>
    /// </summary>
    /// <remarks>
    /// <para>This methode is used by concerning wait operations only</para>
    /// </remarks>
    /// <seealso cref="System.Threading.Thread.Join()"/>
    // ***************************************************************************
    void WaitUntilThreadFinished()
    {
        lock(_workerThreadSynchronizer)
        {
            if(_workerThread != null && _workerThread.ThreadState != System.Threading.ThreadState.Unstarted)
            {
                // No timeout: blocks until DoTheWork returns. If the work never checks for
                // cancellation, the caller waits indefinitely.
                _workerThread.Join();
                _workerThread = null;
            }
        }
    }
    #endregion

    #region Private
    // ***************************************************************************
    /// <summary>
    /// <para>Run background worker thread and return control to caller</para> 
    /// </summary>
    /// <remarks>
    /// <para>Do not raise any call back functions, messages or events from this thread</para>
    /// <para>The worker thread must not modify caller variable(s) or object(s)</para>
    /// </remarks>
    /// <seealso cref="CancelAsnyc"/>
    // ***************************************************************************
    public virtual void BeginOperation()
    {
        lock(_cancellationPendingSynchronizer)
        {
            // Reset before starting so a cancel request from an earlier run does not stop the new
            // one at once.
            _cancellationPending = false;
        }
        lock(_exceptionSychronizer)
        {
            _exception = null;
        }
        lock(_completedSynchronizer)
        {
            _completed          = false;
            _completedTimestamp = DateTime.MaxValue;
            if(_completedEvent != null)
            {
                _completedEvent.Reset();
            }
        }
        if(_startedEvent != null)
        {
            _startedEvent.Reset();
        }
        lock(_workerThreadSynchronizer)
        {
            _workerThread   = new Thread(new ThreadStart(WorkerThreadMainFunction));
            _workerThread.Name = _workerThreadName;
            _workerThread.IsBackground = true;

            _workerThread.Start();
            // Gives up the rest of the time slice so the new thread can be scheduled before this
            // thread waits on the started event.
            Thread.Sleep(1); // yield CPU!
        }
        // Waits at most 7500 ms for the worker to signal. It returns after that time either way.
        // The event is set before DoTheWork runs and is never reset, so returning means "started",
        // not "done".
        _startedEvent.WaitOne(7500, false);
    }


    // ***************************************************************************
    /// <summary>
    /// <para>Operation will be made invalid and all allocated resources should be meanwhile released</para>
    /// </summary>
    /// <remarks>
    /// <para>Once the application invokes Dispose, the object is no longer accessible</para>
    /// </remarks>
    // ***************************************************************************
    public virtual void EndOperation()
    {
        // Uses the variant without a timeout. It blocks until the worker ends and then rethrows
        // any exception the work raised.
        EndOperationImpl();
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Cancel operation, wait until the background thread finish</para>
    /// <para>NOTICE: Caller thread stay pending until operation has been canceled</para>
    /// </summary>
    /// <remarks>
    /// <para>This methode is called by the finial EndOperation methode only</para>
    /// <para>NOTICE:
    /// Don't apply a timeout on joining for COM implementation since we cannot return
    /// before we have got a valid COM response
    /// </para>
    /// </remarks>
    /// <param name="timeout">time in milliseconds to wait for thread termination</param>
    /// <exception cref="System.Exception">Rethrow exception raised by readermessage codec</exception>
    // ***************************************************************************
    protected void EndOperationImpl(int timeout)
    {
        // If the worker already completed, the join is skipped and only the stored exception is
        // checked.
        if (!IsCompleted)
        {
            CancelAsnyc();
            WaitUntilThreadFinished(timeout);
        }
        lock(_exceptionSychronizer)
        {
            if(_exception != null)
            {
                // Rethrows the stored exception object on every call while one is stored. The
                // throw statement replaces its stack trace with this location.
                throw _exception;
            }
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Cancel operation, wait until the background thread finish</para>
    /// <para>NOTICE: Caller thread stay pending until operation has been canceled</para>
    /// </summary>
    /// <remarks>
    /// <para>This methode is called by the finial EndOperation methode only</para>
    /// <para>NOTICE:
    /// Don't apply a timeout on joining for COM implementation since we cannot return
    /// before we have got a valid COM response
    /// </para>
    /// </remarks>
    /// <exception cref="System.Exception">Rethrow exception raised by readermessage codec</exception>
    // ***************************************************************************
    protected void EndOperationImpl()
    {
        // Same sequence as the timed overload, but the wait here cannot fall back to Abort.
        if (!IsCompleted)
        {
            CancelAsnyc();
            WaitUntilThreadFinished();
        }
        lock(_exceptionSychronizer)
        {
            if(_exception != null)
            {
                throw _exception;
            }
        }
    }


    // ***************************************************************************
    /// <summary>
    /// <para>Get the exception raised during working thread operation, otherwise null</para>
    /// </summary>
    /// <returns>
    /// <para>Returns the exception raised during working thread operation, otherwise null</para> 
    /// </returns>
    // ***************************************************************************
    public Exception Exception
    {
        get 
        {
            Exception caughtException;
            lock(_exceptionSychronizer)
            {
                caughtException = _exception;
            }
            return caughtException;
        }
    }
    #endregion


    #region Private 
    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
    private void WorkerThreadMainFunction()
    {
        // Set before the try block so every trace message and DoTheWork run under the caller's
        // culture.
        Thread.CurrentThread.CurrentUICulture = _cultureInfo;

        try
        {
            Trace.Write(("Worker thread '" + _workerThreadName + "' started!"), TraceLevel.Info, "Device", "CDL");
		    // Signalled before the work begins, so BeginOperation returns while DoTheWork may
		    // still be running.
		    _startedEvent.Set();
            DoTheWork(_state);
        }
        catch (ThreadAbortException)
        {
            // The runtime re-raises ThreadAbortException at the end of this block, but finally
            // still runs. An abort is not stored as _exception, so EndOperation does not throw for
            // it.
            Trace.Write("Worker thread '" + _workerThreadName + "' received a ' thread abort exception'.", TraceLevel.Info, "Device", "CDL");
        }
        catch(Exception ex)
        {
            lock(_exceptionSychronizer)
            {
                // Kept for EndOperationImpl and the Exception property. An exception escaping a
                // worker thread would end the process.
                _exception = ex;
            }
            Trace.Write(("Worker thread '" + _workerThreadName + "' exception occured: " + ex.Message), TraceLevel.Info, "Device", "CDL");
            // Can't throw exception in worker thread, 
            // otherwise runtime environment would be terminated
        }
        finally
        {
            // In finally so completion, the wait handle and the callback happen for success,
            // failure and abort alike.
            FinalizeOperation();
            Trace.Write(("Worker thread '" + _workerThreadName + "' finished!"), TraceLevel.Info, "Device", "CDL");
        }
    }

    // ***************************************************************************
    /// <summary>
    /// <para>Run callback method to notify API caller that operation has completed</para>
    /// </summary>
    /// <remarks>
    /// <para>The callback is initiated by the worker thread, therefore all exceptions raised by the callback are ignored</para>
    /// </remarks>
    // ***************************************************************************
    void InvokeCompletedCallback()
    {
        try
        {
            if(_completedeCallback != null)
            {
                // Runs on the worker thread with this object as the IAsyncResult. _completed is
                // already true here, so calling EndOperation from inside the callback skips the
                // join instead of waiting on its own thread.
                _completedeCallback.Invoke(this);
            }
        }
        catch
        {
        }
    }
    void FinalizeOperation()
    {
        lock(_completedSynchronizer)
        {
            // Set under the lock together with the timestamp and the event, so a reader never sees
            // IsCompleted true without the timestamp.
            _completed           = true;
            _completedTimestamp  = DateTime.Now;
            if(_completedEvent != null)
            {
                _completedEvent.Set();
            }
        }
        // Called outside the lock so the callback can read IsCompleted or CompletedTimeStamp
        // without blocking.
        InvokeCompletedCallback();
    }
    #endregion
}
}
