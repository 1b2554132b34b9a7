/*
 * Lists the current shift's finished transactions and operations in a secondary window, lets the
 * user filter that list, and runs follow-up actions on the selected row. RefreshData fills one
 * DataTable from the shift service using the stored filter and attributes, and ShowFilter and
 * ResetFilter change those before reloading. UpdateSelectedOperation records the selection, and
 * UpdateEnabledActions turns the selection, the filters and the user's rights into the
 * EnabledActions flags that drive the action pad. Cancelling, B2B customer changes and reloading
 * after a transaction closes go through the CashDeskWindowManager set from outside, whose
 * TransactionWasClosed event refreshes the list. Throughout, a null ValidationView counts as
 * allowed and one whose Value is false blocks the step.
 */
#region Using Directives

using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.ComponentModel;
using Torvozo.Services;
using Torvozo.CashDeskServices;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Internationalization;
using Torvozo.Helpers;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using FilterView = Torvozo.CashDeskServices.FilterView;

#endregion

namespace Torvozo.CashDeskApplication
{
  /// <summary>
  /// Window manager for the shift history screen; it keeps the current context, the selection and
  /// the filter state, and implements the presentation layer's abstract actions.
  /// </summary>
  internal class ShiftHistoryWindowManager : Torvozo.CashDeskPresentationLayer.ShiftHistoryWindowManager
  {
    #region Constants

    /// <summary>
    /// Localization domain passed to LocalizedText with each LocalizationEnum value; changing it
    /// reads every text of this window from another domain.
    /// </summary>
    private const int _cLocalizationDomain = 16;

    #endregion

    #region Constants Filter

    /// <summary>
    /// TransactionFilter
    /// </summary>
    private const string _cTransactionFilter = "TransactionFilter";

    /// <summary>
    /// B2BCustomerFilter
    /// </summary>
    private const string _cB2BCustomerFilter = "B2BCustomerFilter";

    /// <summary>
    /// B2CCustomerFilter
    /// </summary>
    private const string _cB2CCustomerFilter = "B2CCustomerFilter";

    /// <summary>
    /// AttributeFilter
    /// </summary>
    private const string _cAttributeFilter = "AttributeFilter";

    /// <summary>
    /// PaymentFilter
    /// </summary>
    private const string _cPaymentFilter = "PaymentFilter";

    /// <summary>
    /// PermissionFilter
    /// </summary>
    private const string _cPermissionFilter = "PermissionFilter";

    /// <summary>
    /// OrderFilter
    /// </summary>
    private const string _cOrderFilter = "OrderFilter";

    /// <summary>
    /// StartValidityDateFilter
    /// </summary>
    private const string _cStartValidityDateFilter = "StartValidityDateFilter";

    /// <summary>
    /// B2BCustomer
    /// </summary>
    private const string _cB2BCustomerId = "B2BCustomer";
    /// <summary>
    /// PriceCategory
    /// </summary>
    private const string _cPriceCategoryId = "PriceCategory";

    /// <summary>
    /// Voucher
    /// </summary>
    private const string _cVoucherId = "Voucher";

    #endregion

    #region Localization

    /// <summary>
    /// Each value is the text number looked up inside _cLocalizationDomain, so the numbers must
    /// stay in step with the localization data and must not be renumbered.
    /// </summary>
    private enum LocalizationEnum : int
    {
      ShiftHistory = 0,
      ControlsHeader = 1,
      DefinitionText = 2,
      PageText = 3,
      FilterText = 4,
      ProductCancellationOK = 5,
      NoOperationAttribute = 6,
      HeaderSelection = 7,
      HeaderSeizure = 8,
      ErrorPrinter = 9,
      NoTransactionAttribute = 10,
    }

    /// <summary>
    /// Reads the localized text for the given number from the application's localization file;
    /// callers check for null or empty before using it as a title, definition or header.
    /// </summary>
    private static string FindMessage(LocalizationEnum localizationNumber)
    {
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
    }

    #endregion

    #region Members

    /// <summary>
    /// Action pad shown in the window; created once here, subscribed in the constructor, and
    /// unsubscribed and disposed in Dispose.
    /// </summary>
    private ActionPad _shiftHistoryPad = new ActionPad();

    /// <summary>
    /// Login, shift and current transaction used by every service call in this class.
    /// </summary>
    private Context _currentContext;

    /// <summary>
    /// Title icon and definition image are loaded once per window and disposed in Dispose.
    /// </summary>
    private Icon _defaultIcon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Shift-History");

    private Image _defaultImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Shift-History", 32, 32);

    /// <summary>
    /// Invoice reports used by DoInvoiceOfTransaction; the constructor loads the end-of-transaction
    /// reports, and each on-demand print action replaces them before printing.
    /// </summary>
    private InvoiceReportView[] _invoiceReports;

    /// <summary>
    /// Display name of the applied filter, appended to the header while non-empty; ShowFilter sets
    /// it from the filter and ResetFilter clears it.
    /// </summary>
    private string _filterName = string.Empty;

    /// <summary>
    /// Localized header prefix including the colon; it stays empty until the end of the
    /// constructor, so the header updates in RefreshData are skipped during the first load.
    /// </summary>
    private string _controlHeader = string.Empty;

    /// <summary>
    /// Count of finished transactions in the shift, shown in the header whether or not a filter is
    /// active; recomputed when a transaction closes.
    /// </summary>
    private int _transactionsNumber;

    /// <summary>
    /// Number of rows returned by the last GetShiftHistory call, shown in the filter part of the
    /// header.
    /// </summary>
    private int _displayTransactionsNumber;

    /// <summary>
    /// Set while a transaction cancellation is running; as long as it is true, UpdateEnabledActions
    /// sets the actions to None.
    /// </summary>
    private bool _transactionCancellationInProgress;

    private CurrencyView _mainCurrency;

    /// <summary>
    /// Table created by this class and disposed in Dispose; _objectTable starts out pointing to it,
    /// but the ObjectTable setter can redirect _objectTable to another table, which this class then
    /// neither creates nor disposes.
    /// </summary>
    private DataTable _initialObjectTable = new DataTable();

    private DataTable _objectTable;

    /// <summary>
    /// Current filter view and its attributes, both null when no filter is applied; RefreshData
    /// casts them to FilterView and AttributeView[] when it loads the data.
    /// </summary>
    private object _filter;

    private object[] _attributes;

    /// <summary>
    /// Transaction of the selected row, loaded by UpdateSelectedOperation; CancelOperation and the
    /// B2B, additional data and invoice actions use it.
    /// </summary>
    private TransactionView _selectedTransaction;

    private string _selectedOperationId;

    /// <summary>
    /// Says whether _selectedOperationId names a product operation (true) or a payment operation
    /// (false); ShowOperationDetails, AdditionalData and the master ticket checks branch on it.
    /// </summary>
    private bool _isProductOperation = true;

