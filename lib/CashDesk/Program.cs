using System;
using System.Runtime.CompilerServices;
using TorvoZo.Windows.Forms;
using Torvozo.CashDeskApplication;
using Torvozo.Services;
using GCashDeskService;
using GCRMService;

namespace Torvozo.CashDesk
{
    /// <summary>
    /// Starts the cash desk: its back end (GCashDeskService) registers the services, then the
    /// splash, login, shift and the cash desk window.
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

            // The services must be registered before CashDeskLoader is touched: its instance asks
            // the application service for the splash texts when it is created.
            ValidationView v = GGCashDeskService.MyInstance.InitForSplashScreen();
            if (v == null || v.Value) v = GGCashDeskService.MyInstance.InitBeforeLogin();
            if (v == null || v.Value) v = GGCRMService.MyInstance.Init();
            if (v != null && !v.Value) { StandardMessageBox.Show(v.Message, "CashDesk"); return; }

            RunCashDesk();
        }

        // Kept apart so that CashDeskLoader is initialized only after the services are in.
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RunCashDesk()
        {
            CashDeskLoader.MyInstance.RunApplication();
        }
    }
}
