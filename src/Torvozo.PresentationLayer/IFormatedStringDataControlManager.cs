using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IFormatedStringDataControlManager
    /// <summary>
    /// Manager of a masked string data control.
    /// </summary>
    public interface IFormatedStringDataControlManager : IStringDataControlManager, IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        string Format { get; }
    }
    #endregion IFormatedStringDataControlManager
}
