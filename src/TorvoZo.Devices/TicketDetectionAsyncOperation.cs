using System;
using System.Threading;

using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Polls the reader on its own thread until a ticket is present or cancellation is requested,
    /// and keeps the first detection as the result.
    /// </summary>
    internal class TicketDetectionAsyncOperation
            : AsyncOperation
    {
        IDataCarrierReader _device;
        TicketDetectedEventArgs _result;

        //Creates a new instance of TicketDetectionAsyncOperation
        public TicketDetectionAsyncOperation(IDataCarrierReader device, AsyncCallback completedCallback)
                : base
                (
                "CDL async ticket detection thread",
                completedCallback,
                device
                )
        {
            if (device == null) throw new ArgumentNullException("device");
            _device = device;
        }

        /// <summary>
        /// Unlike the other constructor, the callback state is passed in separately here instead of
        /// being the device itself.
        /// </summary>
        public TicketDetectionAsyncOperation(KeyDetectorDuoDeviceSO device, AsyncCallback completedCallback, object state)
            : base("CDL async ticket detection thread", completedCallback, state)
        {

            if (device == null) throw new ArgumentNullException("device");
            _device = device;
        }

        // Called from different thread context
        protected override void DoTheWork(object state)
        {
            TicketDetectedEventArgs args = null;

            while (!CancellationPending)
            {
                try
                {
                    // The manual position is checked first, so it wins when tickets are present at
                    // both positions.
                    if (_device.IsDataCarrierPresent(DataCarrierReadWritePosition.ExternalAntenna))
                    {
                        args = new TicketDetectedEventArgs();
                        args.TicketPosition = TicketPosition.Manual;
                        args.ReadAntenna = DataCarrierReadWritePosition.ExternalAntenna;
                    }
                    else if (_device.IsDataCarrierPresent(DataCarrierReadWritePosition.InternalAntenna))
                    {
                        args = new TicketDetectedEventArgs();
                        args.TicketPosition = TicketPosition.Manual;
                        args.ReadAntenna = DataCarrierReadWritePosition.InternalAntenna;
                    }
                    else
                    {
                        // Waits only when nothing was found, which gives about 15 polls per
                        // second.
                        Thread.Sleep(66);
                    }

                    // args is only set when a ticket was found, so leaving the loop here is the
                    // only way _result gets a value.
                    if (args != null)
                    {
                        _result = args;
                        break;
                    }
                }
                catch (ThreadAbortException)
                {
                    // Raised as the result of thread abort, normally rethrow to
                    // allow reliable thread abort handling.
                    throw;
                }
                catch (Exception exception)
                {
                    // A reader error does not end the operation; it is traced and detection is
                    // retried until cancellation.
                    Diagnostics.Trace.Write(
                        "TicketDetectionOperation.DoWork() error: " + exception.Message,
                        Diagnostics.TraceLevel.Error,
                        "Device",
                        "CDL");

                    // Wait for 2 seconds before trying to detect a ticket again.
                    Thread.Sleep(2000);
                }
            }
        }

        /// <summary>
        /// End the started operation.
        /// This is typically called from the result handling part 
        /// of the code in the asynchronous CallBack() delegate method.
        /// The call returns the result of the asyc operation.
        /// </summary>
        /// <returns></returns>
        public TicketDetectedEventArgs EndOperation()
        {
            Thread.Sleep(100);

            // Waits at most 2500 ms for the worker. _result stays null if the worker was cancelled
            // before a ticket was detected.
            base.EndOperationImpl(2500);

            return _result;
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!Disposed)
                {
                }
            }
            finally
            {
                // Base disposal runs even if cleanup in this class throws.
                base.Dispose(disposing);
            }
        }
    }
}
