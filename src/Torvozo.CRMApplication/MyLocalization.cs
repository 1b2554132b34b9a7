/*
 * Gives the localization file name as the running assembly's simple name plus ".mdb", so an
 * assembly named CRM gives "CRM.mdb".
 */
using System.Reflection;

namespace Torvozo.CRMApplication
{
    static class MyLocalization
    {
        #region Properties

        public static string MdbFileName
        {
            get { return "" + Assembly.GetExecutingAssembly().GetName().Name + ".mdb"; }
        }

        #endregion
    }
}
