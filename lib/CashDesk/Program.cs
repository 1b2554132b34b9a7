using System;
using Torvozo.CashDeskApplication;

namespace Torvozo.CashDesk
{
    /// <summary>
    /// Starts the cash desk: splash, login, shift and the cash desk window.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
            CashDeskLoader.MyInstance.RunApplication();
        }
    }
}
