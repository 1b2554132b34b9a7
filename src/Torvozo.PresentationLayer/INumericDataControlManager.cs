using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region INumericDataControlManager
    /// <summary>
    /// Manager of a number data control.
    /// </summary>
    public interface INumericDataControlManager : IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        bool DecimalAllowed { get; }
        string FormatedValue { get; set; }
        decimal MaxValue { get; }
        decimal MinValue { get; }
        bool PercentageAllowed { get; }
    }
    #endregion INumericDataControlManager
}
