using System;
using System.Drawing;
using System.Text;

namespace TorvoZo.Devices
{
    /// <summary>Draws barcodes as images of a given size in millimetres.</summary>
    public class BarcodeGenerator
    {
        /// <summary>Wide bars are this many times as wide as narrow ones.</summary>
        private const float WideRatio = 2.5f;

        /// <summary>Resolution of the target in dots per inch.</summary>
        public struct Resolution
        {
            public Resolution(float horizontal, float vertical)
                : this()
            {
                Horizontal = horizontal;
                Vertical = vertical;
            }

            public float Horizontal { get; private set; }
            public float Vertical { get; private set; }
        }

        private static readonly string[] Patterns =
        {
            "nnwwn", "wnnnw", "nwnnw", "wwnnn", "nnwnw", "wnwnn", "nwwnn", "nnnww", "wnnwn", "nwnwn"
        };

        /// <summary>
        /// Encodes the digits as Interleaved 2 of 5 (a leading 0 is added to an odd count) on a
        /// white image of <paramref name="sizeMm"/>; the bars fill the width and are placed by
        /// <paramref name="alignment"/> when whole pixels leave room.
        /// </summary>
        public Image EncodeInterleaved2of5(string data, Resolution resolution, SizeF sizeMm, StringAlignment alignment)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            foreach (char c in data)
            {
                if (c < '0' || c > '9')
                    throw new ArgumentException("Interleaved 2 of 5 encodes digits only", "data");
            }
            if ((data.Length % 2) != 0)
                data = "0" + data;

            // bar sequence: start (n n n n), pairs of digits (bars of the first, spaces of the second), stop (w n n)
            StringBuilder bars = new StringBuilder("nnnn");
            for (int i = 0; i < data.Length; i += 2)
            {
                string first = Patterns[data[i] - '0'];
                string second = Patterns[data[i + 1] - '0'];
                for (int k = 0; k < 5; k++)
                {
                    bars.Append(first[k]);
                    bars.Append(second[k]);
                }
            }
            bars.Append("wnn");

            int width = Math.Max(1, (int)Math.Round(sizeMm.Width / 25.4f * resolution.Horizontal));
            int height = Math.Max(1, (int)Math.Round(sizeMm.Height / 25.4f * resolution.Vertical));
            float units = 0;
            foreach (char b in bars.ToString())
                units += b == 'w' ? WideRatio : 1f;
            float narrow = Math.Max(1f, (float)Math.Floor(width / units));
            float used = units * narrow;
            float x = 0;
            if (alignment == StringAlignment.Center)
                x = Math.Max(0, (width - used) / 2);
            else if (alignment == StringAlignment.Far)
                x = Math.Max(0, width - used);

            Bitmap image = new Bitmap(width, height);
            image.SetResolution(resolution.Horizontal, resolution.Vertical);
            using (Graphics g = Graphics.FromImage(image))
            {
                g.Clear(Color.White);
                bool bar = true;
                foreach (char b in bars.ToString())
                {
                    float w = b == 'w' ? narrow * WideRatio : narrow;
                    if (bar)
                        g.FillRectangle(Brushes.Black, x, 0, w, height);
                    x += w;
                    bar = !bar;
                }
            }
            return image;
        }
    }
}
