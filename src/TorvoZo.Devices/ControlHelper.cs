using System;
using System.Windows.Forms;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Helper class for the thread safe addressing
    /// UI thread controls.
    /// </summary>
    internal static class ControlHelper
    {
        /// <summary>
        /// Check if current control is in the UI thread context;
        /// if true then the code is immediatelly executed, 
        /// if false then the code is executed in the UI thread context
        /// as described by the callback delegate.
        /// </summary>
        /// <param name="control"></param>
        /// <param name="code">The action to be run on the UI thread</param>
        public static void UIThread(Control control, Action code)
        {
            // When called off the UI thread this only posts the code and returns at once, so the
            // caller cannot rely on it having run.
            if (control.InvokeRequired)
            {
                control.BeginInvoke(code);
            }
            else
            {
                // This also runs inline on the calling thread when the control has no window
                // handle yet, because InvokeRequired is then false.
                code();
            }
        }

        /// <summary>
        /// Helper method for executing the processing described
        /// by the delegate in the UI thread context.
        /// The method is blocking for the UI thread call.
        /// </summary>
        /// <param name="control"></param>
        /// <param name="code"></param>
        public static void UIThreadInvoke(Control control, Action code)
        {
            if (control.InvokeRequired)
            {
                // Blocks the caller until the UI thread has run the code. This must not be called
                // while the UI thread is waiting for the calling thread.
                control.Invoke(code);
            }
            else
            {
                code();
            }
        }

        /// <summary>
        /// Helper method for executing the processing described
        /// by the delegate in the UI thread context.
        /// The method is NOT blocking for the UI thread call.
        /// </summary>
        /// <param name="control"></param>
        /// <param name="code"></param>
        public static void UIThreadBeginInvoke(Control control, Action code)
        {
            if (control.InvokeRequired)
            {
                // Same behavior as UIThread: it posts when off the UI thread and runs inline
                // otherwise.
                control.BeginInvoke(code);
            }
            else
            {
                code();
            }
        }
    }
}
