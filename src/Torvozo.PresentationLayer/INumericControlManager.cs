using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region INumericControlManager
    /// <summary>
    /// Manager of a number capture.
    /// </summary>
    public interface INumericControlManager : IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
        bool DecimalAllowed { get; }
        bool IsMandatory { get; }
        decimal MaxValue { get; }
        decimal MinValue { get; }
    }
    #endregion INumericControlManager
}
