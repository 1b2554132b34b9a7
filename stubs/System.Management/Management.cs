// Stand-in for the WMI classes of System.Management (Windows Management Instrumentation), which
// Mono does not implement. The two classes the device drivers ask for are answered from this
// machine: Win32_Printer from the installed printers (Name, WorkOffline, PrinterStatus 3 = idle)
// and Win32_SerialPort from the serial ports (DeviceID, PNPDeviceID "BTH..." for a Bluetooth
// serial port /dev/rfcommN).
using System;
using System.Collections;
using System.Collections.Generic;

namespace System.Management
{
    /// <summary>One property of a management object.</summary>
    public class PropertyData
    {
        internal PropertyData(object value)
        {
            Value = value;
        }

        public object Value { get; private set; }
    }

    /// <summary>The properties of a management object by name.</summary>
    public class PropertyDataCollection
    {
        private readonly Dictionary<string, object> _values;

        internal PropertyDataCollection(Dictionary<string, object> values)
        {
            _values = values;
        }

        public PropertyData this[string propertyName]
        {
            get { return new PropertyData(_values[propertyName]); }
        }
    }

    /// <summary>An instance of a management class.</summary>
    public class ManagementObject : IDisposable
    {
        private readonly Dictionary<string, object> _values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        internal ManagementObject(params object[] namesAndValues)
        {
            for (int i = 0; i < namesAndValues.Length; i += 2)
                _values[(string)namesAndValues[i]] = namesAndValues[i + 1];
        }

        public object this[string propertyName]
        {
            get { return _values[propertyName]; }
        }

        public PropertyDataCollection Properties
        {
            get { return new PropertyDataCollection(_values); }
        }

        public void Dispose()
        {
        }
    }

    /// <summary>The instances a query or class returned.</summary>
    public class ManagementObjectCollection : IEnumerable, IDisposable
    {
        private readonly List<ManagementObject> _objects;

        internal ManagementObjectCollection(List<ManagementObject> objects)
        {
            _objects = objects;
        }

        public IEnumerator GetEnumerator()
        {
            return _objects.GetEnumerator();
        }

        public void Dispose()
        {
        }

        /// <summary>The instances of a class of this machine by its name (Win32_Printer, Win32_SerialPort).</summary>
        internal static ManagementObjectCollection OfClass(string className)
        {
            List<ManagementObject> objects = new List<ManagementObject>();
            if (className.Equals("Win32_Printer", StringComparison.OrdinalIgnoreCase))
            {
                foreach (string name in System.Drawing.Printing.PrinterSettings.InstalledPrinters)
                    objects.Add(new ManagementObject("Name", name, "WorkOffline", false, "PrinterStatus", 3));
            }
            else if (className.Equals("Win32_SerialPort", StringComparison.OrdinalIgnoreCase))
            {
                foreach (string port in System.IO.Ports.SerialPort.GetPortNames())
                    objects.Add(new ManagementObject("DeviceID", port,
                        "PNPDeviceID", port.StartsWith("/dev/rfcomm", StringComparison.Ordinal) ? "BTHENUM\\" + port.Substring(5) : String.Empty));
            }
            else
            {
                throw new ManagementException("Invalid class " + className);
            }
            return new ManagementObjectCollection(objects);
        }
    }

    /// <summary>A management class; its instances are those of this machine.</summary>
    public class ManagementClass : IDisposable
    {
        private readonly string _path;

        public ManagementClass(string path)
        {
            _path = path;
        }

        public ManagementObjectCollection GetInstances()
        {
            return ManagementObjectCollection.OfClass(_path);
        }

        public void Dispose()
        {
        }
    }

    /// <summary>A WQL query of the form "SELECT * FROM class".</summary>
    public class ManagementObjectSearcher : IDisposable
    {
        private readonly string _query;

        public ManagementObjectSearcher(string queryString)
        {
            _query = queryString;
        }

        public ManagementObjectCollection Get()
        {
            string[] words = _query.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            int from = Array.FindIndex(words, w => w.Equals("FROM", StringComparison.OrdinalIgnoreCase));
            if (from < 0 || from + 1 >= words.Length)
                throw new ManagementException("Invalid query");
            return ManagementObjectCollection.OfClass(words[from + 1]);
        }

        public void Dispose()
        {
        }
    }

    [Serializable]
    public class ManagementException : Exception
    {
        public ManagementException(string message)
            : base(message)
        {
        }
    }
}
