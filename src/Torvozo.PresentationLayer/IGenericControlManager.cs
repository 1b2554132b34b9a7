using System;
using System.Collections.Generic;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IGenericControlManager
    /// <summary>
    /// Manager of a group of captures with an optional unknown flag.
    /// </summary>
    public interface IGenericControlManager : IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
        List<IBaseControlManager> ControlManagers { get; set; }
        IBooleanControlManager UnknownValueManager { get; set; }
    }
    #endregion IGenericControlManager
}
