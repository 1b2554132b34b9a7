using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IDateTimeSelectionWindowManager
    /// <summary>
    /// Manages the date/time selection window.
    /// </summary>
    public interface IDateTimeSelectionWindowManager : ISecondaryWindowManager,
        IWindowManager, INotifyPropertyChanged, IDisposable
    {
        DateTimeTypeEnum DateTimeType { get; set; }
        string GroupBoxHeader { get; set; }
        DateTime MaxDateTime { get; set; }
        DateTime MinDateTime { get; set; }
        DateTime SelectedDateTime { get; set; }
    }
    #endregion IDateTimeSelectionWindowManager
}
