using System;
using System.Windows.Forms;
using Torvozo.ConfiguratorApplication;

namespace Torvozo.Configurator
{
    /// <summary>
    /// Starts the configurator: splash, login, then the configurator window.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);

            using (ConfiguratorLoader loader = ConfiguratorLoader.MyInstance)
            {
                loader.RunApplication();
            }
        }
    }
}
