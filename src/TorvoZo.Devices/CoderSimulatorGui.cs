using System;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Common;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Coder simulator with a graphical user interface.
    /// </summary>
    /// <seealso cref="CoderSimulatorDevice"/>
    public class CoderSimulatorGui : CoderSimulatorDevice
    {
        /// <summary>
        /// The form is created in InitializeImpl and closed in ShutdownImpl. The operation
        /// overrides use ManagedForm directly, so they rely on InitializeImpl having run first.
        /// </summary>
        private CoderSimulatorFormManager _coderFormManager = new CoderSimulatorFormManager();

        #region Construction and Destruction

        /// <summary>
        /// Constructs a new instance of a gui coder simulator.
        /// </summary>
        public CoderSimulatorGui()
            : base() { } // uses CoderSimulatorGuiConfig

        /// <summary>
        /// Constructs a new instance of a gui coder simulator with a specific <paramref name="config"/>.
        /// </summary>
        /// <param name="config">Reference to the configuration to apply.</param>
        public CoderSimulatorGui(CoderSimulatorGuiConfig config)
            : base(config) { }

        #endregion

        /// <summary>
        /// Returns an instance of a default configuration for this device.
        /// </summary>
        /// <returns>The configuration.</returns>
        protected override DeviceConfig CreateDefaultConfig()
        {
            // The parameterless constructor reaches the base through this override, so it gets a
            // GUI configuration rather than the base default.
            return new CoderSimulatorGuiConfig();
        }

        /// <summary>
        /// Initializes the simulator with the specific <paramref name="deviceInitOptions"/>.
        /// </summary>
        /// <param name="deviceInitOptions">The options to apply.</param>
        protected override void InitializeImpl(DeviceInitializeOptions deviceInitOptions)
        {
            // The form is created before base initialization runs, so it already exists by the
            // time any base code triggers a later override.
            _coderFormManager.CreateSimulatorForm(this);

            base.InitializeImpl(deviceInitOptions);
        }

        /// <summary>
        /// Shut downs the simulator.
        /// </summary>
        protected override void ShutdownImpl()
        {
            // The base shuts down first. Pending window messages are then pumped, with a 300 ms
            // wait, so queued updates reach the form before it closes.
            base.ShutdownImpl();

            Application.DoEvents();
            System.Threading.Thread.Sleep(300);

            _coderFormManager.CloseSimulatorForm();
        }

        /// <summary>
        /// Gets called when the device is claimed.
        /// </summary>
        /// <param name="options">Claim options.</param>
        protected override void OnDeviceClaimedImpl(DeviceClaimOptions options)
        {
            base.OnDeviceClaimedImpl(options);

            // Each override calls the base first. If the base throws, the form is not updated, so
            // the form only shows operations the simulator accepted.
            _coderFormManager.ManagedForm.Claim();

            // The sleeps in these overrides block the calling thread. They give the form time to
            // show each step before the next device call.
            System.Threading.Thread.Sleep(100);
        }


        /// <summary>
        /// Gets called when the device is released.
        /// </summary>
        protected override void OnDeviceReleasedImpl()
        {
            base.OnDeviceReleasedImpl();

            _coderFormManager.ManagedForm.Release();

            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Ejects a ticket and moves it to <paramref name="destination"/> storage.
        /// </summary>
        /// <param name="destination">Storage location of the ticket.</param>
        protected override void EjectImpl(TicketPosition destination)
        {
            base.EjectImpl(destination);

            _coderFormManager.ManagedForm.Eject(destination);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Writes a <paramref name="dataCarrier"/> to the underlying storage.
        /// </summary>
        /// <param name="dataCarrier">
        /// Data carrier to write.<see cref="TorvoZo.DataCarriers.DataCarrier"/>. 
        /// Null is not permitted.
        /// </param>
        protected override void WriteDataCarrierImpl(DataCarrier dataCarrier)
        {
            base.WriteDataCarrierImpl(dataCarrier);

            // This runs after the base write, so the form shows the carrier that was accepted.
            _coderFormManager.ManagedForm.WriteDataCarrier(dataCarrier);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Clears print buffer.
        /// </summary>
        protected override void ClearPrintBufferImpl()
        {
            base.ClearPrintBufferImpl(); ;

            _coderFormManager.ManagedForm.ClearPrintBuffer();

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Updates print buffer <paramref name="imprint"/>.
        /// </summary>
        /// <param name="imprint">New imprint.</param>
        protected override void UpdatePrintBufferImpl(Bitmap imprint)
        {
            base.UpdatePrintBufferImpl(imprint);

            _coderFormManager.ManagedForm.UpdatePrintBuffer(imprint);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Prints a ticket
        /// </summary>
        /// <param name="imprint">
        /// The image to print.
        /// </param>
        /// <param name="printParams">
        /// Print options.
        /// </param>
        protected override void PrintTicketImpl(Bitmap imprint, TicketPrintParams printParams)
        {
            base.PrintTicketImpl(imprint, printParams);

            // Only the print parameters reach the form here. The imprint is passed to the base
            // only.
            _coderFormManager.ManagedForm.PrintTicket(printParams);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Prints what is defined in the imprint Buffer by Expedit commands.
        /// </summary>
        protected override void PrintTicketImpl(TicketPrintParams printParams)
        {
            base.PrintTicketImpl(printParams);

            _coderFormManager.ManagedForm.PrintTicket(printParams);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Moves a ticket from <paramref name="source"/> position to <paramref name="destination"/>.
        /// </summary>
        /// <param name="source">The source.</param>
        /// <param name="destination">The destination.</param>
        /// <param name="options">The transport options.</param>
        protected override void TransportImpl(TicketPosition source, TicketPosition destination, TransportOptions options)
        {
            base.TransportImpl(source, destination, options);

            _coderFormManager.ManagedForm.Transport(source, destination, options);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Feeds a ticket with the specific <paramref name="feedParams"/>.
        /// </summary>
        /// <param name="feedParams">Options of the feeding process.</param>
        protected override void FeedImpl(TicketFeedParams feedParams)
        {
            base.FeedImpl(feedParams);

            _coderFormManager.ManagedForm.FeedTicket(feedParams);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);
        }

        /// <summary>
        /// Reads the data carrier.
        /// </summary>
        /// <param name="readParams">
        /// Data carrier read parameters.<see cref="DataCarrierReadParams"/>
        /// </param>
        /// <returns>
        /// Instance of the current data carrier.<see cref="TorvoZo.DataCarriers.DataCarrier"/>
        /// </returns>
        protected override DataCarrier ReadDataCarrierImpl(DataCarrierReadParams readParams)
        {
            DataCarrier dataCarrier = base.ReadDataCarrierImpl(readParams);

            // The form displays the carrier the base returned, and the same instance is returned
            // to the caller.
            _coderFormManager.ManagedForm.ReadDataCarrier(dataCarrier);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(100);

            return dataCarrier;
        }

        /// <summary>
        /// Obliterates any physical marking that appears on a
        /// station by erasing the entire area as defined in
        /// the eraseField paramater list
        /// </summary>
        /// <param name="eraseParams">The erase options.</param>
        protected override void EraseTicketImpl(TicketEraseParams eraseParams)
        {
            // Erasing pauses for 200 ms instead of the usual 100 ms.
            base.EraseTicketImpl(eraseParams);
            _coderFormManager.ManagedForm.EraseTicket(eraseParams);

            // Pause for the momentum of GUI:
            System.Threading.Thread.Sleep(200);
        }

        /// <summary>
        /// Opens the shutter of the device.
        /// </summary>
        protected override void OpenShutterImpl()
        {
            base.OpenShutterImpl();

            // Unlike the other operations, the shutter calls add no pause after updating the form.
            _coderFormManager.ManagedForm.OpenShutter();
        }
 
        /// <summary>
        /// Closes the shutter of the device.
        /// </summary>
        public override void CloseShutter()
        {
            // This overrides the public method rather than an Impl hook, but keeps the same order:
            // base first, then the form.
            base.CloseShutter();

            _coderFormManager.ManagedForm.CloseShutter();
        }

        /// <summary>
        /// Implements the standard finalization of this object.
        /// </summary>
        /// <param name="disposing">
        /// true to release both managed and unmanaged resources; false to release only unmanaged resources.
        /// </param>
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
                base.Dispose(disposing);
            }
        }
    }
}
