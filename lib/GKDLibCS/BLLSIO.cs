// A coding unit of the ticket-reader family (gate readers on a SIO 450 serial link): the BLL
// telegrams of BLLDevice go over the device's communication.
using System;
using System.Text;
using TorvoZo.Communications;
using TorvoZo.Devices;

namespace GKDLibCS
{
    public class BLLSIO : BLLDevice
    {
        private const int Timeout = 3000;
        private readonly Communication _communication;

        public BLLSIO(Communication communication)
        {
            _communication = communication;
        }

        /// <summary>The gate device of a family on a serial port (KDLibro: key-detector gate, MiTW63: mobile reader gate, CR95HFSIO: SD805).</summary>
        public static TicketReaderFamily CreateTicketReaderFamilyDevice(string portName, TicketReaderFamilyEnum family)
        {
            switch (family)
            {
                case TicketReaderFamilyEnum.KDLibro:
                    return BaseDeviceFactory.CreateKeyDetectorGateDevice(portName);
                case TicketReaderFamilyEnum.MiTW63:
                    return BaseDeviceFactory.CreateMobileReaderGateDevice(portName);
                case TicketReaderFamilyEnum.CR95HFSIO:
                    return BaseDeviceFactory.CreateSD805Device(portName);
                default:
                    throw new BLLException(BLLError.InvalidSetParameter, family + " is not a ticket-reader family device");
            }
        }

        /// <summary>One line out, one line back.</summary>
        protected override string Transceive(string telegram)
        {
            var data = Encoding.ASCII.GetBytes(telegram + "\n");
            int written;
            _communication.Write(data, data.Length, out written, Timeout);
            var answer = new StringBuilder();
            var buffer = new byte[1];
            while (true)
            {
                int read;
                _communication.Read(ref buffer, 1, out read, Timeout);
                if (read == 0 || buffer[0] == (byte)'\n')
                    break;
                answer.Append((char)buffer[0]);
            }
            return answer.ToString();
        }

        public override void Dispose()
        {
            _communication.Disconnect();
        }

        public override string ToString()
        {
            return "SIO " + _communication.InternalID;
        }
    }
}
