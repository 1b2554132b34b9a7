// Stand-in for a 2 x 20 customer pole display (KC350, Epson) on a serial port, which can't be had
// here. It opens a pseudo-terminal, links its serial end at the path given (argument 1, default
// /tmp/COM3), which is then the display's port setting (Param), and appends every byte it receives
// to a file (argument 2, default PoleDisplay.out). Like a KC350 it answers the configuration query
// ESC 06 'S' with its 7-byte configuration (already in mode 350).
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;

namespace PoleDisplay
{
    public class Program
    {
        [DllImport("libc", SetLastError = true)] private static extern int posix_openpt(int flags);
        [DllImport("libc", SetLastError = true)] private static extern int grantpt(int fd);
        [DllImport("libc", SetLastError = true)] private static extern int unlockpt(int fd);
        [DllImport("libc", SetLastError = true)] private static extern IntPtr ptsname(int fd);
        [DllImport("libc", SetLastError = true)] private static extern int open(string path, int flags);
        [DllImport("libc", SetLastError = true)] private static extern int read(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc", SetLastError = true)] private static extern int write(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc", SetLastError = true)] private static extern int symlink(string target, string link);
        [DllImport("libc", SetLastError = true)] private static extern int unlink(string path);

        private const int O_RDWR = 2, O_NOCTTY = 0x100;
        private static readonly byte[] Configuration = { 27, 5, (byte)'S', 0x80, 0x90, 0x84, 0x85 };

        public static int Main(string[] args)
        {
            string link = args.Length > 0 ? args[0] : "/tmp/COM3";
            string output = args.Length > 1 ? args[1] : "PoleDisplay.out";
            Open(link, output);
            Console.WriteLine("Pole display on {0}, output {1}", link, output);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Opens the display's port, linked at the path, and serves it on a background thread.</summary>
        public static void Open(string link, string output)
        {
            int master = posix_openpt(O_RDWR | O_NOCTTY);
            if (master < 0 || grantpt(master) != 0 || unlockpt(master) != 0)
                throw new IOException("no pseudo-terminal: error " + Marshal.GetLastWin32Error());
            string serialEnd = Marshal.PtrToStringAnsi(ptsname(master));
            // Kept open so that the port stays up between the driver's connections.
            open(serialEnd, O_RDWR | O_NOCTTY);
            unlink(link);
            if (symlink(serialEnd, link) != 0)
                throw new IOException("cannot link " + link + ": error " + Marshal.GetLastWin32Error());
            Thread serve = new Thread(() => Serve(master, output));
            serve.IsBackground = true;
            serve.Start();
        }

        private static void Serve(int master, string output)
        {
            byte[] buffer = new byte[256];
            byte[] last = new byte[3];
            while (true)
            {
                int n = read(master, buffer, (IntPtr)buffer.Length);
                if (n <= 0) { Thread.Sleep(50); continue; }
                using (FileStream file = new FileStream(output, FileMode.Append, FileAccess.Write))
                    file.Write(buffer, 0, n);
                for (int i = 0; i < n; i++)
                {
                    last[0] = last[1]; last[1] = last[2]; last[2] = buffer[i];
                    if (last[0] == 27 && last[1] == 6 && last[2] == (byte)'S')
                        write(master, Configuration, (IntPtr)Configuration.Length);
                }
            }
        }
    }
}
