using System;
using System.Drawing;
using System.IO;
using System.Reflection;

namespace TorvoZo.Resources
{
    /// <summary>
    /// Gives the icons and images embedded in a resource assembly by their key (the manifest
    /// resource name, with or without its ".ico"/".png" extension). Each resource assembly has its
    /// own accessor; MyInstance here reads the images of TorvoZo.Resources itself.
    /// </summary>
    public abstract class ResourceAccessorNew
    {
        private static ResourceAccessorNew _myInstance;

        public static ResourceAccessorNew MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new OwnResourceAccessor();
                }
                return _myInstance;
            }
        }

        protected abstract Assembly ResourcesAssembly { get; }

        /// <summary>
        /// The icon under <paramref name="key"/>; null when the assembly holds none.
        /// </summary>
        public Icon GetIcon(string key)
        {
            using (Stream stream = OpenResource(key))
            {
                if (stream == null)
                {
                    return null;
                }
                if (IsIcon(stream))
                {
                    return new Icon(stream);
                }
                using (Bitmap bitmap = new Bitmap(stream))
                {
                    return Icon.FromHandle(bitmap.GetHicon());
                }
            }
        }

        /// <summary>
        /// The icon under <paramref name="key"/> at <paramref name="width"/> x <paramref name="height"/>
        /// (the icon's image of that size, or the image scaled to it); null when the assembly holds none.
        /// </summary>
        public Icon GetIcon(string key, int width, int height)
        {
            using (Stream stream = OpenResource(key))
            {
                if (stream == null)
                {
                    return null;
                }
                if (IsIcon(stream))
                {
                    return new Icon(stream, width, height);
                }
            }
            using (Bitmap bitmap = GetBitmap(key, width, height))
            {
                return Icon.FromHandle(bitmap.GetHicon());
            }
        }

        /// <summary>
        /// The image under <paramref name="key"/> at <paramref name="width"/> x <paramref name="height"/>
        /// (an icon gives its image of that size); null when the assembly holds none.
        /// </summary>
        public Bitmap GetBitmap(string key)
        {
            using (Stream stream = OpenResource(key))
            {
                return stream == null ? null : new Bitmap(Image.FromStream(stream));
            }
        }

        public Bitmap GetBitmap(string key, int width, int height)
        {
            using (Stream stream = OpenResource(key))
            {
                if (stream == null)
                {
                    return null;
                }
                if (IsIcon(stream))
                {
                    using (Icon icon = new Icon(stream, width, height))
                    using (Bitmap image = icon.ToBitmap())
                    {
                        return new Bitmap(image, width, height);
                    }
                }
                using (Image image = Image.FromStream(stream))
                {
                    return new Bitmap(image, width, height);
                }
            }
        }

        private Stream OpenResource(string key)
        {
            Assembly assembly = ResourcesAssembly;
            return assembly.GetManifestResourceStream(key)
                   ?? assembly.GetManifestResourceStream(key + ".ico")
                   ?? assembly.GetManifestResourceStream(key + ".png");
        }

        /// <summary>
        /// An icon file starts with reserved 0 and type 1.
        /// </summary>
        internal static bool IsIcon(Stream stream)
        {
            byte[] header = new byte[4];
            int read = stream.Read(header, 0, 4);
            stream.Position = 0;
            return read == 4 && header[0] == 0 && header[1] == 0 && header[2] == 1 && header[3] == 0;
        }

        private sealed class OwnResourceAccessor : ResourceAccessorNew
        {
            protected override Assembly ResourcesAssembly
            {
                get { return typeof(ResourceAccessorNew).Assembly; }
            }
        }
    }
}
