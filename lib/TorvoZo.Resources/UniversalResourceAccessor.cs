using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;

namespace TorvoZo.Resources
{
    /// <summary>
    /// Images embedded in any assembly, found by file name, the translation hook of the pads,
    /// and the factor by which the screen's resolution scales the designed sizes (96 dpi = 1).
    /// </summary>
    public static class UniversalResourceAccessor
    {
        private static SizeF? _scalingFactor;

        public static LocalizeMethodHandler TranslateMethod { get; set; }

        public static SizeF ScalingFactor
        {
            get
            {
                if (!_scalingFactor.HasValue)
                {
                    using (Bitmap bitmap = new Bitmap(1, 1))
                    using (Graphics graphics = Graphics.FromImage(bitmap))
                    {
                        _scalingFactor = new SizeF(graphics.DpiX / 96F, graphics.DpiY / 96F);
                    }
                }
                return _scalingFactor.Value;
            }
        }

        public static string GetLocalizedText(string defaultText, string textCode)
        {
            return (TranslateMethod == null) ? defaultText : TranslateMethod(textCode, defaultText);
        }

        public static Bitmap GetBitmap(string assemblyName, string fileName)
        {
            return GetBitmap(Assembly.Load(assemblyName), fileName);
        }

        /// <summary>
        /// The image embedded in <paramref name="assembly"/> under a name ending with <paramref name="fileName"/>; null when there is none.
        /// </summary>
        public static Bitmap GetBitmap(Assembly assembly, string fileName)
        {
            using (Stream stream = Open(assembly, fileName))
            {
                return (stream == null) ? null : new Bitmap(stream);
            }
        }

        /// <summary>
        /// The icon embedded in <paramref name="assembly"/> under a name ending with <paramref name="name"/> (".ico" may be left out); null when there is none.
        /// </summary>
        public static Icon GetIcon(Assembly assembly, string name)
        {
            using (Stream stream = Open(assembly, name) ?? Open(assembly, name + ".ico"))
            {
                return (stream == null) ? null : new Icon(stream);
            }
        }

        private static Stream Open(Assembly assembly, string fileName)
        {
            string resourceName = assembly.GetManifestResourceNames()
                .FirstOrDefault(n => n == fileName || n.EndsWith("." + fileName, StringComparison.Ordinal));
            return (resourceName == null) ? null : assembly.GetManifestResourceStream(resourceName);
        }
    }
}
