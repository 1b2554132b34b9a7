/*
 * Drives the object pad that lists and shows cash desk transactions for the current context's
 * login. GetObject loads a full TransactionView and remembers its short view and display type.
 * GetPropertySheetControl reuses these when asked for the same id right after; otherwise it
 * queries the service again. Transactions whose OrderId equals their own Id are shown with the
 * sale type display. Created property sheets and nested object pad managers are kept in lists, so
 * Dispose can release them and FinishProcess can collect the product operations to cancel after an
 * OK.
 */
using System;
using System.Drawing;
using Torvozo.CashDeskServices;
using Torvozo.PresentationLayer;
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using System.Collections.Generic;
using Torvozo.Internationalization;
using Torvozo.CashDeskPresentationLayer;
using PropertySheetControl = TorvoZo.Windows.Forms.PropertySheetControl;


namespace Torvozo.CashDeskApplication
{
    internal class TransactionObjectPadWindowManager : Torvozo.Application.ObjectPadWindowManager
    {
        /// <summary>
        /// Passed to FindMessage with the LocalizationEnum value as the message number.
        /// </summary>
        private const int _cLocalizationDomain = 62;

        private enum LocalizationEnum
        {
            WaitingMessage
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                _cLocalizationDomain, (int)localizationNumber);
        }

        #region Attributes

        private readonly Context _currentContext;
        private readonly CashDeskWindowManager _cashDeskWindowManager;
        private List<PropertySheetControl> _createdPropertySheets;
        private List<Torvozo.Application.ObjectPadWindowManager> _createdObjectPadWM;
        private ColumnFilter[] _myColumnFilters = null;
        
        /// <summary>
        /// Reset to the transaction display by each GetObject call, and switched to the sale
        /// display when the loaded transaction is its own order.
        /// </summary>
        private TypeDisplay _lastLoadedShortViewTypeDisplay = HelperClass.TransactionTypeDisplay;

        private ShortView _lastLoadedShortView = null;  //Use it in GetPopertySheetControl function written in "long to short" way because
        //we use it just after GetObject function, in which we've already loaded
        //the long view and created directly the short one

        private ProductOperationView[] _cancelProductOperations = null;

        private TypeDisplay[] _handledTypes = null;
        /// <summary>
        /// While this flag is true, each MyTypeDisplay read reassigns the transaction display to
        /// _myTypeDisplay.
        /// </summary>
        private bool _isMyTypeDisplayInitNeeded = true;
        private TypeDisplay _myTypeDisplay;
        #endregion

        #region Constructors

        /// <summary>
        /// Builds the limitation from the enum's default value and a null second argument.
        /// </summary>
        public TransactionObjectPadWindowManager(Context currentContext, CashDeskWindowManager cashDeskWindowManager)
            : this(currentContext, cashDeskWindowManager, new TransactionLimitationView(default(TransactionLimitationEnum), null))
        {
        }

        /// <summary>
        /// With no context login, an empty services login is passed to the base class. The base
        /// always receives TransactionServiceManager as its service.
        /// </summary>
        protected internal TransactionObjectPadWindowManager(Context currentContext, CashDeskWindowManager cashDeskWindowManager,
            TransactionLimitationView limitation)
            : base((currentContext.Login != null) ? currentContext.Login.GetServicesLogin() : new Torvozo.Services.LoginView(),
                TransactionServiceManager.MyInstance, limitation)
        {
            _currentContext = currentContext;
            _cashDeskWindowManager = cashDeskWindowManager;
            this.WaitingMessage = FindMessage(LocalizationEnum.WaitingMessage);
            this.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.LaunchByValidationKey;
        }
        #endregion

        #region Properties

        internal ProductOperationView[] CancelProductOperations
        {
            get
            {
                return _cancelProductOperations;
            }
        }

        /// <summary>
        /// Forwards to the static Transaction.LastSavedObjectIdToSelect, so every pad instance and
        /// every Transaction share one value.
        /// </summary>
        public override string LastUpdatedObjectId
        {
            get
            {
                return Transaction.LastSavedObjectIdToSelect;
            }
            set
            {
                Transaction.LastSavedObjectIdToSelect = value;
            }
        }

