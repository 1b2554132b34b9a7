using System;
using System.Collections.Generic;
using System.IO;

namespace SelraLia
{
    /// <summary>
    /// The G7 installation: its root folder (GPath) and the settings of the installation, kept in
    /// GPath\Ini\GBasic.ini, section [IXNOREL].
    /// </summary>
    public static class GG7
    {
        private const string InstallSection = "IXNOREL";

        /// <summary>
        /// Database password that replaces the default one (set before GB.Init for old versions).
        /// </summary>
        public static string Password { get; private set; }

        /// <summary>
        /// The install root, given to the programs by the environment variable G7PATH.
        /// </summary>
        public static string GetGPath()
        {
            return Environment.GetEnvironmentVariable("G7PATH");
        }

        public static string GetAppInstallVersion()
        {
            return ReadSetting(GBasicIni(), InstallSection, "VERSION") ?? "";
        }

        public static string GetAppInstallDate()
        {
            return ReadSetting(GBasicIni(), InstallSection, "DATE") ?? "";
        }

        /// <summary>
        /// The shared data folder; GPath until one is set.
        /// </summary>
        public static string GetGSharedPath()
        {
            return ReadSetting(GBasicIni(), InstallSection, "GSHAREDPATH") ?? GetGPath();
        }

        public static void SetGSharedPath(string path)
        {
            WriteSetting(GBasicIni(), InstallSection, "GSHAREDPATH", path);
        }

        /// <summary>
        /// Service packs are shared by the cash desks, so their folder is under the shared path.
        /// </summary>
        public static string GetServicePackFolder()
        {
            return Path.Combine(GetGSharedPath(), "ServicePack");
        }

        /// <summary>
        /// Records whether the new cash desk is installed (NEWCASHDESK=1) or the old one (0).
        /// </summary>
        public static void SetCashDeskType(bool newCashDesk)
        {
            WriteSetting(GBasicIni(), InstallSection, "NEWCASHDESK", newCashDesk ? "1" : "0");
        }

        public static void OverridePassword(string password)
        {
            Password = password;
        }

        private static string GBasicIni()
        {
            return Path.Combine(GetGPath(), "Ini", "GBasic.ini");
        }

        /// <summary>
        /// Value of Key in [Section] of an ini file, or null when the file, section or key is
        /// missing. Names are compared without case, as the Windows profile calls did.
        /// </summary>
        internal static string ReadSetting(string fileName, string section, string key)
        {
            if (!File.Exists(fileName))
            {
                return null;
            }
            var lines = new List<string>(File.ReadAllLines(fileName));
            int index = FindKey(lines, section, key, out _);
            return index < 0 ? null : lines[index].Substring(lines[index].IndexOf('=') + 1).Trim();
        }

        /// <summary>
        /// Writes Key=Value into [Section], replacing the key's line, adding it at the end of the
        /// section, or adding the section at the end of the file. Other lines stay as they are.
        /// </summary>
        internal static void WriteSetting(string fileName, string section, string key, string value)
        {
            var lines = File.Exists(fileName) ? new List<string>(File.ReadAllLines(fileName)) : new List<string>();
            int sectionEnd;
            int index = FindKey(lines, section, key, out sectionEnd);
            string line = key + "=" + value;
            if (index >= 0)
            {
                lines[index] = line;
            }
            else if (sectionEnd >= 0)
            {
                lines.Insert(sectionEnd, line);
            }
            else
            {
                lines.Add("[" + section + "]");
                lines.Add(line);
            }
            File.WriteAllLines(fileName, lines);
        }

        // Index of the key's line, or -1; sectionEnd is the index after the section's last
        // key line, or -1 when the section is missing.
        private static int FindKey(List<string> lines, string section, string key, out int sectionEnd)
        {
            sectionEnd = -1;
            bool inSection = false;
            for (int i = 0; i < lines.Count; i++)
            {
                string line = lines[i].Trim();
                if (line.StartsWith("["))
                {
                    inSection = string.Equals(line.Trim('[', ']').Trim(), section, StringComparison.OrdinalIgnoreCase);
                    if (inSection)
                    {
                        sectionEnd = i + 1;
                    }
                    continue;
                }
                if (!inSection)
                {
                    continue;
                }
                int eq = line.IndexOf('=');
                if (eq > 0)
                {
                    if (string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    {
                        return i;
                    }
                    sectionEnd = i + 1;
                }
            }
            return -1;
        }
    }
}
