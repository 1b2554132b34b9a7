using System;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;

namespace SelraLia
{
    /// <summary>
    /// Reports exceptions that nothing caught: written to the Crash trace and shown to the user.
    /// </summary>
    public static class HandleException
    {
        /// <summary>
        /// To be called at start, before the first window: an exception in a window's event then
        /// is reported and the program goes on; one on another thread is reported before the end.
        /// </summary>
        public static void ActivateExceptionHandler()
        {
            Application.ThreadException += OnThreadException;
            AppDomain.CurrentDomain.UnhandledException += OnUnhandledException;
        }

        private static void OnThreadException(object sender, ThreadExceptionEventArgs e)
        {
            Report(e.Exception);
        }

        private static void OnUnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            Report(e.ExceptionObject);
        }

        private static void Report(object exception)
        {
            string name = Process.GetCurrentProcess().ProcessName;
            GTrace.GetTrace(TraceSourceEnum.Crash, true).Print(TraceLevel.Error, name + ": " + exception);
            var ex = exception as Exception;
            MessageBox.Show(ex != null ? ex.Message : Convert.ToString(exception), name, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
