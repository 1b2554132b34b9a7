using System;
using System.ComponentModel;

namespace Torvozo.CashDeskPresentationLayer
{
    #region public interface IMoneyCaptureControlManager : INotifyPropertyChanged, IDisposable

    /// <summary>
    /// This is the Control Manager for the Control Money Capture
    /// </summary>
    public interface IMoneyCaptureControlManager : INotifyPropertyChanged, IDisposable
    {

        #region public members

        /// <summary>
        /// Gets the capture type to be displayed
        /// </summary>
        MoneyCaptureTypeEnum MoneyCaptureType { get; }

        /// <summary>
        /// Gets the capture header to be displayed
        /// </summary>
        string Header1 { get; set; }

        /// <summary>
        /// Gets the capture header2 to be displayed
        /// </summary>
        string Header2 { get; set; }

        /// <summary>
        /// Gets the capture name to be displayed - if empty no name is displayed
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// Gets the Value1 to be displayed in the numeric entry box - the text you enter is also shown in this box
        /// </summary>
        decimal Value1 { get; set; }

        /// <summary>
        /// Gets the Value2 to be displayed in the numeric entry box - the text you enter is also shown in this box
        /// </summary>
        decimal Value2 { get; set; }

        /// <summary>
        /// Gets the flag whether the control data has been modified or not
        /// </summary>
        bool Modified { get; set; }

        /// <summary>
        /// Gets the flag whether the touch extension is used or not
        /// </summary>
        bool UseTouchScreenExtension { get; }

        #endregion
    }
    #endregion
}
