namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;
    using CrystalDecisions.CrystalReports.Engine;

    #region Delegates

    /// <summary>
    /// Event handler delegate.
    /// </summary>
    /// <param name="sender">Object sender.</param>
    /// <param name="e">e.</param>
    public delegate void WaitingFormEventHandler(object sender, WaitingFormEventArgs e);

    #endregion

    /// <summary>
    /// Manages ReportWindow.
    /// </summary>
    public interface IReportsWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets the display report actions.
        /// </summary>
        ActionPad ReportsPad
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the holding report.
        /// </summary>
        ReportDocument Report
        {
            // Holds a Crystal Reports document, which holds resources and is expected to be
            // released when the window is disposed.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the holding report state.
        /// </summary>
        FormWindowState WindowState
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the report window actions to be available.
        /// </summary>
        EnabledActions4ReportsWindowEnum EnabledActions
        {
            // Enabled and visible actions are separate flags, so an action can be shown but greyed
            // out.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the report window actions to be visible.
        /// </summary>
        EnabledActions4ReportsWindowEnum VisibleActions
        {
            get;
            // The same flag type as EnabledActions, so both values can be compared or combined bit
            // by bit.
            set;
        }

        #endregion

        #region Public Events

        /// <summary>
        /// On waiting form required, wait form opens in parallel thread.
        /// </summary>
        event WaitingFormEventHandler WaitingFormRequired;

        #endregion

        #region Public Functions

        /// <summary>
        /// Sends report per Email.
        /// </summary>
        void SendEMail();

        #endregion
    }
}
