using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Drawing
{
    /// <summary>
    /// The colours of the suite's screens (the RAL tones they are named after).
    /// </summary>
    public static class Colors
    {
        public static readonly Color Anthracite = Color.FromArgb(56, 62, 66);
        public static readonly Color MelonYellow = Color.FromArgb(244, 169, 0);
        public static readonly Color SilverGrey = Color.FromArgb(138, 149, 151);
        public static readonly Color DarkGrey = Color.FromArgb(169, 169, 169);
    }

    /// <summary>
    /// The font of the suite's controls.
    /// </summary>
    public static class Fonts
    {
        public static Font DefaultFont
        {
            get { return Control.DefaultFont; }
        }

        public static Font GetControlDefaultFont()
        {
            return new Font(DefaultFont, DefaultFont.Style);
        }
    }
}
