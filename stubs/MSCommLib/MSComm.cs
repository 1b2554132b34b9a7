// Stand-in for MSCommLib (the MSComm serial communications ActiveX control): the port number,
// the "baud,parity,data,stop" settings, opening and closing, and Output, done by
// System.IO.Ports.SerialPort.
using System;
using System.IO.Ports;

namespace MSCommLib
{
    public class MSComm : IDisposable
    {
        private readonly SerialPort port = new SerialPort();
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
            get { return port.IsOpen; }
            set
            {
                if (value == port.IsOpen) return;
                if (value)
                {
                    port.PortName = PortName(commPort);
                    // The control sends strings byte for byte (the caller has converted them to the
                    // OEM code page already).
                    port.Encoding = System.Text.Encoding.GetEncoding(28591);
                    port.Open();
                }
                else port.Close();
            }
        }

        public object Output
        {
            set
            {
                if (!port.IsOpen) throw new InvalidOperationException("Port is closed");
                byte[] bytes = value as byte[];
                if (bytes != null) port.Write(bytes, 0, bytes.Length);
                else port.Write(Convert.ToString(value));
            }
        }

        // COM1 is the first serial device of the machine: COM1 on Windows, /dev/ttyS0 elsewhere.
        private static string PortName(short number)
        {
            if (Environment.OSVersion.Platform == PlatformID.Win32NT) return "COM" + number;
            return "/dev/ttyS" + (number - 1);
        }

        public void Dispose()
        {
            port.Dispose();
        }
    }
}
