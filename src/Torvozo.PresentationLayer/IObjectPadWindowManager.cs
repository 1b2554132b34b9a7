using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IObjectPadWindowManager
    /// <summary>
    /// Manages an object pad window.
    /// </summary>
    public interface IObjectPadWindowManager : IObjectPadManager, ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        bool FinishProcess();
    }
    #endregion IObjectPadWindowManager
}
