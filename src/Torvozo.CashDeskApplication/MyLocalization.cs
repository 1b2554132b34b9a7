/*
 * Derives an .mdb file name from the name of the assembly holding this code.
 */
using System.Reflection;

namespace Torvozo.CashDeskApplication
{
    static class MyLocalization
    {
        public static string MdbFileName
        {
            // Uses the assembly containing this code, so an assembly named App gives App.mdb.
            get { return Assembly.GetExecutingAssembly().GetName().Name + ".mdb"; }
        }
    }
}
