/*
 * Wraps a single call to Initialize on one device object as an asynchronous operation, handing the
 * base class a descriptive name and the completion callback so the caller is notified when
 * initialization ends.
 */
using System;

namespace TorvoZo.Devices
{
    internal class InitializeAsyncOperation : AsyncOperation
    {
        private DeviceSO _deviceSO;
        private Synchronizer _synchronizer;

        // default-Ctor is not accessible
        private InitializeAsyncOperation()
            : base(null, null) { }

        public InitializeAsyncOperation(DeviceSO deviceSO, Synchronizer synchronizer, AsyncCallback completedCallback)
            : base("async device initialization thread", completedCallback, null)
        {
            // Both arguments are checked before either field is assigned, so a null argument means
            // no instance is created.
            if (deviceSO == null)
            {
                throw new ArgumentNullException("deviceSO");
            }
            if (synchronizer == null)
            {
                throw new ArgumentNullException("synchronizer");
            }
            _deviceSO = deviceSO;
            _synchronizer = synchronizer;
        }

        protected override void DoTheWork(object state)
        {
            _deviceSO.Initialize();
        }
    }
}