    /// <summary>
    /// Pad panel that was current right after the main action pad was loaded, kept for
    /// GetActionPadStartPanel.
    /// </summary>
    private Control _actionPadStartPanel;

    private CashDeskWindowManager _cashDeskWindowManager;

    /// <summary>
    /// Filters backing the filter list, created lazily by the Filters getter and filled by
    /// BuildFilters.
    /// </summary>
    private BindingList<Torvozo.CashDeskPresentationLayer.Filter> _filters;

    #endregion

    #region Constructors

    /// <summary>
    /// The order of the steps matters: the table is loaded before the action pad and filters are
    /// built, and the header is written last, once _controlHeader is known.
    /// </summary>
    public ShiftHistoryWindowManager(Context context)
      : base()
    {
      // Must be set first, since RefreshData and all later service calls read the login and shift
      // from it.
      _currentContext = context;

      _objectTable = _initialObjectTable;

      Torvozo.Services.ValidationView touchScreenRight = Torvozo.Services.TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
      // The touch screen extension is on when no right is returned or when the right's Value is
      // true, and off only when a right is returned with Value false.
      this.UseTouchScreenExtension = (touchScreenRight == null) || (touchScreenRight.Value);

      this.TitleIcon = _defaultIcon;

      // Title and definition text are replaced only when a localized text exists; otherwise the
      // base class values remain.
      string textToClipboard = FindMessage(LocalizationEnum.ShiftHistory);
      if (!string.IsNullOrEmpty(textToClipboard))
      {
        this.TitleText = textToClipboard;
      }

      textToClipboard = FindMessage(LocalizationEnum.DefinitionText);
      if (!string.IsNullOrEmpty(textToClipboard))
      {
        this.DefinitionText = textToClipboard;
      }

      this.DefinitionImage = _defaultImage;

      this.ValidationLayout = TorvoZo.Windows.Forms.SecondaryWindowForm.ValidationLayoutEnum.ValidationSectionVisible;

      this.Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;

      //Use it to fill up the objectTable.
      RefreshData();

      // The main currency is fetched once here and used by FormatUnitPrice for every amount shown
      // afterwards.
      _mainCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency(_currentContext.Login);

      // The pad is cleared before the cash desk main action pad is loaded into it, so its buttons
      // come only from that pad view.
      HelperClass.ClearActionPad(ShiftHistoryPad);

      // The null-conditional operators pass a null login to the service when the context or its
      // login is missing.
      HelperClass.LoadActionPadView(ActionPadServiceManager.MyInstance.GetMainActionPad(_currentContext?.Login?.GetServicesLogin(), ActionPadRoleEnum.CashDesk), ShiftHistoryPad);

      _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);

      // Every button click on the pad goes through ShiftHistoryPad_ButtonClicked to the generic
      // action handler.
      _shiftHistoryPad.ButtonClicked += new EventHandler(ShiftHistoryPad_ButtonClicked);

      _actionPadStartPanel = ShiftHistoryPad.CurrentPanel;

      // The filters must exist before the buttons are updated, because UpdateEnabledActions and
      // the generic button update read Filters.
      BuildFilters();

      HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, ShiftHistoryPad);

      // The header shows this count, for example a prefix of "Label:" with 42 finished
      // transactions gives "Label: 42".
      _transactionsNumber = ShiftServiceManager.MyInstance.GetFinishedTransactionCount(_currentContext.Login, _currentContext.Shift);

