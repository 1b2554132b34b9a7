/*
 * Creates an asynchronous operation that is started as soon as it is constructed, does no work,
 * and passes no state.
 */
using System;
using System.ComponentModel;

namespace TorvoZo.Devices
{
    public class DummyAsyncOperation
        : AsyncOperation
    {
        public DummyAsyncOperation(System.AsyncCallback finishedCallback)
            : base(finishedCallback, null)
        {
            BeginOperation();
        }

        protected override void DoTheWork(object state)
        {
        }
    }
}
