/*
 * Simulated coder device that keeps the base device behaviour and, on each data carrier write,
 * echoes the carrier's identification to the console after the base write completes. Its lifecycle
 * and claim overrides pass straight through to the base class.
 */
using System;
using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Summary description for CoderSimulatorConsole.
    /// </summary>
    public class CoderSimulatorConsole : CoderSimulatorDevice
    {
        public CoderSimulatorConsole()
            : base()
        {
        }

        public CoderSimulatorConsole(CoderSimulatorConsoleConfig config)
            : base(config)
        {        
        }

        protected override DeviceConfig CreateDefaultConfig()
        {
            // Gives the base class a console-specific configuration object when it asks for a
            // default.
            return new CoderSimulatorConsoleConfig();
        }

        #region Initialize and Shutdown

        public override IAsyncResult BeginInitialize(DeviceInitializeOptions deviceInitOptions, AsyncCallback finishedCallback)
        {
            return base.BeginInitialize(deviceInitOptions, finishedCallback);
        }

        public override void Initialize(DeviceInitializeOptions deviceInitOptions)
        {
            base.Initialize(deviceInitOptions);
        }

        public override void Shutdown()
        {
            base.Shutdown();
        }

        #endregion

        protected override void OnDeviceClaimed(DeviceClaimOptions options)
        {
            base.OnDeviceClaimed(options);
        }

        protected override void OnDeviceReleased()
        {
            base.OnDeviceReleased();
        }

        protected override void WriteDataCarrierImpl(DataCarrier dataCarrier)
        {
            // Checked before the base call, so a null carrier fails here and never reaches the
            // base write or the Identification access below.
            if (dataCarrier == null)
            {
                throw new ArgumentNullException("dataCarrier");
            }

            base.WriteDataCarrierImpl(dataCarrier);

            // Printed only after the base write returns, so a write that throws leaves no console
            // line.
            Console.WriteLine("Write DataCarrier " + dataCarrier.Identification);
        }
    }
}
