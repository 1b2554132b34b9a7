using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IDateTimeDataControlManager
    /// <summary>
    /// Manager of a date/time data control.
    /// </summary>
    public interface IDateTimeDataControlManager : IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        DateTimeTypeEnum DateTimeType { get; }
        DateTime MaxDateTime { get; }
        DateTime MinDateTime { get; }
    }
    #endregion IDateTimeDataControlManager
}