      _controlHeader = FindMessage(LocalizationEnum.ControlsHeader) + LocalizedText.Colon;
      if (!string.IsNullOrEmpty(_controlHeader))
      {
        this.ControlHeader = _controlHeader + " " + _transactionsNumber.ToString();
      }
    }

    #endregion

    #region Properties

    /// <summary>
    /// Assigning this property moves the TransactionWasClosed subscription from the old manager to
    /// the new one, so only one manager at a time can trigger a refresh; assigning null, as Dispose
    /// does, detaches it.
    /// </summary>
    internal CashDeskWindowManager CashDeskWindowManager
    {
      set
      {
        if (this.CashDeskWindowManager != null)
        {
          // Removing a new delegate works because delegates compare equal when they have the same
          // target and method.
          this.CashDeskWindowManager.TransactionWasClosed -= new EventHandler(this.CashDeskWindowManager_TransactionWasClosed);
        }

        _cashDeskWindowManager = value;

        if (this.CashDeskWindowManager != null)
        {
          this.CashDeskWindowManager.TransactionWasClosed += new EventHandler(this.CashDeskWindowManager_TransactionWasClosed);
        }
      }
      get
      {
        return _cashDeskWindowManager;
      }
    }

    /// <summary>
    /// Assigning a table does not reload it; it only raises ObjectTableChanged, and later
    /// RefreshData calls fill whichever table is current.
    /// </summary>
    public override DataTable ObjectTable
    {
      set
      {
        _objectTable = value;
        this.OnObjectTableChanged(EventArgs.Empty);
      }
      get
      {
        return _objectTable;
      }
    }

    public override BindingList<Torvozo.CashDeskPresentationLayer.Filter> Filters
    {
      get
      {
        // Created on first access, so BuildFilters can rely on _filters being non-null after it
        // has called Filters.Clear.
        if (_filters == null)
        {
          _filters = new BindingList<Torvozo.CashDeskPresentationLayer.Filter>();
        }
        return _filters;
      }
    }

    public override TorvoZo.Windows.Forms.ActionPad ShiftHistoryPad
    {
      get
      {
        return _shiftHistoryPad;
      }
    }

    /// <summary>
    /// Every assignment, including those from UpdateEnabledActions, refreshes the pad buttons, so
    /// buttons follow the new flags right away.
    /// </summary>
    public override EnabledActions4ShiftHistoryWindowEnum EnabledActions
    {
      set
      {
        base.EnabledActions = value;
        HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, ShiftHistoryPad);
      }
      get
      {
        return base.EnabledActions;
      }
    }

    #endregion

    #region Methods

    /// <summary>
    /// Called by the view when the selection changes; a null or empty transactionId clears the
    /// selected transaction, and the operation id and product flag are stored as given before the
    /// allowed actions are recomputed.
    /// </summary>
    public override void UpdateSelectedOperation(string transactionId, string operationId, bool isProductOperation)
    {
      if (!string.IsNullOrEmpty(transactionId))
      {
        _selectedTransaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, transactionId);
      }
      else
      {
        _selectedTransaction = null;
      }

      _selectedOperationId = operationId;
      _isProductOperation = isProductOperation;

      UpdateEnabledActions();
    }

    /// <summary>
    /// Reloads the current table in place using the stored filter and attributes, surrounded by the
    /// refreshing and refreshed events so bound views can suspend and resume.
    /// </summary>
    public override void RefreshData()
    {
      this.OnObjectTableRefreshing(EventArgs.Empty);

      // BeginInit and BeginLoadData hold back notifications, index maintenance and constraints
      // while all rows are replaced; the matching End calls further down turn them back on.
      _objectTable.BeginInit();
      _objectTable.BeginLoadData();

      _objectTable.Rows.Clear();
      
      // The service fills the table and returns the number of rows it loaded; with a null filter
      // and null attributes it loads the unfiltered history. The attribute cast succeeds only when
      // the stored array is null or really an AttributeView array.
      _displayTransactionsNumber = ShiftServiceManager.MyInstance.GetShiftHistory(
        _currentContext.Login, _currentContext.Shift, 
        (FilterView)_filter, (AttributeView[])_attributes, _objectTable);

      // This writes the header with the total count only; ShowFilter adds the filter part after
      // its reload, while other callers such as the transaction-closed handler leave the header
      // without it.
      if (!string.IsNullOrEmpty(_controlHeader))
      {
        this.ControlHeader = _controlHeader + " " + _transactionsNumber.ToString();
      }

      _objectTable.EndLoadData();
      _objectTable.EndInit();

      this.OnObjectTableRefreshed(EventArgs.Empty);

      // With no rows nothing can be selected, so the selection is cleared and the actions are
      // recomputed.
      if (_objectTable.Rows.Count == 0)
      {
        UpdateSelectedOperation(null, null, false);
      }
    }

    /// <summary>
    /// Formats an amount in the main currency fetched in the constructor.
    /// </summary>
    public override string FormatUnitPrice(decimal amount)
    {
      return CurrencyServiceManager.MyInstance.Format(amount, _mainCurrency);
    }

    /// <summary>
    /// Opens the filter dialog matching filterId and, on OK, stores the filter with its attributes
    /// and reloads. Unknown ids open nothing and a cancelled dialog applies nothing; both keep the
    /// previous filter name in the header.
    /// </summary>
    public override bool ShowFilter(string filterId)
    {
      bool OK = true;

      // A null id returns before the cursor changes or any service call is made.
      if (filterId == null)
      {
        return false;
      }

      // Cursor
      this.Cursor = Cursors.WaitCursor;

      // The filter view is fetched from the service each time and only becomes the active filter
      // if one of the dialogs below ends with OK.
      FilterView filter = ShiftServiceManager.MyInstance.GetShiftFilter(_currentContext.Login, filterId);

      // Retreive the current shift attribute types
      ShiftServiceManager.MyInstance.GetShiftFilterAttributeTypes(_currentContext.Login, _currentContext.Shift, filter);

      // The blocks below are separate ifs rather than else-ifs; CompareTo returns 0 for an equal
      // string, so at most one block runs for a given id.
      if (filterId.CompareTo(_cAttributeFilter) == 0)
      {
        using (AttributeFilterWindowManager windowManager = new AttributeFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.Attributes;

            this.RefreshData();
          }
        }
      }
      
      #region B2BCustomerFilter
      if (filterId.CompareTo(_cB2BCustomerFilter) == 0)
      {
        using (B2BCustomerFilterWindowManager windowManager = new B2BCustomerFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.Attributes;

            RefreshData();
          }
        }
      }
      #endregion

      #region B2CCustomerFilter
      if (filterId.CompareTo(_cB2CCustomerFilter) == 0)
      {
        using (B2CCustomerFilterWindowManager windowManager = new B2CCustomerFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.Attributes;

            RefreshData();
          }
        }
      }
      #endregion

      #region OrderFilter
      if (filterId.CompareTo(_cOrderFilter) == 0)
      {
        using (OrderFilterWindowManager windowManager = new OrderFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.Attributes;

            RefreshData();
          }
        }
      }
      #endregion

      #region Payment Type Filter

      // Unlike the other filter dialogs, this one hands over its attributes through
      // FilterAttributes.
      if (filterId.CompareTo(_cPaymentFilter) == 0)
      {
        using (PaymentTypeFilterWindowManager windowManager = new PaymentTypeFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.FilterAttributes;

            RefreshData();
          }
        }
      }

      #endregion

      #region Permission Filter

      if (filterId.CompareTo(_cPermissionFilter) == 0)
      {
        using (PermissionFilterWindowManager windowManager = new PermissionFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.Attributes;

            RefreshData();
          }
        }
      }

      #endregion

      #region Valid Start Date Filter

      if (filterId.CompareTo(_cStartValidityDateFilter) == 0)
      {
        using (PermissionFilterWindowManager windowManager = new PermissionFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.Attributes;

            RefreshData();
          }
        }
      }

      #endregion

      #region Transaction Filter

      if (filterId.CompareTo(_cTransactionFilter) == 0)
      {
        using (TransactionFilterWindowManager windowManager = new TransactionFilterWindowManager(_currentContext, filter))
        {
          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

          if (windowManager.DialogResult == DialogResult.OK)
          {
            _filter = filter;
            _attributes = windowManager.Attributes;

            RefreshData();
          }
        }
      }

      #endregion

      // The name changes only when _filter now refers to the view fetched in this call, which
      // follows an OK above; after a cancel or an unknown id, the old name and count stay in the
      // header.
      if (!OK)
      {
        _filterName = string.Empty;
      }
      else if (_filter == filter)
      {
        _filterName = filter.StringRepresentation;
      }

      if (!string.IsNullOrEmpty(_controlHeader))
      {
      // Example with placeholder texts: a prefix "T:", 42 in total, filter label "F:", 7 displayed
      // rows and name "N" give "T: 42 - F: 7 N"; with an empty name the header is only "T: 42".
      this.ControlHeader = _controlHeader + " " + _transactionsNumber.ToString() +
        (_filterName.Length > 0 ? " - " + FindMessage(LocalizationEnum.FilterText) + LocalizedText.Colon + " " + _displayTransactionsNumber.ToString() + " " + _filterName : string.Empty);
      }

      // Cursor
      this.Cursor = Cursors.Default;

      return OK;
    }

    /// <summary>
    /// Clears the stored filter first, so the reload fetches the full history, then drops the
    /// filter name and the displayed count and writes the header with the total only.
    /// </summary>
    public override void ResetFilter()
    {
      _filter = null;
      _attributes = null;

      RefreshData();

      _filterName = string.Empty;

      _displayTransactionsNumber = 0;

      if (!string.IsNullOrEmpty(_controlHeader))
      {
        this.ControlHeader = _controlHeader + " " + _transactionsNumber.ToString();
      }
    }

    /// <summary>
    /// Cancels a product operation of the selected transaction without issuing. Nothing happens
    /// without an id or a cash desk window manager, and an id that resolves to a payment operation
    /// cancels nothing. The previous cursor is restored at the end.
    /// </summary>
    public override void CancelOperation(string operationId)
    {
      if (string.IsNullOrEmpty(operationId) || this.CashDeskWindowManager == null)
      {
        return;
      }

      // Cursor
      Cursor windowCursor = this.Cursor;
      this.Cursor = Cursors.WaitCursor;

      // The payment lookup comes first; only when it finds nothing is the id tried as a product
      // operation.
      PaymentOperationView paymentOperation = PaymentOperationServiceManager.MyInstance.GetPaymentOperation(operationId);
      if (paymentOperation == null)
      {
        ProductOperationView productOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, operationId);
        if (productOperation != null)
        {
          // This needs _selectedTransaction to have been set by UpdateSelectedOperation, because
          // its Id is passed to the delete call below.
          ValidationView validationView = TransactionServiceManager.MyInstance.ValidateCancelProductOperation(_currentContext.Login, _currentContext.Shift, _selectedTransaction, productOperation, ProductCancellationModeEnum.WithoutIssuing);
          // Cursor
          this.Cursor = Cursors.Default;
          Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
          // Cursor
          this.Cursor = Cursors.WaitCursor;
          if ((validationView == null) || (validationView.Value))
          {
            // The cash desk window manager performs the deletion itself; this window only
            // validated it.
            this.CashDeskWindowManager.DeleteProductOperationView(_selectedTransaction.Id, productOperation, ProductCancellationModeEnum.WithoutIssuing);
          }
        }
      }

      UpdateEnabledActions();

      // Cursor
      this.Cursor = windowCursor;
    }

    /// <summary>
    /// Cancels a whole transaction through the cash desk window manager while all actions stay
    /// disabled. If the validation refuses, or the manager reports the process finished, the flag
    /// is cleared here; otherwise it stays set until TransactionWasClosed clears it.
    /// </summary>
    public override void CancelTransaction(string transactionId)
    {
      if (string.IsNullOrEmpty(transactionId) || this.CashDeskWindowManager == null)
      {
        return;
      }

      // Cursor
      Cursor windowCursor = this.Cursor;
      this.Cursor = Cursors.WaitCursor;

      TransactionView transaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, transactionId);
      if (transaction != null)
      {
        // While this flag is set, UpdateEnabledActions sets the actions to None, so no other
        // action can start during the cancellation.
        _transactionCancellationInProgress = true;

        // This will update the enabled actions.
        UpdateEnabledActions();

        bool finishProcess = false;

        ValidationView validationView = ShiftServiceManager.MyInstance.ValidateCancelTransaction(
          _currentContext.Login, _currentContext.Shift,
          _currentContext.Transaction,
          transaction);
        // Cursor
        this.Cursor = Cursors.Default;
        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
        // Cursor
        this.Cursor = Cursors.WaitCursor;

        // finishProcess is true only when a validation was returned and refused; then the
        // cancellation is skipped and the flag is reset below.
        finishProcess = (validationView != null) && (!validationView.Value);

        if (!finishProcess)
        {
          // The manager sets finishProcess through the out parameter; when it comes back false the
          // cancellation is still pending and the actions stay disabled.
          this.CashDeskWindowManager.CancelTransactionView(transaction, true, out finishProcess);
        }

        if (finishProcess)
        {
          _transactionCancellationInProgress = false;

          // This will update the enabled actions.
          UpdateEnabledActions();
        }
      }

      // Cursor
      this.Cursor = windowCursor;
    }

    /// <summary>
    /// Runs when the cash desk window manager reports a closed transaction: it recounts the
    /// finished transactions, reloads the list, clears the cancellation flag and recomputes the
    /// actions.
    /// </summary>
    private void CashDeskWindowManager_TransactionWasClosed(object sender, EventArgs e)
    {
      _transactionsNumber = ShiftServiceManager.MyInstance.GetFinishedTransactionCount(_currentContext.Login, _currentContext.Shift);

      RefreshData();

      _transactionCancellationInProgress = false;
      UpdateEnabledActions();
    }

    /// <summary>
    /// Shows a preview of the transaction report; an empty id, an unknown transaction or a missing
    /// report shows nothing.
    /// </summary>
    public override void ShowTransactionDetails(string transactionId)
    {
      if ((transactionId != null) && (transactionId.Length > 0))
      {
        TransactionView transaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, transactionId);
        if (transaction != null)
        {
          using (CrystalDecisions.CrystalReports.Engine.ReportDocument reportDocument = TransactionServiceManager.MyInstance.GetTransactionReport(_currentContext.Login, _currentContext.Shift, transaction))
          {
            if (reportDocument != null)
            {
              HelperClass.ShowReportWindow(_currentContext, this, ReportTypeEnum.Preview, reportDocument);
              // After the preview window the data source is detached and the report closed, and
              // the using block then disposes it.
              reportDocument.SetDataSource((DataSet)null);
              reportDocument.Close();
            }
          }
        }
      }
    }

    /// <summary>
    /// Shows a preview of the operation report, choosing the product or payment report from
    /// _isProductOperation as set by the last selection rather than from the ids passed in. An
    /// empty transaction id passes a null transaction to the report service.
    /// </summary>
    public override void ShowOperationDetails(string transactionId, string operationId)
    {
      TransactionView transaction = null;

      if ((operationId != null) && (operationId.Length > 0))
      {
        this.Cursor = Cursors.WaitCursor;

        if ((transactionId != null) && (transactionId.Length > 0))
        {
          transaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, transactionId);
        }

        if (_isProductOperation)
        {
          ProductOperationView productOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, operationId);
          if (productOperation != null)
          {
            using (CrystalDecisions.CrystalReports.Engine.ReportDocument reportDocument = ProductOperationServiceManager.MyInstance.GetProductReport(_currentContext.Login, _currentContext.Shift, transaction, productOperation))
            {
              if (reportDocument != null)
              {
                HelperClass.ShowReportWindow(_currentContext, this, ReportTypeEnum.Preview, reportDocument);
                reportDocument.SetDataSource((DataSet)null);
                reportDocument.Close();
              }
            }
          }
        }
        else
        {
          PaymentOperationView paymentOperation = PaymentOperationServiceManager.MyInstance.GetPaymentOperation(operationId);
          if (paymentOperation != null)
          {
            using (CrystalDecisions.CrystalReports.Engine.ReportDocument reportDocument = PaymentOperationServiceManager.MyInstance.GetPaymentReport(_currentContext.Login, _currentContext.Shift, transaction, paymentOperation))
            {
              if (reportDocument != null)
              {
                HelperClass.ShowReportWindow(_currentContext, this, ReportTypeEnum.Preview, reportDocument);
                reportDocument.SetDataSource((DataSet)null);
                reportDocument.Close();
              }
            }
          }          
        }

        this.Cursor = Cursors.Default;
      }
    }

    /// <summary>
    /// Rebuilds the filter list from the shift's filter views with list change events off, then
    /// raises one reset so bound controls redraw only once.
    /// </summary>
    private void BuildFilters()
    {
      Filters.RaiseListChangedEvents = false;

      Filters.Clear();

      Torvozo.CashDeskPresentationLayer.Filter filter = null;

      FilterView[] filterViews = ShiftServiceManager.MyInstance.GetShiftFilters(_currentContext.Login, _currentContext.Shift);

      if (filterViews != null && filterViews.Length > 0)
      {
        foreach (FilterView filterView in filterViews)
        {
          // Each Filter keeps its FilterView as its last argument; an empty or null result leaves
          // the list empty.
          filter = new Torvozo.CashDeskPresentationLayer.Filter(filterView.Id, filterView.StringRepresentation,filterView.Image, filterView as object);
          _filters.Add(filter);
        }
      }

      Filters.RaiseListChangedEvents = true;

      Filters.ResetBindings();
    }

    #endregion

    #region Event handlers

    /// <summary>
    /// Passes only ActionButton clicks to the generic handler; clicks from other senders are
    /// ignored.
    /// </summary>
    private void ShiftHistoryPad_ButtonClicked(object sender, EventArgs e)
    {
      if (sender is ActionButton)
      {
        ActionButton actionButton = (ActionButton)sender;

        HelperClass.DoActionGeneric(_currentContext.Login, this, ShiftHistoryPad, actionButton);
      }
    }

    #endregion

    #region Others

    /// <summary>
    /// Releases the resources this class created; setting CashDeskWindowManager to null detaches
    /// the TransactionWasClosed handler before the pad is unsubscribed and disposed.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        _defaultIcon.Dispose();
        _defaultImage.Dispose();

        if (_initialObjectTable != null)
        {
          _initialObjectTable.Dispose();
        }

        this.CashDeskWindowManager = null;

        if (_shiftHistoryPad != null)
        {
          _shiftHistoryPad.ButtonClicked -= new EventHandler(ShiftHistoryPad_ButtonClicked);
          _shiftHistoryPad.Dispose();
          _shiftHistoryPad = null;
        }
      }

      base.Dispose(disposing);
    }

    private Control GetActionPadStartPanel()
    {
      return _actionPadStartPanel;
    }

    /// <summary>
    /// Runs one pad action and returns the button's enabled value; null and navigation actions
    /// return false without doing anything. The finally block restores the cursor and writes the
    /// exit trace on every path, including the early return in the B2B case.
    /// </summary>
    private bool DoAction(ActionInfoView actionInfo, bool buttonUsesBlocked)
    {
      if (actionInfo == null)
      {
        return false;
      }

      if (actionInfo.Action == ActionPadActionEnum.StartSetup || actionInfo.Action == ActionPadActionEnum.EndSetup ||
        actionInfo.Action == ActionPadActionEnum.NextPanelSetup || actionInfo.Action == ActionPadActionEnum.PreviousPanelSetup)
      {
        //Operations to perform these tasks are not our responsibiliy.
        //They are "delivered" in the generic part.
        return false;
      }

      // Cursor
      Cursor windowCursor = this.Cursor;
      this.Cursor = Cursors.WaitCursor;

      bool buttonEnabledValue = true;

      if (TraceHelper.UseMethodCallTracking)
      {
        TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod(), actionInfo.Action + ";usesBlocked=" + buttonUsesBlocked);
      }

      try
      {
        switch (actionInfo.Action)
        {
          #region B2BCustomerModification

          case ActionPadActionEnum.B2BCustomerModification:
            {
              #region B2BCustomerModification

              if (_selectedTransaction != null)
              {
                // The modification right is checked against the selected transaction, not against
                // the current one.
                ValidationView validationView = B2BCustomerServiceManager.MyInstance.GetTransactionPriceCategoryModificationRight(_currentContext.Login, _currentContext.Shift, _selectedTransaction);
                Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
                if ((validationView == null) || (validationView.Value))
                {
                  using (B2BCustomerModificationWindowManager windowManager = new B2BCustomerModificationWindowManager(_currentContext, _selectedTransaction))
                  {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));

                    if (windowManager.DialogResult == DialogResult.OK)
                    {
                      B2BCustomerView b2bCustomer = null;
                      PriceCategoryView priceCategory = null;
                      string promoAgreementCode = null;


                      // An empty selector leaves the customer or price category null, and an empty
                      // text box leaves the promo agreement code null; all three go to the service
                      // as they are.
                      if (windowManager.FirstOneToOneSelectedObject.RelatedObject != null)
                      {
                        b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, ((ListItemView)windowManager.FirstOneToOneSelectedObject.RelatedObject).Id);
                      }

                      if (windowManager.SecondOneToOneSelectedObject.RelatedObject != null)
                      {
                        priceCategory = ProductOperationServiceManager.MyInstance.GetPriceCategory(_currentContext.Login, ((ListItemView)windowManager.SecondOneToOneSelectedObject.RelatedObject).Id);
                      }

                      if (windowManager.FirstTextBoxValue.Length > 0)
                      {
                        promoAgreementCode = windowManager.FirstTextBoxValue;
                      }

                      ValidationView modifyTransactionB2BCustomerValidationView = B2BCustomerServiceManager.MyInstance.ValidateTransactionB2BCustomerModification(
                        _currentContext.Login, _currentContext.Shift, 
                        _selectedTransaction, 
                        b2bCustomer, priceCategory, promoAgreementCode);
                      Torvozo.Application.HelperClass.ShowValidationViewMessage(this, modifyTransactionB2BCustomerValidationView);
                      // A refused validation returns at once: the pad buttons are not updated here
                      // and the list is not reloaded.
                      if ((modifyTransactionB2BCustomerValidationView != null) && (!modifyTransactionB2BCustomerValidationView.Value))
                      {
                        return buttonEnabledValue;
                      }

                      // Issuing follow-up is switched off while the change is persisted and
                      // switched back on after EndPersistence.
                      IssuingManager.EnableIssuingFollowUp(false, this);
                      ValidationView beginPersistenceValidationView = null;
                      TransactionView modifiedTransaction = null;

                      // Persistence is opened on the context's current transaction, while the
                      // modification applies to the selected transaction from the history.
                      beginPersistenceValidationView = TransactionServiceManager.MyInstance.BeginPersistence(
                        _currentContext.Login, _currentContext.Shift, 
                        _currentContext.Transaction);
                      Torvozo.Application.HelperClass.ShowValidationViewMessage(this, beginPersistenceValidationView);
                      if ((beginPersistenceValidationView == null) || (beginPersistenceValidationView.Value))
                      {
                        modifiedTransaction = B2BCustomerServiceManager.MyInstance.ModifyTransactionB2BCustomer(
                          _currentContext.Login, _currentContext.Shift, 
                          _selectedTransaction, 
                          b2bCustomer, priceCategory, promoAgreementCode);
                      }
                      // EndPersistence runs even when BeginPersistence was refused; its argument
                      // is true only when the modification returned a transaction.
                      beginPersistenceValidationView = TransactionServiceManager.MyInstance.EndPersistence((modifiedTransaction != null));
                      Torvozo.Application.HelperClass.ShowValidationViewMessage(this, beginPersistenceValidationView);
                      IssuingManager.EnableIssuingFollowUp(true, this);

                      // Reloads the list so it shows the changed customer, then lets the cash desk
                      // window manager update the sale.
                      RefreshData();

                      if (this.CashDeskWindowManager != null)
                      {
                        this.CashDeskWindowManager.UpdateSaleBeforeB2BCustomerModification();
                      }
                    }
                  }
                }
              }

              buttonEnabledValue = true;

              #endregion

              break;
            }
          #endregion

          #region AdditionalData

          case ActionPadActionEnum.AdditionalData:
            {
              #region AdditionalData

              // Cursor
              this.Cursor = Cursors.WaitCursor;

              // Three paths prepare the window: a selected product operation (validated, then
              // attribute editing started), a selected payment operation (window created directly)
              // and a selected transaction without an operation. validationView stays null on the
              // last two paths, so they always go on.
              ProductOperationView modifiedProductOperation = null;
              ValidationView modifyProductAdditionalDataValidationView = null;
              AdditionalDataWindowManager windowManager = null;
              ValidationView validationView = null;

              if (_selectedOperationId != null)
              {
                if (_isProductOperation)
                {
                  modifiedProductOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, _selectedOperationId);

                  validationView = TransactionServiceManager.MyInstance.ValidateProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, modifiedProductOperation);
                  if ((validationView == null) || (validationView.Value))
                  {
                    modifyProductAdditionalDataValidationView = ProductAdditionalDataServiceManager.MyInstance.StartProductAttributesEdition(_currentContext.Login, _currentContext.Shift, _selectedTransaction, modifiedProductOperation, AttributeEditionModeEnum.NormalMode);
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, modifyProductAdditionalDataValidationView);
                    if ((modifyProductAdditionalDataValidationView == null) || (modifyProductAdditionalDataValidationView.Value))
                    {
                      // The window is created only when both the operation validation and the
                      // start of attribute editing allow it; otherwise windowManager stays null
                      // and the "no attribute" message is shown below.
                      windowManager = new AdditionalDataWindowManager(new Context(_currentContext.Login, _currentContext.Shift, _selectedTransaction, _currentContext.ProductOperation), modifiedProductOperation, true, false);
                    }
                  }
                }
                else
                {
                  PaymentOperationView modifiedPaymentOperation = PaymentOperationServiceManager.MyInstance.GetPaymentOperation(_selectedOperationId);
                  windowManager = new AdditionalDataWindowManager(new Context(_currentContext.Login, _currentContext.Shift, _selectedTransaction, _currentContext.ProductOperation), modifiedPaymentOperation, true);
                }
              }
              else if (_selectedTransaction != null)
              {
                windowManager = new AdditionalDataWindowManager(new Context(_currentContext.Login, _currentContext.Shift, _selectedTransaction, _currentContext.ProductOperation));
              }

              // The product operation validation result is shown here, after the window choice,
              // and a refusal skips the rest of this case.
              Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
              if ((validationView == null) || (validationView.Value))
              {
                // ShowTheWindow tells whether there is any additional data to edit; when it is
                // false, or there is no window manager, an information message is shown instead.
                if ((windowManager != null) && windowManager.ShowTheWindow()) // The window is shown only if there is some "AdditionalData" 
                {
                  this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager));
                }
                else // It's only necessary to show a message that
                     //  the user in fact needs to introduce no additional data
                {
                  string guiMessage = null;

                  if (_selectedOperationId != null)
                  {
                    guiMessage = FindMessage(LocalizationEnum.NoOperationAttribute);
                  }
                  else if (_selectedTransaction != null)
                  {
                    guiMessage = FindMessage(LocalizationEnum.NoTransactionAttribute);
                  }

                  Torvozo.Application.HelperClass.ShowInformationMessageBox(this, guiMessage, string.Empty);
                }

                // Only a transaction-level edit that ends with OK reloads the list;
                // operation-level edits do not.
                if ((windowManager != null) && (_selectedOperationId == null) && (_selectedTransaction != null) && (windowManager.DialogResult == DialogResult.OK))
                {
                  RefreshData();
                }

                // Cursor
                this.Cursor = Cursors.Default;

                // Attribute editing is stopped for any product operation loaded above once the
                // outer validation passed, whether or not the window was shown.
                if (modifiedProductOperation != null)
                {
                  modifyProductAdditionalDataValidationView = ProductAdditionalDataServiceManager.MyInstance.StopProductAttributesEdition(_currentContext.Login, _currentContext.Shift, _selectedTransaction, modifiedProductOperation, AttributeEditionModeEnum.NormalMode);
                  Torvozo.Application.HelperClass.ShowValidationViewMessage(this, modifyProductAdditionalDataValidationView);
                }
              }

              // The window manager is not in a using block, so it is disposed here on every path
              // of this case.
              if (windowManager != null)
              {
                windowManager.Dispose();
              }

              buttonEnabledValue = true;

              #endregion

              break;
            }
          #endregion

          #region Duplicate

          #region IssueMasterTicket
          case ActionPadActionEnum.IssueMasterTicket:
            {
              #region IssueMasterTicket

              DoDuplicateOfOperation();

              #endregion

              break;
            }
          #endregion

          #endregion

          #region InvoiceOnDemand
          case ActionPadActionEnum.OnDemandReducedInvoicesPrint:
            {
              #region OnDemandReducedInvoicesPrint

              if (_selectedTransaction != null)
              {
                // The reduced-format reports replace the reports loaded in the constructor and
                // stay in _invoiceReports after printing.
                _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsOnDemandWithReducedFormat(_currentContext.Login, _currentContext.Shift, _selectedTransaction);
                DoInvoiceOfTransaction();
              }

              break;
              #endregion
            }
          case ActionPadActionEnum.OnDemandStandardInvoicesPrint:
            {
              #region OnDemandStandardInvoicesPrint

              if (_selectedTransaction != null)
              {
                _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsOnDemandWithStandardFormat(_currentContext.Login, _currentContext.Shift, _selectedTransaction);
                DoInvoiceOfTransaction();
              }

              break;
              #endregion
            }
          #endregion

        }

        // After any handled action the pad buttons are updated, since the action may have changed
        // the selection or the rights.
        HelperClass.UpdateActionPadButtonsGeneric(_currentContext.Login, this, ShiftHistoryPad);

        return buttonEnabledValue;
      }
      finally
      {
        // Cursor
        this.Cursor = windowCursor;

        if (TraceHelper.UseMethodCallTracking)
        {
          TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod(), actionInfo.Action.ToString());
        }
      }
    }

    /// <summary>
    /// Starts a duplicate of the selected product operation unless the login is in issuing mode,
    /// nothing or a payment operation is selected, or the operation cannot be loaded; these are the
    /// same conditions GetActionInfoEnabledValue checks for the button.
    /// </summary>
    private void DoDuplicateOfOperation()
    {
      if (_currentContext.Login.LoginMode == LoginModeEnum.Issuing ||
        _selectedOperationId == null || !_isProductOperation)
      {
        return;
      }

      ProductOperationView productOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, _selectedOperationId);

      if (productOperation == null)
      {
        return;
      }

      IssuingManager.DoDuplicateOfOperation(_currentContext, productOperation);
    }

    /// <summary>
    /// Goes through _invoiceReports and sends each report that is not set to Never: it picks a
    /// delivery mode, finds the B2C addressee if needed, collects addressee data and an email, then
    /// hands the invoice over. A dialog cancel or an empty email skips only the current report.
    /// </summary>
    private void DoInvoiceOfTransaction()
    {
      if (_invoiceReports == null || _invoiceReports.Length == 0)
      {
        return;
      }

      Cursor windowCursor = this.Cursor;

      try
      {
        this.Cursor = Cursors.WaitCursor;

        AttributeView[] addresseeData = null;
        string addresseeId = string.Empty;

        foreach (InvoiceReportView invoiceReport in _invoiceReports)
        {
          // The addressee is reset for each report, so one report's choice is never carried over
          // to the next.
          addresseeData = null;
          addresseeId = string.Empty;

          if (invoiceReport != null && invoiceReport.ProductionMode != InvoiceProductionModeEnum.Never)
          {
            HelperClass.InvoiceDeliveryModeEnum invoiceDeliveryMode = HelperClass.SelectInvoiceDeliveryMode(this, invoiceReport);

            // An Undefined delivery mode skips the report without any other prompt.
            if (invoiceDeliveryMode != HelperClass.InvoiceDeliveryModeEnum.Undefined)
            {
              // The B2C addressee lookup runs only when the report captures an addressee and the
              // transaction has no B2B customer; it dereferences _selectedTransaction, which both
              // invoice actions check before calling this method.
              if (invoiceReport.AddresseeCapture && string.IsNullOrEmpty(_selectedTransaction.B2BCustomerId))//B2C Id
              {
                ListAttributeTypeView b2cCustomersFilteredByTransactionPriceCategory = B2CCustomerServiceManager.MyInstance.GetTransactionB2CCustomers(_currentContext.Login, _currentContext.Shift, _selectedTransaction);
                if ((b2cCustomersFilteredByTransactionPriceCategory != null) && (b2cCustomersFilteredByTransactionPriceCategory.List != null) && (b2cCustomersFilteredByTransactionPriceCategory.List.Length > 0))
                {
                  // With exactly one candidate it is used without asking; with several, a
                  // selection window is shown; with none, addresseeData stays null and addresseeId
                  // stays empty.
                  if (b2cCustomersFilteredByTransactionPriceCategory.List.Length == 1)
                  {
                    addresseeData = new AttributeView[1] { new AttributeView(string.Empty, string.Empty, b2cCustomersFilteredByTransactionPriceCategory.Id, b2cCustomersFilteredByTransactionPriceCategory.List[0], 0) };
                    addresseeId = b2cCustomersFilteredByTransactionPriceCategory.List[0].Id;
                  }
                  else
                  {
                    using (Torvozo.PresentationLayer.IListDataControlManager b2cCustomersFilteredByTransactionPriceCategoryManager = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(b2cCustomersFilteredByTransactionPriceCategory))
                    {
                      using (Torvozo.PresentationLayer.ControlListData b2cCustomersFilteredByTransactionPriceCategoryData = new Torvozo.PresentationLayer.ControlListData(b2cCustomersFilteredByTransactionPriceCategoryManager))
                      {
                        using (InvoiceAddresseeWindowManager invoiceAddresseeWindowManager = new InvoiceAddresseeWindowManager(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, invoiceReport, string.Empty, false))//B2C Customer Selection
                        {
                          invoiceAddresseeWindowManager.ControlHeader = FindMessage(LocalizationEnum.HeaderSelection) + LocalizedText.Colon;
                          invoiceAddresseeWindowManager.Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;

                          // Cursor
                          this.Cursor = Cursors.Default;
                          this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(invoiceAddresseeWindowManager, b2cCustomersFilteredByTransactionPriceCategoryData));
                          // Cursor
                          this.Cursor = Cursors.WaitCursor;

                          if (invoiceAddresseeWindowManager.DialogResult == DialogResult.OK)
                          {
                            Torvozo.PresentationLayer.ListItem listItem = (Torvozo.PresentationLayer.ListItem)b2cCustomersFilteredByTransactionPriceCategoryManager.Value;
                            ListItemView listItemView = null;
                            if (listItem != null)
                            {
                              listItemView = new ListItemView(listItem.Id, listItem.Name);
                            }

                            // The attribute type id comes from the candidate list, as in the
                            // single-candidate case above.
                            addresseeData = new AttributeView[1] { new AttributeView(string.Empty, string.Empty, b2cCustomersFilteredByTransactionPriceCategory.Id, listItemView, 0) };
                            // addresseeId becomes null if the dialog ended with OK but no list
                            // item was selected.
                            addresseeId = listItemView != null ? listItemView.Id : null;
                          }
                          else
                          {
                            // Cancelling the selection skips this report; the using blocks still
                            // dispose the window and its data.
                            continue;
                          }
                        }
                      }
                    }
                  }
                }
              }

              if (invoiceReport.AddresseeCapture)
              {
                // When the addressee data are not valid for this report, the user must enter them
                // in a second window that starts from the chosen addresseeId; its attributes then
                // replace addresseeData.
                ValidationView invoiceAttributeValidationView = TransactionServiceManager.MyInstance.ValidateInvoiceAttribute(_currentContext.Login, _currentContext.Shift, _selectedTransaction, addresseeId, invoiceReport);
                if ((invoiceAttributeValidationView != null) && (!invoiceAttributeValidationView.Value))
                {
                  using (InvoiceAddresseeWindowManager invoiceAddresseeWindowManager = new InvoiceAddresseeWindowManager(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, invoiceReport, addresseeId, true))//Addressee Data Seizure
                  {
                    this.OnSecondaryWindowRequired(new SecondaryWindowEventArgs(invoiceAddresseeWindowManager));
                    if (invoiceAddresseeWindowManager.DialogResult == DialogResult.OK)
                    {
                      addresseeData = invoiceAddresseeWindowManager.Attributes;
                    }
                    else
                    {
                      continue;
                    }
                  }
                }
              }

              string email = null;
              // Only email delivery asks for an address; an empty result skips this report instead
              // of sending it without an address.
              if (invoiceDeliveryMode == HelperClass.InvoiceDeliveryModeEnum.Email)
              {
                email = HelperClass.CaptureEmail(this, _currentContext, _selectedTransaction, addresseeId, invoiceReport);
                if (string.IsNullOrEmpty(email))
                {
                  continue;
                }
              }

              HelperClass.HandleInvoice(this, _currentContext.Login, _currentContext.Shift, _selectedTransaction,
                addresseeData, invoiceReport, invoiceDeliveryMode, email);
            }
          }
        }
      }
      finally
      {
        this.Cursor = windowCursor;
      }
    }

    #region Action Validation

    /// <summary>
    /// Says whether a pad button is enabled; every button is off while the pad itself is disabled,
    /// and unknown actions return false. Entry and exit are traced in the same way as in DoAction.
    /// </summary>
    private bool GetActionInfoEnabledValue(ActionInfoView actionInfo)
    {
      if (TraceHelper.UseMethodCallTracking)
      {
        TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
      }

      try
      {
        if (actionInfo == null || !ShiftHistoryPad.Enabled)
        {
          return false;
        }

        switch (actionInfo.Action)
        {
          case ActionPadActionEnum.B2BCustomerModification:
            {
              ValidationView validationView = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.Create);
              // Needs a login outside consultation mode, a selected transaction that already has a
              // B2B customer, the right to create a B2B customer (or no right returned) and a cash
              // desk window manager.
              return (_currentContext.Login.LoginMode != LoginModeEnum.Consultation &&
                (_selectedTransaction != null) && (!string.IsNullOrEmpty(_selectedTransaction.B2BCustomerId)) &&
                ((validationView == null) || (validationView.Value)) &&
                (this.CashDeskWindowManager != null));
            }
          case ActionPadActionEnum.AdditionalData:
            {
              // Enabled outside consultation mode as soon as an operation id or a transaction is
              // selected.
              return (_currentContext.Login.LoginMode != LoginModeEnum.Consultation &&
                (!string.IsNullOrEmpty(_selectedOperationId) ||
                (_selectedTransaction != null)));
            }
          #region DuplicateOfTransaction

          case ActionPadActionEnum.OnDemandReducedInvoicesPrint:
          case ActionPadActionEnum.OnDemandStandardInvoicesPrint:
            {
              return (_selectedTransaction != null);
            }
          #endregion

          #region IssueMasterTicket
          case ActionPadActionEnum.IssueMasterTicket:
            {
              ValidationView issuingRight = IssuingServiceManager.MyInstance.GetIssuingRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, Torvozo.CashDeskServices.IssuingFunctionEnum.Create);
              // The cheap checks come first, so the operation is loaded and validated only for a
              // selected product operation outside issuing mode whose issuing right was not
              // refused.
              if ((_selectedOperationId == null) || (!_isProductOperation) ||
                (_currentContext.Login.LoginMode == LoginModeEnum.Issuing) || (issuingRight!=null && !issuingRight.Value))
              {
                return false;
              }

              ProductOperationView productOperation = ProductOperationServiceManager.MyInstance.GetProductOperation(_currentContext.Login, _selectedOperationId);
              if (productOperation == null)
              {
                return false;
              }

              ValidationView validationView = IssuingServiceManager.MyInstance.ValidateDuplicateTicketIssuing(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperation);
              return (validationView == null) || validationView.Value;
            }

          #endregion

          #region Navigation

          case ActionPadActionEnum.StartSetup:
            {
              // StartSetup is enabled only when its first reference id is present and non-empty.
              return (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0 && !string.IsNullOrEmpty(actionInfo.ReferenceIds[0]));
            }
          case ActionPadActionEnum.EndSetup:
          case ActionPadActionEnum.NextPanelSetup:
          case ActionPadActionEnum.PreviousPanelSetup:
            {
              return true;
            }
          default:
            {
              return false;
            }

          #endregion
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
    /// Recomputes the EnabledActions flags and assigns them once, which also refreshes the pad
    /// through the overridden setter. For example, with filters present, a selected product row, a
    /// window manager and an allowed cancellation right, the result is ExistFilter |
    /// ExistSelectedItem | ExistSelectedTransaction.
    /// </summary>
    private void UpdateEnabledActions()
    {
      Cursor windowCursor = this.Cursor;
      this.Cursor = Cursors.WaitCursor;

      try
      {
        // During a transaction cancellation everything is disabled, including the filter actions.
        if (_transactionCancellationInProgress)
        {
          this.EnabledActions = EnabledActions4ShiftHistoryWindowEnum.None;
          return;
        }

        EnabledActions4ShiftHistoryWindowEnum enabledActions = EnabledActions4ShiftHistoryWindowEnum.None;

        if (this.Filters != null && this.Filters.Count > 0)
        {
          enabledActions |= EnabledActions4ShiftHistoryWindowEnum.ExistFilter;
        }

        if (_selectedTransaction != null || _selectedOperationId != null)
        {
          enabledActions |= EnabledActions4ShiftHistoryWindowEnum.ExistSelectedItem;
        }

        // Without a cash desk window manager, nor without a selection, nothing can be cancelled,
        // so ExistSelectedTransaction is never added.
        if (this.CashDeskWindowManager == null)
        {
          this.EnabledActions = enabledActions;
          return;
        }

        if (_selectedTransaction == null && string.IsNullOrEmpty(_selectedOperationId))
        {
          this.EnabledActions = enabledActions;
          return;
        }

        // When the selected id is a payment operation, ExistSelectedTransaction is not added
        // either.
        if (PaymentOperationServiceManager.MyInstance.GetPaymentOperation(_selectedOperationId) != null)
        {
          this.EnabledActions = enabledActions;
          return;
        }

        ValidationView transactionCancelationRight = TransactionServiceManager.MyInstance.GetTransactionRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, TransactionFunctionEnum.CancelTransaction);
        // The cancel right is checked against the context's current transaction; no returned right
        // counts as allowed.
        if ((transactionCancelationRight == null) || (transactionCancelationRight.Value))
        {
          enabledActions |= EnabledActions4ShiftHistoryWindowEnum.ExistSelectedTransaction;
        }

        this.EnabledActions = enabledActions;
      }
      finally
      {
        this.Cursor = windowCursor;
      }
    }

    #endregion

    #endregion
  }
}
