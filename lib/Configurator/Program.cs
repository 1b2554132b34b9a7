using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.ConfiguratorApplication;
using Torvozo.Services;

namespace Torvozo.Configurator
{
    /// <summary>
    /// Starts the configurator: its back end (009) registers the services, then the splash, login
    /// and the configurator window.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
            // The controls library reads its texts (tool bars, menus) from the presentation layer's catalogue.
            Torvozo.PresentationLayer.PresentationLayerHelper.InitCGL(ControlsHelper.StyleType.Standard);

            // The services must be registered before ConfiguratorLoader is touched: its instance
            // asks the application service for the splash texts when it is created.
            ValidationView v = GInventoryService.GGInventoryService.MyInstance.InitForSplashScreen();
            if (v == null || v.Value) v = GInventoryService.GGInventoryService.MyInstance.InitBeforeLogin_ForInventoryUsing();
            if (v != null && !v.Value) { StandardMessageBox.Show(v.Message, "Configurator"); return; }

            RunConfigurator();
        }

        // Kept apart so that ConfiguratorLoader is initialized only after the services are in.
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RunConfigurator()
        {
            using (ConfiguratorLoader loader = ConfiguratorLoader.MyInstance)
            {
                loader.RunApplication();
            }
        }
    }
}
