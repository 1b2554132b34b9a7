using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace SelraLia
{
    /// <summary>
    /// Barcode images drawn in device dots, black bars on white.
    /// </summary>
    public static class Barcode
    {
        // Interleaved 2 of 5: for each digit, the five elements from left to right, n narrow, w wide.
        private static readonly string[] Digits2Of5 =
            { "nnwwn", "wnnnw", "nwnnw", "wwnnn", "nnwnw", "wnwnn", "nwwnn", "nnnww", "wnnwn", "nwnwn" };

        /// <summary>
        /// Draws the digits of data (the code has no other characters) as Interleaved 2 of 5, height dots high. Digits go in pairs, the first
        /// one in the bars and the second in the spaces between them, so an odd count gets a
        /// leading 0. The start is narrow bar/space/bar/space, the stop is wide bar, narrow space,
        /// narrow bar; the image holds no quiet zone.
        /// </summary>
        public static Bitmap DrawBarcode2Of5Interleaved(string data, int height, int narrowWidth, int wideWidth)
        {
            data = new string(data.Where(c => c >= '0' && c <= '9').ToArray());
            if (data.Length % 2 == 1)
            {
                data = "0" + data;
            }
            // Element widths in order, bars at even indexes and spaces at odd ones.
            var widths = new List<int> { narrowWidth, narrowWidth, narrowWidth, narrowWidth };
            for (int i = 0; i < data.Length; i += 2)
            {
                string bars = Digits2Of5[data[i] - '0'];
                string spaces = Digits2Of5[data[i + 1] - '0'];
                for (int k = 0; k < 5; k++)
                {
                    widths.Add(bars[k] == 'w' ? wideWidth : narrowWidth);
                    widths.Add(spaces[k] == 'w' ? wideWidth : narrowWidth);
                }
            }
            widths.Add(wideWidth);
            widths.Add(narrowWidth);
            widths.Add(narrowWidth);

            int total = 0;
            foreach (int w in widths)
            {
                total += w;
            }
            var bitmap = new Bitmap(total, height);
            using (var graph = Graphics.FromImage(bitmap))
            {
                graph.Clear(Color.White);
                int x = 0;
                for (int i = 0; i < widths.Count; i++)
                {
                    if (i % 2 == 0)
                    {
                        graph.FillRectangle(Brushes.Black, x, 0, widths[i], height);
                    }
                    x += widths[i];
                }
            }
            return bitmap;
        }
    }
}
