using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IDateTimeSmallControlManager
    /// <summary>
    /// Manager of the small date and/or time capture.
    /// </summary>
    public interface IDateTimeSmallControlManager : IBaseControlManager,
        INotifyPropertyChanged, IDisposable
    {
        DateTypeEnum DateType { get; set; }
        bool IsMandatory { get; set; }
        DateTime MaxDateTime { get; set; }
        DateTime MinDateTime { get; set; }
    }
    #endregion IDateTimeSmallControlManager
}
