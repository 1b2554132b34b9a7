/*
 * Provides the object pad for payment types. PaymentType wraps a PaymentTypeView and sends clone,
 * save, delete and retrieve to the payment type service, checking object rights first and showing
 * each validation result through its owning window manager. PaymentTypeObjectPadWindowManager
 * loads or creates PaymentType objects, caches a short view of the last one loaded, and builds
 * property sheets for ids, reusing that short view when the id matches. A successful save stores
 * the id in a static field that the manager exposes as LastUpdatedObjectId. Created sheets are
 * kept in a list and disposed with the manager.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Torvozo.PresentationLayer;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.ConfiguratorApplication
{
    /// <summary>
    /// Editable wrapper over a PaymentTypeView. A setter change raises PropertyChanged and then the
    /// save-required event.
    /// </summary>
    internal class PaymentType : StorableObject, System.ComponentModel.INotifyPropertyChanged
    {
        #region Members

        private readonly Torvozo.Services.LoginView _login;

        private readonly TorvoZo.Windows.Forms.IWindowManager _windowManagerOwner;

        private PaymentTypeView _paymentType;

        #endregion

        #region Static Properties

        internal static string LastSavedObjectIdToSelect
        {
            get
            {
                return _lastSavedObjectIdToSelect;
            }
            set
            {
                _lastSavedObjectIdToSelect = value;
            }
        }
        /// <summary>
        /// Static, so one value is shared by every PaymentType and every payment-type object pad.
        /// It is set only after a save that neither the rights check nor the update refused.
        /// </summary>
        private static string _lastSavedObjectIdToSelect = null;

        public PaymentType(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, PaymentTypeView ptView)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;

            // A null view is replaced by an empty one, so the getters, ToString and the conversion
            // helpers can dereference _paymentType without checks.
            _paymentType = ptView ?? new PaymentTypeView();
        }
        #endregion

        #region Properties

        public string Id
        {
            get
            {
                return _paymentType.Id;
            }
        }

        public string InternalReference
        {
            get
            {
                return _paymentType.InternalReference;
            }
            set
            {
                // Assigning the current value is ignored, so it raises neither a change nor a
                // save-required notification.
                if (value != InternalReference)
                {
                    _paymentType.InternalReference = value;

                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("InternalReference"));
                }
            }
        }

        public override object UniqueId
        {
            get
            {
                // The service id is the identity the storable-object base uses for this object.
                return this.Id;
            }
        }

        #endregion

        #region Methods

        public override object Clone()
        {
            // The service builds the duplicate. If it returns null, the clone wraps an empty view
            // instead of failing.
            PaymentTypeView ptView = (PaymentTypeView)PaymentTypeServiceManager.MyInstance.DuplicateObject(_login, _paymentType);
            if (ptView == null)
            {
                ptView = new PaymentTypeView();
            }
            return new PaymentType(_windowManagerOwner, _login, ptView);
        }

        public override void Save()
        {
            // A null rights result is treated as permission, so the update runs unless the service
            // explicitly refuses it.
            ValidationView rightsValidationView = PaymentTypeServiceManager.MyInstance.GetObjectRight(_login, PaymentTypeViewToShortView(_paymentType), ObjectFunctionEnum.Update);
            ValidationView updateValidationView = null;
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                updateValidationView = PaymentTypeServiceManager.MyInstance.UpdateObject(_login, _paymentType);
            }

            //If some read-only property are changed by the server, these property change event must be catched
            foreach (System.Reflection.PropertyInfo lPropertyInfo in typeof(PaymentType).GetProperties())
            {
                // The loop covers every public property of PaymentType, including Id and UniqueId.
                // Unlike OnPropertyChanged, it does not raise the save-required event, so
                // refreshing after a save does not mark the object dirty again.
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(lPropertyInfo.Name));
                }
            }
            // Both results are passed on for display; updateValidationView stays null when the rights check
            // refused the update.
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, updateValidationView);
            // The id is recorded only when neither result is an explicit refusal, so the pad can
            // reselect the saved object.
            if ((rightsValidationView == null || rightsValidationView.Value) && (updateValidationView == null || updateValidationView.Value))
            {
                LastSavedObjectIdToSelect = this.Id;
            }
        }

        public override void Delete()
        {
            // Unlike Save, the rights message is shown before the removal is attempted. A null
            // rights result again permits the removal.
            ValidationView rightsValidationView = PaymentTypeServiceManager.MyInstance.GetObjectRight(_login, PaymentTypeViewToShortView(_paymentType), ObjectFunctionEnum.Delete);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, rightsValidationView);

            ValidationView removeValidationView = null;
            if (rightsValidationView == null || rightsValidationView.Value)
            {
                removeValidationView = PaymentTypeServiceManager.MyInstance.RemoveObject(_login, _paymentType);
            }

            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, removeValidationView);
        }

        public override void Retrieve()
        {
            // Reloads the full view by the current id, discarding unsaved edits. If the service
            // returns null, the object then wraps an empty view.
            _paymentType = (PaymentTypeView)PaymentTypeServiceManager.MyInstance.GetFullView(_login, Id);
            if (_paymentType == null)
            {
                _paymentType = new PaymentTypeView();
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
            // Every notification, except the refresh loop in Save, also raises the save-required
            // event.
            OnSaveRequired(System.EventArgs.Empty);
        }

        /// <summary>
        /// Joins the view text and the bracketed internal reference. For example, "Cash" with "CSH"
        /// gives "Cash (CSH)", an empty text gives "(CSH)", and an empty reference leaves "Cash".
        /// </summary>
        public override string ToString()
        {
            string lResult = _paymentType.StringRepresentation;

            if (!String.IsNullOrEmpty(lResult) && !String.IsNullOrEmpty(InternalReference))
            {
                lResult += " ";
            }
            if (!String.IsNullOrEmpty(InternalReference))
            {
                lResult += "(" + InternalReference + ")";
            }

            return lResult;
        }
        #endregion

        /// <summary>
        /// Builds a new view on which only the id, the internal reference and the text are
        /// assigned.
        /// </summary>
        static internal PaymentTypeView PaymentTypeToPaymentTypeView(PaymentType pt)
        {
            if (pt == null)
            {
                return null;
            }

            PaymentTypeView pView = new PaymentTypeView();

            pView.Id = pt.Id;
            pView.InternalReference = pt.InternalReference;
            // Uses the view's raw text, without the bracketed internal reference.
            pView.StringRepresentation = pt._paymentType.StringRepresentation;

            return pView;
        }

        /// <summary>
        /// ShortName holds the internal reference. The text comes from the view's own ToString,
        /// whereas PaymentTypeToShortView uses the combined text from PaymentType.ToString.
        /// </summary>
        static internal ShortView PaymentTypeViewToShortView(PaymentTypeView pt)
        {
            if (pt == null)
            {
                return null;
            }

            ShortView sView = new ShortView();

            sView.Id = pt.Id;
            sView.ShortName = pt.InternalReference;
            sView.StringRepresentation = pt.ToString();

            return sView;
        }

        static internal ShortView PaymentTypeToShortView(PaymentType pt)
        {
            if (pt == null)
            {
                return null;
            }

            ShortView sView = new ShortView();

            sView.Id = pt.Id;
            sView.ShortName = pt.InternalReference;
            sView.StringRepresentation = pt.ToString();

            return sView;
        }
    }
    
    // This class must be public to be instanciable through the Type.
    public class PaymentTypeObjectPadWindowManager : Torvozo.Application.ObjectPadWindowManager
    {
        /// <summary>
        /// Each member's integer value is passed as the text number inside the localization domain
        /// below, so WaitingMessage looks up text number 0.
        /// </summary>
        private enum LocalizationEnum
        {
            WaitingMessage
        };

        #region Constants

        private const int _cLocalizationDomain = 3;

        #endregion

        #region Static Members

        /// <summary>
        /// Looks up text in the .mdb file named after the executing assembly, using the domain
        /// constant and the enum value.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion

        #region Members

        private readonly Torvozo.Services.LoginView _login;

        #endregion

        private List<TorvoZo.Windows.Forms.PropertySheetControl> _createdPropertySheets;
        private ShortView _lastLoadedShortView;

        #region constructors

        /// <summary>
        /// Default pad with an Authorized limitation and a null id list. The limited subclass calls
        /// the protected constructor with its own ids.
        /// </summary>
        public PaymentTypeObjectPadWindowManager(Torvozo.Services.LoginView login)
            : this(login, new PaymentTypeLimitationView(PaymentTypeLimitationEnum.Authorized, null))
        {
        }

        protected internal PaymentTypeObjectPadWindowManager(Torvozo.Services.LoginView login, PaymentTypeLimitationView limitation)
            : base(login, PaymentTypeServiceManager.MyInstance, limitation)
        {
            _login = login;
            // The waiting message is localized once, at construction.
            WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
        }

        #endregion

        #region Properties

        public override string LastUpdatedObjectId
        {
            get
            {
                return PaymentType.LastSavedObjectIdToSelect;
            }
            set
            {
                PaymentType.LastSavedObjectIdToSelect = value;
            }
        }

        private bool _isMyTypeDisplayInitNeeded = true;
        private TypeDisplay[] _handledTypes;
        private TypeDisplay _myTypeDisplay;
        public override TypeDisplay[] HandledTypes
        {
            get
            {
                // Built on first read and then cached. It holds only the payment-type display.
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.PaymentTypeTypeDisplay };
                }
                return _handledTypes;
            }
        }

        public override TypeDisplay MyTypeDisplay
        {
            get
            {
                if (_isMyTypeDisplayInitNeeded)
                {
                    _myTypeDisplay = HelperClass.PaymentTypeTypeDisplay;
                }
                return _myTypeDisplay;
            }
        }

        #endregion

        #region Methods

        public override IStorableObject GetObject(object id)
        {
            PaymentType pt = null;
            // The cache is cleared first, so an empty or unknown id leaves no stale short view for
            // GetPropertySheetControl.
            _lastLoadedShortView = null;

            if (id == null || String.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            PaymentTypeView ptView = (PaymentTypeView)PaymentTypeServiceManager.MyInstance.GetFullView(_login, id.ToString());

            if (ptView != null)
            {
                pt = new PaymentType(this, _login, ptView);
            }
            // Caching the loaded object's short view lets a following GetPropertySheetControl for
            // the same id skip a service call. It stays null when nothing was loaded.
            _lastLoadedShortView = PaymentType.PaymentTypeToShortView(pt);

            return pt;
        }

        public override IStorableObject AddNewObject(System.Type objectType)
        {
            PaymentType pt = null;
            _lastLoadedShortView = null;

            // Only PaymentType can be created. Any other type, a refused create right, or a null
            // from the service returns null and leaves the cache null. A null rights result
            // permits creation.
            if (objectType == typeof(PaymentType))
            {
                ValidationView vView = PaymentTypeServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Create);

                if (vView != null && !vView.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, vView);
                }
                else
                {
                    PaymentTypeView ptView = PaymentTypeServiceManager.MyInstance.CreateNewPaymentType(_login);

                    if (ptView != null)
                    {
                        pt = new PaymentType(this, _login, ptView);
                    }
                }
            }
            _lastLoadedShortView = PaymentType.PaymentTypeToShortView(pt);

            return pt;
        }

        public override TorvoZo.Windows.Forms.PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
        {
            propertySheetSize = PresentationLayerHelper.cStandardWindowSize;

            if (id == null || String.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            ShortView sView = null;

            // Reuses the short view from the last GetObject or AddNewObject when its id matches.
            // Otherwise the service is asked for it.
            if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
            {
                sView = _lastLoadedShortView;
            }
            else
            {
                sView = PaymentTypeServiceManager.MyInstance.GetShortView(_login, id.ToString());
            }

            if (sView != null)
            {
                // Navigation needs at least two filtered objects, so with exactly one object it is
                // off.
                bool allowNavigation = this.FilteredObjectsNumber > 1;
                TorvoZo.Windows.Forms.PropertySheetControl lPropertySheetControl = HelperClass.CreatePropertySheetPaymentType(this, _login, sView, false, allowNavigation);

                if (lPropertySheetControl != null)
                {
                    if (_createdPropertySheets == null)
                    {
                        _createdPropertySheets = new List<TorvoZo.Windows.Forms.PropertySheetControl>();
                    }
                    // Every sheet returned is tracked so Dispose can release it. The list grows
                    // with each successful call.
                    _createdPropertySheets.Add(lPropertySheetControl);
                }
                return lPropertySheetControl;
            }

            return null;
        }

        protected override void Dispose(bool disposing)
        {
            // Sheets are disposed only on the first explicit dispose. When disposing is false,
            // only the base cleanup runs.
            if (!Disposed && disposing && _createdPropertySheets != null && _createdPropertySheets.Count > 0)
            {
                foreach (TorvoZo.Windows.Forms.PropertySheetControl lPropertySheetControl in _createdPropertySheets)
                {
                    lPropertySheetControl.Dispose();
                }
            }

            base.Dispose(disposing);
        }
        #endregion
    }
}
