// Stand-in for the Evolis printer SDK (the Iomem "pebble" port access of Evolis card printers),
// which can't be had. A printer name of the form host:port opens a TCP connection to a stand-in
// printer there (stubs/EvolisPrinter); reads and writes go through that connection. Any other
// printer name can't be reached on this machine: opening it fails with a zero handle.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Runtime.InteropServices;

namespace Evolis
{
    public static class Iomem
    {
        private static int _timeout;
        private static readonly Dictionary<IntPtr, TcpClient> _printers = new Dictionary<IntPtr, TcpClient>();
        private static int _lastHandle;

        /// <summary>Opens the printer's port; zero means the printer could not be opened.</summary>
        public static IntPtr OpenPebble(string printerName)
        {
            int colon = printerName == null ? -1 : printerName.LastIndexOf(':');
            int port;
            if (colon <= 0 || !int.TryParse(printerName.Substring(colon + 1), out port))
                return IntPtr.Zero;
            TcpClient client = new TcpClient();
            try
            {
                client.Connect(printerName.Substring(0, colon), port);
            }
            catch (SocketException)
            {
                client.Close();
                return IntPtr.Zero;
            }
            lock (_printers)
            {
                IntPtr handle = new IntPtr(++_lastHandle);
                _printers[handle] = client;
                return handle;
            }
        }

        public static void ClosePebble(IntPtr handle)
        {
            TcpClient client = Printer(handle);
            if (client == null)
                return;
            lock (_printers)
                _printers.Remove(handle);
            client.Close();
        }

        /// <summary>Sets the read timeout in milliseconds.</summary>
        public static void SetTimeout(int timeout)
        {
            _timeout = timeout;
        }

        /// <summary>Reads what the printer has sent within the timeout; false when nothing came.</summary>
        public static bool ReadPebble(IntPtr handle, IntPtr buffer, int maxBytesToRead, ref uint numberOfBytesRead)
        {
            numberOfBytesRead = 0;
            TcpClient client = Printer(handle);
            if (client == null)
                return false;
            byte[] data = new byte[maxBytesToRead];
            client.ReceiveTimeout = _timeout <= 0 ? 1 : _timeout;
            int read;
            try
            {
                read = client.GetStream().Read(data, 0, maxBytesToRead);
            }
            catch (IOException)
            {
                return false;
            }
            if (read <= 0)
                return false;
            Marshal.Copy(data, 0, buffer, read);
            numberOfBytesRead = (uint)read;
            return true;
        }

        public static bool WritePebble(IntPtr handle, IntPtr buffer, int bytesToWrite)
        {
            TcpClient client = Printer(handle);
            if (client == null)
                return false;
            byte[] data = new byte[bytesToWrite];
            Marshal.Copy(buffer, data, 0, bytesToWrite);
            try
            {
                client.GetStream().Write(data, 0, bytesToWrite);
            }
            catch (IOException)
            {
                return false;
            }
            return true;
        }

        private static TcpClient Printer(IntPtr handle)
        {
            lock (_printers)
            {
                TcpClient client;
                return _printers.TryGetValue(handle, out client) ? client : null;
            }
        }
    }
}
