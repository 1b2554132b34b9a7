// Stand-in for the Evolis printer SDK (the Iomem "pebble" port access of Evolis card printers),
// which can't be had. No Evolis printer is reachable on this machine: opening a printer fails
// with a zero handle, and reads and writes on a handle report failure.
using System;

namespace Evolis
{
    public static class Iomem
    {
        private static int _timeout;

        /// <summary>Opens the printer's port; zero means the printer could not be opened.</summary>
        public static IntPtr OpenPebble(string printerName)
        {
            return IntPtr.Zero;
        }

        public static void ClosePebble(IntPtr handle)
        {
        }

        /// <summary>Sets the read timeout in milliseconds.</summary>
        public static void SetTimeout(int timeout)
        {
            _timeout = timeout;
        }

        public static bool ReadPebble(IntPtr handle, IntPtr buffer, int maxBytesToRead, ref uint numberOfBytesRead)
        {
            numberOfBytesRead = 0;
            return false;
        }

        public static bool WritePebble(IntPtr handle, IntPtr buffer, int bytesToWrite)
        {
            return false;
        }
    }
}
