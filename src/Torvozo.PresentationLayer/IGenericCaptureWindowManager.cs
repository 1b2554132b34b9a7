using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IGenericCaptureWindowManager
    /// <summary>
    /// Manages the generic capture window.
    /// </summary>
    public interface IGenericCaptureWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        IGenericDisplayerControlManager ControlManager { get; }
    }
    #endregion IGenericCaptureWindowManager
}
