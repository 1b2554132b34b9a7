// Stand-in for vbAccelerator.Components.Shell.ShellLink (the IShellLink wrapper that creates
// Windows shortcuts): without the shell's COM object it writes the .lnk file itself, in the
// Shell Link binary file format (header, link info with the local target path, then the working
// directory, arguments and icon location strings).
using System;
using System.IO;
using System.Text;

namespace vbAccelerator.Components.Shell
{
    public class ShellLink : IDisposable
    {
        private const uint HasLinkInfo = 0x2, HasWorkingDir = 0x10, HasArguments = 0x20,
            HasIconLocation = 0x40, IsUnicode = 0x80;

        public string Target { get; set; } = "";
        public string WorkingDirectory { get; set; } = "";
        public string Arguments { get; set; } = "";
        public string IconPath { get; set; } = "";

        public void Save(string linkFile)
        {
            uint flags = HasLinkInfo | IsUnicode;
            if (!string.IsNullOrEmpty(WorkingDirectory)) flags |= HasWorkingDir;
            if (!string.IsNullOrEmpty(Arguments)) flags |= HasArguments;
            if (!string.IsNullOrEmpty(IconPath)) flags |= HasIconLocation;

            using (var w = new BinaryWriter(File.Create(linkFile)))
            {
                // ShellLinkHeader
                w.Write(0x4C);
                w.Write(new Guid("00021401-0000-0000-C000-000000000046").ToByteArray());
                w.Write(flags);
                uint attributes = 0;
                long created = 0, accessed = 0, written = 0;
                uint size = 0;
                if (File.Exists(Target))
                {
                    var info = new FileInfo(Target);
                    attributes = (uint)info.Attributes;
                    created = info.CreationTimeUtc.ToFileTimeUtc();
                    accessed = info.LastAccessTimeUtc.ToFileTimeUtc();
                    written = info.LastWriteTimeUtc.ToFileTimeUtc();
                    size = (uint)Math.Min(info.Length, uint.MaxValue);
                }
                w.Write(attributes);
                w.Write(created);
                w.Write(accessed);
                w.Write(written);
                w.Write(size);
                w.Write(0);          // icon index
                w.Write(1);          // SW_SHOWNORMAL
                w.Write((ushort)0);  // hot key
                w.Write((ushort)0);
                w.Write(0);
                w.Write(0);

                // LinkInfo: a fixed volume and the target as local base path
                byte[] basePath = Encoding.Default.GetBytes((Target ?? "") + "\0");
                byte[] volumeId = new byte[17];
                BitConverter.GetBytes(17).CopyTo(volumeId, 0);
                BitConverter.GetBytes(3).CopyTo(volumeId, 4);    // DRIVE_FIXED
                BitConverter.GetBytes(0x10).CopyTo(volumeId, 12); // label offset, empty label
                int headerSize = 0x1C;
                int basePathOffset = headerSize + volumeId.Length;
                int suffixOffset = basePathOffset + basePath.Length;
                int linkInfoSize = suffixOffset + 1;
                w.Write(linkInfoSize);
                w.Write(headerSize);
                w.Write(1);          // VolumeIDAndLocalBasePath
                w.Write(headerSize);
                w.Write(basePathOffset);
                w.Write(0);
                w.Write(suffixOffset);
                w.Write(volumeId);
                w.Write(basePath);
                w.Write((byte)0);

                // StringData
                if ((flags & HasWorkingDir) != 0) WriteString(w, WorkingDirectory);
                if ((flags & HasArguments) != 0) WriteString(w, Arguments);
                if ((flags & HasIconLocation) != 0) WriteString(w, IconPath);

                // terminal block of ExtraData
                w.Write(0);
            }
        }

        private static void WriteString(BinaryWriter w, string s)
        {
            w.Write((ushort)s.Length);
            w.Write(Encoding.Unicode.GetBytes(s));
        }

        public void Dispose() { }
    }
}
