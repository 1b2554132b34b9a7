using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IDataControlManager
    /// <summary>
    /// Manager of a data control: a named value and whether it was modified.
    /// </summary>
    public interface IDataControlManager : INotifyPropertyChanged, IDisposable
    {
        string Name { get; set; }
        object Value { get; set; }
        bool Modified { get; set; }
        bool UseTouchScreenExtension { get; }
    }
    #endregion IDataControlManager
}
