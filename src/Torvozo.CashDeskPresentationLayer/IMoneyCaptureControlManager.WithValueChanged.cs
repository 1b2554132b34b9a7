namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using Torvozo.PresentationLayer;


    /// <summary>
    /// Manages a MoneyCaptureControl.
    /// </summary>
    public interface IMoneyCaptureControlManager
        : INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets a MoneyCaptureTypeEnum.
        /// </summary>
        MoneyCaptureTypeEnum MoneyCaptureType
        {
            // Read-only here, so an implementation fixes the capture type itself; the manager
            // offers no way to switch between header and capture mode.
            get;
        }

        /// <summary>
        /// Gets or sets a string in background colorized label 1.
        /// </summary>
        string Header1
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a string in background colorized label 2.
        /// </summary>
        string Header2
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the name which identifies this instance.
        /// </summary>
        string Name
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the first value.
        /// </summary>
        decimal Value1
        {
            // Only decimal values are carried, so amounts are kept without binary floating point
            // rounding.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the second value.
        /// </summary>
        decimal Value2
        {
            get;
            set;
        }
        
        /// <summary>
        /// Gets or sets if captured money is modified or not.
        /// </summary>
        bool Modified
        {
            // A setter is exposed, so callers can reset the flag after saving captured money as
            // well as read it.
            get;
            set;
        }

        /// <summary>
        /// Gets a value that indicates if the hardware touchscreen extension is in use or not.
        /// </summary>
        bool UseTouchScreenExtension
        {
            // Read-only through this contract; whether the touchscreen extension is used is
            // decided by the implementation, not by callers.
            get;
        }

        #endregion

        #region Events

        /// <summary>
        /// Occurs when the value is changed while dragging or key up or mouse up.
        /// </summary>
        event ValueChangedEventHandler ValueChanged;

        #endregion
    }
}
