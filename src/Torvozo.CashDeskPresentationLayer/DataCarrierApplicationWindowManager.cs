/*
 * Holds the editable state behind a dialog for a blocking period: start and end dates with their
 * allowed bounds, a free-text message with length limits, and an optional list of predefined
 * messages with the chosen one. Every property getter and setter first throws
 * ObjectDisposedException once Disposed is set. Most setters then raise PropertyChanged under the
 * property's own name, and a bound form listens for that to refresh its controls. The constructor
 * fills the window's title, header and definition text from localization domain 19 and uses one
 * bundled icon and image, which Dispose releases again.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;
using TorvoZo.Resources;

namespace Torvozo.CashDeskPresentationLayer
{
    public class DataCarrierApplicationWindowManager : SecondaryWindowManager, IDataCarrierApplicationWindowManager
    {
        #region nested types

        /// <summary>
        /// Each member's ordinal is the text number passed to the localization lookup: TitleText is
        /// 0, PluralText 1 and DefinitionText 2, so reordering the members changes which text is
        /// loaded.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText,
            PluralText,
            DefinitionText
        }

        #endregion

        #region fields
        /// <summary>
        /// Localization domain used by every FindMessage call in this class.
        /// </summary>
        private const int _cLocalizationDomain = 19;

        /// <summary>
        /// Null or empty means there is no predefined list, and the form then shows only the
        /// free-text box.
        /// </summary>
        private OneToOneRelationStruct[] _messages;
        private OneToOneRelationStruct _selectedMessage;
        private bool _valueOutSideListAllowed;
        private int _maxLength;
        private int _minLength;
        /// <summary>
        /// Each date field is initialised from its own read of DateTime.Now when the object is
        /// built. All bounds and values therefore start at the creation moment, including its time
        /// of day, and they may differ from each other by a few ticks.
        /// </summary>
        private DateTime _endDate = DateTime.Now;
        private DateTime _maxEndDate = DateTime.Now;
        private DateTime _minEndDate = DateTime.Now;
        private DateTime _maxStartDate = DateTime.Now;
        private DateTime _startDate = DateTime.Now;
        /// <summary>
        /// The icon and the bitmap are loaded once per instance from the same resource key, the
        /// bitmap at 32 by 32, and both are released in Dispose.
        /// </summary>
        private Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Ticket-View");
        private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Ticket-View", 32, 32);
        private DateTime _minStartDate = DateTime.Now;
        private string _message = string.Empty;
        #endregion

        #region constructors
        /// <summary>
        /// Field initialisers, including the two resources, have already run when this body sizes
        /// the window and fills its title, header and definition from the localized texts.
        /// </summary>
        public DataCarrierApplicationWindowManager()
        {
            Size = PresentationLayerHelper.cSecondaryWindowSmallSize;

            TitleIcon = _defaultIcon;
            TitleText = (FindMessage(LocalizationEnum.TitleText));
            ControlHeader = (FindMessage(LocalizationEnum.PluralText));

            DefinitionImage = _defaultImage;
            DefinitionText = (FindMessage(LocalizationEnum.DefinitionText));
        }

        #endregion

        #region public interface

        /// <summary>
        /// Like every date setter, this stores the value without checking it against the other
        /// bounds and raises PropertyChanged even when the value is unchanged. The form then pushes
        /// the value into its date picker.
        /// </summary>
        public virtual DateTime MinStartDate
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _minStartDate;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _minStartDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs("MinStartDate"));
            }
        }

        /// <summary>
        /// The setter compares references, not contents. Assigning a new array with the same
        /// entries still raises PropertyChanged, while changing entries of the current array and
        /// assigning it again raises nothing.
        /// </summary>
        public virtual OneToOneRelationStruct[] Messages
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _messages;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                if (_messages != value)
                {
                    _messages = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Messages"));
                }
            }
        }

        public virtual DateTime MaxStartDate
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _maxStartDate;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _maxStartDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs("MaxStartDate"));
            }
        }


        public virtual DateTime StartDate
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _startDate;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _startDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs("StartDate"));
            }
        }

        public virtual DateTime MinEndDate
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _minEndDate;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _minEndDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs("MinEndDate"));
            }
        }

        public virtual DateTime MaxEndDate
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _maxEndDate;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _maxEndDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs("MaxEndDate"));
            }
        }

        public virtual DateTime EndDate
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _endDate;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _endDate = value;
                OnPropertyChanged(new PropertyChangedEventArgs("EndDate"));
            }
        }

        /// <summary>
        /// The form writes this both from the text box and from a list selection, so it holds
        /// whichever of the two changed last.
        /// </summary>
        public virtual string Message
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _message;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _message = value;
                OnPropertyChanged(new PropertyChangedEventArgs("Message"));
            }
        }

        /// <summary>
        /// Raised even when the value is unchanged; the form reflects it as the list control's
        /// selection.
        /// </summary>
        public virtual OneToOneRelationStruct SelectedMessage
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _selectedMessage;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _selectedMessage = value;
                OnPropertyChanged(new PropertyChangedEventArgs("SelectedMessage"));
            }
        }


        /// <summary>
        /// Unlike the date and message properties, this setter raises no PropertyChanged. A bound
        /// form picks up the change only when it next refreshes for some other notification.
        /// </summary>
        public virtual bool ValueOutSideListAllowed
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _valueOutSideListAllowed;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _valueOutSideListAllowed = value;
            }
        }

        /// <summary>
        /// Also silent on change; the form applies this as the text box limit only when it handles
        /// a Message or AllProperties notification.
        /// </summary>
        public virtual int MaxLength
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _maxLength;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _maxLength = value;
            }
        }

        /// <summary>
        /// Silent on change, like MaxLength.
        /// </summary>
        public virtual int MinLength
        {
            get
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                return _minLength;
            }
            set
            {
                if (Disposed)
                    throw new ObjectDisposedException(GetType().Name);

                _minLength = value;
            }
        }
        #endregion

        #region private interface
        /// <summary>
        /// Looks up text number (int)localizationNumber in domain 19 of the localization file; for
        /// example, DefinitionText resolves to entry 2.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        /// <summary>
        /// The icon and image are freed only on an explicit dispose and only while Disposed is
        /// still false, so a repeated call does not dispose them twice.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    _defaultIcon.Dispose();
                    _defaultImage.Dispose();
                }
            }
            base.Dispose(disposing); //The base class method needs to be called after the derived class executed the cleanup!
        }

    }
}
