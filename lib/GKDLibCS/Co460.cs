// The Co460 coders (Coder Unlimited): the coder device of TorvoZo.Devices, reached over USB, and
// its chip unit seen as a BLLDevice.
using TorvoZo.Communications;
using TorvoZo.Devices;

namespace GKDLibCS
{
    /// <summary>Opens the Coder Unlimited with the default configuration of its driver.</summary>
    public class Co460Device
    {
        public Co460 co460;

        public void ConnectCo460()
        {
            var config = new CoderUnlimitedConfig();
            co460 = new Co460(CommunicationFactory.CreateCommunicationStack(config.CommConfigs));
            co460.Connect();
        }
    }

    /// <summary>
    /// The chip unit of a Co460. It speaks BLL4, whose command set is not part of this build, so
    /// every telegram ends in the unit's error.
    /// </summary>
    public class BLLCo460 : BLLDevice
    {
        private readonly Co460 _co460;

        public BLLCo460(Co460 co460)
        {
            _co460 = co460;
        }

        public Co460 Co460
        {
            get { return _co460; }
        }

        protected override string Transceive(string telegram)
        {
            return "ERR " + (int)BLLError.ReaderNotConnected + " Co460 chip unit (BLL4) commands are not available in this build";
        }

        public override string ToString()
        {
            return "Co460";
        }
    }
}
