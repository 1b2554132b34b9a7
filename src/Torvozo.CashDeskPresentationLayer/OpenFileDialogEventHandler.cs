namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;
    using TorvoZo.Resources.CashDeskServices;

    #region Delegates

    /// <summary>
    /// Event handler delegate.
    /// </summary>
    /// <param name="sender">Object sender.</param>
    /// <param name="e">OpenFileDialog event's arguments.</param>
    public delegate void OpenFileDialogEventHandler(object sender, OpenFileDialogEventArgs e);

    #endregion
}
