using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IListWindowManager
    /// <summary>
    /// Manages the list window.
    /// </summary>
    public interface IListWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        Object[] Objects { get; }
        Object SelectedObject { get; set; }
    }
    #endregion IListWindowManager
}
