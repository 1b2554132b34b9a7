using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IEMailWindowManager
    /// <summary>
    /// Manages the e-mail window.
    /// </summary>
    public interface IEMailWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        EMail EMail { get; set; }
    }
    #endregion IEMailWindowManager
}
