using Torvozo.Internationalization;
using System.Reflection;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Diese Klasse dient der Steuerung der Übersetzbarkeit von Applikationen.
    /// </summary>
    internal static class MyLocalization
    {
        /// <summary>
        /// Returns the database filename of the executing application.
        /// </summary>
        /// <value>Database filename value.</value>
        public static string MdbFileName
        {
            get
            {
                // Derived from the running assembly's name, e.g. an assembly named "CashDesk"
                // gives "CashDesk.mdb".
                return Assembly.GetExecutingAssembly().GetName().Name + ".mdb";
            }
        }
    }
}
