namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    using Torvozo.PresentationLayer;

    /// <summary>
    /// Manages SelectShiftWindow.
    /// </summary>
    public interface ISelectShiftWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public ReadOnly Properties

        /// <summary>
        /// Gets or sets a list of possible accounting dates for shifts.
        /// </summary>
        DateTime[] AccountingDates
        {
            // The dates offered for choosing closed shifts, passed to GetClosedShifts and
            // CreateEmptyClosedShift.
            get;
            set;
        }

        /// <summary>
        /// Gets a shift to be selected.
        /// </summary>
        Shift SelectedShift
        {
            // Settable despite the read-only region title and the summary, which name only a
            // getter.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets whether to go back to cashdesk window after confirm action or not.
        /// </summary>
        bool GoBackAfterAction
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the available controls.
        /// </summary>
        Controls4SelectShiftEnum AvailableControls
        {
            // Available and enabled controls are kept apart, so a control can be shown yet
            // disabled.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the enabled controls.
        /// </summary>
        Controls4SelectShiftEnum EnabledControls
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a list of available (enabled) validation buttons.
        /// </summary>
        ValidationButtons4SelectShiftWindow EnabledValidationButtons
        {
            // A flag value, so None means no validation button, and OK and Cancel can be combined.
            get;
            set;
        }

        #endregion

        #region Public Functions

        /// <summary>
        /// Gets a list of closed shifts corresponding to accounting date.
        /// </summary>
        /// <param name="AccountingDate">Accounting date to be used as criteria.</param>
        /// <returns>A list of shifts.</returns>
        BindingList<Shift> GetClosedShifts(DateTime AccountingDate);

        /// <summary>
        /// Cancels the adjustments.
        /// </summary>
        /// <returns>A Shift.</returns>
        Shift CancelAdjustments();

        /// <summary>
        /// Updates the selected accounting date.
        /// </summary>
        /// <returns>
        /// True if update is successful, otherwise false.
        /// </returns>
        bool UpdateAccountingDate();

        /// <summary>
        /// Creates an empty closed shift corresponding to the accounting date.
        /// </summary>
        /// <param name="AccountingDate">Accounting date to be used as criteria.</param>
        /// <returns>An empty closed shift.</returns>
        Shift CreateEmptyClosedShift(DateTime AccountingDate);

        /// <summary>
        /// Updates the selected shift action.
        /// </summary>
        void UpdateSelectedShiftAction();
        #endregion
    }

    /// <summary>
    /// Describes the bit-flags for validation buttons.
    /// </summary>
    [FlagsAttribute]
    public enum ValidationButtons4SelectShiftWindow
    {
        /// <summary>
        /// None validation button is enabled.
        /// </summary>
        None = 0x0000,
        /// <summary>
        /// OK button is enabled.
        /// </summary>
        OK = 0x0001,
        /// <summary>
        /// Cancel button is enabled.
        /// </summary>
        Cancel = 0x0002,
        Close = 0x0004,
        Select = 0x0008,
    }
}
