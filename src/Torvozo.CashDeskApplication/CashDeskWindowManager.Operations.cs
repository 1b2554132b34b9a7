/*
 * Handles the operations listed in the cash desk window: adding product operations through an
 * additional-data window, editing one by loading its settings back into the current context and
 * then deleting it, previewing reports, deleting or cancelling a single product operation,
 * cancelling a whole transaction, and checking whether the application may exit. All of these read
 * and update the shared `_currentContext` and the `_operations` map of displayed rows. They also
 * update the mode fields that drive the action pad. Deletion and cancellation follow a fixed
 * order: issuing follow-up is disabled, `BeginPersistence` runs, the service calls run, then
 * `EndPersistence` is told whether everything succeeded, and follow-up is enabled again.
 * Throughout, a null `ValidationView` counts as success, and only a non-null one whose `Value` is
 * false stops the flow.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using DevExpress.XtraEditors;
using Torvozo;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.CRMApplication;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.TouchControls;
using ProductCancellationModeEnum = Torvozo.CashDeskServices.ProductCancellationModeEnum;
using ProductOperationDeletionModeEnum = Torvozo.CashDeskServices.ProductOperationDeletionModeEnum;
using StandardMessageBoxButtons = TorvoZo.Windows.Forms.StandardMessageBoxButtons;
using StandardMessageBoxEventArgs = TorvoZo.Windows.Forms.StandardMessageBoxEventArgs;
using StandardMessageBoxIcon = TorvoZo.Windows.Forms.StandardMessageBoxIcon;
using TransactionCancellationModeEnum = Torvozo.CashDeskServices.TransactionCancellationModeEnum;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;
namespace Torvozo.CashDeskApplication
{
    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        #region [Concrete Mandatory Overridden Methods]

        /// <summary>
        /// Returns true only when the additional-data step ends with `DialogResult.OK`. The current
        /// context operation reuses the live price calculator. Any other operation is first
        /// validated by the service, and if validation fails no window is created and the method
        /// returns false.
        /// </summary>
        private bool AddProductOperation(ProductOperationView productOperation, bool forceIssuing, bool discountOperation)
        {
            // A fresh id pairs this block with the `RestoreUserInteraction` call at the end. The
            // method has no early return, so the restore is always reached unless an exception is
            // thrown.
            var blockingId = System.Guid.NewGuid();
            BlockUserInteraction(blockingId);

            var retVal = false;
            AdditionalDataWindowManager additionalDataWindowManager = null;
            // This is a reference comparison, so a copy with equal data still takes the validation
            // branch.
            if (productOperation == _currentContext.ProductOperation)
            {
                additionalDataWindowManager = new AdditionalDataWindowManager(_currentContext, _currentProductOperationPriceCalculator, discountOperation);
            }
            else
            {
                var validationView = TransactionServiceManager.MyInstance.ValidateProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperation);
                HelperClass.ShowValidationViewMessage(this, validationView);
                // A null result passes here the same as a true one.
                if (validationView == null || validationView.Value)
                    additionalDataWindowManager = new AdditionalDataWindowManager(_currentContext, productOperation, false, discountOperation);
            }
            if (additionalDataWindowManager != null)
            {
                // When issuing is forced, the user cannot back out of the additional-data step.
                additionalDataWindowManager.CancelEnabled = !forceIssuing;
                additionalDataWindowManager.ForceIssuing = forceIssuing;
                // If the window needs user input, it is shown with the normal cursor. Otherwise
                // the process is finished without a window, and `DialogResult` is set by hand from
                // the outcome so the code below can treat both paths alike.
                if (additionalDataWindowManager.ShowTheWindow())
                {
                    Cursor = Cursors.Default;
                    ShowAdditionalDataWindowManager(additionalDataWindowManager, false);
                    Cursor = Cursors.WaitCursor;
                }
                else
                {
                    // While `FinishProcess` runs, any message box it requests is raised through
                    // this manager. The handler is detached straight afterwards so the short-lived
                    // manager does not stay subscribed.
                    additionalDataWindowManager.StandardMessageBoxRequired += AdditionalDataWindowManager_StandardMessageBoxRequired;
                    if (additionalDataWindowManager.FinishProcess(false)) //false: without transaction
                        additionalDataWindowManager.DialogResult = DialogResult.OK;
                    else
                        additionalDataWindowManager.DialogResult = DialogResult.Cancel;
                    additionalDataWindowManager.StandardMessageBoxRequired -= AdditionalDataWindowManager_StandardMessageBoxRequired;
                }
                // Only a successful addition refreshes the operation list and the B2B customer
                // display. `_showTransactionEnd` is cleared because the transaction has just
                // changed.
                if (additionalDataWindowManager.DialogResult == DialogResult.OK)
                {
                    _showTransactionEnd = false;
                    UpdateOperationsToShowWithTransactionData();
                    OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerInfo"));
                }
                UpdateActionPad();
                // The result is read before `Dispose`, because the manager must not be touched
                // afterwards.
                retVal = (additionalDataWindowManager.DialogResult == DialogResult.OK);
                additionalDataWindowManager.Dispose();
                // Forces a collection, waits for pending finalizers, then collects again so
                // objects freed by those finalizers are reclaimed as well.
                GC.Collect();
                GC.WaitForPendingFinalizers();
                GC.Collect();
            }

            RestoreUserInteraction(blockingId);
            return retVal;
        }

        /// <summary>
        /// A null or empty array counts as success. Operations are added in order and the method
        /// stops at the first one that fails; operations already added stay in the transaction. The
        /// cursor is restored on every return path.
        /// </summary>
        private bool AddProductOperations(ProductOperationView[] productOperations, bool forceIssuing)
        {
            if (productOperations == null || productOperations.Length == 0)
                return true;

            var saveCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // B2B customers are looked up from the first operation only. Only an exact match of
            // one customer is applied, so zero or two-or-more results leave the current customer
            // unchanged.
            var b2bCustomers = B2BCustomerServiceManager.MyInstance.GetB2BCustomers(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperations[0]);
            if (b2bCustomers != null && b2bCustomers.Length == 1)
            {
                var validationView = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperations[0], b2bCustomers[0]);
                HelperClass.ShowValidationViewMessage(this, validationView);
                // Here too, only an explicit false result aborts the batch before any operation is
                // added.
                if (validationView != null && !validationView.Value)
                {
                    Cursor = saveCursor;
                    return false;
                }
                // The customer is set with a fresh context built around the first operation, so
                // the additions that follow see the new customer.
                SetCurrent(b2bCustomers[0], new Context(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperations[0]), true);
            }

            foreach (var productOperation in productOperations)
                if (!AddProductOperation(productOperation, forceIssuing, false))
                {
                    Cursor = saveCursor;
                    return false;
                }

            Cursor = saveCursor;
            return true;
        }

        /// <summary>
        /// Swaps in the default cursor while the message box is shown, then puts back whatever
        /// cursor was active, usually the wait cursor.
        /// </summary>
        private void AdditionalDataWindowManager_StandardMessageBoxRequired(object sender, StandardMessageBoxEventArgs e)
        {
            var saveCursor = Cursor;
            Cursor = Cursors.Default;
            OnStandardMessageBoxRequired(e);
            Cursor = saveCursor;
        }

        /// <summary>
        /// Editing loads the chosen operation's customer, catalog, price category, product and
        /// options back into the current context, then deletes the original row so the user can
        /// re-enter it. An unknown or null id does nothing apart from the guard handling.
        /// </summary>
        public override void EditOperation(string operationId)
        {
            //interrompere la concatenazione della quantità con il successivo inserimento
            if (_withQuantityConcat)
                _withQuantityConcat = false;

            // Only the outermost call resets and later checks `_refreshEnabledActionsNeeded`. The
            // nested `DeleteOperation` call below finds `_waitEnabledActionsRefreshFromUserAction`
            // already set, so it leaves the single refresh to this method.
            var continuingCall = !_waitEnabledActionsRefreshFromUserAction;
            if (continuingCall)
            {
                _refreshEnabledActionsNeeded = false;
                _waitEnabledActionsRefreshFromUserAction = true;
            }

            var currentOperation = _operations != null && _operations.ContainsKey(operationId) && _operations[operationId] != null ? _operations[operationId] : null;
            if (currentOperation != null)
            {
                var productOperation = (ProductOperationView)currentOperation.Tag;
                if (productOperation != null)
                {
                    // The edit ends with a deletion, so the removal is validated up front; if it
                    // fails, nothing in the context changes.
                    var validationView = TransactionServiceManager.MyInstance.ValidateRemoveProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, productOperation);
                    HelperClass.ShowValidationViewMessage(this, validationView);
                    if (validationView == null || validationView.Value)
                    {
                        // Customer, catalog, price category and product are set in this order.
                        // Only the price category call passes true.
                        SetCurrent(B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, productOperation.B2CCustomerId));
                        SetCurrent(ProductOperationServiceManager.MyInstance.GetCatalog(_currentContext.Login, productOperation.CatalogId), false);
                        SetCurrent(ProductOperationServiceManager.MyInstance.GetPriceCategory(_currentContext.Login, productOperation.PriceCategoryId), true);
                        SetCurrent(ProductOperationServiceManager.MyInstance.GetProduct(_currentContext.Login, productOperation.ProductId));
                        // A blocked mode survives only when the operation still matches it. For
                        // example, `DepositAndBlocked` stays for a deposit operation but becomes
                        // `None` for a non-deposit one.
                        _depositMode = productOperation.Deposit ? (_depositMode == DepositMode.DepositAndBlocked ? DepositMode.DepositAndBlocked : DepositMode.Deposit) : DepositMode.None;
                        _currentContext.ProductOperation.Deposit = productOperation.Deposit;
                        _lastSelectedValidityStartDate = productOperation.ValidityStartDate.Date;
                        // Only the date part is compared: today gives `Today`, today plus one day
                        // gives `Tomorrow`, and any other date gives `SpecificDate`. The blocked
                        // variants are kept as in the deposit case.
                        if (_lastSelectedValidityStartDate == DateTime.Today)
                            _dateMode = DateMode.Today;
                        else if (_lastSelectedValidityStartDate == DateTime.Today.AddDays(1))
                            _dateMode = (_dateMode == DateMode.TomorrowAndBlocked ? DateMode.TomorrowAndBlocked : DateMode.Tomorrow);
                        else
                            _dateMode = (_dateMode == DateMode.SpecificDateAndBlocked ? DateMode.SpecificDateAndBlocked : DateMode.SpecificDate);
                        _lastSelectedValidityStartTime = productOperation.ValidityStartDate.TimeOfDay;
                        // The time mode is `Now` for a tomorrow start at midnight, or when the
                        // stored time of day is within one minute of the current time. For
                        // example, at 10:00:30 a start of 10:00:00 differs by 0.5 minutes, which
                        // gives `Now`. Only times of day are compared, so a specific date at the
                        // current clock time also counts as `Now`.
                        if (((_dateMode == DateMode.Tomorrow || _dateMode == DateMode.TomorrowAndBlocked) && _lastSelectedValidityStartTime == TimeSpan.Zero) || Math.Abs((DateTime.Now.TimeOfDay - _lastSelectedValidityStartTime).TotalMinutes) < 1)
                            _timeMode = TimeMode.Now;
                        else
                            _timeMode = (_timeMode == TimeMode.SpecificTimeAndBlocked ? TimeMode.SpecificTimeAndBlocked : TimeMode.SpecificTime);
                        // `ProximityCard` maps to the `Swatch` modes, and any type not listed
                        // falls back to `Keycard`. A matching blocked mode is kept.
                        switch (productOperation.PreferredIssuingMediaType)
                        {
                            case IssuingMediaTypeEnum.Barcode:
                                _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.BarcodeAndBlocked ? TicketMediumTypeMode.BarcodeAndBlocked : TicketMediumTypeMode.Barcode);
                                break;
                            case IssuingMediaTypeEnum.Keycard:
                                _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.KeycardAndBlocked ? TicketMediumTypeMode.KeycardAndBlocked : TicketMediumTypeMode.Keycard);
                                break;
                            case IssuingMediaTypeEnum.ProximityCard:
                                _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.SwatchAndBlocked ? TicketMediumTypeMode.SwatchAndBlocked : TicketMediumTypeMode.Swatch);
                                break;
                            default:
                                _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.KeycardAndBlocked ? TicketMediumTypeMode.KeycardAndBlocked : TicketMediumTypeMode.Keycard);
                                break;
                        }
                        _currentContext.ProductOperation.PreferredIssuingMediaType = productOperation.PreferredIssuingMediaType;
                        _frontalFeedingMode = productOperation.ForceManualFeed ? (_frontalFeedingMode == FrontalFeedingMode.FrontalFeedingAndBlocked ? FrontalFeedingMode.FrontalFeedingAndBlocked : FrontalFeedingMode.FrontalFeeding) : FrontalFeedingMode.None;
                        _currentContext.ProductOperation.ForceManualFeed = productOperation.ForceManualFeed;
                        // The quantity is copied last and announced, so the bound quantity display
                        // refreshes before `UpdateCurrentOperation` runs.
                        _currentContext.ProductOperation.Quantity = productOperation.Quantity;
                        OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationQuantity"));
                        UpdateCurrentOperation();
                        // The delete runs only after the context has been filled from the
                        // operation, because the row and its `Tag` are gone afterwards.
                        DeleteOperation(operationId);
                    }
                }
            }

            // The outermost call releases the guard and runs at most one deferred refresh of the
            // enabled actions.
            if (continuingCall)
            {
                _waitEnabledActionsRefreshFromUserAction = false;
                if (_refreshEnabledActionsNeeded)
                    UpdateEnabledActions(false);
            }
        }

        /// <summary>
        /// Builds a preview report for a product or payment row. The owning transaction is fetched
        /// only when the row carries a non-empty transaction identifier; otherwise null is passed
        /// to the report service.
        /// </summary>
        public override void ShowOperationDetails(string operationId)
        {
            //interrompere la concatenazione della quantità con il successivo inserimento
            if (_withQuantityConcat)
                _withQuantityConcat = false;

            ReportDocument report = null;
            TransactionView transaction = null;
            var currentOperation = _operations[operationId];
            if (currentOperation != null)
            {
                Cursor = Cursors.WaitCursor;

                if (currentOperation.TransactionIdentifier != null && currentOperation.TransactionIdentifier.Length > 0)
                    transaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, currentOperation.TransactionIdentifier);
                // If the tag is neither a product nor a payment operation, `report` stays null and
                // is still passed to the report window.
                if (currentOperation.Tag is ProductOperationView)
                    report = ProductOperationServiceManager.MyInstance.GetProductReport(_currentContext.Login, _currentContext.Shift, transaction, (ProductOperationView)currentOperation.Tag);
                else if (currentOperation.Tag is PaymentOperationView)
                    report = PaymentOperationServiceManager.MyInstance.GetPaymentReport(_currentContext.Login, _currentContext.Shift, transaction, (PaymentOperationView)currentOperation.Tag);
                HelperClass.ShowReportWindow(_currentContext, this, ReportTypeEnum.Preview, report);

                Cursor = Cursors.Default;
            }
        }

        public override void ShowTransactionDetails(string transactionId)
        {
            ReportDocument report = null;
            // A null or empty id does nothing. A transaction the service does not return shows no
            // window, but the cursor is still reset.
            if (transactionId != null && transactionId.Length > 0)
            {
                Cursor = Cursors.WaitCursor;

                var transaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, transactionId);
                if (transaction != null)
                {
                    report = TransactionServiceManager.MyInstance.GetTransactionReport(_currentContext.Login, _currentContext.Shift, transaction);
                    HelperClass.ShowReportWindow(_currentContext, this, ReportTypeEnum.Preview, report);
                }

                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Only rows tagged with a `ProductOperationView` are handled, and other ids or tags are
        /// ignored. The same outer-call guard as in `EditOperation` decides which call refreshes
        /// the enabled actions.
        /// </summary>
        public override void DeleteOperation(string operationId)
        {
            _withQuantityConcat = false;

            if (!string.IsNullOrEmpty(operationId) && _operations != null && _operations.ContainsKey(operationId) && _operations[operationId] != null)
                if (_operations[operationId].Tag is ProductOperationView)
                {
                    var continuingCall = !_waitEnabledActionsRefreshFromUserAction;
                    if (continuingCall)
                    {
                        _refreshEnabledActionsNeeded = false;
                        _waitEnabledActionsRefreshFromUserAction = true;
                    }
                    // Passing the current transaction id tells `DeleteProductOperationView` that
                    // the operation belongs to the open transaction.
                    DeleteProductOperationView(_currentContext.Transaction.Id, (ProductOperationView)_operations[operationId].Tag, ProductCancellationModeEnum.UseCancellationReasonOrVoid);
                    if (continuingCall)
                    {
                        _waitEnabledActionsRefreshFromUserAction = false;
                        if (_refreshEnabledActionsNeeded)
                            UpdateEnabledActions(false);
                    }
                }
        }

        /// <summary>
        /// Removes or cancels one product operation inside a persistence bracket. An operation from
        /// another transaction first switches the current B2B customer to that transaction's
        /// customer, or clears it when there is none. Removal is used only for the selected row of
        /// the current transaction when the service reports `Remove`; every other case goes through
        /// cancellation with `mode`.
        /// </summary>
        internal void DeleteProductOperationView(string initialTransactionId, ProductOperationView operationToDelete, ProductCancellationModeEnum mode)
        {
            if (operationToDelete == null)
                return;

            var saveCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // Issuing follow-up stays disabled until the bracket closes, so automatic issuing
            // cannot run against half-persisted changes.
            IssuingManager.EnableIssuingFollowUp(false, this);
            var validationView = TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
            HelperClass.ShowValidationViewMessage(this, validationView);
            if (validationView == null || validationView.Value)
            {
                // This customer switch applies only to operations from an earlier transaction, not
                // to the one currently open.
                if (initialTransactionId != _currentContext.Transaction.Id)
                {
                    var transaction = TransactionServiceManager.MyInstance.GetTransaction(_currentContext.Login, initialTransactionId);
                    if (transaction != null && !string.IsNullOrEmpty(transaction.B2BCustomerId))
                    {
                        var b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, transaction.B2BCustomerId);
                        // The result of this check replaces `validationView`, so a rejected
                        // customer stops the deletion below.
                        validationView = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, b2bCustomer);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                        if (validationView == null || validationView.Value)
                            SetCurrent(b2bCustomer, _currentContext, true);
                    }
                    else
                        SetCurrent((B2BCustomerView)null, _currentContext, true);
                }

                if (validationView == null || validationView.Value)
                {
                    // All three conditions must hold. For example, a row of the open transaction
                    // that is not the selected operation is never removed and is cancelled
                    // instead.
                    var mustBeDeleted = (initialTransactionId == _currentContext.Transaction.Id && (SelectedOperation != null) && operationToDelete.Id == SelectedOperation.Identifier);
                    if (mustBeDeleted)
                    {
                        var operationDeletionMode = TransactionServiceManager.MyInstance.GetProductOperationDeletionMode(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, operationToDelete);
                        // A null deletion mode counts as not `Remove`, so it falls through to
                        // cancellation.
                        mustBeDeleted = (operationDeletionMode != null) && operationDeletionMode == ProductOperationDeletionModeEnum.Remove;
                    }
                    if (mustBeDeleted)
                    {
                        //delete
                        validationView = TransactionServiceManager.MyInstance.ValidateRemoveProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, operationToDelete);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                        if (validationView == null || validationView.Value)
                        {
                            validationView = TransactionServiceManager.MyInstance.RemoveProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, operationToDelete);
                            HelperClass.ShowValidationViewMessage(this, validationView);
                        }
                    }
                    else
                    {
                        //cancella cancellazione
                        validationView = TransactionServiceManager.MyInstance.ValidateCancelProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, operationToDelete, mode);
                        HelperClass.ShowValidationViewMessage(this, validationView);
                        if (validationView == null || validationView.Value)
                        {
                            // Cancelling can return follow-up operations that still need
                            // additional data.
                            var cancelledOperations = TransactionServiceManager.MyInstance.CancelProductOperation(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, operationToDelete, mode);
                            if (cancelledOperations != null && cancelledOperations.Length > 0)
                            {
                                var cancelWasClicked = false;
                                // If the user backs out of the additional-data window, the run is
                                // marked as failed, so `EndPersistence` receives false and the
                                // list is not refreshed.
                                HandleAdditionalDataForCancellation(cancelledOperations, out cancelWasClicked);
                                if (cancelWasClicked)
                                    validationView = new ValidationView(false);
                            }
                        }
                    }

                    // After a successful deletion of an order-voucher operation, the current
                    // context operation is switched back to order-voucher mode.
                    if (operationToDelete.OrderVoucher && !_currentContext.ProductOperation.OrderVoucher)
                        if (validationView == null || validationView.Value)
                            _currentContext.ProductOperation.OrderVoucher = true;
                }
            }

            // `EndPersistence` runs on every path after `BeginPersistence`, including when it
            // failed. It receives the overall success flag.
            var validationViewEndPersistence = TransactionServiceManager.MyInstance.EndPersistence(validationView == null || validationView.Value);
            HelperClass.ShowValidationViewMessage(this, validationViewEndPersistence);
            // The list and action pad are refreshed only on success. The B2B customer display is
            // announced only when the customer may have been switched for another transaction.
            if (validationView == null || validationView.Value)
            {
                _showTransactionEnd = false;
                UpdateOperationsToShowWithTransactionData();
                UpdateActionPad();
                if (initialTransactionId != _currentContext.Transaction.Id)
                    OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerInfo"));
            }
            IssuingManager.EnableIssuingFollowUp(true, this);

            Cursor = saveCursor;
        }

        /// <summary>
        /// Finishes the follow-up operations produced by a cancellation through the same
        /// window-or-headless flow as `AddProductOperation`. `cancelWasClicked` is true whenever
        /// the result is not OK. On OK with automatic end of operation, ticket issuing starts for
        /// each cancelled operation in array order.
        /// </summary>
        private void HandleAdditionalDataForCancellation(ProductOperationView[] cancelledOperations, out bool cancelWasClicked)
        {
            // The `using` block disposes the manager before the forced collection below, so its
            // resources can be reclaimed there.
            using (var additionalDataWindowManager = new AdditionalDataWindowManager(_currentContext, cancelledOperations, false))
            {
                if (additionalDataWindowManager.ShowTheWindow())
                {
                    Cursor = Cursors.Default;
                    ShowAdditionalDataWindowManager(additionalDataWindowManager, false);
                    Cursor = Cursors.WaitCursor;
                }
                else
                {
                    additionalDataWindowManager.StandardMessageBoxRequired += AdditionalDataWindowManager_StandardMessageBoxRequired;
                    if (additionalDataWindowManager.FinishProcess(false)) //false: without transaction
                        additionalDataWindowManager.DialogResult = DialogResult.OK;
                    else
                        additionalDataWindowManager.DialogResult = DialogResult.Cancel;
                    additionalDataWindowManager.StandardMessageBoxRequired -= AdditionalDataWindowManager_StandardMessageBoxRequired;
                }
                if (additionalDataWindowManager.DialogResult == DialogResult.OK)
                {
                    cancelWasClicked = false;
                    if (IssuingManager.IsAutomaticEndOfOperation(_currentContext))
                        foreach (var item in cancelledOperations)
                            IssuingManager.StartTicketsIssuing(_currentContext, item);
                }
                else
                    cancelWasClicked = true;
            }
            GC.Collect();
            GC.WaitForPendingFinalizers();
            GC.Collect();
        }

        /// <summary>
        /// Cancels a whole transaction. `cancellationWasCancelled` is true when the transaction is
        /// null, validation fails, the user answers Cancel, or there is nothing to cancel. The
        /// cancel mode starts as full `Cancel` and may be narrowed by the negative-sales prompt and
        /// the payments prompt. The cursor is restored on every return.
        /// </summary>
        internal void CancelTransactionView(TransactionView transactionToCancel, bool askIfCancelPayments, out bool cancellationWasCancelled)
        {
            cancellationWasCancelled = false;
            if (transactionToCancel == null)
            {
                cancellationWasCancelled = true;
                return;
            }

            var saveCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            var validationView = ShiftServiceManager.MyInstance.ValidateCancelTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, transactionToCancel);
            HelperClass.ShowValidationViewMessage(this, validationView);
            if (validationView != null && !validationView.Value)
            {
                cancellationWasCancelled = true;
                Cursor = saveCursor;
                return;
            }

            var cancelMode = TransactionCancellationModeEnum.Cancel;
            // In a simulation login with the negative-sales right, the user chooses: Yes keeps
            // `Cancel`, No switches to cancellation reasons, and Cancel aborts.
            if (_currentContext.Login.LoginMode == LoginModeEnum.SimulationLogin)
            {
                validationView = LoginServiceManager.MyInstance.GetLoginRight(_currentContext.Login, LoginFunctionEnum.NegativeSales);
                if (validationView.Value)
                {
                    var standardMessageBoxEventArgs = new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.AskForNegativeSales), ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.Yes | StandardMessageBoxButtons.No | StandardMessageBoxButtons.Cancel, StandardMessageBoxIcon.Question);
                    OnStandardMessageBoxRequired(standardMessageBoxEventArgs);
                    if (standardMessageBoxEventArgs.Result == StandardMessageBoxButtons.Cancel)
                    {
                        cancellationWasCancelled = true;
                        Cursor = saveCursor;
                        return;
                    }
                    if (standardMessageBoxEventArgs.Result == StandardMessageBoxButtons.No)
                        cancelMode = TransactionCancellationModeEnum.UseCancellationReasons;
                }
            }

            // Narrows the mode by content. With both products and payments, the user is asked, and
            // No keeps the payments by choosing `OnlyOperations`, or
            // `OnlyOperationsAndUseCancellationReasons` if reasons were already chosen. Products
            // alone take that same mapping without asking. Payments alone always take
            // `OnlyOperations`. An empty transaction aborts as cancelled.
            if (askIfCancelPayments)
            {
                var transactionProductOperations = TransactionServiceManager.MyInstance.GetProductOperations(_currentContext.Login, _currentContext.Shift, transactionToCancel);
                var transactionPaymentOperations = TransactionServiceManager.MyInstance.GetPaymentOperations(_currentContext.Login, _currentContext.Shift, transactionToCancel);
                if ((transactionProductOperations != null && transactionProductOperations.Length > 0) && (transactionPaymentOperations != null && transactionPaymentOperations.Length > 0))
                {
                    var standardMessageBoxEventArgs = new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.AskForCancellingTransactionWithPayments), ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.Yes | StandardMessageBoxButtons.No | StandardMessageBoxButtons.Cancel, StandardMessageBoxIcon.Question);
                    OnStandardMessageBoxRequired(standardMessageBoxEventArgs);
                    if (standardMessageBoxEventArgs.Result == StandardMessageBoxButtons.Cancel)
                    {
                        cancellationWasCancelled = true;
                        Cursor = saveCursor;
                        return;
                    }
                    if (standardMessageBoxEventArgs.Result == StandardMessageBoxButtons.No)
                        cancelMode = (cancelMode == TransactionCancellationModeEnum.Cancel ? TransactionCancellationModeEnum.OnlyOperations : TransactionCancellationModeEnum.OnlyOperationsAndUseCancellationReasons);
                }
                else if (transactionProductOperations != null && transactionProductOperations.Length > 0)
                    cancelMode = (cancelMode == TransactionCancellationModeEnum.Cancel ? TransactionCancellationModeEnum.OnlyOperations : TransactionCancellationModeEnum.OnlyOperationsAndUseCancellationReasons);
                else if (transactionPaymentOperations != null && transactionPaymentOperations.Length > 0)
                    cancelMode = TransactionCancellationModeEnum.OnlyOperations;
                else
                {
                    cancellationWasCancelled = true;
                    Cursor = saveCursor;
                    return;
                }
            }

            // The same bracket as in `DeleteProductOperationView`: follow-up is disabled,
            // persistence begins, and the rest runs only if `BeginPersistence` passed.
            IssuingManager.EnableIssuingFollowUp(false, this);
            validationView = TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
            HelperClass.ShowValidationViewMessage(this, validationView);
            if (validationView == null || validationView.Value)
            {
                // The cancelled transaction's B2B customer is made current before the
                // cancellation, or cleared when the transaction has none. A rejected customer
                // stops the cancellation.
                if (!string.IsNullOrEmpty(transactionToCancel.B2BCustomerId))
                {
                    var b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, transactionToCancel.B2BCustomerId);
                    validationView = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, b2bCustomer);
                    HelperClass.ShowValidationViewMessage(this, validationView);
                    if (validationView == null || validationView.Value)
                        SetCurrent(b2bCustomer, _currentContext, true);
                }
                else
                    SetCurrent((B2BCustomerView)null, _currentContext, true);

                if (validationView == null || validationView.Value)
                {
                    // The open transaction is cleared right after the service call and before the
                    // additional-data step, so even if the user backs out there, the display no
                    // longer shows it.
                    var cancelledOperations = ShiftServiceManager.MyInstance.CancelTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, transactionToCancel, cancelMode);
                    _showTransactionEnd = false;
                    ClearTransaction();
                    if (cancelledOperations != null && cancelledOperations.Length > 0)
                    {
                        // The out parameter is reused: backing out of the additional-data window
                        // reports the cancellation as cancelled and marks the run as failed.
                        HandleAdditionalDataForCancellation(cancelledOperations, out cancellationWasCancelled);
                        if (cancellationWasCancelled)
                            validationView = new ValidationView(false);
                    }
                }
            }

            // On failure, the preferred B2B customer is restored into the context, because it may
            // have been replaced above.
            if (validationView != null && !validationView.Value)
                UpdateContextWithPreferredData(PreferredDataEnum.B2BCustomer);
            // As in single deletion, the success flag decides how `EndPersistence` closes the
            // bracket.
            var endPersistenceValidationView = TransactionServiceManager.MyInstance.EndPersistence(validationView == null || validationView.Value);
            HelperClass.ShowValidationViewMessage(this, endPersistenceValidationView);

            IssuingManager.EnableIssuingFollowUp(true, this);

            // When only the operations were cancelled, the transaction still needs to be closed,
            // and that happens only after a successful run.
            if (validationView == null || validationView.Value)
                if (cancelMode == TransactionCancellationModeEnum.OnlyOperations || cancelMode == TransactionCancellationModeEnum.OnlyOperationsAndUseCancellationReasons)
                    EndTransaction();

            // The customer info, operation list and action pad are refreshed on every path that
            // gets past the early returns, whether the run succeeded or failed.
            OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerInfo"));
            UpdateOperationsToShowWithTransactionData();
            UpdateActionPad();

            Cursor = saveCursor;
        }

        /// <summary>
        /// Exit is refused while ticket issuing is still in progress. Otherwise the logout
        /// validation decides, and a null result allows the exit.
        /// </summary>
        private bool CanExitApplicationNow()
        {
            if (!IssuingManager.IsIssuingDone())
                return false;

            var validationView = LogoutServiceManager.MyInstance.ValidateLogout(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
            return (validationView == null) || validationView.Value;
        }

        #endregion [Concrete Mandatory Overridden Methods]
    }
}
