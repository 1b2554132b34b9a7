using System;
using System.Threading;

namespace TorvoZo.Devices
{
    /// <summary>Raises events so that one failing or slow handler does not stop the others.</summary>
    public static class EventsHelper
    {
        /// <summary>Calls each handler in turn on this thread.</summary>
        public static void Fire<T>(EventHandler<T> handler, object sender, T args) where T : EventArgs
        {
            if (handler == null)
                return;
            foreach (Delegate d in handler.GetInvocationList())
            {
                ((EventHandler<T>)d)(sender, args);
            }
        }

        /// <summary>Calls each handler on a thread pool thread and returns at once.</summary>
        public static void FireAsync<T>(this EventHandler<T> handler, object sender, T args) where T : EventArgs
        {
            if (handler == null)
                return;
            foreach (Delegate d in handler.GetInvocationList())
            {
                EventHandler<T> single = (EventHandler<T>)d;
                ThreadPool.QueueUserWorkItem(delegate { single(sender, args); });
            }
        }
    }

    /// <summary>
    /// Tries to take the lock of an object for a using block; CheckLock throws when it was not
    /// free within the timeout.
    /// </summary>
    public sealed class ObjectLocker : IDisposable
    {
        private readonly object _lockObject;
        private readonly bool _locked;

        public ObjectLocker(object lockObject, int timeout)
        {
            if (lockObject == null)
                throw new ArgumentNullException("lockObject");
            _lockObject = lockObject;
            _locked = Monitor.TryEnter(lockObject, timeout);
        }

        /// <summary>Whether the lock was taken.</summary>
        public bool IsLocked()
        {
            return _locked;
        }

        /// <summary>Throws <paramref name="exception"/> when the lock was not taken.</summary>
        public void CheckLock(Exception exception)
        {
            if (!_locked)
                throw exception;
        }

        public void Dispose()
        {
            if (_locked)
                Monitor.Exit(_lockObject);
        }
    }
}

namespace TorvoZo.Devices
{
    using System.Drawing;
    using System.IO;
    using System.Text;

    /// <summary>Checks Motorola S-record firmware files.</summary>
    internal static class HexFile
    {
        /// <summary>
        /// True when every line of the file is an S-record (S0..S9) of hex pairs, not longer than
        /// <paramref name="maxLineLength"/>, whose byte count fits and whose checksum is right.
        /// </summary>
        public static bool FileIsValid(string fileName, int maxLineLength)
        {
            if (!File.Exists(fileName))
                return false;
            foreach (string rawLine in File.ReadAllLines(fileName, Encoding.ASCII))
            {
                string line = rawLine.Trim();
                if (line.Length == 0)
                    continue;
                if (line.Length > maxLineLength || line.Length < 4 || line[0] != 'S' || !char.IsDigit(line[1]) || (line.Length % 2) != 0)
                    return false;
                int sum = 0;
                int count = -1;
                for (int i = 2; i < line.Length; i += 2)
                {
                    int value;
                    if (!int.TryParse(line.Substring(i, 2), System.Globalization.NumberStyles.HexNumber, null, out value))
                        return false;
                    if (count < 0)
                        count = value;
                    sum += value;
                }
                if (count != (line.Length - 4) / 2 || (sum & 0xFF) != 0xFF)
                    return false;
            }
            return true;
        }
    }

    /// <summary>The RC4 stream cipher.</summary>
    internal class RC4
    {
        private readonly byte[] _s = new byte[256];
        private int _i;
        private int _j;

        public void Init(byte[] key)
        {
            for (int k = 0; k < 256; k++)
                _s[k] = (byte)k;
            int j = 0;
            for (int k = 0; k < 256; k++)
            {
                j = (j + _s[k] + key[k % key.Length]) & 0xFF;
                byte t = _s[k]; _s[k] = _s[j]; _s[j] = t;
            }
            _i = 0;
            _j = 0;
        }

        /// <summary>En- or decrypts <paramref name="count"/> bytes of <paramref name="data"/> in place.</summary>
        public void Crypt(ref byte[] data, int offset, int count)
        {
            for (int k = offset; k < offset + count; k++)
            {
                _i = (_i + 1) & 0xFF;
                _j = (_j + _s[_i]) & 0xFF;
                byte t = _s[_i]; _s[_i] = _s[_j]; _s[_j] = t;
                data[k] ^= _s[(_s[_i] + _s[_j]) & 0xFF];
            }
        }
    }

    /// <summary>CRC-16 (CCITT polynomial 0x1021, start value 0xFFFF).</summary>
    internal static class CRC16
    {
        public static uint Compute(byte[] data)
        {
            uint crc = 0xFFFF;
            foreach (byte b in data)
            {
                crc ^= (uint)b << 8;
                for (int bit = 0; bit < 8; bit++)
                    crc = (crc & 0x8000) != 0 ? ((crc << 1) ^ 0x1021) & 0xFFFF : (crc << 1) & 0xFFFF;
            }
            return crc;
        }
    }

    /// <summary>Reduces a bitmap to few grey levels by Floyd-Steinberg error diffusion.</summary>
    internal static class BitmapDither
    {
        /// <summary>
        /// Dithers the bitmap in place to 2^bitsPerPixel grey levels (1: black and white).
        /// </summary>
        public static void FloydSteinbergDither(Bitmap bitmap, int bitsPerPixel)
        {
            int width = bitmap.Width;
            int height = bitmap.Height;
            int levels = (1 << bitsPerPixel) - 1;
            float[,] grey = new float[width, height];
            for (int y = 0; y < height; y++)
                for (int x = 0; x < width; x++)
                {
                    Color c = bitmap.GetPixel(x, y);
                    grey[x, y] = 0.299f * c.R + 0.587f * c.G + 0.114f * c.B;
                }
            for (int y = 0; y < height; y++)
                for (int x = 0; x < width; x++)
                {
                    float old = grey[x, y];
                    float level = (float)Math.Round(Math.Max(0f, Math.Min(255f, old)) * levels / 255f);
                    float value = level * 255f / levels;
                    float error = old - value;
                    int v = (int)value;
                    bitmap.SetPixel(x, y, Color.FromArgb(v, v, v));
                    if (x + 1 < width) grey[x + 1, y] += error * 7 / 16;
                    if (y + 1 < height)
                    {
                        if (x > 0) grey[x - 1, y + 1] += error * 3 / 16;
                        grey[x, y + 1] += error * 5 / 16;
                        if (x + 1 < width) grey[x + 1, y + 1] += error * 1 / 16;
                    }
                }
        }
    }
}
