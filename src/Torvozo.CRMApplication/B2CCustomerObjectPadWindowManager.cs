/*
 * Drives an object pad that lists customers, optionally restricted by a limitation view, and
 * builds the objects and property sheets shown for a selected id. HandledTypes asks the service
 * for the view right on each of three customer kinds, and MyTypeDisplay then picks a display from
 * the flags that call set. GetObject and AddNewObject cache a short view of what they return, and
 * GetPropertySheetControl reuses it when the same id is requested next. Child window managers and
 * property sheets made here are tracked so Dispose releases them, and FinishProcess records the
 * family and captured card of the chosen customer.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using PropertySheetControl = TorvoZo.Windows.Forms.PropertySheetControl;

namespace Torvozo.CRMApplication
{
    public class B2CCustomerObjectPadWindowManager : ObjectPadWindowManager
    {
        #region Localization

        /// <summary>
        /// Domain number passed with every message index to the localized text lookup in the
        /// MyLocalization database file.
        /// </summary>
        private const int _cLocalizationDomain = 16;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(
                MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Each member's integer value is its message index within the domain, so WaitingMessage
        /// requests index 0; inserting a member before it would shift the index.
        /// </summary>
        private enum LocalizationEnum
        {
            WaitingMessage,
        };

        #endregion

        private readonly LoginView _login;
        /// <summary>
        /// Created child window managers and property sheets are recorded in these lists, allocated
        /// on first use, so Dispose can release them with this manager.
        /// </summary>
        private List<ObjectPadWindowManager> _createdObjectPadWM;
        private List<TorvoZo.Windows.Forms.PropertySheetControl> _createdPropertySheets;
        /// <summary>
        /// Short view of the object last returned by GetObject or AddNewObject;
        /// GetPropertySheetControl uses it instead of a service call when the ids match.
        /// </summary>
        private ShortView _lastLoadedShortView;
        private bool _calledByCashDesk;
        /// <summary>
        /// Set to true by HandledTypes when the matching right is granted and never cleared here,
        /// so MyTypeDisplay sees every right granted in any earlier read.
        /// </summary>
        private bool _hasB2cHandled;
        private bool _hasB2bHandled;
        private bool _hasGroupHandled;
        private TypeDisplay _myTypeDisplay;
        /// <summary>
        /// Nothing in this class sets this to false, so MyTypeDisplay recomputes its value from the
        /// flags on every read.
        /// </summary>
        private bool _isMyTypeDisplayInitNeeded = true;

        public B2CCustomerObjectPadWindowManager(LoginView login, bool calledByCahdesk)
            : this(login, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.None, null), calledByCahdesk)
        {
        }

        /// <summary>
        /// Subclasses pass a limitation kind and an id to restrict the listed customers; the public
        /// constructor passes None with a null id.
        /// </summary>
        protected internal B2CCustomerObjectPadWindowManager(LoginView login, B2CCustomerLimitationView limitation, bool calledByCahdesk)
            : base(login, B2CCustomerServiceManager.MyInstance, limitation)
        {
            _calledByCashDesk = calledByCahdesk;
            _login = login;
            // Clears any captured card id for this login so that FinishProcess later reads only a
            // card captured while this pad was open.
            CardServiceManager.MyInstance.SetCapturedCardId(_login, String.Empty);
            WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
        }

        public override string LastUpdatedObjectId
        {
            get
            {
                // Storage of the id to reselect is delegated to BasicB2CCustomer, keyed by this
                // manager instance.
                return BasicB2CCustomer.GetLastSavedObjectIdToSelect(this);
            }

            set
            {
                BasicB2CCustomer.SetLastSavedObjectIdToSelect(this, value);
            }
        }

        public override TypeDisplay[] HandledTypes
        {
            get
            {
                // Builds the list in a fixed order: simple customer, group, then B2B customer. A
                // null validation result counts as granted, so a service returning null for all
                // three yields all three types.
                List<TypeDisplay> handledFunctionalities = new List<TypeDisplay>();

                ValidationView result = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(_login, null, B2CCustomerFunctionEnum.GetB2C);
                if (result == null || result.Value)
                {
                    _hasB2cHandled = true;
                    handledFunctionalities.Add(HelperClass.B2CCustomerSimpleTypeDisplay);
                }
                result = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(_login, null, B2CCustomerFunctionEnum.GetGroup);
                if (result == null || result.Value)
                {
                    _hasGroupHandled = true;
                    handledFunctionalities.Add(HelperClass.B2CCustomerGroupTypeDisplay);
                }
                result = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(_login, null, B2CCustomerFunctionEnum.GetB2B);
                if (result == null || result.Value)
                {
                    _hasB2bHandled = true;
                    handledFunctionalities.Add(HelperClass.B2BCustomerTypeDisplay);
                }

                return handledFunctionalities.ToArray();
            }
        }

        public override TypeDisplay MyTypeDisplay
        {
            get
            {
                // Picks the single handled type when exactly one flag is set; with none or several
                // set, the general pad display is used. If HandledTypes has not been read yet, all
                // flags are false and the pad display results.
                if (_isMyTypeDisplayInitNeeded)
                {
                    if (_hasB2cHandled && !_hasB2bHandled && !_hasGroupHandled)
                    {
                        _myTypeDisplay = HelperClass.B2CCustomerSimpleTypeDisplay;
                    }
                    else if (!_hasB2cHandled && _hasB2bHandled && !_hasGroupHandled)
                    {
                        _myTypeDisplay = HelperClass.B2BCustomerTypeDisplay;
                    }
                    else if (!_hasB2cHandled && !_hasB2bHandled && _hasGroupHandled)
                    {
                        _myTypeDisplay = HelperClass.B2CCustomerGroupTypeDisplay;
                    }
                    else
                    {
                        _myTypeDisplay = HelperClass.B2CCustomerPadTypeDisplay;
                    }
                }
                return _myTypeDisplay;
            }
        }

        public override bool AllowMassiveEdition
        {
            get
            {
                return false;
            }
        }

        public string CapturedCardId { get; private set; }

        public string SelectedFamilyId { get; private set; }

        public override IStorableObject GetObject(object id)
        {
            BasicB2CCustomer result = null;
            // Cleared first so a failed or empty lookup cannot leave a short view of an earlier
            // object behind.
            _lastLoadedShortView = null;

            if (id == null || String.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }

            B2CCustomerView b2cCustomerView = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, id.ToString());

            if (b2cCustomerView != null && b2cCustomerView != null)
            {
                // The contact type chooses the wrapper; any value other than single customer or
                // group is built as a B2B customer.
                if (b2cCustomerView.ContactType == B2CCustomerContactTypeEnum.B2CCustomer)
                {
                    result = new B2CCustomer(this, _login, b2cCustomerView, false);
                }
                else if (b2cCustomerView.ContactType == B2CCustomerContactTypeEnum.B2CCustomerGroup)
                {
                    result = new B2CCustomerGroup(this, _login, b2cCustomerView, false);
                }
                else
                {
                    result = new B2BCustomer(this, _login, b2cCustomerView, false);
                }
            }
            // Runs even when no view was found, so the cache is built from a null result in that
            // case.
            _lastLoadedShortView = BasicB2CCustomer.BasicB2CCustomerToShortView(result);
            return result;
        }

        public override IStorableObject AddNewObject(Type objectType)
        {
            BasicB2CCustomer result = null;
            _lastLoadedShortView = null;

            // The three branches follow the same steps: check the Add right, show the denial
            // message if it is refused, otherwise ask the service for a new view and wrap it as a
            // creating object. An unrecognised type, a denial, or a null view all return null.
            if (objectType == typeof(B2CCustomer))
            {
                ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Add);
                // Only an explicit refusal blocks creation; a null validation view lets it
                // proceed.
                if (validationView != null && !validationView.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
                }
                else
                {
                    B2CCustomerView newB2CCustomerView;
                    newB2CCustomerView = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(_login);
                    if (newB2CCustomerView != null)
                    {
                        result = new B2CCustomer(this, _login, newB2CCustomerView, true);
                    }
                }
            }
            else if (objectType == typeof(B2CCustomerGroup))
            {
                ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Add);
                if (validationView != null && !validationView.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
                }
                else
                {
                    B2CCustomerView newB2CCustomerView;
                    newB2CCustomerView = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomerGroup(_login);
                    if (newB2CCustomerView != null)
                    {
                        result = new B2CCustomerGroup(this, _login, newB2CCustomerView, true);
                    }
                }
            }
            else if (objectType == typeof(B2BCustomer))
            {
                ValidationView validationView = B2CCustomerServiceManager.MyInstance.GetObjectPadRight(_login, ObjectPadFunctionEnum.Add);
                if (validationView != null && !validationView.Value)
                {
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
                }
                else
                {
                    B2CCustomerView newB2CCustomerView;
                    newB2CCustomerView = B2CCustomerServiceManager.MyInstance.CreateNewB2BCustomer(_login);
                    if (newB2CCustomerView != null)
                    {
                        result = new B2BCustomer(this, _login, newB2CCustomerView, true);
                    }
                }
            }
            _lastLoadedShortView = BasicB2CCustomer.BasicB2CCustomerToShortView(result);
            return result;
        }

        public override TorvoZo.Windows.Forms.PropertySheetControl GetPropertySheetControl(object id, out Size propertySheetSize)
        {
            // The size is set to the standard window size on every path, including those that
            // return null.
            propertySheetSize = Torvozo.PresentationLayer.PresentationLayerHelper.cStandardWindowSize;
            if (id == null || String.IsNullOrEmpty(id.ToString()))
            {
                return null;
            }
            ShortView shortView = null;

            // Example: GetObject("42") cached a short view with Id "42", so a request for "42"
            // uses it without calling GetShortView, while "43" triggers a service lookup.
            if (_lastLoadedShortView != null && _lastLoadedShortView.Id == id.ToString())
            {
                shortView = _lastLoadedShortView;
            }
            else
            {
                shortView = B2CCustomerServiceManager.MyInstance.GetShortView(_login, id.ToString());
            }
            if (shortView != null)
            {
                // The sheet is created as a tab control only when more than one object passes the
                // current filter.
                bool isTabControl = this.FilteredObjectsNumber > 1;
                PropertySheetControl result = HelperClass.CreatePropertySheetB2CCustomer(this, _login, shortView, false, isTabControl, _calledByCashDesk);
                if (result != null)
                {
                    if (_createdPropertySheets == null)
                    {
                        _createdPropertySheets = new List<PropertySheetControl>();
                    }
                    _createdPropertySheets.Add(result);
                }
                return result;
            }
            else
            {
                return null;
            }
        }

        public override ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
        {
            if (objectPadAttribute != null)
            {
                // Each non-null manager created from an attribute is kept so it is disposed
                // together with this one.
                ObjectPadWindowManager result = HelperClass.CreateObjectPadWindowManagerFromAttribute(_login, objectPadAttribute);
                if (result != null)
                {
                    if (_createdObjectPadWM == null)
                    {
                        _createdObjectPadWM = new List<ObjectPadWindowManager>();
                    }
                    _createdObjectPadWM.Add(result);
                }
                return result;
            }
            return null;
        }

        protected override void Dispose(bool disposing)
        {
            // Tracked children are disposed only on the first explicit Dispose call; the base
            // Dispose still runs on every call.
            if (!Disposed)
            {
                if (disposing)
                {
                    if (_createdObjectPadWM != null && _createdObjectPadWM.Count > 0)
                    {
                        foreach (ObjectPadWindowManager windowManager in _createdObjectPadWM)
                        {
                            windowManager.Dispose();
                        }
                    }
                    if (_createdPropertySheets != null && _createdPropertySheets.Count > 0)
                    {
                        foreach (PropertySheetControl propertySheet in _createdPropertySheets)
                        {
                            propertySheet.Dispose();
                        }
                    }
                }
            }
            base.Dispose(disposing);
        }

        public override bool FinishProcess()
        {
            // Only the first selected id is used; its family id is looked up before the base
            // finishes, and becomes null if the customer is not found.
            if (DialogResult == DialogResult.OK && SelectedIds != null && SelectedIds.Length > 0)
            {
                string customerId = SelectedIds[0].ToString();
                B2CCustomerView customerView = B2CCustomerServiceManager.MyInstance.GetFastB2CCustomer(
                    this._login, customerId);
                this.SelectedFamilyId = customerView != null ? customerView.FamilyId : null;
            }

            // The base result is returned unchanged; the captured card id is only read when the
            // dialog ended with OK.
            bool result = base.FinishProcess();
            if (this.DialogResult != DialogResult.OK)
            {
                return result;
            }

            // Reads the card captured since the constructor reset it to an empty string.
            CapturedCardId = CardServiceManager.MyInstance.GetCapturedCardId(_login);
            return result;
        }
    }
}
