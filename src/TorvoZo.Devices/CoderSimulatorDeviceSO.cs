/*
 * Wraps a CoderSimulator, built on a given Communication, as a DeviceSO and hands it to the base
 * class through the BaseDevice property. The base class calls the overrides. ApplyConfig rejects
 * null before forwarding. CreateDeviceCapabilities builds a fixed description of the device: three
 * trays, the produce, erase and read functions per ticket media type, the equipment flags, the
 * feed and eject positions, and the printer limits from CreateTicketPrinterCapabilities. Dispose
 * shuts the object down and disposes the simulator before the base class cleans up.
 */
using System;
using System.Collections.Generic;
using TorvoZo.Communications;
using TorvoZo.Common.Ticketing;
using TorvoZo.Diagnostics;


namespace TorvoZo.Devices
{
    public class CoderSimulatorDeviceSO : DeviceSO
    {
        #region Construction / Destruction

        /// <summary>
        /// Owned simulator: created in the constructor, then disposed and set to null in Dispose,
        /// after which BaseDevice returns null.
        /// </summary>
        private CoderSimulator _theDevice;

        public CoderSimulatorDeviceSO(Communication comm)
        {
            // The communication is passed straight to the simulator; no null check is made here.
            _theDevice = new CoderSimulator(comm);
        }
        #endregion
        #region DeviceSO - Implementation

        protected override BaseDevice BaseDevice => _theDevice;

        protected override void ApplyConfig(DeviceConfig config)
        {
            // Checked here so the base implementation never receives a null config.
            if (config == null)
            {
                throw new ArgumentNullException(nameof(config));
            }

            base.ApplyConfig(config);
        }


        protected override DeviceCapabilities CreateDeviceCapabilities()
        {
            DeviceCapabilities theCaps = new DeviceCapabilities();

            // Three trays, matching the Tray1 to Tray3 feed positions added below.
            theCaps.TrayCount = 3;
            theCaps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyTicket);
            theCaps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.EraseTicket, TicketMediaType.KeyTicket);
            theCaps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyTicket);
            theCaps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);
            theCaps.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);

            // Starts with one flag and ORs the others in, so Equipment holds all eight equipment
            // kinds as a single combined value.
            DeviceEquipment fullDevice = DeviceEquipment.CrosswiseBarcodeReader;
            fullDevice |= DeviceEquipment.KeycardReader;
            fullDevice |= DeviceEquipment.MagnetReader;
            fullDevice |= DeviceEquipment.SwatchReader;
            fullDevice |= DeviceEquipment.Leporello;
            fullDevice |= DeviceEquipment.Tray;
            fullDevice |= DeviceEquipment.ParkPosition;
            fullDevice |= DeviceEquipment.PrintHead;


            theCaps.Equipment = fullDevice;

            // Each call creates new feed and eject lists, so one capabilities object does not
            // share its lists with another built by a later call.
            List<TicketPosition> ticketFeedPositions = new List<TicketPosition>();
            ticketFeedPositions.Add(TicketPosition.Manual);
            ticketFeedPositions.Add(TicketPosition.External);
            ticketFeedPositions.Add(TicketPosition.Tray1);
            ticketFeedPositions.Add(TicketPosition.Tray2);
            ticketFeedPositions.Add(TicketPosition.Tray3);
            ticketFeedPositions.Add(TicketPosition.Leporello1);
            ticketFeedPositions.Add(TicketPosition.Leporello2);

            theCaps.TicketFeedPositions = ticketFeedPositions;

            List<TicketPosition> ticketEjectPositions = new List<TicketPosition>();
            ticketEjectPositions.Add(TicketPosition.Front);
            ticketEjectPositions.Add(TicketPosition.FrontTray);
            ticketEjectPositions.Add(TicketPosition.Retract);
            theCaps.TicketEjectPositions = ticketEjectPositions;

            // The printer limits come from a separate helper and are attached last, just before
            // the capabilities are returned.
            theCaps.PrintingCaps = CreateTicketPrinterCapabilities();

            return theCaps;
        }

        /// <summary>
        /// Returns fixed limits with a different resolution per axis, so anything scaling an image
        /// to this printer must use the horizontal and vertical values separately, not one value
        /// for both.
        /// </summary>
        private TicketPrinterCapabilities CreateTicketPrinterCapabilities()
        {
            TicketPrinterCapabilities pcaps = new TicketPrinterCapabilities();
            pcaps.BitsPerPixel = 24;
            pcaps.Width = 640;
            pcaps.Height = 1024;
            pcaps.HorizontalResolution = 301.03702f;
            pcaps.VerticalResolution = 303.4959f;
            pcaps.HorizontalOffset = 0;
            pcaps.VerticalOffset = 0;
            pcaps.ValidPrintIntensities = new Range<float>(50, 150);
            pcaps.ValidEraseIntensities = new Range<float>(50, 150);
            pcaps.ValidPrintHeadPressures = new Range<int>(1, 4);
            return pcaps;
        }

        #endregion
        #region Dispose pattern

        // Dispose(bool disposing) executes in two distinct scenarios.
        // If disposing equals true, the method has been called directly
        // or indirectly by a user's code. Managed and unmanaged resources
        // can be disposed.
        // If disposing equals false, the method has been called by the
        // finalizer and you should not reference other objects. Only
        // unmanaged resources can be disposed.
        protected override void Dispose(bool disposing)
        {
            // The finally block makes sure base.Dispose runs even if Shutdown or the simulator's
            // Dispose throws.
            try
            {
                // When Disposed is already true, shutdown and simulator disposal are skipped, but
                // the base class still runs on every call.
                if (!Disposed)
                {
                    // If disposing equals true, dispose all managed
                    // and unmanaged resources.
                    if (disposing)
                    {
                        // Dispose managed resources.
                        Shutdown();
                        // Shutdown runs first, while the simulator is still reachable through
                        // BaseDevice; the null check covers a field that has already been cleared.
                        if (_theDevice != null)
                        {
                            _theDevice.Dispose();
                            // Clearing the field leaves no reference to a disposed simulator.
                            _theDevice = null;
                        }
                    }
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }
        #endregion
    }
}
