using System.Reflection;

namespace Torvozo.ConfiguratorApplication
{
    internal static class MyLocalization
    {
        // the name of the file is assumed to have just a .mdb extension
        public static string MdbFileName
        {
            get
            {
                // Built from the executing assembly's simple name, so renaming the assembly
                // changes the file looked up.
                return Assembly.GetExecutingAssembly().GetName().Name + ".mdb";
            }
        }
    }
}
