// Part of the stand-ins for the devices (stubs/TicketReader, stubs/KeyDetectorDuoReader,
// stubs/CoderUnlimited): the frame of the devices' protocols as the communication layer sends it:
// US, the bytes as hex chars, the inverted low byte of the sum of those chars as two hex chars, EOT.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace Bll4StandIn
{
    public static class HexFrame
    {
        private const byte US = 0x1F, EOT = 0x04;

        /// <summary>The payload of the next well-formed frame, or null at the end of the stream.</summary>
        public static byte[] Read(Stream stream)
        {
            while (true)
            {
                int b;
                while ((b = stream.ReadByte()) != US)
                    if (b < 0)
                        return null;
                StringBuilder text = new StringBuilder();
                while ((b = stream.ReadByte()) != EOT)
                {
                    if (b < 0)
                        return null;
                    text.Append((char)b);
                }
                byte[] payload = Decode(text.ToString());
                if (payload != null)
                    return payload;
            }
        }

        private static byte[] Decode(string text)
        {
            if (text.Length < 2 || text.Length % 2 != 0)
                return null;
            byte sum = 0;
            for (int i = 0; i < text.Length - 2; i++)
                sum += (byte)text[i];
            byte[] bytes = new byte[text.Length / 2];
            for (int i = 0; i < bytes.Length; i++)
                if (!byte.TryParse(text.Substring(2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out bytes[i]))
                    return null;
            if (bytes[bytes.Length - 1] != (byte)~sum)
                return null;
            byte[] payload = new byte[bytes.Length - 1];
            Array.Copy(bytes, payload, payload.Length);
            return payload;
        }

        public static void Write(Stream stream, params byte[][] parts)
        {
            List<byte> payload = new List<byte>();
            foreach (byte[] part in parts)
                payload.AddRange(part);
            StringBuilder text = new StringBuilder();
            foreach (byte b in payload)
                text.Append(b.ToString("X2", CultureInfo.InvariantCulture));
            byte sum = 0;
            foreach (char c in text.ToString())
                sum += (byte)c;
            text.Append(((byte)~sum).ToString("X2", CultureInfo.InvariantCulture));
            byte[] frame = Encoding.ASCII.GetBytes("\x1F" + text + "\x04");
            stream.Write(frame, 0, frame.Length);
        }
    }
}
