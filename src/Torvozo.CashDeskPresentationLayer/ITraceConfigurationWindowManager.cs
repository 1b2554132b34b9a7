namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages TraceConfigurationWindow.
    /// </summary>
    public interface ITraceConfigurationWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties
        
        /// <summary>
        /// Gets or sets the level of trace.
        /// </summary>
        TraceLevel TraceLevel
        {
            // Uses the standard System.Diagnostics TraceLevel, from Off through Error, Warning and
            // Info up to Verbose.
            get;
            set;
        }
        #endregion
        #region Public Functions

        /// <summary>
        /// Determines whether [is trace configuration valid].
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if [is trace configuration valid]; otherwise, <c>false</c>.
        /// </returns>
        bool IsTraceConfigurationValid();

        #endregion
    }
}
