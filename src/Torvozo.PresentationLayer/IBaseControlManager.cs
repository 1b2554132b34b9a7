using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IBaseControlManager
    /// <summary>
    /// Manager of a capture control: caption, value, update right and the checks of the value.
    /// </summary>
    public interface IBaseControlManager : INotifyPropertyChanged, IDisposable
    {
        string Text { get; set; }
        object Value { get; set; }
        bool AllowUpdate { get; set; }
        bool UseTouchScreenExtension { get; set; }
        string SourceId { get; set; }

        bool ValidateValue();

        event ValueChangedEventHandler ValueChanged;
        event ValueCheckedFailedEventHandler ValueCheckedFailed;
        event SecondaryWindowEventHandler SecondaryWindowRequired;
    }
    #endregion IBaseControlManager
}