        public override TypeDisplay[] HandledTypes
        {
            get
            {
                // Built on first read and reused afterwards.
                if (_handledTypes == null)
                {
                    _handledTypes = new TypeDisplay[] { HelperClass.TransactionTypeDisplay };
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
                    _myTypeDisplay = HelperClass.TransactionTypeDisplay;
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

        #endregion

        #region Methods

        public override IStorableObject GetObject(object id)
        {
            Transaction transaction = null;
            // The cache fields are reset before the id check, so an empty id also clears the short
            // view left by a previous call.
            _lastLoadedShortView = null;
            _lastLoadedShortViewTypeDisplay = HelperClass.TransactionTypeDisplay;

            if ((id == null) || (string.IsNullOrEmpty(id.ToString())))
            {
                return null;
            }

            // Service calls pass a null login when the context has none, unlike the base
            // constructor, which gets an empty LoginView.
            TransactionView transactionView = (TransactionView)TransactionServiceManager.MyInstance.GetFullView(_currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, id.ToString());
            if (transactionView != null)
            {
                transaction = new Transaction(this, _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, transactionView);
                // A transaction whose OrderId is set and equals its own Id is shown with the sale
                // display. For example, Id and OrderId both A gives SaleTypeDisplay, while OrderId
                // B keeps the transaction display.
                if (!String.IsNullOrEmpty(transactionView.OrderId) && (transactionView.Id == transactionView.OrderId))
                {
                    _lastLoadedShortViewTypeDisplay = HelperClass.SaleTypeDisplay;
                }
            }

            // When the service returned nothing, the cached short view becomes null, so
            // GetPropertySheetControl will query the service again.
            _lastLoadedShortView = Transaction.TransactionToShortView(transaction);
            return transaction;
        }

        public override PropertySheetControl GetPropertySheetControl(object id, out System.Drawing.Size propertySheetSize)
        {
            // The out size is the standard window size on every path, the null returns included.
            propertySheetSize = PresentationLayerHelper.cStandardWindowSize;
            if ((id == null) || (string.IsNullOrEmpty(id.ToString())))
            {
                return null;
            }
            ShortView shortView = null;
            TypeDisplay typeDisplay = HelperClass.TransactionTypeDisplay;

            // The cached short view is used only when its Id equals the requested id as a string.
            // Otherwise the short and full views are fetched in two separate service calls, the
            // full one only to choose the display type.
            if ((_lastLoadedShortView != null) && (_lastLoadedShortView.Id == id.ToString()))
            {
                shortView = _lastLoadedShortView;
                typeDisplay = _lastLoadedShortViewTypeDisplay;
            }
            else
            {
                shortView = TransactionServiceManager.MyInstance.GetShortView(_currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, id.ToString());
                TransactionView transactionView = (TransactionView)TransactionServiceManager.MyInstance.GetFullView(_currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, id.ToString());
                if (transactionView != null && !String.IsNullOrEmpty(transactionView.OrderId) && transactionView.Id == transactionView.OrderId)
                {
                    typeDisplay = HelperClass.SaleTypeDisplay;
                }
            }


            if (shortView != null)
            {
                // All widgets are shown only when the current filter leaves more than one object.
                bool displayAllWidgets = (FilteredObjectsNumber > 1);

                // The column filters saved by ApplyFilter are handed to the sheet; they stay null
                // until a filter has been applied.
                PropertySheetTransaction sheet = HelperClass.CreatePropertySheetTransaction(this, _cashDeskWindowManager,
                    _currentContext, shortView, true, displayAllWidgets, typeDisplay, _myColumnFilters);

                if (sheet != null)
                {
                    // Every sheet created is kept until Dispose, including earlier ones for other
                    // ids, and FinishProcess scans the whole list.
                    if (_createdPropertySheets == null)
                    {
                        _createdPropertySheets = new List<PropertySheetControl>();
                    }
                    _createdPropertySheets.Add(sheet);
                }
                return sheet;
            }
            return null;
        }

        public override Torvozo.Application.ObjectPadWindowManager GetObjectPadWindowManagerFromAttribute(ObjectPadAttributeTypeView objectPadAttribute)
        {
            if (objectPadAttribute != null)
            {
                // Nested managers are tracked in the same way, so Dispose releases them together
                // with this one.
                Torvozo.Application.ObjectPadWindowManager opwm =
                    HelperClass.CreateObjectPadWindowManagerFromAttribute(_currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, objectPadAttribute);
                if (opwm != null)
                {
                    if (_createdObjectPadWM == null)
                    {
                        _createdObjectPadWM = new List<Torvozo.Application.ObjectPadWindowManager>();
                    }
                    _createdObjectPadWM.Add(opwm);
                }
                return opwm;
            }
            return null;
        }

        public override void ApplyFilter(ColumnFilter[] columnFilters, AdditionalFilter[] additionalFilters, out bool cancelledByUser)
        {
            // The filters are stored after the base call returns, even when cancelledByUser comes
            // back true.
            base.ApplyFilter(columnFilters, additionalFilters, out cancelledByUser);
            _myColumnFilters = columnFilters;
        }

        protected override void Dispose(bool disposing)
        {
            // The Disposed check keeps a second Dispose call from disposing the tracked managers
            // and sheets twice. The base Dispose still runs on every call.
            if (!this.Disposed && disposing)
            {
                if (_createdObjectPadWM != null)
                    if (_createdObjectPadWM.Count > 0)
                    {
                        foreach (Torvozo.Application.ObjectPadWindowManager opwm in _createdObjectPadWM)
                        {
                            opwm.Dispose();
                        }
                    }

                if (_createdPropertySheets != null)
                {
                    if (_createdPropertySheets.Count > 0)
                    {
                        foreach (PropertySheetControl sheet in _createdPropertySheets)
                        {
                            sheet.Dispose();
                        }
                    }
                }
            }
            base.Dispose(disposing);
        }

        public override bool FinishProcess()
        {
            // The base result is computed first. When the dialog did not end with OK, or no sheet
            // was created, that result is returned unchanged.
            bool result = base.FinishProcess();
            if ((this.DialogResult != System.Windows.Forms.DialogResult.OK) || (_createdPropertySheets == null))
            {
                return result;
            }
            // Sheets are checked in creation order, and the first transaction sheet with a
            // non-empty CancelProductOperations wins: its array is stored and the base result
            // returned. For example, sheets with 0 then 2 operations store the 2. If no sheet has
            // any, false is returned even when the base returned true.
            foreach (PropertySheetControl sheet in _createdPropertySheets)
            {
                if (sheet is PropertySheetTransaction)
                {
                    if (((PropertySheetTransaction)sheet).CancelProductOperations != null &&
                        ((PropertySheetTransaction)sheet).CancelProductOperations.Length > 0)
                    {
                        _cancelProductOperations = ((PropertySheetTransaction)sheet).CancelProductOperations;
                        return result;
                    }
                }
            }
            return false;
        }
        #endregion
    }
}
