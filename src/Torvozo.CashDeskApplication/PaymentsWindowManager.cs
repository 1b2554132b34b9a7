/*
 * Runs the cash-desk payments window. It totals the transaction's product operations into an
 * amount owed in the main currency. The operator then picks a payment type on an action pad, types
 * an amount, and adds, edits, deletes or inspects payment operations that the transaction service
 * stores. InitializePaymentManagerFromContext must run first, because almost every method reads
 * _currentContext and _currentPaymentOperation, which it sets. After each change,
 * UpdatePaymentsToShowWithTransactionData reloads the stored payments, recomputes the remaining
 * amount, refreshes the bound texts and seeds the current amount; SetCurrentAmount then reruns
 * UpdateEnabledActions, whose flags drive both closing and the pad buttons. Typed keys build
 * _priceString, which reaches the current operation through SetCurrentAmount and its rounding
 * rules.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using System.Reflection;
using TorvoZo.Windows.Forms;
using Torvozo.Helpers;
using Torvozo.Services;
using Torvozo.Application;
using Torvozo.ConfiguratorApplication;
using Torvozo.PresentationLayer;
using Torvozo.Internationalization;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;
using System.Drawing;
using CrystalDecisions.CrystalReports.Engine;


namespace Torvozo.CashDeskApplication
{
    internal class PaymentsWindowManager : Torvozo.CashDeskPresentationLayer.PaymentsWindowManager
    {
        /// <summary>
        /// Message indices passed as numbers to FindMessage within one localization domain.
        /// Changing a value changes which stored text appears.
        /// </summary>
        private enum LocalizationEnum
        {
            WindowTitlePayments = 0,
            ControlsHeader = 1,
            DefinitionText = 2,
            ReportTitle = 3,
            CloseWindowNotAllowed = 4,
            WindowTitlePaymentsBalance = 5,
            DefinitionTextPaymentsBalance = 6
        }

        /// <summary>
        /// Domain number sent with every lookup in FindMessage, so all messages of this window come
        /// from the same domain.
        /// </summary>
        private const int _cLocalizationDomain = 15;
        
        /// <summary>
        /// A lookup may come back null or empty. The constructor and the balance-mode branch of
        /// InitializePaymentManagerFromContext therefore keep the default title and definition text
        /// unless a non-empty text is found. The report title and the close-refusal message use the
        /// result directly.
        /// </summary>
        static private string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }


        /// <summary>
        /// Localized header with a colon appended, stored once so each refresh can add the payment
        /// count after a space.
        /// </summary>
        string _controlHeader = string.Empty;
        /// <summary>
        /// Pads loaded from the configured main action pad, keyed by that pad's Id. This manager
        /// owns them and disposes them both when it is re-initialized and in Dispose.
        /// </summary>
        System.Collections.Generic.Dictionary<string, System.Windows.Forms.Control> _loadedActionPads = new Dictionary<string, System.Windows.Forms.Control>();
        /// <summary>
        /// Shown payments keyed by Payment.Identifier, which is the payment operation's Id.
        /// UpdatePaymentsToShowWithTransactionData clears and rebuilds this from the service. Each
        /// Payment keeps its PaymentOperationView in Tag, and Edit, Delete and Details read it from
        /// there.
        /// </summary>
        System.Collections.Generic.Dictionary<string, Payment> _payments = new Dictionary<string, Payment>();

        /// <summary>
        /// Operation being composed. Keypresses and SetCurrentAmount write its Amount and
        /// SetCurrent writes its PaymentTypeId. After each validated payment it is replaced by a
        /// new instance that keeps only the B2C customer id.
        /// </summary>
        CashDeskServices.PaymentOperationView _currentPaymentOperation = null;
        CashDeskServices.PaymentTypeView _currentPaymentTypeView = null;
        Context _currentContext = null;

        /// <summary>
        /// Initial amount: sales amounts count as positive and every other product operation type
        /// as negative, and order vouchers are skipped. Remaining amount: the initial amount minus
        /// AmountInMainCurrency plus AmountDifferenceInMainCurrency of each stored payment.
        /// Example: a sale of 100 and a return of 20 give 80; a stored payment of 50 leaves 30.
        /// </summary>
        decimal _initialAmountInMainCurrency = decimal.Zero;
        decimal _remainingAmountInMainCurrency = decimal.Zero;

        /// <summary>
        /// True while the operator is typing a number. SetCurrent then keeps the typed amount
        /// rather than reseeding it from the remaining balance, and UpdateCapturedValue shows
        /// _priceString. Adding, editing, deleting and each refresh set it back to false.
        /// </summary>
        bool _withPriceConcat = false;
        /// <summary>
        /// Pad panel recorded at initialization as the starting one and returned by
        /// GetActionPadStartPanel. It comes either from the first loaded main-pad control or from
        /// the computed pad's current panel.
        /// </summary>
        System.Windows.Forms.Control _actionPadStartPanel = null;
        /// <summary>
        /// Bold font built on first request in GetActionInfoFontValue and reused afterwards.
        /// Dispose releases it.
        /// </summary>
        Font _currentSelectedPaymentTypeFont = null;
        /// <summary>
        /// True when the transaction has no product operations. In that balance mode the money-back
        /// text is always cleared.
        /// </summary>
        bool _isPaymentBalance = false;

        /// <summary>
        /// Default icon and image are fetched per instance from the resource accessor and disposed
        /// together with this manager.
        /// </summary>
        System.Drawing.Icon _defaultIcon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon(@"TorvoZo.Resources.Objects.Payment");
        System.Drawing.Image _defaultImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Objects.Payment", 32, 32);
        TorvoZo.Windows.Forms.ActionPad _paymentsPad = new TorvoZo.Windows.Forms.ActionPad();

        /// <summary>
        /// The five CustomText fields below are created lazily by their overriding properties from
        /// the base property's font, text and colour. The same object is then returned on every
        /// read, so Text assignments land where the property-change notifications point.
        /// </summary>
        CustomText _remainingAmountValue = null;
        CustomText _currentPaymentType = null;
        CustomText _currentPaymentValue = null;
        CustomText _currentPaymentValueCaptured = null;
        CustomText _moneyBackAmount = null;

        /// <summary>
        /// Raw text of the amount being typed, in current-culture number format, possibly holding
        /// only a sign or a trailing separator.
        /// </summary>
        string _priceString = string.Empty;

        /// <summary>
        /// Set during initialization. When it is false, the window runs without the operator: a
        /// cancelled additional-data step, or a failed payment that leaves a non-zero balance, sets
        /// this window's DialogResult to Cancel.
        /// </summary>
        bool _showTheWindow = false;

        /// <summary>
        /// The touch-screen extension is turned on when the touch-screen right is missing (null) or
        /// granted. The header count is always 0 here because _payments starts empty.
        /// </summary>
        public PaymentsWindowManager()
            : base()
        {
            ValidationView objServicesRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            this.UseTouchScreenExtension = ((objServicesRight == null) || objServicesRight.Value);

            this.Size = PresentationLayerHelper.cSecondaryWindowBigSize;

            //Window properties
            this.TitleIcon = _defaultIcon;
            string text = FindMessage(LocalizationEnum.WindowTitlePayments);
            if (!string.IsNullOrEmpty(text))
            {
                this.TitleText = text;
            }
            _controlHeader = FindMessage(LocalizationEnum.ControlsHeader) + LocalizedText.Colon;
            if (!string.IsNullOrEmpty(_controlHeader))
            {
                this.ControlHeader = _controlHeader + " " + (_payments != null ? _payments.Count.ToString() : "0");
            }
            text = FindMessage(LocalizationEnum.DefinitionText);
            if (!string.IsNullOrEmpty(text))
            {
                this.DefinitionText = text;
            }
            this.DefinitionImage = _defaultImage;

            // The same handler is removed in Dispose before the pad is disposed. Delegate equality
            // compares target and method, so the new delegate instance there matches this one.
            PaymentsPad.ButtonClicked += new EventHandler(PaymentsPad_ButtonClicked);
        }


        /// <summary>
        /// Each read copies the dictionary values into a new array and wraps it in a new
        /// BindingList. Adding to or removing from the returned list never changes _payments.
        /// </summary>
        public override BindingList<Payment> Payments
        {
            get
            {
                Payment[] paymentArray = new Payment[_payments.Values.Count];
                _payments.Values.CopyTo(paymentArray, 0);
                return new BindingList<Payment>(paymentArray);
            }
        }
        /// <summary>
        /// The setter recomputes the flags because details, edit and delete are enabled only while
        /// the selected payment is non-mandatory.
        /// </summary>
        public override Payment SelectedPayment
        {
            get
            {
                return base.SelectedPayment;
            }
            set
            {
                base.SelectedPayment = value;
                UpdateEnabledActions();
            }
        }
        public override CustomText RemainingAmountValue
        {
            get
            {
                if (_remainingAmountValue == null)
                {
                    _remainingAmountValue = new CustomText(base.RemainingAmountValue.Font, base.RemainingAmountValue.Text, base.RemainingAmountValue.Color);
                }
                return _remainingAmountValue;
            }
        }
        public override CustomText CurrentPaymentType
        {
            get
            {
                if (_currentPaymentType == null)
                {
                    _currentPaymentType = new CustomText(base.CurrentPaymentType.Font, base.CurrentPaymentType.Text, base.CurrentPaymentType.Color);
                }
                return _currentPaymentType;
            }
        }
        public override CustomText CurrentPaymentValue
        {
            get
            {
                if (_currentPaymentValue == null)
                {
                    _currentPaymentValue = new CustomText(base.CurrentPaymentValue.Font, base.CurrentPaymentValue.Text, base.CurrentPaymentValue.Color);
                }
                return _currentPaymentValue;
            }
        }
        public override CustomText  CurrentPaymentValueCaptured
        {
            get
            {
                if (_currentPaymentValueCaptured == null)
                {
                    _currentPaymentValueCaptured = new CustomText(base.CurrentPaymentValueCaptured.Font, base.CurrentPaymentValueCaptured.Text, base.CurrentPaymentValueCaptured.Color);
                }
                return _currentPaymentValueCaptured;
            }
        }
        public override CustomText  MoneyBackAmount
        {
            get
            {
                if (_moneyBackAmount == null)
                {
                    _moneyBackAmount = new CustomText(base.MoneyBackAmount.Font, base.MoneyBackAmount.Text, base.MoneyBackAmount.Color);
                }
                return _moneyBackAmount;
            }
        }


        public override TorvoZo.Windows.Forms.ActionPad PaymentsPad
        {
            get
            {
                return _paymentsPad;
            }
        }

        /// <summary>
        /// Meaningful only after InitializePaymentManagerFromContext, which decides whether the
        /// operator has to see the window.
        /// </summary>
        public bool ShowTheWindow()
        {
            return _showTheWindow;
        }

        /// <summary>
        /// Unsubscribes the pad handler before disposing the pad and nulls the field, so
        /// PaymentsPad returns null afterwards. Every control loaded from the main action pad is
        /// disposed with it.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_paymentsPad != null)
                {
                    _paymentsPad.ButtonClicked -= new EventHandler(PaymentsPad_ButtonClicked);
                    _paymentsPad.Dispose();
                    _paymentsPad = null;
                }

                if (_loadedActionPads != null && _loadedActionPads.Values.Count > 0)
                {
                    foreach (System.Windows.Forms.Control _loadedActionPad in _loadedActionPads.Values)
                    {
                        _loadedActionPad.Dispose();
                    }
                    _loadedActionPads.Clear();
                }
                if (_currentSelectedPaymentTypeFont != null)
                {
                    _currentSelectedPaymentTypeFont.Dispose();
                }
                _defaultIcon.Dispose();
                _defaultImage.Dispose();

            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Builds the whole session from a context in a fixed order: reset amounts and payments,
        /// clear old pads, total the product operations, add mandatory payments, load the pad or
        /// apply the direct payment type, refresh, then decide visibility and balance-mode texts.
        /// Calling it again starts a fresh PaymentOperationView and disposes the previously loaded
        /// pads.
        /// </summary>
        public void InitializePaymentManagerFromContext(Context context, PaymentTypeView directPaymentType)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
            }
            try
            {
                _initialAmountInMainCurrency = decimal.Zero;
                _remainingAmountInMainCurrency = decimal.Zero;
                _payments.Clear();

                _currentContext = context;
                _currentPaymentOperation = new PaymentOperationView();
                _currentPaymentOperation.B2CCustomerId = _currentContext != null && _currentContext.ProductOperation != null ? _currentContext.ProductOperation.B2CCustomerId : null;

                // Previously loaded pad controls are disposed here, not only cleared, so each
                // re-initialization releases the controls of the last session.
                HelperClass.ClearActionPad(PaymentsPad);
                if (_loadedActionPads != null && _loadedActionPads.Values.Count > 0)
                {
                    foreach (System.Windows.Forms.Control _loadedActionPad in _loadedActionPads.Values)
                    {
                        _loadedActionPad.Dispose();
                    }
                    _loadedActionPads.Clear();
                }

                // Example: sales of 30 and 20, one other-type operation of 10 and an order voucher
                // of 5 give an initial amount of 30 + 20 - 10 = 40.
                ProductOperationView[] productOperations = CashDeskServices.TransactionServiceManager.MyInstance.GetProductOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                if(productOperations != null)
                {
                    foreach (ProductOperationView productOperation in productOperations)
                    {
                        if (productOperation.OrderVoucher == false)
                        {
                            _initialAmountInMainCurrency += (ProductOperationTypeEnum.Sales == productOperation.Type ? 1 : (-1)) * productOperation.Amount;
                        }
                    }
                }

                //Put the mandatory payment at start
                ValidationView propossalMandatoryPayment = new ValidationView();
                // Only transactions with a B2B customer id get mandatory payments. Each one
                // becomes the current operation in turn and goes through AddCurrentPayment. A
                // non-null result also drops directPaymentType, so the pad is loaded instead of
                // paying directly.
                if (_currentContext.Transaction != null && !string.IsNullOrEmpty(_currentContext.Transaction.B2BCustomerId))
                {
                    PaymentOperationView[] mandatoryPaymentOperations = PaymentOperationServiceManager.MyInstance.GetMandatoryPaymentOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);

                    if (mandatoryPaymentOperations != null)
                    {
                        directPaymentType = null;
                        foreach (PaymentOperationView mandatoryPaymentOperation in mandatoryPaymentOperations)
                        {
                            mandatoryPaymentOperation.B2CCustomerId = _currentContext != null && _currentContext.ProductOperation != null ? _currentContext.ProductOperation.B2CCustomerId : null;
                            _currentPaymentOperation = mandatoryPaymentOperation;
                            AddCurrentPayment();
                        }
                    }
                }

                //Load Panels
                if (directPaymentType == null)
                {
                    // Passing true bypasses SetCurrent's same-type shortcut. Even with no current
                    // type, the preferred type is looked up and the amount is seeded from the
                    // remaining balance.
                    SetCurrent(null, true); //set a not valid value, that means that will be automatically choosed the payment type according received money
                    // A configured main pad for the Payments role wins, and its first loaded
                    // control becomes the start panel. Without one, a pad is computed from the
                    // transaction's payment types with UpdatePaymentOperationPaymentType buttons.
                    // It uses the custom set when the BibCustomRightSet right is granted and the
                    // standard set otherwise.
                    ActionPadView mainActionPad = ActionPadServiceManager.MyInstance.GetMainActionPad(_currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, ActionPadRoleEnum.Payments);
                    if (mainActionPad != null)
                    {
                        System.Collections.Generic.List<System.Windows.Forms.Control> loadedPaymentTypeActionPads = HelperClass.LoadActionPadView(mainActionPad, PaymentsPad);
                        if (loadedPaymentTypeActionPads.Count > 0)
                        {
                            _loadedActionPads[mainActionPad.Id] = loadedPaymentTypeActionPads[0];
                            _actionPadStartPanel = loadedPaymentTypeActionPads[0];
                        }
                    }
                    else
                    {
                        PaymentTypeView[] paymentTypes = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentTypes(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                        ValidationView actionPadObjectsRight = ApplicationServiceManager.MyInstance.GetApplicationRight(ApplicationFunctionEnum.BibCustomRightSet);
                        HelperClass.ComputesActionPad(_currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, actionPadObjectsRight != null && actionPadObjectsRight.Value ? HelperClass.ActionPadTypeToComputeEnum.BibCustomSet : HelperClass.ActionPadTypeToComputeEnum.BibSet, paymentTypes, ActionPadActionEnum.UpdatePaymentOperationPaymentType, PaymentsPad, false);
                        _actionPadStartPanel = PaymentsPad.CurrentPanel;
                    }
                }
                else
                {
                    // With a direct type, SetCurrent seeds the current amount from the remaining
                    // balance. A payment is added at once, without operator input, only when that
                    // operation's main-currency amount plus its difference is non-zero.
                    SetCurrent(directPaymentType, false);
                    if (_currentPaymentOperation.AmountInMainCurrency + _currentPaymentOperation.AmountDifferenceInMainCurrency != decimal.Zero)
                    {
                        AddCurrentPayment();
                    }
                }

                //Update payments lists 
                _isPaymentBalance = productOperations == null || productOperations.Length == 0;
                // _isPaymentBalance is set just before this refresh because the refresh reads it
                // to decide whether to show a money-back amount.
                UpdatePaymentsToShowWithTransactionData();

                // The window must be shown when there are no product operations, or when a balance
                // remains and no direct type was given. Example: a direct payment that settles the
                // sale leaves 0, so the flag is false and the flow finishes silently.
                _showTheWindow = ((productOperations == null || productOperations.Length == 0) || (_remainingAmountInMainCurrency != decimal.Zero && directPaymentType == null));

                if (productOperations == null || productOperations.Length == 0)
                {
                    string windowTitle = FindMessage(LocalizationEnum.WindowTitlePaymentsBalance);
                    if (!string.IsNullOrEmpty(windowTitle))
                    {
                        this.TitleText = windowTitle;
                    }
                    string windowBody = FindMessage(LocalizationEnum.DefinitionTextPaymentsBalance);
                    if (!string.IsNullOrEmpty(windowBody))
                    {
                        this.DefinitionText = windowBody;
                    }
                }

                // One notification named AllProperties is raised after every field is set, rather
                // than one per property.
                this.OnPropertyChanged(new PropertyChangedEventArgs("AllProperties"));
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
                }
            }
        }

        /// <summary>
        /// Runs the additional-data step first. The step either shows its own window or runs
        /// FinishProcess directly with its message boxes forwarded here. Any result other than OK
        /// aborts. The flow then opens the cash drawer for drawer-using types and hands the
        /// operation to ElectronicPaymentManager, whose result decides how RefreshAddCurrentPayment
        /// updates the state.
        /// </summary>
        public override void AddCurrentPayment()
        {
            Cursor originalCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;
            _withPriceConcat = false;

            using (AdditionalDataWindowManager additionalDataManager = new AdditionalDataWindowManager(_currentContext, _currentPaymentOperation, false))
            {
                if (additionalDataManager.ShowTheWindow())
                {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(additionalDataManager, null));
                }
                else
                {
                    // The message-box handler is attached only around the direct FinishProcess
                    // call, so messages from that step appear through this window, and it is
                    // detached right after.
                    additionalDataManager.StandardMessageBoxRequired += new StandardMessageBoxEventHandler(AdditionalDataWindowManager_StandardMessageBoxRequired);
                    if (additionalDataManager.FinishProcess(false))
                    {
                        additionalDataManager.DialogResult = DialogResult.OK;
                    }
                    else
                    {
                        additionalDataManager.DialogResult = DialogResult.Cancel;
                    }
                    additionalDataManager.StandardMessageBoxRequired -= new StandardMessageBoxEventHandler(AdditionalDataWindowManager_StandardMessageBoxRequired);
                }
                if (additionalDataManager.DialogResult != DialogResult.OK)
                {
                    // In a flow with no visible window, cancelling the additional data also
                    // cancels the whole payments window. The cursor is restored before the early
                    // return.
                    if (_showTheWindow == false)
                    {
                        this.DialogResult = DialogResult.Cancel;
                    }
                    this.Cursor = originalCursor;
                    return;
                }
            }
            this.Cursor = Cursors.WaitCursor;

            if (_currentPaymentOperation != null && !string.IsNullOrEmpty(_currentPaymentOperation.PaymentTypeId))
            {
                PaymentTypeView paymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentType(_currentContext.Login, _currentPaymentOperation.PaymentTypeId);
                // The drawer-open result is only shown as a message; a failure does not stop the
                // payment from being passed on.
                if (paymentType != null && paymentType.UseCashDrawer)
                {
                    ValidationView openCashDrawerValidation = CashDeskServices.CashDrawerServiceManager.MyInstance.OpenCashDrawer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    HelperClass.ShowValidationViewMessage(this, openCashDrawerValidation);
                }
            }

            if (ElectronicPaymentManager.HandlePayment(this, _currentContext, _currentPaymentOperation))
            {
                RefreshAddCurrentPayment(true);
            }
            else
            {
                RefreshAddCurrentPayment(false);
            }
            this.Cursor = originalCursor;
        }

        /// <summary>
        /// The cursor switches to the default arrow while the message box is open and returns to
        /// the caller's cursor afterwards.
        /// </summary>
        void AdditionalDataWindowManager_StandardMessageBoxRequired(object sender, StandardMessageBoxEventArgs e)
        {
            Cursor originalCursor = this.Cursor;
            this.Cursor = Cursors.Default;
            this.OnStandardMessageBoxRequired(e);
            this.Cursor = originalCursor;
        }

        /// <summary>
        /// On success: reload the payments, start a new current operation that keeps the type (its
        /// amount is reseeded from the remaining balance), and try an automatic refund if the
        /// balance went negative. Example: 50 owed and 70 paid leaves -20. The new operation is
        /// seeded at -20, and an automatic refund preference then adds it, so the remaining amount
        /// becomes 0 and the money-back text shows 20. Pad buttons are refreshed in both branches.
        /// </summary>
        void RefreshAddCurrentPayment(bool paymentValidated)
        {
            if (paymentValidated)
            {
                UpdatePaymentsToShowWithTransactionData();
                CreateNewCurrentPaymentOperation();
                if (_remainingAmountInMainCurrency < decimal.Zero)
                {
                    AddRefundPayment();
                }
            }
            else
            {
                UpdateEnabledActions();
                // Without a visible window, a payment that was not validated while a balance is
                // still open cancels the window.
                if (_showTheWindow == false && _remainingAmountInMainCurrency != decimal.Zero)
                {
                    this.DialogResult = DialogResult.Cancel;
                }
            }

            HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, PaymentsPad);
        }


        CashDeskWindowManager _cashDeskWindowManager = null;
        internal CashDeskWindowManager CashDeskWindowManager
        {
            get { return _cashDeskWindowManager; }
            set { _cashDeskWindowManager = value; }
        }

        /// <summary>
        /// Order matters. The stored amount is captured first. The type is switched to the
        /// payment's type, and the payment is deleted, which reloads and reseeds the amount from
        /// the remaining balance. Only then is the captured amount reapplied, so the operator
        /// starts from the old value. The B2C id becomes an empty string when the customer is not
        /// found.
        /// </summary>
        public override void EditPayment(string paymentId)
        {
            _withPriceConcat = false;
            Payment editPayment = _payments != null && paymentId != null && _payments.ContainsKey(paymentId) && _payments[paymentId] != null ? _payments[paymentId] : null;
            if (editPayment != null)
            {
                PaymentOperationView paymentOperation = (PaymentOperationView)editPayment.Tag;
                if (paymentOperation != null)
                {
                    decimal amount = paymentOperation.Amount;
                    B2CCustomerView b2cCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, paymentOperation.B2CCustomerId);
                    _currentPaymentOperation.B2CCustomerId = b2cCustomer != null ? b2cCustomer.Id : string.Empty;
                    SetCurrent(CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentType(_currentContext.Login, paymentOperation.PaymentTypeId), false);
                    DeletePayment(paymentId);
                    SetCurrentAmount(amount);
                }
            }
        }
        /// <summary>
        /// paymentId must be a key of _payments; the dictionary indexer throws KeyNotFoundException
        /// otherwise. The report comes from the payment service, gets the localized title and is
        /// shown as a RoundCopy report.
        /// </summary>
        public override void ShowPaymentDetails(string paymentId)
        {
            Payment editPayment = _payments[paymentId];
            PaymentOperationView paymentOperation = null;
            if (editPayment != null)
            {
                paymentOperation = (PaymentOperationView)editPayment.Tag;
            }
            if (paymentOperation != null)
            {
                ReportDocument report = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentReport(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentOperation);
                report.SummaryInfo.ReportTitle = FindMessage(LocalizationEnum.ReportTitle);
                HelperClass.ShowReportWindow(_currentContext, this, ReportTypeEnum.RoundCopy, report);
            }
        }
        /// <summary>
        /// The removal runs inside a persistence bracket. BeginPersistence runs first,
        /// RemovePaymentOperation runs only if the begin step passed, and EndPersistence receives
        /// whether the last step passed. A null ValidationView counts as success throughout. The
        /// list is reloaded only when the end step also passes. The cursor finishes on Default, not
        /// on the cursor it had before.
        /// </summary>
        public override void DeletePayment(string paymentId)
        {
            this.Cursor = Cursors.WaitCursor;
            
            _withPriceConcat = false;
            if (paymentId != null && _payments != null && _payments.ContainsKey(paymentId) && _payments[paymentId] != null &&  _payments[paymentId].Tag != null && _payments[paymentId].Tag is PaymentOperationView)
            {
                PaymentOperationView paymentOperationView = (PaymentOperationView)(_payments[paymentId]).Tag;
                ValidationView validationView = null;
                if (paymentOperationView != null)
                {
                    validationView = CashDeskServices.TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    HelperClass.ShowValidationViewMessage(this, validationView);
                    if (validationView == null || validationView.Value)
                    {
                        validationView = CashDeskServices.TransactionServiceManager.MyInstance.RemovePaymentOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentOperationView);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                    }
                    validationView = CashDeskServices.TransactionServiceManager.MyInstance.EndPersistence(validationView == null || validationView.Value);
                    HelperClass.ShowValidationViewMessage(this, validationView);
                }
                if (validationView == null || validationView.Value)
                {
                    UpdatePaymentsToShowWithTransactionData();
                }
            }

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Only a Cancel result does any work; other results close at once. UpdateEnabledActions
        /// leaves out CanShowBalance only when some payment is non-mandatory, so a cancel is
        /// refused in that case with the localized message. Otherwise the remaining payments, which
        /// are all mandatory, are removed in one persistence bracket before the window may close.
        /// </summary>
        public override bool FinishProcess()
        {
            if (this.DialogResult == DialogResult.Cancel)
            {
                //You can't close the Payments window if
                //There are no payments and you can't show the balance window, the app needs at least a payment to continue
                if ((EnabledActions4PaymentsWindowEnum.CanShowBalance & this.EnabledActions) != EnabledActions4PaymentsWindowEnum.CanShowBalance)
                {
                    this.OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.CloseWindowNotAllowed), ApplicationServiceManager.MyInstance.GetApplicationTitle()));
                    return false;
                }

                //Try to clear the payments insert
                if (_payments != null && _payments.Count > 0)
                {
                    ValidationView validationView = CashDeskServices.TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    HelperClass.ShowValidationViewMessage(this, validationView);
                    if (validationView == null || validationView.Value)
                    {
                        foreach (Payment payment in _payments.Values)
                        {
                            if (payment.Identifier != null && _payments.ContainsKey(payment.Identifier) && _payments[payment.Identifier] != null && _payments[payment.Identifier].Tag != null && _payments[payment.Identifier].Tag is PaymentOperationView)
                            {
                                PaymentOperationView paymentOperationView = (PaymentOperationView)(_payments[payment.Identifier]).Tag;
                                if (paymentOperationView != null)
                                {
                                    // Checked before each removal, so the loop stops after the
                                    // first failed step and EndPersistence then receives false.
                                    if (validationView != null && validationView.Value == false)
                                    {
                                        break;
                                    }
                                    validationView = CashDeskServices.TransactionServiceManager.MyInstance.RemovePaymentOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentOperationView);
                                    HelperClass.ShowValidationViewMessage(this, validationView);
                                }
                            }
                        }
                    }
                    validationView = CashDeskServices.TransactionServiceManager.MyInstance.EndPersistence(validationView == null || validationView.Value);
                    HelperClass.ShowValidationViewMessage(this, validationView);
                    if (validationView != null && !validationView.Value)
                    {
                        // Reloaded only when ending persistence fails, so the shown list again
                        // matches what the service still holds.
                        UpdatePaymentsToShowWithTransactionData();
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Recomputes the state from the service: it resets the remaining amount to the initial one
        /// and rebuilds _payments from every stored operation. It then refreshes the header count,
        /// remaining text and money-back text, and seeds the current amount. Example: initial 100,
        /// a cash payment of 120 and a refund of -20 give 100 - 120 + 20 = 0 remaining and a
        /// money-back text of 20.
        /// </summary>
        void UpdatePaymentsToShowWithTransactionData()
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
            }
            try
            {
                _remainingAmountInMainCurrency = _initialAmountInMainCurrency;
                _payments.Clear();

                CurrencyView mainCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency(_currentContext.Login);
                // Sum of negative payments: the condition checks only AmountInMainCurrency, but
                // the sum also includes each one's difference amount. Its absolute value is the
                // money-back amount.
                decimal lastNegativeAmount = decimal.Zero;

                PaymentOperationView[] paymentOperations = CashDeskServices.TransactionServiceManager.MyInstance.GetPaymentOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                if (paymentOperations != null)
                {
                    foreach (PaymentOperationView paymentOperation in paymentOperations)
                    {
                        Payment paymentToShow = PaymentOperationViewToPayment(paymentOperation);
                        // Operations that give no Payment or no identifier are left out of both
                        // the list and the remaining amount.
                        if (paymentToShow != null && paymentToShow.Identifier != null)
                        {
                            _payments[paymentToShow.Identifier] = paymentToShow;
                            _remainingAmountInMainCurrency -= paymentOperation.AmountInMainCurrency + paymentOperation.AmountDifferenceInMainCurrency;
                            if (paymentOperation.AmountInMainCurrency < decimal.Zero)
                            {
                                lastNegativeAmount += paymentOperation.AmountInMainCurrency + paymentOperation.AmountDifferenceInMainCurrency;
                            }
                        }
                    }
                }

                //Update object Payments and ControlHeader
                this.ControlHeader = _controlHeader + " " + (_payments == null ? "0" : _payments.Count.ToString());
                this.OnPropertyChanged(new PropertyChangedEventArgs("Payments"));

                //Update RemainingAmountValue
                string remainingAmountValueToSet = CurrencyServiceManager.MyInstance.Format(_remainingAmountInMainCurrency, mainCurrency);
                this.RemainingAmountValue.Text = (!string.IsNullOrEmpty(remainingAmountValueToSet)) ? remainingAmountValueToSet : string.Empty;
                this.OnPropertyChanged(new PropertyChangedEventArgs("RemainingAmountValue"));

                //Update MoneyBackAmount
                string moneyBackAmountToSet = string.Empty;
                // Money back appears only outside balance mode and only when the balance is
                // exactly zero. Any other state sets the text to empty, and a notification is
                // raised only when the text changes.
                if (!_isPaymentBalance && _remainingAmountInMainCurrency == decimal.Zero)
                {
                    moneyBackAmountToSet = CurrencyServiceManager.MyInstance.Format(Math.Abs(lastNegativeAmount), mainCurrency);
                }
                if (moneyBackAmountToSet != this.MoneyBackAmount.Text)
                {
                    this.MoneyBackAmount.Text = moneyBackAmountToSet;
                    this.OnPropertyChanged(new PropertyChangedEventArgs("MoneyBackAmount"));
                }

                // Ends any typing in progress, so the next digit starts a new number rather than
                // extending the old one.
                _withPriceConcat = false;

                //Set current amount
                CurrencyView currentCurrency = _currentPaymentTypeView != null ? CurrencyServiceManager.MyInstance.GetCurrency(_currentContext.Login, _currentPaymentTypeView.CurrencyId) : null;
                decimal currentAmount = CurrencyServiceManager.MyInstance.Convert(_remainingAmountInMainCurrency, mainCurrency, currentCurrency);
                SetCurrentAmount(currentAmount);

                HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, PaymentsPad);
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
                }
            }
        }


        /// <summary>
        /// Rebuilds the flags from None on each call. Add needs a non-zero current amount and a
        /// valid type. ShowBalance needs no payments or only mandatory ones. Details, edit and
        /// delete need a selected non-mandatory payment. Close needs a remaining amount of exactly
        /// zero. Example: 0 remaining, one selected cash payment and a zero current amount give
        /// Close, Details, Edit and Delete only.
        /// </summary>
        void UpdateEnabledActions()
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
            }
            try
            {
                EnabledActions4PaymentsWindowEnum newEnabledActions = EnabledActions4PaymentsWindowEnum.None;
                ValidationView validatePaymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.ValidatePaymentType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentPaymentTypeView);

                if (_currentPaymentOperation != null && _currentPaymentOperation.AmountInMainCurrency + _currentPaymentOperation.AmountDifferenceInMainCurrency != decimal.Zero)
                {
                    if (validatePaymentType == null || validatePaymentType.Value)
                    {
                        newEnabledActions |= EnabledActions4PaymentsWindowEnum.CanAddCurrentPayment;
                    }
                }
                if (_payments != null && _payments.Count > 0)
                {
                    bool atLeastOneDeletedPayment = false;
                    foreach (Payment payment in _payments.Values)
                    {
                        // The flag is set as soon as any payment is not mandatory, and the loop
                        // stops at that first match.
                        if (payment.Mandatory == false)
                        {
                            atLeastOneDeletedPayment = true;
                            break;
                        }
                    }

                    if (atLeastOneDeletedPayment == false)
                    {
                        newEnabledActions |= EnabledActions4PaymentsWindowEnum.CanShowBalance;
                    }
                    if (this.SelectedPayment != null && this.SelectedPayment.Mandatory == false)
                    {
                        newEnabledActions |= EnabledActions4PaymentsWindowEnum.CanShowPaymentDetails;
                        newEnabledActions |= EnabledActions4PaymentsWindowEnum.CanEditPayment;
                        newEnabledActions |= EnabledActions4PaymentsWindowEnum.CanDeletePayment;
                    }
                }
                else
                {
                    newEnabledActions |= EnabledActions4PaymentsWindowEnum.CanShowBalance;
                }
                if (_remainingAmountInMainCurrency == decimal.Zero)
                {
                    newEnabledActions |= EnabledActions4PaymentsWindowEnum.CanCloseTheWindow;
                }
                this.EnabledActions = newEnabledActions;
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
                }
            }
        }

        /// <summary>
        /// Chooses the current payment type. If the passed type is null or fails validation, the
        /// service's preferred type is used. The chosen id goes onto the current operation and the
        /// header text is updated. Then either the typed amount is reapplied under the new type or
        /// the amount is reseeded from the remaining balance.
        /// </summary>
        void SetCurrent(PaymentTypeView paymentType, bool forceUpdate)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
            }
            try
            {
                // Avoid inifinite loop changing paymentType
                if (forceUpdate == false && ((paymentType == null && _currentPaymentTypeView == null) || (paymentType != null && _currentPaymentTypeView != null) && paymentType.Id == _currentPaymentTypeView.Id))
                {
                    return;
                }

                //Validate the passed paymentType
                ValidationView validatePassedPaymentType = null;
                if (paymentType != null)
                {
                    validatePassedPaymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.ValidatePaymentType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentType);
                }

                //Try to get another preferred paymentType if it is not valid
                ValidationView validatePreferredPaymentType = null;
                if (paymentType == null || (validatePassedPaymentType != null && !validatePassedPaymentType.Value))
                {
                    paymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPreferredPaymentType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, null);
                    validatePreferredPaymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.ValidatePaymentType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentType);
                }

                //Check validate
                if (paymentType != null && ((validatePassedPaymentType != null && validatePassedPaymentType.Value) || (validatePreferredPaymentType == null || validatePreferredPaymentType.Value)))
                {
                    _currentPaymentTypeView = paymentType;
                }
                else
                {
                    _currentPaymentTypeView = null;
                    if (validatePassedPaymentType != null)
                    {
                        HelperClass.ShowValidationViewMessage(this, validatePassedPaymentType);
                    }
                    else if (validatePreferredPaymentType != null)
                    {
                        HelperClass.ShowValidationViewMessage(this, validatePreferredPaymentType);
                    }
                }
                // Relies on _currentPaymentOperation being set, which
                // InitializePaymentManagerFromContext does before any call reaches here.
                _currentPaymentOperation.PaymentTypeId = _currentPaymentTypeView != null ? _currentPaymentTypeView.Id : null;

                //Update custom header
                CurrentPaymentType.Text = _currentPaymentTypeView != null ? _currentPaymentTypeView.StringRepresentation : string.Empty;
                this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentPaymentType"));

                // Reapplying the typed amount reruns the rounding rules under the newly chosen
                // type without losing the operator's digits.
                if (_withPriceConcat)
                {
                    SetCurrentAmount(_currentPaymentOperation.Amount);
                }
                else
                {
                    UpdatePaymentsToShowWithTransactionData();
                }
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
                }
            }
        }

        /// <summary>
        /// The rounding service gets the operation together with the remaining amount and may
        /// change Amount. The displayed text therefore formats the operation's Amount after
        /// rounding, not the argument. When rounding fails, the amount becomes zero. The formatted
        /// text uses the current type's currency, and the enabled actions are recomputed last.
        /// </summary>
        void SetCurrentAmount(decimal amount)
        {
            _currentPaymentOperation.Amount = amount;
            ValidationView applyRounding = CashDeskServices.PaymentOperationServiceManager.MyInstance.ApplyPaymentOperationRoundingRules(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentPaymentOperation, _remainingAmountInMainCurrency);
            HelperClass.ShowValidationViewMessage(this, applyRounding);
            if (applyRounding != null && !applyRounding.Value)
            {
                _currentPaymentOperation.Amount = decimal.Zero;
                amount = decimal.Zero;
            }
            UpdateCapturedValue();

            CurrencyView currentCurrency = _currentPaymentTypeView != null ? CurrencyServiceManager.MyInstance.GetCurrency(_currentContext.Login, _currentPaymentTypeView.CurrencyId) : null;
            string amountString = CurrencyServiceManager.MyInstance.Format(_currentPaymentOperation.Amount, currentCurrency);
            this.CurrentPaymentValue.Text = amountString != null ? amountString : string.Empty;
            this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentPaymentValue"));
            UpdateEnabledActions();
        }

        /// <summary>
        /// Shows the typed text while the operator is typing and an empty text otherwise. A
        /// notification is raised only when the text actually changes.
        /// </summary>
        void UpdateCapturedValue()
        {
            string valueToSet = string.Empty;
            if (_withPriceConcat)
            {
                valueToSet = _priceString;
            }
            if (this.CurrentPaymentValueCaptured.Text != valueToSet)
            {
                this.CurrentPaymentValueCaptured.Text = valueToSet;
                this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentPaymentValueCaptured"));
            }
        }

        /// <summary>
        /// Only keys that HelperClass.IsOKForNumbers accepts edit the amount. A new entry restarts
        /// from "0". After the helper call the text is normalized: the sign is taken off, leading
        /// zeros are removed, a zero is put back before a leading separator, and the sign is
        /// restored. Example with "." as the separator: "-007.5" becomes "7.5" and then "-7.5";
        /// "000" becomes "0".
        /// </summary>
        public override void ProcessKeyPress(KeyPressEventArgs e)
        {
            if (HelperClass.IsOKForNumbers(e.KeyChar))
            {
                if (!_withPriceConcat)
                {
                    _priceString = string.Empty;
                }

                string positiveSign = CultureInfo.CurrentCulture.NumberFormat.PositiveSign;
                string negativeSign = CultureInfo.CurrentCulture.NumberFormat.NegativeSign;
                string separator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
                string previousValue = _priceString;
                if (string.IsNullOrEmpty(_priceString))
                {
                    _priceString = "0";
                }

                _priceString = HelperClass.HandleCharForNumbers(e.KeyChar, _priceString, true, _withPriceConcat, 10, 2);
                _withPriceConcat = true;

                string stringToCheckSign = _priceString;

                if (stringToCheckSign.StartsWith(negativeSign))
                {
                    stringToCheckSign = stringToCheckSign.Remove(0, negativeSign.Length);
                }

                while (stringToCheckSign.StartsWith("0"))
                {
                    stringToCheckSign = stringToCheckSign.Remove(0, 1);
                }

                if (stringToCheckSign.StartsWith(separator))
                {
                    stringToCheckSign = stringToCheckSign.Insert(0, "0");
                }

                if (_priceString.Contains(negativeSign))
                {
                    if (string.IsNullOrEmpty(stringToCheckSign))
                    {
                        stringToCheckSign = "0";
                    }
                    stringToCheckSign = negativeSign + stringToCheckSign;
                }

                if (string.IsNullOrEmpty(stringToCheckSign))
                {
                    stringToCheckSign = "0";
                }

                _priceString = stringToCheckSign;

                // A minus that the previous value had is kept unless the key itself is '-'. A '-'
                // typed on an empty entry gives the negative sign followed by "0", so the operator
                // can type a negative amount from the start.
                if (previousValue.StartsWith(negativeSign) && !_priceString.StartsWith(negativeSign) && e.KeyChar != '-')
                {
                    _priceString = negativeSign + _priceString;
                }
                else if (string.IsNullOrEmpty(previousValue) && _priceString == "0" && e.KeyChar == '-')
                {
                    _priceString = negativeSign + _priceString;
                }

                // Remove the existing positive sign if any
                if (_priceString.StartsWith(positiveSign))
                {
                    _priceString = _priceString.Remove(0, positiveSign.Length);
                }

                // If we delete the decimals, we write the decimal sign again until we delete it
                if (previousValue.Contains(separator) && !_priceString.Contains(separator))
                {
                    if (e.KeyChar == HelperClass.CharBackSpace || e.KeyChar == HelperClass.CharDelete)
                    {
                        if (previousValue.IndexOf(separator) == previousValue.Length - 2)
                        {
                            _priceString += separator;
                        }
                    }
                }

                //  Up to here contains a string like this:
                //  No decimals:        "234873"
                //  With decimals:      "234837,28"

                decimal price = 0;
                // Parsing uses the current culture, the same one that supplied the signs and
                // separator above. The key is marked handled only when parsing succeeds, and the
                // amount is reapplied only when it changed.
                if (decimal.TryParse(_priceString, out price))
                {
                    e.Handled = true;
                    if (price != _currentPaymentOperation.Amount)
                    {
                        SetCurrentAmount(price);
                    }
                }
                // Runs after the amount is applied. Erasing the last character empties the typed
                // text, and erasing the digit after a lone minus leaves just the sign. The
                // captured display then shows that text, while the amount holds the parsed value,
                // for example 0.
                if (e.KeyChar == HelperClass.CharBackSpace || e.KeyChar == HelperClass.CharDelete)
                {
                    if (previousValue.Length == 0 || previousValue.Length == 1)
                    {
                        _priceString = string.Empty;
                    }
                    else if (previousValue.Length == 2 && previousValue.StartsWith(negativeSign))
                    {
                        _priceString = negativeSign;
                    }
                }
                UpdateCapturedValue();
            }
            // Runs for every key, numeric or not, so the flags always follow the latest amount.
            UpdateEnabledActions();
        }

        /// <summary>
        /// Only ActionButton senders are forwarded, together with the login, this manager and the
        /// pad, to the shared action dispatcher.
        /// </summary>
        void PaymentsPad_ButtonClicked(object sender, EventArgs e)
        {
            if (sender is ActionButton)
            {
                ActionButton button = (ActionButton)sender;
                HelperClass.DoActionGeneric(_currentContext.Login, this, PaymentsPad, button);
            }
        }

        System.Windows.Forms.Control GetActionPadStartPanel()
        {
            return _actionPadStartPanel;
        }

        /// <summary>
        /// A FinishProcess action sets DialogResult but still returns false, as do specific,
        /// sensitive and key-emulation buttons. The result is OK when closing is allowed and the
        /// balance flag is off, Cancel in the reverse case, and None otherwise. Example: 0
        /// remaining with a cash payment gives OK; no payments with 80 remaining gives Cancel.
        /// Every other action returns true after the optional pad refresh.
        /// </summary>
        bool DoAction(ActionInfoView actionInfo, bool buttonUsesBlocked)
        {
            if (actionInfo == null)
            {
                return false;
            }
            if (actionInfo.Action == ActionPadActionEnum.FinishProcess)
            {
                if ((EnabledActions4PaymentsWindowEnum.CanCloseTheWindow & EnabledActions) == EnabledActions4PaymentsWindowEnum.CanCloseTheWindow && (EnabledActions4PaymentsWindowEnum.CanShowBalance & EnabledActions) != EnabledActions4PaymentsWindowEnum.CanShowBalance)
                {
                    this.DialogResult = DialogResult.OK;
                } 
                else if ((EnabledActions4PaymentsWindowEnum.CanCloseTheWindow & EnabledActions) != EnabledActions4PaymentsWindowEnum.CanCloseTheWindow && (EnabledActions4PaymentsWindowEnum.CanShowBalance & EnabledActions) == EnabledActions4PaymentsWindowEnum.CanShowBalance)
                {
                    this.DialogResult = DialogResult.Cancel;
                }
                else //You can't close and you can show the balance at the same time, there is a bug
                {
                    this.DialogResult = DialogResult.None;
                }
            }

            if (actionInfo.Action == ActionPadActionEnum.SpecificButton || actionInfo.Action == ActionPadActionEnum.SensitiveButton || actionInfo.Action == ActionPadActionEnum.FinishProcess || actionInfo.Action == ActionPadActionEnum.EmulateKeyPress)
            { 
                return false;
            }
            bool updateEnabledActions = true;
            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.RootActionPad:

                    ShowActionPad(actionInfo);

                    break;

                case ActionPadActionEnum.LimitedActionPad:

                    // Collects the transaction's payment type ids, or passes null when there are
                    // none, and opens a selection window limited to them. Exactly one selected id
                    // is replayed as an UpdatePaymentOperationPaymentType action through a
                    // recursive DoAction call.
                    string[] paymentTypeIds = null;
                    PaymentTypeView[] paymentTypes = null;
                    paymentTypes = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentTypes(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    if (paymentTypes != null && paymentTypes.Length > 0)
                    {
                        List<string> paymentTypesIdsList = new List<string>();
                        foreach (PaymentTypeView paymentType in paymentTypes)
                        {
                            paymentTypesIdsList.Add(paymentType.Id);
                        }
                        paymentTypeIds = paymentTypesIdsList.ToArray();
                    }

                    using (Torvozo.Application.ObjectPadWindowManager limitedObjectPadWindowManager = new LimitedPaymentTypeObjectPadWindowManager(_currentContext.Login.GetServicesLogin(),
                                                                                                                                paymentTypeIds))
                    {
                        this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(limitedObjectPadWindowManager, null));
                        Cursor originalCursor = this.Cursor;
                        this.Cursor = Cursors.WaitCursor;
                        if ((limitedObjectPadWindowManager).DialogResult == DialogResult.OK && (limitedObjectPadWindowManager).SelectedIds != null && ((limitedObjectPadWindowManager).SelectedIds.Length == 1))
                        {
                            ActionInfoView newActionInfo = new ActionInfoView();
                            newActionInfo.Action = ActionPadActionEnum.UpdatePaymentOperationPaymentType;
                            newActionInfo.ReferenceIds = new string[] { (string)(limitedObjectPadWindowManager).SelectedIds[0] };
                            DoAction(newActionInfo, buttonUsesBlocked);
                        }
                        this.Cursor = originalCursor;
                    }
                    break;

                case ActionPadActionEnum.UpdatePaymentOperationPaymentType:

                    // Only the first reference id is used, and the non-forced SetCurrent makes
                    // choosing the current type again a no-op.
                    if (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0)
                    {
                        SetCurrent(CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentType(_currentContext.Login, actionInfo.ReferenceIds[0]), false);
                    }
                    break;

                case ActionPadActionEnum.OpenCashDrawer:

                    // Opening the drawer changes no payment state, so the pad button refresh after
                    // the switch is skipped.
                    updateEnabledActions = false;
                    ValidationView openCashDrawerValidation = CashDeskServices.CashDrawerServiceManager.MyInstance.OpenCashDrawer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    HelperClass.ShowValidationViewMessage(this, openCashDrawerValidation);

                    break;

                case ActionPadActionEnum.ConfirmOperation:

                    AddCurrentPayment();
                    break;

            }

            if (updateEnabledActions)
            {
                HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, PaymentsPad);
            }
            return true;
        }
        /// <summary>
        /// Recomputes the pad from the transaction's payment types with type-selection buttons. It
        /// chooses between the custom and the standard set by the BibCustomRightSet right, as
        /// initialization does, but passes true as the last argument.
        /// </summary>
        void ShowActionPad(ActionInfoView actionInfo)
        {
            PaymentTypeView[] paymentTypes = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentTypes(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
            ActionPadActionEnum actionPadActionEnum = ActionPadActionEnum.UpdatePaymentOperationPaymentType;
            ValidationView actionPadObjectsRight = ApplicationServiceManager.MyInstance.GetApplicationRight(ApplicationFunctionEnum.BibCustomRightSet);
            HelperClass.ComputesActionPad(_currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, actionPadObjectsRight != null && actionPadObjectsRight.Value ? HelperClass.ActionPadTypeToComputeEnum.BibCustomSet : HelperClass.ActionPadTypeToComputeEnum.BibSet, paymentTypes, actionPadActionEnum, PaymentsPad, true);
        }

        /// <summary>
        /// Runs after a payment leaves a negative balance. The current operation already holds that
        /// negative amount, because CreateNewCurrentPaymentOperation reseeded it. With an automatic
        /// refund preference, the refund type is selected and the payment is added through
        /// AddCurrentPayment. That re-enters RefreshAddCurrentPayment, which tries another refund
        /// only while the balance stays below zero.
        /// </summary>
        void AddRefundPayment()
        {
            RefundPreferenceView refundPreferenceView = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetRefundPreference(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentPaymentOperation);
            if (refundPreferenceView != null && refundPreferenceView.AutomaticRefund)
            {
                SetCurrent(refundPreferenceView.RefundPaymentType, false);
                if (_currentPaymentTypeView != null)
                {
                    AddCurrentPayment();
                }
            }
        }

        /// <summary>
        /// Returns null only for a null operation. The amount text is formatted in the payment
        /// type's own currency, not the main currency. It is left empty when the type is not found
        /// or fails validation, and the validation message is shown on every reload.
        /// </summary>
        CashDeskPresentationLayer.Payment PaymentOperationViewToPayment(PaymentOperationView paymentOperationView)
        {
            Payment paymentToReturn = null;
            if (paymentOperationView != null)
            {
                PaymentTypeView paymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentType(_currentContext.Login, paymentOperationView.PaymentTypeId);
                ValidationView validatePaymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.ValidatePaymentType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentType);
                HelperClass.ShowValidationViewMessage(this, validatePaymentType);

                string amountText = string.Empty;
                if (paymentType != null)
                {
                    if (validatePaymentType == null || validatePaymentType.Value)
                    {
                        CurrencyView cuurency = CashDeskServices.CurrencyServiceManager.MyInstance.GetCurrency(_currentContext.Login, paymentType.CurrencyId);
                        amountText = CurrencyServiceManager.MyInstance.Format(paymentOperationView.Amount, cuurency);
                    }
                }
                paymentToReturn = new Payment(paymentOperationView.Id, paymentOperationView.StringRepresentation, amountText, paymentOperationView.MandatoryPayment, paymentOperationView);
            }
            return paymentToReturn;
        }

        /// <summary>
        /// Keeps only the B2C customer id from the finished operation. The forced SetCurrent with
        /// the unchanged type bypasses the same-type shortcut, so the header and the seeded amount
        /// are refreshed for the new operation.
        /// </summary>
        void CreateNewCurrentPaymentOperation()
        {
            string b2cCustId = null;
            if (_currentPaymentOperation != null)
            {
                b2cCustId = _currentPaymentOperation.B2CCustomerId;
            }
            _currentPaymentOperation = new PaymentOperationView();
            _currentPaymentOperation.B2CCustomerId = b2cCustId;
            SetCurrent(_currentPaymentTypeView, true);
        }

        /// <summary>
        /// Every action is disabled while the pad is disabled. Key emulation needs a numeric or
        /// decimal character. Type buttons need a type that validates, and the drawer needs a
        /// non-technician login and the drawer right. Confirm uses the same test as
        /// CanAddCurrentPayment. The listed navigation and description actions are always enabled,
        /// and unlisted actions never are.
        /// </summary>
        bool GetActionInfoEnabledValue(ActionInfoView actionInfo)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
            }
            try
            {
                if (actionInfo == null || !this.PaymentsPad.Enabled)
                {
                    return false;
                }
                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.EmulateKeyPress:
                        char charToCheck = '\0';
                        if (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0)
                        {
                            charToCheck = HelperClass.GetCharFromReferenceId(actionInfo.ReferenceIds[0]);
                        }
                        return (HelperClass.IsOKForNumbers(charToCheck) || charToCheck == HelperClass.CharDecimal);

                    case ActionPadActionEnum.SpecificButton:

                        return (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0 && !string.IsNullOrEmpty(actionInfo.ReferenceIds[0]));

                    case ActionPadActionEnum.UpdatePaymentOperationPaymentType:

                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0 || string.IsNullOrEmpty(actionInfo.ReferenceIds[0]))
                        {
                            return false; 
                        }
                        PaymentTypeView paymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.GetPaymentType(_currentContext.Login, actionInfo.ReferenceIds[0]);
                        ValidationView validatePaymentType = CashDeskServices.PaymentOperationServiceManager.MyInstance.ValidatePaymentType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, paymentType);
                        return (validatePaymentType == null || validatePaymentType.Value);

                    case ActionPadActionEnum.OpenCashDrawer:

                        if(_currentContext.Login.LoginMode == LoginModeEnum.Technician)
                        {
                            return false;
                        }
                        ValidationView openCashDrawerRight = CashDeskServices.CashDrawerServiceManager.MyInstance.GetCashDrawerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, CashDrawerFunctionEnum.OpenCashDrawer);
                        return (openCashDrawerRight == null || openCashDrawerRight.Value);

                    case ActionPadActionEnum.ConfirmOperation:

                        ValidationView canConfirmValidation = CashDeskServices.PaymentOperationServiceManager.MyInstance.ValidatePaymentType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentPaymentTypeView);

                        return (_currentPaymentOperation != null && _currentPaymentOperation.AmountInMainCurrency + _currentPaymentOperation.AmountDifferenceInMainCurrency != decimal.Zero) && (canConfirmValidation == null || canConfirmValidation.Value);
                    //This action allows to associte another user interaction operations, so it allways to return true
                    case ActionPadActionEnum.SensitiveButton:
                    case ActionPadActionEnum.FinishProcess:
                    case ActionPadActionEnum.LimitedActionPad:
                    case ActionPadActionEnum.RootActionPad:
                    case ActionPadActionEnum.UpdateDescription:
                        return true;

                    default:
                        return false;
                }
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
                }
            }
        }

        /// <summary>
        /// The description button shows the current type's ToString, which is not necessarily the
        /// StringRepresentation used for the header. It shows an empty text when no type is chosen,
        /// and other actions get null.
        /// </summary>
        string GetActionInfoTextValue(ActionInfoView actionInfo)
        {
            if (actionInfo == null)
            {
                return null;
            }
            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.UpdateDescription:
                    if (_currentPaymentTypeView == null)
                    {
                        return string.Empty;
                    }
                    return _currentPaymentTypeView.ToString();
            }

            return null;
        }
        /// <summary>
        /// Only the description button gets a font: a bold variant of the pad font, created once
        /// and then shared until Dispose releases it.
        /// </summary>
        Font GetActionInfoFontValue(ActionInfoView actionInfo)
        {
            if (actionInfo == null)
            {
                return null;
            }
            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.UpdateDescription:
                    if (_currentSelectedPaymentTypeFont == null)
                    {
                        _currentSelectedPaymentTypeFont = new Font(this.PaymentsPad.Font, FontStyle.Bold);
                    }
                    return _currentSelectedPaymentTypeFont;
            }

            return null;
        }
    }
}
