/*
 * Lets the cashier pick a customer, catalog, price category, product, order or transaction in an
 * object pad window, and turns the pick into a follow-up action run through DoAction. It also
 * links an order to the current transaction or ends it, and asks whether an invoice should be
 * mailed or printed. Every step reads the login, shift, transaction and product operation from
 * _currentContext. The order fields (_capturingOrder, _capturedCardId, _showTransactionEnd,
 * _invoiceReports, _endOrderTransactionLabel) are changed here and read by other members of the
 * class. Each change to an order follows the same sequence: BeginPersistence, then one order
 * update that runs only if that begin succeeded, then EndPersistence with the combined result.
 */
namespace Torvozo.CashDeskApplication
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;

    using Torvozo.Application;
    using Torvozo.CashDeskPresentationLayer;
    using Torvozo.CashDeskServices;
    using Torvozo.ConfiguratorApplication;
    using Torvozo.CRMApplication;
    using Torvozo.Internationalization;
    using Torvozo.PresentationLayer;
    using Torvozo.Services;

    using TorvoZo.Resources;
    using TorvoZo.Windows.Forms;

    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        #region Methods

        /// <summary>
        /// Opens the object pad for the action and runs the action that selects the chosen object
        /// (or ends the capture of the chosen order). Returns true only when the dialog ended with
        /// OK. It does nothing without a current context.
        /// </summary>
        private bool ShowObjectPadWindow(ActionInfoView actionInfo)
        {
            // Every branch below reads the login and the transaction from the context, so the
            // method returns false before it touches the cursor.
            if (_currentContext == null)
            {
                return false;
            }

            // The wait cursor stays on through the service calls and the dialog. The end of the
            // method sets it back to Default, not to a saved value.
            Cursor = Cursors.WaitCursor;
            ActionPadActionEnum action = actionInfo.Action;
            // This becomes true only when the dialog ends with OK, and it is the value the method
            // returns.
            bool refresh = false;
            // The manager stays null for Quote, WorkOrder, Reservation, any action without a case,
            // and Family when no family is found. A null manager shows no window, and the method
            // returns false.
            IObjectPadWindowManager windowManager = null;

            switch (action)
            {
                case ActionPadActionEnum.New_B2BCustomer:
                    // This stays null when the service returns null or an empty array, and the
                    // limited pad then receives null. A filter that matches nothing instead gives
                    // an empty array.
                    string[] b2bIds = null;
                    B2BCustomerView[] b2bs = B2BCustomerServiceManager.MyInstance.GetB2BCustomers(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if ((b2bs != null) && (b2bs.Length > 0))
                    {
                        List<string> ids = new List<string>();
                        // When the action carries reference ids, a customer is kept only if its Id
                        // is among them, and the order of the service list is kept. For example,
                        // service A,B,C with references C,A gives A,C. A reference listed twice
                        // adds the same id twice.
                        if ((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length > 0))
                        {
                            foreach (B2BCustomerView item in b2bs)
                            {
                                foreach (string itemId in actionInfo.ReferenceIds)
                                {
                                    if (itemId == item.Id)
                                    {
                                        ids.Add(item.Id);
                                    }
                                }
                            }
                        }
                        else
                        {
                            foreach (B2BCustomerView item in b2bs)
                            {
                                ids.Add(item.Id);
                            }
                        }

                        b2bIds = ids.ToArray();
                    }

                    windowManager = new LimitedB2BCustomerObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), b2bIds);
                    break;
                case ActionPadActionEnum.New_B2CCustomer:
                    windowManager = new Torvozo.CRMApplication.B2CCustomerObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), true);
                    break;
                case ActionPadActionEnum.New_Family:
                    // The family pad opens only when the product operation has a B2C customer
                    // whose record has a family id. In any other case nothing is shown.
                    if ((_currentContext.ProductOperation != null) && !string.IsNullOrEmpty(_currentContext.ProductOperation.B2CCustomerId))
                    {
                        B2CCustomerView b2c = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, _currentContext.ProductOperation.B2CCustomerId);
                        if ((b2c != null) && !string.IsNullOrEmpty(b2c.FamilyId))
                        {
                            windowManager = new B2CFamilyMembersObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), b2c.FamilyId);
                        }
                    }

                    break;
                case ActionPadActionEnum.New_Catalog:
                    string[] catalogIds = null;
                    // Catalogs skip null entries, and the action's reference ids do not filter
                    // them.
                    CatalogView[] catalogs = ProductOperationServiceManager.MyInstance.GetCatalogs(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if ((catalogs != null) && (catalogs.Length > 0))
                    {
                        List<string> ids = new List<string>();
                        foreach (CatalogView item in catalogs)
                        {
                            if (item != null)
                            {
                                ids.Add(item.Id);
                            }
                        }

                        catalogIds = ids.ToArray();
                    }

                    windowManager = new LimitedCatalogObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), catalogIds);
                    break;
                case ActionPadActionEnum.New_Quote:
                case ActionPadActionEnum.New_WorkOrder:
                case ActionPadActionEnum.New_Reservation:
                    // These actions open no pad here, so the method ends without running a
                    // follow-up action.
                    windowManager = null;
                    break;
                case ActionPadActionEnum.New_PriceCategory:
                    string[] priceCategoryIds = null;
                    // Unlike customers and products, price categories drop null and disabled
                    // entries in both branches.
                    PriceCategoryView[] priceCategories = ProductOperationServiceManager.MyInstance.GetPriceCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if ((priceCategories != null) && (priceCategories.Length > 0))
                    {
                        List<string> ids = new List<string>();
                        // Example: P1 enabled, P2 disabled, references P2,P1 gives only P1,
                        // because P2 fails the Enabled test before its id is compared.
                        if ((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length > 0))
                        {
                            foreach (PriceCategoryView item in priceCategories)
                            {
                                foreach (string itemId in actionInfo.ReferenceIds)
                                {
                                    if ((item != null) && item.Enabled)
                                    {
                                        if (itemId == item.Id)
                                        {
                                            ids.Add(item.Id);
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            foreach (PriceCategoryView item in priceCategories)
                            {
                                if ((item != null) && item.Enabled)
                                {
                                    ids.Add(item.Id);
                                }
                            }
                        }

                        priceCategoryIds = ids.ToArray();
                    }

                    windowManager = new LimitedPriceCategoryObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), priceCategoryIds);

                    break;
                case ActionPadActionEnum.New_Product:
                    string[] productIds = null;
                    ProductView[] products = ProductOperationServiceManager.MyInstance.GetProducts(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if ((products != null) && (products.Length > 0))
                    {
                        List<string> ids = new List<string>();
                        // Products are filtered by the reference ids the same way as B2B
                        // customers.
                        if ((actionInfo.ReferenceIds != null) && (actionInfo.ReferenceIds.Length > 0))
                        {
                            foreach (ProductView item in products)
                            {
                                foreach (string itemId in actionInfo.ReferenceIds)
                                {
                                    if (itemId == item.Id)
                                    {
                                        ids.Add(item.Id);
                                    }
                                }
                            }
                        }
                        else
                        {
                            foreach (ProductView item in products)
                            {
                                ids.Add(item.Id);
                            }
                        }

                        productIds = ids.ToArray();
                    }

                    windowManager = new LimitedProductObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), productIds);
                    break;
                case ActionPadActionEnum.New_EntryLaneProductionProfile:
                case ActionPadActionEnum.New_ExitLaneProductionProfile:
                case ActionPadActionEnum.New_ProducedProduct:
                case ActionPadActionEnum.New_ReloadableProduct:
                    // New_ProducedProduct has no inner case, so its filter stays None. The three
                    // other actions map to their own product type filter.
                    ProductTypeFilterEnum productTypeFilter = ProductTypeFilterEnum.None;
                    switch (action)
                    {
                        case ActionPadActionEnum.New_EntryLaneProductionProfile:
                            productTypeFilter = ProductTypeFilterEnum.EntryLaneProductionProfile;
                            break;
                        case ActionPadActionEnum.New_ExitLaneProductionProfile:
                            productTypeFilter = ProductTypeFilterEnum.ExitLaneProductionProfile;
                            break;
                        case ActionPadActionEnum.New_ReloadableProduct:
                            productTypeFilter = ProductTypeFilterEnum.ReloadableProduct;
                            break;
                    }

                    string[] productByTypesIds = null;
                    // The filter goes to the service. The action's reference ids are not applied
                    // to this list.
                    ProductView[] productByTypes = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, productTypeFilter);
                    if ((productByTypes != null) && (productByTypes.Length > 0))
                    {
                        List<string> ids = new List<string>();
                        foreach (ProductView item in productByTypes)
                        {
                            ids.Add(item.Id);
                        }

                        productByTypesIds = ids.ToArray();
                    }

                    windowManager = new LimitedProductObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), productByTypesIds);
                    break;
                case ActionPadActionEnum.New_Preference:
                    windowManager = new Torvozo.ConfiguratorApplication.PreferenceObjectPadWindowManager(_currentContext.Login.GetServicesLogin());
                    break;
                case ActionPadActionEnum.New_PendingOrder:
                    PreferencesView preferencesView = PreferencesServiceManager.MyInstance.GetPreferences();
                    // A deadline is passed only when it is positive. For example, 90 minutes gives
                    // a TimeSpan of 1 h 30 min. Missing preferences or a value of 0 or less use
                    // the constructor without a deadline.
                    if ((preferencesView != null) && (preferencesView.DeadlineBeforeProductionInMinutes > 0))
                    {
                        windowManager = new PendingOrderObjectPadWindowManager(_currentContext.Login.GetServicesLogin(), new TimeSpan(0, preferencesView.DeadlineBeforeProductionInMinutes, 0));
                    }
                    else
                    {
                        windowManager = new PendingOrderObjectPadWindowManager(_currentContext.Login.GetServicesLogin());
                    }

                    break;
                case ActionPadActionEnum.New_ProducedOrder:
                    windowManager = new Torvozo.CRMApplication.ProducedOrderObjectPadWindowManager(_currentContext.Login.GetServicesLogin());
                    break;
                case ActionPadActionEnum.New_Order:
                    windowManager = new Torvozo.CRMApplication.OrderObjectPadWindowManager(_currentContext.Login.GetServicesLogin());
                    break;
                case ActionPadActionEnum.New_CloseOrders:
                    // If ReadAndSelectOrderOfCardOwner returns null, no pad is shown and the
                    // method returns false.
                    windowManager = ReadAndSelectOrderOfCardOwner();
                    break;
                case ActionPadActionEnum.New_LabelsOrder:
                    windowManager = new LabelsOrderObjectPadWindowManager(_currentContext.Login.GetServicesLogin());
                    break;
                case ActionPadActionEnum.End_Transaction:
                    // The transaction pad receives the whole context and this manager rather than
                    // a services login.
                    windowManager = new TransactionObjectPadWindowManager(_currentContext, this);
                    break;
            }

            bool res = false;
            if (windowManager != null)
            {
                // DialogResult is read as soon as the event returns, so the dialog must have
                // finished by then.
                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager, null));
                // The cursor is set to wait again for the lookups, persistence and follow-up
                // action that come after the dialog.
                Cursor = Cursors.WaitCursor;
                if (windowManager.DialogResult == DialogResult.OK)
                {
                    refresh = true;
                    // Action starts as None. Preference, ProducedOrder, LabelsOrder and
                    // End_Transaction have no mapping below, so they reach DoAction with None.
                    ActionInfoView actionInfoSelected = new ActionInfoView();
                    actionInfoSelected.Action = ActionPadActionEnum.None;
                    switch (action)
                    {
                        case ActionPadActionEnum.New_B2BCustomer:
                            actionInfoSelected.Action = ActionPadActionEnum.ActionPadSelectB2BCustomerAction;
                            break;
                        case ActionPadActionEnum.New_B2CCustomer:
                        case ActionPadActionEnum.New_Family:
                            actionInfoSelected.Action = ActionPadActionEnum.ActionPadSelectB2CCustomerAction;
                            // The captured card is cleared before each customer or family pick, so
                            // an earlier card cannot carry over to this one.
                            _capturedCardId = string.Empty;
                            // The `is` test also matches derived types. With any other manager,
                            // only the generic selected-id step below sets the reference.
                            if (windowManager is B2CCustomerObjectPadWindowManager)
                            {
                                _capturedCardId = ((B2CCustomerObjectPadWindowManager)windowManager).CapturedCardId;
                                // When the captured card resolves to a customer, res is set and
                                // that customer becomes the only reference, so the generic step is
                                // skipped. A card that resolves to null leaves res false, and the
                                // window's selected ids are used instead.
                                if (!string.IsNullOrEmpty(_capturedCardId))
                                {
                                    string b2cCustomerId = CRMApplicationHelper.GetB2CCustomerIdFromCardId(_currentContext.Login.GetServicesLogin(), _capturedCardId);
                                    if (b2cCustomerId != null)
                                    {
                                        res = true;
                                        actionInfoSelected.ReferenceIds = new string[] { b2cCustomerId };
                                    }
                                }

                                string selectedFamilyId = ((B2CCustomerObjectPadWindowManager)windowManager).SelectedFamilyId;
                                // With a family pad and a known current customer, that customer's
                                // family replaces the family the pad reports.
                                if ((_b2cCustomer != null) && (windowManager is B2CFamilyMembersObjectPadWindowManager))
                                {
                                    selectedFamilyId = _b2cCustomer.FamilyId;
                                }

                                // The preferred family is set after every OK pick through this
                                // pad, whatever selectedFamilyId holds, and the validation result
                                // is shown to the user.
                                ValidationView valid = B2CCustomerServiceManager.MyInstance.SetPreferredFamily(_currentContext.Login, null, selectedFamilyId);
                                HelperClass.ShowValidationViewMessage(this, valid);
                            }

                            break;
                        case ActionPadActionEnum.New_Catalog:
                            actionInfoSelected.Action = ActionPadActionEnum.ActionPadSelectCatalogAction;
                            break;
                        case ActionPadActionEnum.New_PriceCategory:
                            actionInfoSelected.Action = ActionPadActionEnum.ActionPadSelectPriceCategoryAction;
                            break;
                        case ActionPadActionEnum.New_Quote:
                            actionInfoSelected.Action = ActionPadActionEnum.Change_Quote;
                            break;
                        case ActionPadActionEnum.New_Reservation:
                            actionInfoSelected.Action = ActionPadActionEnum.Change_Reservation;
                            break;
                        case ActionPadActionEnum.New_WorkOrder:
                            actionInfoSelected.Action = ActionPadActionEnum.Change_WorkOrder;
                            break;
                        case ActionPadActionEnum.New_Order:
                        case ActionPadActionEnum.New_PendingOrder:
                        case ActionPadActionEnum.New_CloseOrders:
                            actionInfoSelected.Action = ActionPadActionEnum.EndCapturingOrder;
                            // _capturingOrder is cleared first. It is set again only when the pad
                            // reports a capturing order id. Setting res skips the generic step, so
                            // the references come only from the lists below.
                            _capturingOrder = null;
                            res = true;
                            object capturingOrderId = null;
                            if (windowManager is Torvozo.CRMApplication.OrderObjectPadWindowManager)
                            {
                                capturingOrderId = ((Torvozo.CRMApplication.OrderObjectPadWindowManager)windowManager).CapturingOrderId;
                            }

                            // The sources are tried in turn: the capturing order id first, then
                            // MassOrderIds, then SelectedIds. For example, no capturing id, empty
                            // MassOrderIds and SelectedIds O1,O2 give references O1,O2. When a
                            // capturing id exists, ReferenceIds is not assigned here.
                            if (capturingOrderId != null)
                            {
                                string capturingOrderIdString = capturingOrderId.ToString();
                                _capturingOrder = OrderServiceManager.MyInstance.GetOrder(_currentContext.Login, capturingOrderIdString);
                            }
                            else
                            {
                                object[] IdsSelected = null;
                                if (windowManager is Torvozo.CRMApplication.OrderObjectPadWindowManager)
                                {
                                    IdsSelected = ((Torvozo.CRMApplication.OrderObjectPadWindowManager)windowManager).MassOrderIds;
                                }

                                if ((IdsSelected == null) || (IdsSelected.Length <= 0))
                                {
                                    IdsSelected = windowManager.SelectedIds;
                                }

                                if ((IdsSelected != null) && (IdsSelected.Length > 0))
                                {
                                    actionInfoSelected.ReferenceIds = new string[IdsSelected.Length];
                                    for (int i = 0; i < IdsSelected.Length; i++)
                                    {
                                        // Each selected id is cast to string. An element that is
                                        // not a string throws InvalidCastException.
                                        actionInfoSelected.ReferenceIds[i] = (string)IdsSelected[i];
                                    }
                                }
                            }

                            break;
                        case ActionPadActionEnum.End_Transaction:
                            // Only when the transaction pad reports cancelled product operations
                            // is the end-of-transaction display turned off and the operations and
                            // action pad refreshed.
                            if ((windowManager is TransactionObjectPadWindowManager) && (((TransactionObjectPadWindowManager)windowManager).CancelProductOperations != null) && (((TransactionObjectPadWindowManager)windowManager).CancelProductOperations.Length > 0))
                            {
                                _showTransactionEnd = false;
                                UpdateOperationsToShowWithTransactionData();
                                UpdateActionPad();
                            }

                            break;
                        case ActionPadActionEnum.New_Product:
                        case ActionPadActionEnum.New_ProducedProduct:
                        case ActionPadActionEnum.New_ReloadableProduct:
                        case ActionPadActionEnum.New_EntryLaneProductionProfile:
                        case ActionPadActionEnum.New_ExitLaneProductionProfile:
                            actionInfoSelected.Action = ActionPadActionEnum.ActionPadSelectProductAction;
                            break;
                    }

                    if (!res)
                    {
                        // Exactly one selected id becomes the reference. Zero or several ids give
                        // a single empty string. For example, a pick of two ids gives the array
                        // containing only "".
                        if ((windowManager.SelectedIds != null) && (windowManager.SelectedIds.Length == 1))
                        {
                            actionInfoSelected.ReferenceIds = new string[] { (string)windowManager.SelectedIds[0] };
                        }
                        else
                        {
                            actionInfoSelected.ReferenceIds = new string[] { string.Empty };
                        }
                    }

                    // The follow-up runs for every OK result, including the ones whose Action is
                    // still None.
                    DoAction(actionInfoSelected, false);
                }
                else if ((action == ActionPadActionEnum.New_Preference) && (windowManager.DialogResult == DialogResult.Cancel))
                {
                    UpdatePreferences();
                }

                // The manager is disposed after both OK and non-OK results, once the follow-up has
                // run.
                windowManager.Dispose();
            }

            Cursor = Cursors.Default;
            return refresh;
        }

        /// <summary>
        /// Links an order to the current transaction, or with a null order ends the order linked
        /// now. Returns false when a customer check or a persistence step fails; a new order is
        /// rejected before the customer and transaction are changed. The cursor is restored on
        /// every exit after it is saved. A new order arriving while another is linked skips
        /// persistence and forces capture mode. Without capture, the order is closed within this
        /// transaction and the transaction end or basket reset follows.
        /// </summary>
        private bool SetCurrent(OrderView order, bool startOrderCapture)
        {
            // This is set only when a new order arrives while another order is already linked. The
            // persistence block below is then skipped.
            bool restartPersistience = false;
            string errMess;
            if (order == null)
            {
                // With a null order and no linked order there is nothing to end, so the method
                // returns true before it changes the cursor.
                if (string.IsNullOrEmpty(_currentContext.Transaction.OrderId))
                {
                    return true;
                }

                startOrderCapture = false;
            }
            else if (!string.IsNullOrEmpty(_currentContext.Transaction.OrderId))
            {
                restartPersistience = true;
                startOrderCapture = true; // when there is an order captured, the new order must also be captured after transaction is closed
            }

            // The saved cursor is restored at every exit after this point.
            Cursor cSaved = Cursor;
            Cursor = Cursors.WaitCursor;

            if (order != null)
            {
                B2CCustomerServiceManager.MyInstance.GetB2CCustomerShortView(_currentContext.Login, order.B2CCustomerId);

                // The short name appears in messages and in the information line. A null view
                // gives an empty name.
                ShortView orderShortView = OrderServiceManager.MyInstance.GetOrderShortView(_currentContext.Login, order.Id);
                B2CCustomerView b2c = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, order.B2CCustomerId);

                if (b2c != null)
                {
                    B2BCustomerView b2b = null;
                    // The order's own B2B customer takes precedence, and the B2C customer's
                    // company is the fallback. For example, an order with an empty B2BCustomerId
                    // uses b2c.B2BCustomerId.
                    if (!string.IsNullOrEmpty(order.B2BCustomerId))
                    {
                        b2b = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, order.B2BCustomerId);
                    }
                    else
                    {
                        b2b = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, b2c.B2BCustomerId);
                    }

                    // A missing B2B customer blocks only when the B2BCustomerMandatory right has
                    // Value true. The service's message is then replaced by the localized text,
                    // and the method returns before any customer is set.
                    if (b2b == null)
                    {
                        ValidationView b2bCustomerIsMandatory = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.B2BCustomerMandatory);
                        if ((b2bCustomerIsMandatory != null) && b2bCustomerIsMandatory.Value)
                        {
                            b2bCustomerIsMandatory = new ValidationView(false, FindMessage(LocalizationEnum.B2BCustomerIsMandatory));
                            HelperClass.ShowValidationViewMessage(this, b2bCustomerIsMandatory);
                            Cursor = cSaved;
                            return false;
                        }
                    }

                    if (b2b != null)
                    {
                        // A found B2B customer is checked against the current shift, transaction
                        // and operation. The message is shown even on success, and a false Value
                        // stops the method.
                        ValidationView valid = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, b2b);
                        HelperClass.ShowValidationViewMessage(this, valid);
                        if ((valid != null) && !valid.Value)
                        {
                            Cursor = cSaved;
                            return false;
                        }
                    }

                    // The B2B customer is set only when the B2C customer was found.
                    SetCurrent(b2b, _currentContext, true);
                }

                // The B2C customer is set from a fresh lookup of the same id, whether or not the
                // first lookup found one.
                SetCurrent(B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, order.B2CCustomerId));

                // EndPersistence runs even after a failed begin, and it receives the combined
                // result. A null ValidationView counts as success. For example, begin succeeds and
                // UpdateShiftFromOrder returns false, so EndPersistence(false) runs and the method
                // returns false.
                if (!restartPersistience)
                {
                    if (startOrderCapture)
                    {
                        // Only in capture mode is the order linked to the transaction, before
                        // persistence begins. It is cleared again below if any step fails.
                        _currentContext.Transaction.OrderId = order.Id;
                    }

                    ValidationView valid1 = TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    HelperClass.ShowValidationViewMessage(this, valid1);
                    bool noError = (valid1 == null) || valid1.Value;
                    if (noError)
                    {
                        ValidationView valid2 = OrderServiceManager.MyInstance.UpdateShiftFromOrder(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, order);
                        errMess = FindMessage(LocalizationEnum.OrderEndLabel) + LocalizedText.Colon + " " + (orderShortView != null ? orderShortView.ShortName : string.Empty);
                        HelperClass.ShowValidationViewMessage(this, valid2, errMess);
                        noError = noError && ((valid2 == null) || valid2.Value);
                    }

                    valid1 = TransactionServiceManager.MyInstance.EndPersistence(noError);
                    HelperClass.ShowValidationViewMessage(this, valid1);
                    noError = noError && ((valid1 == null) || valid1.Value);

                    // The B2B customer change is announced whether persistence succeeded or not.
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("B2BCustomerInfo"));

                    if (!noError)
                    {
                        // On failure the order is unlinked, and the context takes the preferred
                        // B2C data, then the preferred B2B data.
                        _currentContext.Transaction.OrderId = null;
                        UpdateContextWithPreferredData(PreferredDataEnum.B2CCustomer);
                        UpdateContextWithPreferredData(PreferredDataEnum.B2BCustomer);
                        Cursor = cSaved;
                        return false;
                    }
                }

                if (startOrderCapture)
                {
                    // In capture mode the end-of-transaction display is off. The information line
                    // shows the capture label and the order's short name, and the action pad is
                    // rebuilt.
                    _showTransactionEnd = false;
                    string CaptureOrderOrQuote = string.Empty;
                    // The label depends only on the order Id containing "Quote", which is an
                    // ordinal, case-sensitive test. For example, Id "Quote-12" gives the quote
                    // capture text, while "quote-12" gives the order text.
                    if ((order != null) && order.Id.Contains("Quote"))
                    {
                        CaptureOrderOrQuote = FindMessage(LocalizationEnum.QuoteCapture);
                    }
                    else
                    {
                        CaptureOrderOrQuote = FindMessage(LocalizationEnum.OrderCapture);
                    }

                    string orderShortName = orderShortView != null ? orderShortView.ShortName : string.Empty;
                    UpdateInformationData(false, CaptureOrderOrQuote, orderShortName);
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("LightsMode"));

                    UpdateOperationsToShowWithTransactionData();
                    UpdateActionPad();
                }
                else
                {
                    if (b2c != null)
                    {
                        // With a found customer the label restarts at " - " plus the customer
                        // text. Without one, += appends to whatever label was there before.
                        _endOrderTransactionLabel = " - " + b2c.StringRepresentation;
                    }

                    // Example: customer text C1 and short name O7 give " - C1 - " followed by the
                    // order-end text and " (O7)".
                    _endOrderTransactionLabel += " - " + FindMessage(LocalizationEnum.OrderEndLabel) + " (" + (orderShortView != null ? orderShortView.ShortName : string.Empty) + ")";
                    // The invoice reports for ending the transaction are read after the order data
                    // was copied into the shift.
                    _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    _invoiceOnDemand = false;

                    ValidationView valid3 = TransactionServiceManager.MyInstance.IsBasketFiller(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                    if ((valid3 != null) && valid3.Value)
                    {
                        // if basket is closing ticket desk, it will not print ticket end transaction
                        _showTransactionEnd = false;
                        // Every order-closing field is reset, and the action pad is rebuilt
                        // without the end display.
                        _ordersIndex = 0;
                        _ordersQuantity = 0;
                        _endOrderTransactionLabel = null;
                        _ordersToClose = null;
                        _orderPaymentsToClose = null;
                        _closingOrders = false;

                        UpdateOperationsToShowWithTransactionData();
                        UpdateActionPad();
                    }
                    else
                    {
                        _showTransactionEnd = true;
                        // The transaction is stored as the last transaction before the customer is
                        // cleared and ticket issuing starts on the same context.
                        _lastTransaction = _currentContext.Transaction;
                        UpdateOperationsToShowWithTransactionData();
                        SetCurrent((B2CCustomerView)null);
                        IssuingManager.StartTransactionTicketsIssuing(_currentContext, true);

                        UpdateOperationsToShowWithTransactionData();
                        // This flag is set only after issuing has been started.
                        _waitIssuingDoneNewTransaction = true;
                    }
                }
            }
            else
            {
                _showTransactionEnd = false;
                // When an order ends, the invoice reports are read and the linked order is fetched
                // before persistence begins, while OrderId is still set.
                _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                _invoiceOnDemand = false;
                OrderView orderEnded = OrderServiceManager.MyInstance.GetOrder(_currentContext.Login, _currentContext.Transaction.OrderId);

                // print immediat invoice for order capture
                if ((_invoiceReports != null) && (_invoiceReports.Length > 0))
                {
                    foreach (InvoiceReportView invoiceReport in _invoiceReports)
                    {
                        // Each non-null immediate report is printed directly unless it asks for
                        // confirmation. For confirmation, the flag is turned off first, and then
                        // the user either chooses mail or print, or answers a yes/no box.
                        if ((invoiceReport != null) && (invoiceReport.ProductionMode == InvoiceProductionModeEnum.Immediat))
                        {
                            if (invoiceReport.WithConfirmation)
                            {
                                invoiceReport.WithConfirmation = false;
                                if (OrderServiceManager.MyInstance.IsQuoteAndMailable(_currentContext.Login, orderEnded).Value)
                                {
                                    bool withMail = false;
                                    // A cancelled choice produces no invoice. Choosing mail
                                    // switches the mode to WhenSynchronized; both choices then
                                    // call the invoice step with true.
                                    if (ChoiceMailOrPrint(out withMail))
                                    {
                                        if (withMail)
                                        {
                                            invoiceReport.ProductionMode = InvoiceProductionModeEnum.WhenSynchronized;
                                        }

                                        DoSingleInvoiceOfTransaction(invoiceReport, _currentContext.Transaction, true);
                                    }
                                }
                                else
                                {
                                    StandardMessageBoxEventArgs args = new StandardMessageBoxEventArgs(FindMessage(LocalizationEnum.OrderInvoicePrinting), ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.YesNo, StandardMessageBoxIcon.Information, FindMessage(LocalizationEnum.ReportInvoiceTitle));
                                    OnStandardMessageBoxRequired(args);
                                    // Any answer other than Yes skips this invoice.
                                    if (args.Result == StandardMessageBoxButtons.Yes)
                                    {
                                        DoSingleInvoiceOfTransaction(invoiceReport, _currentContext.Transaction, false);
                                    }
                                }
                            }
                            else
                            {
                                DoSingleInvoiceOfTransaction(invoiceReport, _currentContext.Transaction, false);
                            }
                        }
                    }
                }

                // The same begin, update and end sequence copies the shift back into the order.
                // For example, an update that fails makes EndPersistence receive false.
                ValidationView valid1 = TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                HelperClass.ShowValidationViewMessage(this, valid1);

                bool noErr = (valid1 == null) || valid1.Value;

                if (noErr)
                {
                    ValidationView valid2 = OrderServiceManager.MyInstance.UpdateOrderFromShift(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, orderEnded);
                    ShortView orderShortView = OrderServiceManager.MyInstance.GetOrderShortView(_currentContext.Login, _currentContext.Transaction.OrderId);
                    errMess = FindMessage(LocalizationEnum.OrderEndLabel) + LocalizedText.Colon + " " + (orderShortView != null ? orderShortView.ShortName : string.Empty);
                    HelperClass.ShowValidationViewMessage(this, valid2, errMess);
                    noErr = noErr && ((valid2 == null) || valid2.Value);
                }

                valid1 = TransactionServiceManager.MyInstance.EndPersistence(noErr);
                HelperClass.ShowValidationViewMessage(this, valid1);

                noErr = noErr && ((valid1 == null) || valid1.Value);

                // On failure the method returns false with OrderId still set, so the order stays
                // linked to the transaction.
                if (!noErr)
                {
                    Cursor = cSaved;
                    return false;
                }

                // On success the order is unlinked, the context is refreshed from the preferred
                // data, and the information line returns to its default.
                _currentContext.Transaction.OrderId = null;
                UpdateContextWithPreferredData(PreferredDataEnum.B2CCustomer);
                UpdateContextWithPreferredData(PreferredDataEnum.All);
                UpdateCurrentOperation();
                UpdateInformationData(true, null, null);
                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("LightsMode"));

                // The invoice reports are read again after OrderId is cleared, and the display and
                // action pad are rebuilt.
                _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                _invoiceOnDemand = false;
                UpdateOperationsToShowWithTransactionData();
                UpdateActionPad();
            }

            Cursor = cSaved;
            return true;
        }

        /// <summary>
        /// Asks whether an invoice goes by mail or is only printed. It returns false unless the
        /// dialog ends with OK and a list item is chosen; withMail is true only when that item's Id
        /// equals the mail item's Id.
        /// </summary>
        private bool ChoiceMailOrPrint(out bool withMail)
        {
            withMail = false;
            Cursor = Cursors.WaitCursor;
            using (SecondaryWindowManager windowManager = new SecondaryWindowManager())
            {
                windowManager.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Order");
                windowManager.DefinitionImage = (Image)ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Order", 32, 32);
                windowManager.DefinitionText = FindMessage(LocalizationEnum.GlossaryDefinitionForMailOrPrint);
                windowManager.TitleText = FindMessage(LocalizationEnum.SingularTextForMailOrPrint);
                windowManager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
                ListItemView listMail = new ListItemView("Mail", FindMessage(LocalizationEnum.SendByMail));
                ListItemView listPrint = new ListItemView("PrintOnly", FindMessage(LocalizationEnum.PrintOnly));
                ListItemView[] listItemViews = { listMail, listPrint };
                // The attribute gets a new Guid as id on each call, and it offers exactly two
                // items, which are told apart afterwards by Id.
                using (IListDataControlManager listManager = HelperClass.GetListAttributeTypeViewControlManager(new ListAttributeTypeView(Guid.NewGuid().ToString(), null, listPrint, AttributeValueRestrictionsEnum.Mandatory, listItemViews, false, false, null)))
                {
                    using (ControlListData controlList = new ControlListData(listManager))
                    {
                        OnSecondaryWindowRequired(new SecondaryWindowEventArgs(windowManager, controlList));
                        // On a non-OK result, a null value or a value that is not a ListItem,
                        // withMail stays false. The icon and image are disposed before returning.
                        if ((windowManager.DialogResult != DialogResult.OK) || (listManager.Value == null) || !(listManager.Value is ListItem))
                        {
                            windowManager.TitleIcon.Dispose();
                            windowManager.DefinitionImage.Dispose();
                            Cursor = Cursors.Default;
                            return false;
                        }
                        else if (((ListItem)listManager.Value).Id == listMail.Id)
                        {
                            // Only the Id is compared, so any other ListItem counts as print only.
                            withMail = true;
                        }
                    }
                }

                // The icon and image are disposed by hand because the manager does not dispose
                // them here. The cancel return disposes them before it leaves.
                windowManager.TitleIcon.Dispose();
                windowManager.DefinitionImage.Dispose();
                windowManager.Dispose();
            }

            // The cursor is reset to Default, not to the cursor the caller had.
            Cursor = Cursors.Default;
            return true;
        }

        #endregion
    }
}
