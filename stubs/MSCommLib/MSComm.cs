// Stand-in for MSCommLib (the MSComm serial communications ActiveX control): the port number,
// the "baud,parity,data,stop" settings, opening and closing, and Output, done by the serial port
// of TorvoZo.Communications (port COMn where the port settings place it, see PortMap).
using System;
using System.IO.Ports;
using TorvoZo.Communications;

namespace MSCommLib
{
    public class MSComm : IDisposable
    {
        // Holds the settings; the port itself is comm.
        private readonly SerialPort port = new SerialPort();
        private SerialCommunication comm;
        private short commPort = 1;
        private string settings = "9600,n,8,1";

        public short CommPort
        {
            get { return commPort; }
            set { commPort = value; }
        }

        public string Settings
        {
            get { return settings; }
            set
            {
                string[] parts = value.Split(',');
                if (parts.Length != 4) throw new ArgumentException("Invalid property value", nameof(Settings));
                int baud = int.Parse(parts[0].Trim());
                Parity parity;
                switch (parts[1].Trim().ToLowerInvariant())
                {
                    case "n": parity = Parity.None; break;
                    case "e": parity = Parity.Even; break;
                    case "o": parity = Parity.Odd; break;
                    case "m": parity = Parity.Mark; break;
                    case "s": parity = Parity.Space; break;
                    default: throw new ArgumentException("Invalid property value", nameof(Settings));
                }
                int dataBits = int.Parse(parts[2].Trim());
                StopBits stop;
                switch (parts[3].Trim())
                {
                    case "1": stop = StopBits.One; break;
                    case "1.5": stop = StopBits.OnePointFive; break;
                    case "2": stop = StopBits.Two; break;
                    default: throw new ArgumentException("Invalid property value", nameof(Settings));
                }
                port.BaudRate = baud;
                port.Parity = parity;
                port.DataBits = dataBits;
                port.StopBits = stop;
                settings = value;
            }
        }

        public bool PortOpen
        {
            get { return comm != null; }
            set
            {
                if (value == PortOpen) return;
                if (value)
                {
                    SerialProperties props = new SerialProperties();
                    props.PortName = "COM" + commPort;
                    props.Baudrate = (EBaudrate)port.BaudRate;
                    props.Parity = port.Parity == Parity.Odd ? EParity.Odd : port.Parity == Parity.Even ? EParity.Even : EParity.None;
                    props.DataBits = (EDataBits)port.DataBits;
                    props.StopBits = port.StopBits == StopBits.Two ? EStopBits.StopBits2 : EStopBits.StopBits1;
                    SerialCommunication opened = new SerialCommunication(props);
                    opened.Connect();
                    comm = opened;
                }
                else
                {
                    comm.Dispose();
                    comm = null;
                }
            }
        }

        public object Output
        {
            set
            {
                if (!PortOpen) throw new InvalidOperationException("Port is closed");
                // The control sends strings byte for byte (the caller has converted them to the
                // OEM code page already).
                byte[] bytes = value as byte[] ?? System.Text.Encoding.GetEncoding(28591).GetBytes(Convert.ToString(value));
                int written;
                comm.Write(bytes, bytes.Length, out written, 5000);
            }
        }

        public void Dispose()
        {
            PortOpen = false;
            port.Dispose();
        }
    }
}
