using System;
using System.Windows.Forms;
using System.Drawing.Printing;

using System.Management;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Helper class for creating PrinterSettings out of the string passed in as printer name.
    /// </summary>
    public class WindowsPrinterHelper
    {
        /// <summary>
        /// This function loops through all system printers to find out the current default printer
        /// </summary>
        /// <returns>PrinterSettings of the current default printer or null if the default printer could not be detected</returns>
        public static PrinterSettings CreateDefaultPrinterSettings()
        {
            // Stays null when no installed printer reports itself as the default, which includes
            // the case of no printers at all.
            PrinterSettings printerSettings = null;
            foreach (string printerName in PrinterSettings.InstalledPrinters)
            {
                // A new settings object is built for each name, and only the first one whose
                // IsDefaultPrinter is true is kept.
                PrinterSettings tmp = new PrinterSettings();
                tmp.PrinterName = printerName;
                if (tmp.IsDefaultPrinter)
                {
                    printerSettings = tmp;
                    break;
                }
            }
            return printerSettings;
        }

        /// <summary>
        /// Tryies to create a PrinterSettings object for the given printer name
        /// </summary>
        /// <param name="printerName">printer name</param>
        /// <returns>PrinterSettings of the printer or null if the printer could not be detected</returns>
        public static PrinterSettings CreateSpecificPrinterSettings(string printerName)
        {
            // Null and empty names both throw, so a null return only ever means that no installed
            // printer matched.
            if (string.IsNullOrEmpty(printerName))
            {
                throw new ArgumentNullException("printerName");
            }

            PrinterSettings printerSettings = null;
            foreach (string name in PrinterSettings.InstalledPrinters)
            {
                if (string.Compare(name, printerName, true) == 0)//comparison is not case sensitive
                {
                    printerSettings = new PrinterSettings();
                    // This stores the caller's spelling rather than the installed name, so a match
                    // that differs only in case keeps the caller's casing.
                    printerSettings.PrinterName = printerName;
                    break;
                }
            }
            return printerSettings;
        }

        /// <summary>
        /// This methode creares a PrinterSettings object out of the information in the printerName string.
        /// 
        /// If printerName equals "default" then the function returns the default printer settings. Otherwise
        /// the function tryies to create printer settings out of the given string.
        /// </summary>
        /// <param name="printerName"></param>
        /// <returns></returns>
        public static PrinterSettings CreatePrinterSettings(string printerName)
        {
            if (string.IsNullOrEmpty(printerName))
            {
                throw new ArgumentNullException("printerName");
            }

            PrinterSettings printerSettings = null;

            // "Default" in any casing is reserved and always selects the Windows default printer,
            // even if an installed printer has that name.
            if (printerName.Equals("Default", System.StringComparison.OrdinalIgnoreCase))//String comparison ignores cases
            {//printer name is "default" so we try to get the current default windows printer
                printerSettings = CreateDefaultPrinterSettings();
            }
            else
            {
                printerSettings = CreateSpecificPrinterSettings(printerName);
            }

            return printerSettings;
        }


        /// <summary>
        /// Checks a name the same way CreatePrinterSettings resolves it, but throws DeviceException
        /// instead of returning null. "Default" passes without checking that a default printer
        /// exists.
        /// </summary>
        public static void CheckPrinterName(string printerName)
        {
            if (printerName == null)
            {
                throw new ArgumentNullException("printerName");
            }

            bool foundPrinter = false;
            if (printerName.Equals("Default", System.StringComparison.OrdinalIgnoreCase))//String comparison ignores cases
            {
                foundPrinter = true;
            }
            else
            {
                foreach (string name in PrinterSettings.InstalledPrinters)
                {
                    if (string.Compare(name, printerName, true) == 0)//comparison is not case sensitive
                    {
                        foundPrinter = true;
                        break;
                    }
                }
            }

            if (!foundPrinter)
            {
                throw new DeviceException(DeviceErrorCode.DeviceError, "windows printer \"" + printerName + "\" not found");
            }
        }
    }
}
