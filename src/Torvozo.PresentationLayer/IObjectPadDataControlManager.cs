using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IObjectPadDataControlManager
    /// <summary>
    /// Manager of a data control whose value is picked from an object pad.
    /// </summary>
    public interface IObjectPadDataControlManager : IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        bool AllowNullItem { get; }
        void SelectNewValue();
    }
    #endregion IObjectPadDataControlManager
}
