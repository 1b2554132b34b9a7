/*
 * Sets up and drives the main cash desk screen. The constructor reads the touch-screen and
 * empty-action-pad rights, builds the shared `_currentContext` from the login and shift, and loads
 * the company, sale profile and user name. It then resumes the transaction returned by
 * `CreateTransaction`, with its B2B customer and order, and ends it at once if it still holds
 * operations and logout validation allows. The overridden properties rebuild their display text
 * from the context and service managers on every read, reusing cached `CustomText` objects. Paired
 * wait and needed flags merge several `UpdateEnabledActions` and `UpdateActionPad` requests into
 * one run, and a set of GUIDs keeps the pad disabled while any blocking operation is still in
 * progress.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.ComponentModel;

using TorvoZo.Windows;
using TorvoZo.Windows.Forms;
using TorvoZo.Resources;

using Torvozo.Helpers;
using Torvozo.Internationalization;

using Torvozo.Services;
using Torvozo.PresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.ConfiguratorApplication;
using LoginView = Torvozo.CashDeskServices.LoginView;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// A window manager representing cash desk application.
    /// </summary>
    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        /// <summary>
        /// Instantiates a new window manager.
        /// </summary>
        /// <param name="login">The login to use.</param>
        /// <param name="shift">The shift to use.</param>
        public CashDeskWindowManager(LoginView login, ShiftView shift)
        {
            #region Using method call tracking (Trace.Write...())
            // Entry and exit tracing wrap the whole constructor. The exit trace sits in the
            // finally block, so it is written even when an exception leaves the constructor.
            if (TraceHelper.UseMethodCallTracking)
            { TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod()); }
            #endregion

            // There is no catch block, so any exception from the service managers reaches the
            // caller, after the exit trace has been written.
            try
            {
                #region Initialization
                // Starts false. The setter is private, so only code in this class can later ask
                // for a restart.
                this.ApplicationMustRestart = false;

                // The worker reports no progress and cannot be cancelled. Here its DoWork handler
                // is only attached; the constructor never starts the worker.
                _workerLoadApplicationAfterCashDeskOnShown.WorkerReportsProgress = false;
                _workerLoadApplicationAfterCashDeskOnShown.WorkerSupportsCancellation = false;
                _workerLoadApplicationAfterCashDeskOnShown.DoWork +=
                    new DoWorkEventHandler(_workerLoadApplicationAfterCashDeskOnShown_DoWork);

                // a flag necessary to enter UpdateActionPad
                _waitRefreshFromConstructor = true;
                
                // flags necessary to combine several EnabledActions updates into a single one
                _waitEnabledActionsRefreshFromUserAction = false;
                // Both needed flags start false. The checks at the end of the constructor
                // therefore run a refresh only if something during construction set them to true.
                _refreshEnabledActionsNeeded = false;

                // flags necessary to combine several ActionPad updates into a single one
                _waitActionPadRefreshFromActionButtonClick = false;
                _refreshActionPadNeeded = false;

                // A null right means no rule was returned, and that counts as allowed. Null gives
                // true, Value true gives true, and only an explicit false turns the touch-screen
                // extension off.
                ValidationView right = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
                this.UseTouchScreenExtension = right == null || right.Value;

                // right to instantiate actionbuttons with empty textdata, imagedata, commandid and productcodeid
                right =
                    ApplicationServiceManager.MyInstance.GetApplicationRight(
                        ApplicationFunctionEnum.CashDeskActionPadGenerateAllowEmptyListOfData);
                // The default is the opposite of the touch-screen right: a null right means action
                // buttons with empty data are not allowed. They are allowed only when the right
                // exists and its Value is true.
                _actionPadAllowEmptyListOfData = right != null && right.Value;
                #endregion

                #region Context initialization
                // A null login or shift is replaced with an empty view. Later code can then read
                // `_currentContext.Login` and `Shift` without null checks. The transaction and
                // product operation also start as empty views.
                _currentContext = new Context(
                    login == null ? new LoginView() : login,
                    shift == null ? new ShiftView() : shift,
                    new TransactionView(),
                    new ProductOperationView());
                // Company, sale profile and user are looked up using ids carried by the login, and
                // any of them may come back null. The `Connection1stLine` getter checks `_company`
                // for null before using it.
                _company =
                    LoginServiceManager.MyInstance.GetCompany(
                        _currentContext.Login, _currentContext.Login.CompanyId);
                _saleProfile =
                    LoginServiceManager.MyInstance.GetSaleProfile(
                        _currentContext.Login, _currentContext.Login.SaleProfileId);
                UserView user =
                    LoginServiceManager.MyInstance.GetUser(
                        _currentContext.Login, _currentContext.Login.UserId);
                // When no user is found, `_userName` keeps its empty-string initializer, and
                // `Connection2ndLine` then shows only the base text.
                if (user != null)
                {
                    _userName = user.StringRepresentation;
                }

                // Runs before the pad click handler is attached and before the previous
                // transaction is loaded into the context.
                UpdateInformationData(true, null, null);
                #endregion

                // attach event
                this.CashDeskPad.ButtonClicked += new EventHandler(this.CashDeskPad_ButtonClicked);

                #region Setting current transaction and order

                // previous transaction
                _currentContext.Transaction =
                    TransactionServiceManager.MyInstance.CreateTransaction(
                        _currentContext.Login, _currentContext.Shift);

                // new transaction
                if (_currentContext.Transaction == null)
                {
                    // When `CreateTransaction` returns null, an empty transaction is used instead.
                    // From here on `Transaction` is never null, and no B2B customer is restored
                    // for it.
                    _currentContext.Transaction = new TransactionView();
                }
                else
                {
                    // b2b for previous transaction
                    B2BCustomerView b2bCustomerViewLocal =
                        B2BCustomerServiceManager.MyInstance.GetB2BCustomer(
                            _currentContext.Login, _currentContext.Transaction.B2BCustomerId);
                    // Restores the B2B customer recorded on the resumed transaction. The customer
                    // may be null when the transaction has none.
                    SetCurrent(b2bCustomerViewLocal, _currentContext, false);
                }

                // order for previous transaction
                if (!String.IsNullOrEmpty(_currentContext.Transaction.OrderId))
                {
                    // An order is loaded only when the resumed transaction carries an `OrderId`.
                    // If the order is not found, nothing is set, but the `OrderId` stays on the
                    // transaction, so `LightsMode` still reports Data.
                    OrderView orderViewLocal =
                        OrderServiceManager.MyInstance.GetOrder(
                            _currentContext.Login, _currentContext.Transaction.OrderId);
                    if (orderViewLocal != null)
                    {
                        SetCurrent(orderViewLocal, true);
                    }
                }
                #endregion

                #region Other data and controls preparation

                // display shift turnover
                ShiftPreferenceView shiftPreferences =
                    ShiftServiceManager.MyInstance.GetShiftPreference(
                        _currentContext.Login, _currentContext.Shift);
                // Overrides the field initializer value of true. Turnover is shown only when shift
                // preferences exist and `DisplayTurnover` is set.
                _displayShiftTurnover =
                    shiftPreferences != null && shiftPreferences.DisplayTurnover;

                // The `InformationDataTopRight` getter depends on `_displayShiftTurnover`, which
                // has just been set, so listeners are told to read it again.
                OnPropertyChanged(new PropertyChangedEventArgs("InformationDataTopRight"));

                // Preferred data is applied to the context before the current operation is
                // updated, so the update sees the preferred values.
                UpdateContextWithPreferredData(PreferredDataEnum.All);
                UpdateCurrentOperation();

                // if case of transaction still opened, already some operations present
                UpdateOperationsToShowWithTransactionData();

                // initialize information for previous transaction issuings
                InitIssuing();

                // invoice reports
                _invoiceReports =
                    TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(
                        _currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                #endregion

                // end automatically previous transaction
                if (_operationsToDisplay != null && _operationsToDisplay.Count > 0)
                {
                    // Only a transaction that already holds operations is ended automatically.
                    // Logout validation must pass, or return null, before that happens.
                    ValidationView logoutValidation =
                        LogoutServiceManager.MyInstance.ValidateLogout(
                            _currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    if (logoutValidation == null || logoutValidation.Value)
                    {
                        // If validation fails, the transaction stays open and its operations stay
                        // listed for the cashier.
                        this.EndTransaction();

                        // When the end-of-transaction view is showing and issuing is not finished,
                        // the action pad is refreshed straight away, even though the constructor
                        // wait flag is still set.
                        if (_showTransactionEnd && !IssuingManager.IsIssuingDone())
                        {
                            this.UpdateActionPad();
                        }
                    }
                }

                // Clearing the constructor wait flag ends the suppression that applied during
                // construction. Each refresh recorded as needed in the meantime then runs exactly
                // once below.
                _waitRefreshFromConstructor = false;

                if (_refreshEnabledActionsNeeded)
                {
                    UpdateEnabledActions(false);
                }

                if (_refreshActionPadNeeded)
                {
                    UpdateActionPad();
                }
            }
            finally
            {
                #region Using method call tracking (Trace.Write...())
                // Runs on both normal and exceptional exit, so every entry trace has a matching
                // exit trace.
                if (TraceHelper.UseMethodCallTracking)
                { TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod()); }
                #endregion
            }
        }

        /// <summary>
        /// Read by the code that owns this manager to decide whether to restart the application.
        /// </summary>
        public bool ApplicationMustRestart { get; private set; }

        /// <summary>
        /// These three information texts simply return backing fields. They have no setters, so
        /// their values change only through the fields.
        /// </summary>
        public override string InformationDataMiddleLeft
        {
            get { return _informationDataMiddleLeft; }
        }
        public override string InformationDataBottom
        {
            get { return _informationDataBottom; }
        }
        public override string InformationDataMiddleRight
        {
            get { return _informationDataMiddleRight; }
        }
        public override string InformationDataTopRight
        {
            get
            {
                // The turnover is fetched again on every read, so the text follows new sales
                // without any cached value.
                if (_displayShiftTurnover)
                {
                    decimal amount =
                        ShiftServiceManager.MyInstance.GetShiftTurnoverInMainCurrency(
                            _currentContext.Login, _currentContext.Shift);

                    // The text is the localized ShiftTurnover label, a colon, a space, and then
                    // the amount formatted in the main currency. When turnover display is off, the
                    // getter returns an empty string.
                    return
                        FindMessage(LocalizationEnum.ShiftTurnover)
                        + LocalizedText.Colon
                        + " "
                        + CurrencyServiceManager.MyInstance.Format(
                            amount,
                            CurrencyServiceManager.MyInstance.GetMainCurrency(_currentContext.Login));
                }
                else
                {
                    return String.Empty;
                }
            }
        }
        public override LightsModeEnum LightsMode
        {
            get
            {
                // The checks run in priority order: an order voucher gives Invalid, then either
                // adjustment login mode or an order on the transaction gives Data, and everything
                // else gives Default. For example, a voucher on a transaction with an order still
                // gives Invalid.
                if (_currentContext.ProductOperation.OrderVoucher)
                {
                    return LightsModeEnum.Invalid;
                }
                else if (_currentContext.Login.LoginMode == LoginModeEnum.Adjustment ||
                    _currentContext.Login.LoginMode == LoginModeEnum.AdjustmentWithVirtualCommands ||
                    !String.IsNullOrEmpty(_currentContext.Transaction.OrderId))
                {
                    return LightsModeEnum.Data;
                }
                else
                {
                    return LightsModeEnum.Default;
                }
            }
        }
        public override string TitleText
        {
            // The title is read from the service on every access and is not cached.
            get { return ApplicationServiceManager.MyInstance.GetApplicationTitle(); }
        }
        public override Image ApplicationLogo
        {
            get { return _applicationLogo; }
        }
        public override Icon TitleIcon
        {
            get { return _titleIcon; }
        }
        /// <summary>
        /// Shows the season name followed by the company name.
        /// </summary>
        public override CustomText Connection1stLine
        {
            get
            {
                // The cached `CustomText` is created on the first read from the base font, text
                // and colour. Later reads overwrite only Text, so the font and colour stay as they
                // were first copied. The same pattern repeats in the properties below.
                if (_connection1stLine == null)
                {
                    _connection1stLine = new CustomText(
                        base.Connection1stLine.Font,
                        base.Connection1stLine.Text,
                        base.Connection1stLine.Color);
                }

                // Text is reset to the season name on every read, so the appended parts do not
                // pile up across calls.
                _connection1stLine.Text =
                    LoginServiceManager.MyInstance.GetSeasonName(_currentContext.Login);

                if (_company != null && !String.IsNullOrEmpty(_company.StringRepresentation))
                {
                    if (!String.IsNullOrEmpty(_connection1stLine.Text))
                    {
                        // The separator is added only when a season name exists. Season "S" with
                        // company "C" gives "S  -  C"; an empty season gives just "C".
                        _connection1stLine.Text += "  -  ";
                    }

                    _connection1stLine.Text += _company.StringRepresentation;
                }

                return _connection1stLine;
            }
        }
        /// <summary>
        /// Appends the name of the logged in user.
        /// </summary>
        public override CustomText Connection2ndLine
        {
            get
            {
                if (_connection2ndLine == null)
                {
                    _connection2ndLine = new CustomText(
                        base.Connection2ndLine.Font,
                        base.Connection2ndLine.Text,
                        base.Connection2ndLine.Color);
                }

                // Text starts again from the base text on every read. Otherwise each call would
                // append the user name once more.
                _connection2ndLine.Text = base.Connection2ndLine.Text;

                if (!String.IsNullOrEmpty(_userName))
                {
                    if (!String.IsNullOrEmpty(_connection2ndLine.Text))
                    {
                        // When both the base text and the user name are present, they are joined
                        // with the localized hyphen format string. When the base text is empty,
                        // the user name alone is shown.
                        _connection2ndLine.Text =
                            String.Format(
                                LocalizedText.StringConcatenationHyphen,
                                _connection2ndLine.Text,
                                _userName);
                    }
                    else
                    {
                        _connection2ndLine.Text = _userName;
                    }
                }

                return _connection2ndLine;
            }
        }
        /// <summary>
        /// A list containing all operations to display in the grid.
        /// </summary>
        public override BindingList<Operation> Operations
        {
            // Returns the live list that the grid binds to, not a copy. It may be null, which is
            // why the constructor checks it for null before ending a transaction.
            get { return _operationsToDisplay; }
        }
        /// <summary>
        /// Updates the enabled actions when the selected operation changes.
        /// </summary>
        public override Operation SelectedOperation
        {
            get { return base.SelectedOperation; }
            set
            {
                // Identifiers are captured before the base setter runs. Enabled actions are
                // refreshed only when the identifier actually changes, so null to null, or two
                // objects with the same Identifier, cause no refresh.
                string oldSelectedOperationId =
                    SelectedOperation != null ? SelectedOperation.Identifier : null;

                string currentSelectedOperationId =
                    value != null ? value.Identifier : null;

                base.SelectedOperation = value;

                if (oldSelectedOperationId != currentSelectedOperationId)
                {
                    UpdateEnabledActions(true);
                }
            }
        }
        public override bool ShowTransactionEnd
        {
            get { return _showTransactionEnd; }
        }
        public override CustomText EndTransactionLabel
        {
            get
            {
                // The label is rebuilt only while the transaction end is shown. Otherwise the base
                // label is returned and the cached object is left untouched.
                if (_endTransactionLabel == null)
                {
                    _endTransactionLabel = new CustomText(
                        base.EndTransactionLabel.Font,
                        base.EndTransactionLabel.Text,
                        base.EndTransactionLabel.Color);
                }

                if (ShowTransactionEnd)
                {
                    // The label opens with "-- " and closes with " --". While orders are being
                    // closed, the position is inserted: with index 2 of 5, the start reads "--
                    // 2/5 - " followed by the localized message.
                    _endTransactionLabel.Text = "-- ";

                    if (_closingOrders)
                    {
                        _endTransactionLabel.Text += 
                            String.Format(" {0}/{1} - ", _ordersIndex, _ordersQuantity);
                    }

                    if (_currentContext.Login.LoginMode ==
                        LoginModeEnum.AdjustmentWithVirtualCommands)
                    {
                        _endTransactionLabel.Text +=
                            FindMessage(LocalizationEnum.EndTransactionLabelAdjustment);
                    }
                    else
                    {
                        _endTransactionLabel.Text +=
                            FindMessage(LocalizationEnum.EndTransactionLabel);
                    }

                    // find in database the currency for current operation
                    CurrencyView currency =
                        CurrencyServiceManager.MyInstance.GetCurrency(
                            _currentContext.Login, _currentContext.ProductOperation.CurrencyId);

                    // find in database the transaction that ended (the next one is current once
                    // its tickets are issued)
                    TransactionView transaction =
                        TransactionServiceManager.MyInstance.GetTransaction(
                            _currentContext.Login, _lastTransaction.Id);

                    // If the transaction is not found, the label holds only the prefix, the
                    // localized message and the closing " --".
                    if (transaction != null)
                    {
                        if (!String.IsNullOrEmpty(transaction.StringRepresentation))
                        {
                            _endTransactionLabel.Text +=
                                " " + transaction.StringRepresentation;
                        }

                        _endTransactionLabel.Text +=
                            LocalizedText.Colon + " ";

                        string transactionAmount =
                            CurrencyServiceManager.MyInstance.Format(
                                transaction.Amount, currency);

                        // If the formatter returns null, no amount is added, but the colon and
                        // space are already in place.
                        if (transactionAmount != null)
                        {
                            _endTransactionLabel.Text += transactionAmount;
                        }

                        // Reading `B2BCustomerInfo` calls the attribute services again, so the
                        // customer text is current when the label is built.
                        if (B2BCustomerInfo.Text != null && B2BCustomerInfo.Text != String.Empty)
                        {
                            _endTransactionLabel.Text += " - " + B2BCustomerInfo.Text;
                        }

                        // The order suffix is appended only while orders are being closed. In
                        // every other case it is cleared so an old suffix cannot appear on a later
                        // label.
                        if (_closingOrders && !String.IsNullOrEmpty(_endOrderTransactionLabel))
                        {
                            _endTransactionLabel.Text += _endOrderTransactionLabel;
                        }
                        else
                        {
                            _endOrderTransactionLabel = null;
                        }
                    }

                    _endTransactionLabel.Text += " --";

                    return _endTransactionLabel;
                }
                else
                {
                    return base.EndTransactionLabel;
                }
            }
        }
        public override CustomText B2BCustomerInfo
        {
            get
            {
                if (_b2BCustomerInfo == null)
                {
                    _b2BCustomerInfo = new CustomText(
                        base.B2BCustomerInfo.Font,
                        base.B2BCustomerInfo.Text,
                        base.B2BCustomerInfo.Color);
                }


                // attrubutes of b2bcustomer
                AttributeView[] b2bcustomerAttributes =
                        B2BCustomerAdditionalDataServiceManager.MyInstance.GetB2BCustomerAttributes(
                            _currentContext.Login,
                            _currentContext.Shift,
                            _currentContext.Transaction,
                            _currentContext.ProductOperation,
                            _b2bCustomer);

                // Builds the bracketed attribute text. Each non-empty B2B value is followed by a
                // space, then " - " when both groups are present, then the transaction values, and
                // finally the result is trimmed at its ends and wrapped in parentheses. Values
                // "A", "B" and "T" give "(A B  - T)".
                string s2bcustomeratt = String.Empty;
                if (b2bcustomerAttributes != null && b2bcustomerAttributes.Length > 0)
                {
                    foreach (AttributeView a in b2bcustomerAttributes)
                    {
                        if (a != null && a.Value != null && a.Value.ToString() != String.Empty)
                        {
                            s2bcustomeratt += a.Value.ToString() + " ";
                        }
                    }
                }

                // attrubutes of the transaction
                AttributeView[] transactionAttributes =
                        TransactionAdditionalDataServiceManager.MyInstance.GetTransactionAttributes(
                                _currentContext.Login,
                                _currentContext.Shift,
                                _currentContext.Transaction);

                // When there are no B2B values, the transaction values follow without a separator.
                if (transactionAttributes != null && transactionAttributes.Length > 0)
                {
                    if (s2bcustomeratt != String.Empty)
                    {
                        s2bcustomeratt += " - ";
                    }
                    foreach (AttributeView t in transactionAttributes)
                    {
                        if (t != null && t.Value != null && t.Value.ToString() != String.Empty)
                        {
                            s2bcustomeratt += t.Value.ToString() + " ";
                        }
                    }
                }

                if (s2bcustomeratt != String.Empty)
                {
                    s2bcustomeratt = "(" + s2bcustomeratt.Trim() + ")";
                }

                // When there is no B2B customer, or its representation is null, the text is empty
                // and any attribute text built above is dropped. Otherwise the result is the
                // customer name, a space, and the attribute text.
                _b2BCustomerInfo.Text =
                    _b2bCustomer != null && _b2bCustomer.StringRepresentation != null
                        ? _b2bCustomer.StringRepresentation + " " + s2bcustomeratt
                        : String.Empty;

                return _b2BCustomerInfo;
            }
        }
        public override CustomText TransactionAmountValue
        {
            get
            {
                if (_transactionAmountValue == null)
                {
                    _transactionAmountValue = new CustomText(
                        base.TransactionAmountValue.Font,
                        base.TransactionAmountValue.Text,
                        base.TransactionAmountValue.Color);
                }

                // Formats `_transactionAmountInMainCurrency` in the main currency. A null result
                // from the formatter becomes an empty string.
                string amount =
                    CurrencyServiceManager.MyInstance.Format(
                        _transactionAmountInMainCurrency,
                        CurrencyServiceManager.MyInstance.GetMainCurrency(_currentContext.Login));

                _transactionAmountValue.Text = amount != null ? amount : String.Empty;

                return _transactionAmountValue;
            }
        }
        public override Image TransactionImage
        {
            get
            {
                // The logo is requested from the transaction service on every read and is not
                // cached.
                return
                    TransactionServiceManager.MyInstance.GetTransactionLogo(
                        _currentContext.Login,
                        _currentContext.Shift,
                        _currentContext.Transaction);
            }
        }
        public override CustomText CurrentOperationQuantity
        {
            get
            {
                if (_currentOperationQuantity == null)
                {
                    _currentOperationQuantity = new CustomText(
                        base.CurrentOperationQuantity.Font,
                        base.CurrentOperationQuantity.Text,
                        base.CurrentOperationQuantity.Color);
                }

                // `Int32.MinValue` marks a quantity that has not been set, and it is shown as
                // empty text. A quantity of 3 shows "3", and a negative quantity shows its minus
                // sign.
                _currentOperationQuantity.Text =
                    _currentContext.ProductOperation != null
                    && _currentContext.ProductOperation.Quantity != Int32.MinValue
                        ? _currentContext.ProductOperation.Quantity.ToString()
                        : String.Empty;
                
                return _currentOperationQuantity;
            }
        }

        public override CustomText CurrentOperationData1stLine
        {
            get
            {
                if (_currentOperationData1stLine == null)
                {
                    _currentOperationData1stLine = new CustomText(
                        base.CurrentOperationData1stLine.Font,
                        base.CurrentOperationData1stLine.Text,
                        base.CurrentOperationData1stLine.Color);
                }

                // Unlike the second line, this line checks the context and the product operation
                // for null and falls back to empty text.
                if (_currentContext != null && _currentContext.ProductOperation != null)
                {
                    _currentOperationData1stLine.Text = 
                        _currentContext.ProductOperation.SecondaryShortStringRepresentation;
                }
                else
                {
                    _currentOperationData1stLine.Text = String.Empty;
                }

                return _currentOperationData1stLine;
            }
        }
        public override CustomText CurrentOperationData2ndLine
        {
            get
            {
                if (_currentOperationData2ndLine == null)
                {
                    _currentOperationData2ndLine = new CustomText(
                        base.CurrentOperationData2ndLine.Font,
                        base.CurrentOperationData2ndLine.Text,
                        base.CurrentOperationData2ndLine.Color);
                }

                // When additional info is present, it follows the primary representation in
                // parentheses, for example "Name (info)". Otherwise only the representation is
                // shown.
                if (!String.IsNullOrEmpty(_currentOperationData2ndLineAdditionalInfo))
                {
                    _currentOperationData2ndLine.Text =
                        _currentContext.ProductOperation.PrimaryShortStringRepresentation
                        + " (" + _currentOperationData2ndLineAdditionalInfo + ")";
                }
                else
                {
                    _currentOperationData2ndLine.Text =
                        _currentContext.ProductOperation.PrimaryShortStringRepresentation;
                }

                return _currentOperationData2ndLine;
            }
        }
        public override CustomText CurrentOperationData3rdLine
        {
            get
            {
                if (_currentOperationData3rdLine == null)
                {
                    _currentOperationData3rdLine = new CustomText(
                        base.CurrentOperationData3rdLine.Font,
                        base.CurrentOperationData3rdLine.Text,
                        base.CurrentOperationData3rdLine.Color);
                }

                // This line is the only one here whose colour also comes from a field, so the
                // colour can change from one read to the next.
                _currentOperationData3rdLine.Text = _currentOperationData3rdLineText;
                _currentOperationData3rdLine.Color = _currentOperationData3rdLineColor;

                return _currentOperationData3rdLine;
            }
        }
        public override CustomText CurrentOperationData4thLine
        {
            get
            {
                if (_currentOperationData4thLine == null)
                {
                    _currentOperationData4thLine = new CustomText(
                        base.CurrentOperationData4thLine.Font,
                        base.CurrentOperationData4thLine.Text,
                        base.CurrentOperationData4thLine.Color);
                }

                // Shows the B2C customer representation, or empty text when there is no B2C
                // customer.
                if (_b2cCustomer != null)
                {
                    _currentOperationData4thLine.Text = _b2cCustomer.StringRepresentation;
                }
                else
                {
                    _currentOperationData4thLine.Text = String.Empty;
                }

                return _currentOperationData4thLine;
            }
        }
        public override CustomText CurrentOperationUnitPrice
        {
            get
            {
                if (_currentOperationUnitPrice == null)
                {
                    _currentOperationUnitPrice = new CustomText(
                        base.CurrentOperationUnitPrice.Font,
                        base.CurrentOperationUnitPrice.Text,
                        base.CurrentOperationUnitPrice.Color);
                }

                // The unit price and price texts are computed elsewhere and stored in fields;
                // these getters only copy them into the display object.
                _currentOperationUnitPrice.Text = _currentOperationUnitPriceText;

                return _currentOperationUnitPrice;
            }
        }
        public override CustomText CurrentOperationPrice
        {
            get
            {
                if (_currentOperationPrice == null)
                {
                    _currentOperationPrice = new CustomText(
                        base.CurrentOperationPrice.Font,
                        base.CurrentOperationPrice.Text,
                        base.CurrentOperationPrice.Color);
                }

                _currentOperationPrice.Text = _currentOperationPriceText;

                return _currentOperationPrice;
            }
        }
        public override bool CurrentOperationTypeIsSale
        {
            get { return base.CurrentOperationTypeIsSale; }
            set
            {
                // Acts only on a real change. True sets the operation type to Sale, false sets it
                // to Refund, and the prices are then recalculated for the new sign.
                if (this.CurrentOperationTypeIsSale != value)
                {
                    base.CurrentOperationTypeIsSale = value;

                    _currentContext.ProductOperation.Type =
                        value ? ProductOperationTypeEnum.Sale : ProductOperationTypeEnum.Refund;

                    UpdateCurrentOperationPrices();
                }
            }
        }

        /// <summary>
        /// The pad is created by a field initializer, which runs before the constructor body, so
        /// the constructor can attach `ButtonClicked` to it.
        /// </summary>
        public override ActionPad CashDeskPad { get { return _cashDeskPad; } }
        public override TimeSpan DayChangeTimeSpan
        {
            get
            {
                ValidityStartDatePreferenceView preference =
                    ProductOperationServiceManager.MyInstance.GetValidityStartDatePreference(
                            _currentContext.Login,
                            _currentContext.Shift,
                            _currentContext.Transaction,
                            _currentContext.ProductOperation);

                if (preference != null)
                {
                    // Only the time of day in `TomorrowHour` is used. An hour of 04:30:00 gives a
                    // span of 4 hours 30 minutes, and the date part is ignored.
                    return
                        new TimeSpan(
                            preference.TomorrowHour.Hour,
                            preference.TomorrowHour.Minute,
                            preference.TomorrowHour.Second);
                }
                else
                {
                    return base.DayChangeTimeSpan;
                }
            }
        }
        public override int ChannelPadRefreshingIntervalInSeconds
        {
            get
            {
                PreferencesView preferences = PreferencesServiceManager.MyInstance.GetPreferences();
                if (preferences != null)
                {
                    // The preference is stored in minutes and converted to seconds: 5 minutes
                    // gives 300 seconds.
                    return preferences.CheckOnLineStatusInMinutes * 60;
                }
                else
                {
                    return base.ChannelPadRefreshingIntervalInSeconds;
                }
            }
        }
        public override List<Information> ServersStatus
        {
            // Returns the most recently stored status list without querying the servers again.
            get { return _lastGetServersStatus; }
        }
        internal event EventHandler TransactionWasClosed;
        private void OnTransactionWasClosed()
        {
            // Raises the event only when there is at least one subscriber.
            if (this.TransactionWasClosed != null)
            {
                TransactionWasClosed.Invoke(this, EventArgs.Empty);
            }
        }
        public override List<Information> GetServersStatus()
        {
            return GetServersStatus(false);
        }
        public override List<Information> GetAdditionalInformations()
        {
            // A null result from the service yields null, not an empty list. Each counter becomes
            // one `Information` built from its id, availability image, representation and
            // availability text.
            OnLineServiceShortView[] onLineServices =
                OnLineServiceManager.MyInstance.GetCounters(_currentContext.Login);

            if (onLineServices == null)
            {
                return null;
            }

            List<Information> informations =
                new List<Information>();

            foreach (OnLineServiceShortView onLineService in onLineServices)
            {
                informations.Add(
                    new Information(
                        onLineService.Id,
                        onLineService.AvailabilityImage,
                        onLineService.StringRepresentation,
                        onLineService.AvailabilityString));
            }

            return informations;
        }

        #region InformationDataWindow

        /// <summary>
        /// Each ShowWhole method first calls the base version and then opens the information window
        /// with the full text of its field.
        /// </summary>
        public override void ShowWholeInformationDataMiddleLeft()
        {
            base.ShowWholeInformationDataMiddleLeft();

            ShowTextInInformationDataWindow(InformationDataMiddleLeft);
        }
        public override void ShowWholeInformationDataBottom()
        {
            base.ShowWholeInformationDataBottom();

            ShowTextInInformationDataWindow(InformationDataBottom);
        }
        public override void ShowWholeInformationDataMiddleRight()
        {
            base.ShowWholeInformationDataMiddleRight();

            ShowTextInInformationDataWindow(_informationDataMiddleRight);
        }
        public override void ShowWholeInformationDataTopRight()
        {
            base.ShowWholeInformationDataTopRight();

            ShowTextInInformationDataWindow(InformationDataTopRight);
        }
        public override void ShowWholeInformationDataStatusImageA()
        {
            base.ShowWholeInformationDataStatusImageA();

            // Each status image maps to one position in the list: A to 0, B to 1, C to 2 and D to
            // 3. The list is requested again on every click, and nothing is shown when it is too
            // short.
            List<Information> informations = GetServersStatus(true);
            if (informations.Count > 0)
            {
                ShowTextInInformationDataWindow(informations[0].ToString());
            }
        }
        public override void ShowWholeInformationDataStatusImageB()
        {
            base.ShowWholeInformationDataStatusImageB();

            List<Information> informations = GetServersStatus(true);
            if (informations.Count > 1)
            {
                ShowTextInInformationDataWindow(informations[1].ToString());
            }
        }
        public override void ShowWholeInformationDataStatusImageC()
        {
            base.ShowWholeInformationDataStatusImageC();

            List<Information> informations = GetServersStatus(true);
            if (informations.Count > 2)
            {
                ShowTextInInformationDataWindow(informations[2].ToString());
            }
        }
        public override void ShowWholeInformationDataStatusImageD()
        {
            base.ShowWholeInformationDataStatusImageD();

            List<Information> informations = GetServersStatus(true);
            if (informations.Count > 3)
            {
                ShowTextInInformationDataWindow(informations[3].ToString());
            }
        }

        private void ShowTextInInformationDataWindow(string text)
        {
            // The window manager is disposed as soon as `OnSecondaryWindowRequired` returns, so
            // handlers must finish using it within that call.
            using (InformationDataWindowManager informationDataWindowManager =
                new InformationDataWindowManager())
            {
                // The secondary window copies the touch-screen setting, so it behaves the same way
                // as this screen.
                informationDataWindowManager.UseTouchScreenExtension =
                    this.UseTouchScreenExtension;

                informationDataWindowManager.InformationText = text;

                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(informationDataWindowManager, null));
            }
        }
        #endregion

        #region Synchronized methods

        /// <summary>
        /// `_blockers` holds one GUID for each blocking operation, and adding the same GUID twice
        /// has no effect. Only the first blocker, which finds the pad enabled, sets the wait
        /// cursor, disables the pad and refreshes enabled actions.
        /// </summary>
        private void BlockUserInteraction(Guid guid)
        {
            if (!_blockers.Contains(guid))
            {
                _blockers.Add(guid);
            }

            if (CashDeskPad.Enabled)
            {
                this.Cursor = Cursors.WaitCursor;

                CashDeskPad.Enabled = false;

                UpdateEnabledActions(false);
            }
        }
        /// <summary>
        /// The pad comes back only when the last blocker is removed. With two GUIDs blocking,
        /// restoring the first leaves the pad disabled. The pad is then refreshed, followed by the
        /// enabled actions and the cursor.
        /// </summary>
        private void RestoreUserInteraction(Guid guid)
        {
            if (_blockers.Contains(guid))
            {
                _blockers.Remove(guid);
            }

            if (_blockers.Count == 0 && !CashDeskPad.Enabled)
            {
                CashDeskPad.Enabled = true;

                UpdateActionPad();

                UpdateEnabledActions(false);

                this.Cursor = Cursors.Default;
            }
        }
        public override void AddCurrentOperation()
        {
            // A new GUID for each call pairs the block here with the restore at the end.
            Guid guid = Guid.NewGuid();
            BlockUserInteraction(guid);

            _withQuantityConcat = false;

            // threshold for quantity identified as short string representation
            int quantityThreshold =
                ProductOperationServiceManager.MyInstance.GetQuantityThreshold(
                    _currentContext.Login,
                    _currentContext.Shift,
                    _currentContext.Transaction,
                    _currentContext.ProductOperation);

            // A negative threshold turns the check off. `Math.Abs` means refunds are checked too:
            // with a threshold of 100, a quantity of -150 raises the prompt.
            if (quantityThreshold >= 0 &&
                Math.Abs(_currentContext.ProductOperation.Quantity) >= quantityThreshold)
            {
                StandardMessageBoxEventArgs messageBoxEventArgs =
                    new StandardMessageBoxEventArgs(
                        FindMessage(LocalizationEnum.QuantityThreshold),
                        ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                        StandardMessageBoxButtons.YesNo,
                        StandardMessageBoxIcon.Exclamation, 
                        FindMessage(LocalizationEnum.Quantity)
                        + LocalizedText.Colon + " "
                        + _currentContext.ProductOperation.Quantity.ToString());

                // The wait cursor is replaced while the message box is open and put back if the
                // add goes ahead.
                this.Cursor = Cursors.Default;

                OnStandardMessageBoxRequired(messageBoxEventArgs);

                // A Yes answer restores interaction and returns without adding the operation; any
                // other answer continues with the add.
                if (messageBoxEventArgs.Result == StandardMessageBoxButtons.Yes)
                {
                    RestoreUserInteraction(guid);
                    return;
                }
                else
                {
                    this.Cursor = Cursors.WaitCursor;
                }
            }

            // flags necessary to combine several EnabledActions updates into a single one
            bool selfEnabledActionsRefresh = !_waitEnabledActionsRefreshFromUserAction;
            if (selfEnabledActionsRefresh)
            {
                _refreshEnabledActionsNeeded = false;
                _waitEnabledActionsRefreshFromUserAction = true;
            }

            // A new current product operation is created only when the add succeeds. After a
            // failed add, the current one stays in place.
            if (AddProductOperation(_currentContext.ProductOperation, false, false))
            {
                CreateNewCurrentProductOperation();
            }

            if (selfEnabledActionsRefresh)
            {
                _waitEnabledActionsRefreshFromUserAction = false;

                if (_refreshEnabledActionsNeeded)
                {
                    UpdateEnabledActions(false);
                }
            }

            // Runs on every path that reaches the end, so the block taken at the start is always
            // released here.
            RestoreUserInteraction(guid);
        }
        #endregion

        #region Variables

        #region Udate methods
        private void CashDeskPad_ButtonClicked(object sender, EventArgs e)
        {
            // Clicks from senders that are not an `ActionButton` are ignored.
            if (sender is ActionButton)
            {
                #region Combine EnabledActions refreshes & ActionPad refreshes
                // flags necessary to combine several EnabledActions updates into a single one
                bool selfEnabledActionsRefresh = !_waitEnabledActionsRefreshFromUserAction;
                if (selfEnabledActionsRefresh)
                {
                    _refreshEnabledActionsNeeded = false;
                    _waitEnabledActionsRefreshFromUserAction = true;
                }

                // flags necessary to combine several ActionPad updates into a single one
                _refreshActionPadNeeded = false;
                // Unlike the enabled-actions flags, the action-pad flags are reset without any
                // nesting check.
                _waitActionPadRefreshFromActionButtonClick = true;
                #endregion

                ActionButton actionButton = (ActionButton)sender;

                // Runs the button's action with the login, this manager and the pad. Refreshes
                // requested during the action are recorded through the flags set above.
                HelperClass.DoActionGeneric(
                    _currentContext.Login,
                    this,
                    CashDeskPad,
                    actionButton);

                #region Combine EnabledActions refreshes & ActionPad refreshes: processing
                _waitActionPadRefreshFromActionButtonClick = false;

                // `UpdateActionPad` is called after every action, whether or not
                // `_refreshActionPadNeeded` was set.
                UpdateActionPad();

                if (selfEnabledActionsRefresh)
                {
                    _waitEnabledActionsRefreshFromUserAction = false;

                    if (_refreshEnabledActionsNeeded)
                    {
                        UpdateEnabledActions(false);
                        // The needed flag is cleared after the merged refresh, so a leftover true
                        // value cannot cause an extra refresh later.
                        _refreshEnabledActionsNeeded = false;
                    }
                }
                #endregion
            }
        }
        #endregion

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // Looks up the localized text in the `MyLocalization` file, using group 0 and the enum
            // value cast to an int.
            return
                LocalizedText.MyInstance.GetLocalizedText(
                    MyLocalization.MdbFileName,
                    0,
                    (int)localizationNumber);
        }

        /// <summary>
        /// Both values are captured once, when the instance is created: today's date and the
        /// current time of day.
        /// </summary>
        private DateTime _lastSelectedValidityStartDate = DateTime.Today;
        private TimeSpan _lastSelectedValidityStartTime = DateTime.Now.TimeOfDay;

        private string _userName = String.Empty;
        
        // for text
        private string _informationDataMiddleLeft = String.Empty;
        private string _informationDataBottom = String.Empty;
        private string _informationDataMiddleRight = String.Empty;

        // for images and colors
        private Image _applicationLogo = ApplicationServiceManager.MyInstance.GetApplicationLogoSmall();
        /// <summary>
        /// The logo and icon are fetched once by field initializers, which run before the
        /// constructor body.
        /// </summary>
        private Icon _titleIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();

        private List<ServerNotificationView> _informationNotifications = new List<ServerNotificationView>();

        /// <summary>
        /// An empty list means no operation is blocking the user.
        /// </summary>
        private List<Guid> _blockers = new List<Guid>();

        // for managing transaction being ended
        private List<TransactionView> _transactionBatch = new List<TransactionView>();

        /// <summary>
        /// Starts as the default control text colour.
        /// </summary>
        private Color _currentOperationData3rdLineColor = Control.DefaultForeColor;

        private bool _b2bEnabled = true;

        private Dictionary<string, string> _lastSelectedValuesInList =
            new Dictionary<string, string>();

        // worker triggered after login shown
        private BackgroundWorker _workerLoadApplicationAfterCashDeskOnShown = new BackgroundWorker();

        // display shift turnover or not
        private bool _displayShiftTurnover = true;
        /// <summary>
        /// Starts as an empty string.
        /// </summary>
        private string _capturedCardId = String.Empty;

        // Cashdesk pad
        private ActionPad _cashDeskPad = new ActionPad();

        #endregion
    }
}
