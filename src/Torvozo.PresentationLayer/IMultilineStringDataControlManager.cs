using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IMultilineStringDataControlManager
    /// <summary>
    /// Manager of a multiline string data control.
    /// </summary>
    public interface IMultilineStringDataControlManager : IStringDataControlManager, IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
    }
    #endregion IMultilineStringDataControlManager
}
