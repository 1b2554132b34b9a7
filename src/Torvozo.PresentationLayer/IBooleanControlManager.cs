using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IBooleanControlManager
    /// <summary>
    /// Manager of a check box capture.
    /// </summary>
    public interface IBooleanControlManager : IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
    }
    #endregion IBooleanControlManager
}
