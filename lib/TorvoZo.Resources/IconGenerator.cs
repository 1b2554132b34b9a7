using System.Drawing;
using System.IO;
using System.Reflection;

namespace TorvoZo.Resources
{
    /// <summary>
    /// How the overlay icon is laid on the base icon: BottomRight puts it at half size in the
    /// bottom right corner; Return and DifferentBitmaps lay it over the whole base.
    /// </summary>
    public enum CombinationRule
    {
        BottomRight = 0,
        Return,
        DifferentBitmaps
    }

    /// <summary>
    /// Makes one icon of two icons embedded in resource assemblies.
    /// </summary>
    public static class IconGenerator
    {
        private const int _cSize = 48;

        /// <summary>
        /// The 48 x 48 icon (as an .ico stream at position 0) of the base icon with the overlay laid
        /// on it by <paramref name="combinationRule"/>; a missing icon is left out, null when both are.
        /// </summary>
        public static Stream CombineIcons(string assemblyNameBase, string iconBase, string assemblyNameOverlay, string iconOverlay, CombinationRule combinationRule)
        {
            using (Icon baseIcon = LoadIcon(assemblyNameBase, iconBase))
            using (Icon overlayIcon = LoadIcon(assemblyNameOverlay, iconOverlay))
            {
                if (baseIcon == null && overlayIcon == null)
                {
                    return null;
                }
                using (Bitmap bitmap = new Bitmap(_cSize, _cSize))
                {
                    using (Graphics graphics = Graphics.FromImage(bitmap))
                    {
                        if (baseIcon != null)
                        {
                            graphics.DrawIcon(baseIcon, new Rectangle(0, 0, _cSize, _cSize));
                        }
                        if (overlayIcon != null)
                        {
                            Rectangle area = (combinationRule == CombinationRule.BottomRight)
                                ? new Rectangle(_cSize / 2, _cSize / 2, _cSize / 2, _cSize / 2)
                                : new Rectangle(0, 0, _cSize, _cSize);
                            graphics.DrawIcon(overlayIcon, area);
                        }
                    }
                    MemoryStream stream = new MemoryStream();
                    using (Icon icon = Icon.FromHandle(bitmap.GetHicon()))
                    {
                        icon.Save(stream);
                    }
                    stream.Position = 0;
                    return stream;
                }
            }
        }

        private static Icon LoadIcon(string assemblyName, string iconName)
        {
            if (string.IsNullOrEmpty(assemblyName) || string.IsNullOrEmpty(iconName))
            {
                return null;
            }
            return UniversalResourceAccessor.GetIcon(Assembly.Load(assemblyName), iconName);
        }
    }
}
