namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages TraceWindow.
    /// </summary>
    public interface ITraceWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties
        /// <summary>
        /// Gets the path of the trace file.
        /// </summary>
        string FilePath
        {
            // Read-only; the trace file is sent by SendTraceByMail and emptied by ClearTraceData.
            get;
        }
        #endregion

        #region Public Functions

        /// <summary>
        /// Sends the trace by mail.
        /// </summary>
        void SendTraceByMail();

        /// <summary>
        /// Clears the trace data.
        /// </summary>
        void ClearTraceData();

        #endregion
    }
}
