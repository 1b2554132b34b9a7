/*
 * Starts the application. It refuses to run a second copy, then resolves the install path and the
 * version from GBasic.ini. It selects per-version settings, initialises the GBasic global object
 * and opens the main form. The public static fields it fills are read later by the other classes.
 */
using System;
using System.Windows.Forms;

using System.IO;
using GBasic;

using CheckAccount.Properties;
using System.Diagnostics;
using SelraLia;

namespace CheckAccount
{
    static class Program
    {
        /// <summary>
        /// Set once in InitUI before the form opens. GPath is used to locate the ini files, and
        /// G7Version is shown in the form title.
        /// </summary>
        public static Version G7Version;
        public static string GPath;
        public static GGBasic GB;

        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            HandleException.ActivateExceptionHandler();

            string Name = Process.GetCurrentProcess().ProcessName;
            // This process always counts itself, so a count above 1 means another copy with the
            // same process name is already running.
            if (Process.GetProcessesByName(Name).Length > 1)
            {
                MessageBox.Show("The program <" + Name + "> is already running!");
                return;
            }

            if (!InitUI())
            {
                return;
            }
            Application.Run(new frmMain());
        }


        /// <summary>
        /// Initialisation des sigletons GBasic.
        /// </summary>
        private static bool InitUI()
        {
            GB = GBasic.GBGlobal.GB;
            // GPath must be set before ReadVersion, which builds the ini path from it.
            GPath = SelraLia.GG7.GetGPath();
            var version = ReadVersion();
            // Version.TryParse needs at least a major and minor part, so a bare "16" is rejected
            // here.
            if (string.IsNullOrWhiteSpace(version) || (!Version.TryParse(version, out G7Version)))
            {
                MessageBox.Show("Cannot read G7 version. GBasic.ini not found or invalid.");
                return false;
            }

            // Only the major number matters. For example, "17.2.0.1234" overrides the password, 18
            // to 20 need nothing extra, and 15 or 21 stop start-up.
            switch (G7Version.Major)
            {
                case 16:
                    SelraLia.GG7.OverridePassword("PASSWORD_PLACEHOLDER_V16");
                    break;
                case 17:
                    SelraLia.GG7.OverridePassword("PASSWORD_PLACEHOLDER_V17");
                    break;
                case 18:
                case 19:
                case 20:
                    break;
                default:
                    MessageBox.Show($"Unsupported version <{version}> Must be 16 or greater");
                    return false;

            }
            if (!GB.Init(true))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Lit le n° de version dans GBasic.ini, peut contenir des valeurs invalides
        /// (les 4 derniers digits hors version majeure sont utilisés pour autre chose)
        /// </summary>
        private static string ReadVersion()
        {
            // For example, a GPath of C:\G gives C:\G\Ini\GBasic.ini, read at section IXNOREL, key
            // VERSION.
            var fileName = Path.Combine(GPath, $"Ini\\GBasic.ini");
            return Helper.ConfigReadString(new GConfig(fileName), "IXNOREL", "VERSION");
        }
    }
}
