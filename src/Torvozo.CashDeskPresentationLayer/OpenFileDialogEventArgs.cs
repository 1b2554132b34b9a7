using System;
using System.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    ///     Contains event arguments for the events <see cref="ICashDeskWindowManager.OpenFileDialogRequired"/> and
    ///     <see cref="CoderMaintenanceWindowManager.OpenFileDialogRequired"/>.
    /// </summary>
    public class OpenFileDialogEventArgs : EventArgs
    {
        /// <summary>
        ///     Gets or sets the name of the file, the open file dialog is shown for.
        /// </summary>
        /// <value>
        ///     Name of the file.
        /// </value>
        public string FileName { get; set; }
        /// <summary>
        /// Passed unchanged to OpenFileDialog.Filter, so it has to follow that property's
        /// "text|pattern" format.
        /// </summary>
        public string Filter { get; set; }
        /// <summary>
        ///     Gets or sets the dialog result of the open file dialog.
        /// </summary>
        /// <value>
        ///     Is <see cref="DialogResult.OK"/>, if the open file dialog is closed by pressing the Ok-Button,
        ///     otherwise <see cref="DialogResult.Cancel"/>.
        /// </value>
        public DialogResult DialogResult { get; set; }
    }
}
