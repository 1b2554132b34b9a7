/*
 * Turns action pad actions into changes to the cash desk's current selection of B2B or B2C
 * customer, catalog, price, product, consumer or validity category, and product. ShowList opens a
 * list window as a secondary window, preselects the item last chosen for that action, and on OK
 * clears the transaction and applies the chosen item. ShowActionPad maps a "show actions" request
 * to its matching select action and has the large action pad computed into CashDeskPad.
 * SelectObject handles those select actions: it fetches the object by its first reference id,
 * validates it against the shift, transaction and product operation, and falls back when
 * validation fails. All three methods share _currentContext, the per-action last selected ids, and
 * the wait cursor they set and reset.
 */
namespace Torvozo.CashDeskApplication
{
    using Torvozo.CashDeskPresentationLayer;
    using Torvozo.CashDeskServices;
    using Torvozo.CRMApplication;
    using Torvozo.Application;
    using Torvozo.ConfiguratorApplication;
    using Torvozo.PresentationLayer;
    using Torvozo.Services;
    using TorvoZo.Windows.Forms;
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using System.ComponentModel;

    partial class CashDeskWindowManager : CashDeskPresentationLayer.CashDeskWindowManager
    {
        #region Private Members
        /// <summary>
        /// Builds a list window manager for the action, passes it the action's objects converted to
        /// the matching view type, shows it, and applies the pick. The five product list actions
        /// share one ProductListWindowManager. An action not named in the switch leaves manager
        /// null, so no window opens and only the cursor is reset.
        /// </summary>
        private void ShowList(ActionInfoView actionInfo)
        {
            Cursor = Cursors.WaitCursor;

            PresentationLayer.IListWindowManager manager = null;   
            // The same untyped array feeds every case, and each case converts it to its own view
            // type with HelperClass.ConvertArray.
            object[] actionObjects = GetObjectsArray(actionInfo);

            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.ActionPadShowB2BCustomerList:
                    manager = new B2BCustomerListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<B2BCustomerView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowB2CCustomerList:
                    manager = new B2CCustomerListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<B2CCustomerView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowCatalogList:
                    manager = new CatalogListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<CatalogView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowPriceCategoryList:
                    manager = new PriceCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<PriceCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowProductCategoryList:
                    manager = new ProductCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ProductCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowConsumerCategoryList:
                    manager = new ConsumerCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ConsumerCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowValidityCategoryList:
                    manager = new ValidityCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ValidityCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowPassProductList:
                case ActionPadActionEnum.ActionPadShowAddOnProductList:
                case ActionPadActionEnum.ActionPadShowDiscountProductList:
                case ActionPadActionEnum.ActionPadShowCreditProductList:
                case ActionPadActionEnum.ActionPadShowDepositProductList:
                    manager = new ProductListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ProductView>.FromArray(actionObjects));
                    break;
            }

            if (manager != null)
            {
                // Preselects the remembered item: the loop compares the stored id with the Id of
                // each object for whichever view type it is, and the first match wins. For
                // example, with catalogs "A", "B", "C" and a stored id of "B", index 1 is
                // selected. If nothing matches, SelectedObject is set to null explicitly rather
                // than left as the manager had it.
                string lastSelectedId = this.GetLastSelectedId(actionInfo); 
                if (lastSelectedId != null && manager != null && manager.Objects != null)
                {
                    object selectedObject = null;
                    for (int i = 0; i < manager.Objects.GetLength(0); i++)
                    {
                        if (((manager.Objects[i] is B2BCustomerView && ((B2BCustomerView)manager.Objects[i]).Id == lastSelectedId) ||
                            (manager.Objects[i] is B2CCustomerView && ((B2CCustomerView)manager.Objects[i]).Id == lastSelectedId) ||
                            (manager.Objects[i] is CatalogView && ((CatalogView)manager.Objects[i]).Id == lastSelectedId) ||
                            (manager.Objects[i] is PriceCategoryView && ((PriceCategoryView)manager.Objects[i]).Id == lastSelectedId) ||
                            (manager.Objects[i] is ProductCategoryView && ((ProductCategoryView)manager.Objects[i]).Id == lastSelectedId) ||
                            (manager.Objects[i] is ConsumerCategoryView && ((ConsumerCategoryView)manager.Objects[i]).Id == lastSelectedId) ||
                            (manager.Objects[i] is ValidityCategoryView && ((ValidityCategoryView)manager.Objects[i]).Id == lastSelectedId) ||
                            (manager.Objects[i] is ProductView && ((ProductView)manager.Objects[i]).Id == lastSelectedId)))
                        {
                            selectedObject = manager.Objects[i];
                            break;
                        }
                    }
                    manager.SelectedObject = selectedObject;
                }

                // DialogResult and SelectedObject are read straight after this event returns, so
                // the handler must have finished with the list window by then. The wait cursor is
                // set again for the work that follows.
                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(manager, null));
                Cursor = Cursors.WaitCursor;

                if (manager.DialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    // Runs only on OK, so cancelling the list leaves the transaction and the
                    // current selection as they were.
                    ClearTransaction();

                    switch (actionInfo.Action)
                    {
                        case ActionPadActionEnum.ActionPadShowB2BCustomerList:
                            SetCurrent((B2BCustomerView)manager.SelectedObject, _currentContext, true);
                            // The B2B id is taken from _b2bCustomer after SetCurrent, with an
                            // empty string when it is null. The other cases read the id back from
                            // _currentContext.ProductOperation, so the id stored is whatever
                            // SetCurrent left in the context, not necessarily the object picked in
                            // the list.
                            SetLastSelectedId(actionInfo, _b2bCustomer != null ?  _b2bCustomer.Id : String.Empty);
                            break;
                        case ActionPadActionEnum.ActionPadShowB2CCustomerList:
                            SetCurrent((B2CCustomerView)manager.SelectedObject);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.B2CCustomerId);
                            break;
                        case ActionPadActionEnum.ActionPadShowCatalogList:
                            SetCurrent((CatalogView)manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.CatalogId);
                            break;
                        case ActionPadActionEnum.ActionPadShowPriceCategoryList:
                            SetCurrent((PriceCategoryView)manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.PriceCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowProductCategoryList:
                            SetCurrent((ProductCategoryView)manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ProductCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowConsumerCategoryList:
                            SetCurrent((ConsumerCategoryView)manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ConsumerCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowValidityCategoryList:
                            SetCurrent((ValidityCategoryView)manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ValidityCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowPassProductList:
                        case ActionPadActionEnum.ActionPadShowAddOnProductList:
                        case ActionPadActionEnum.ActionPadShowDiscountProductList:
                        case ActionPadActionEnum.ActionPadShowCreditProductList:
                        case ActionPadActionEnum.ActionPadShowDepositProductList:
                            SetCurrent((ProductView)manager.SelectedObject);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ProductId);
                            break;
                    }
                }
                // Disposed only after SelectedObject has been read, whether or not the user chose
                // OK.
                manager.Dispose();
            }
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Maps each "show actions" request to the select action that SelectObject handles, adjusts
        /// the reference ids, and then has the large action pad computed. In most cases every
        /// "$NONE$" entry is removed from the ids. B2B customers lose that entry only when the
        /// change-afterward right is granted, B2C customers keep their ids unchanged, and add-on,
        /// discount, credit and deposit products have their ids dropped entirely. An unmatched
        /// action leaves referenceAction NotKnown, and no pad is computed.
        /// </summary>
        private void ShowActionPad(ActionInfoView actionInfo)
        {            
            Cursor = Cursors.WaitCursor;
            ActionPadActionEnum referenceAction = ActionPadActionEnum.NotKnown;

            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.ActionPadShowB2BCustomerActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectB2BCustomerAction;

                    //Remove the empty id if b2c can be changed afterward
                    if (actionInfo.ReferenceIds != null)
                    {
                        // The "$NONE$" entries are removed only when this right comes back
                        // non-null with Value true. Otherwise they stay, and that choice remains
                        // on the pad.
                        ValidationView b2cChangeRight = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.B2CCustomerChangeAfterward);

                        if (b2cChangeRight != null && b2cChangeRight.Value)
                        {
                            List<String> idList = new List<String>(actionInfo.ReferenceIds);
                            // List.Remove drops only the first occurrence, so the loop repeats
                            // until none is left. For example, "$NONE$", "7", "$NONE$" becomes
                            // just "7".
                            while (idList.Contains("$NONE$"))
                                idList.Remove("$NONE$");
                            actionInfo.ReferenceIds = idList.ToArray();
                        }
                    }

                    break;
                case ActionPadActionEnum.ActionPadShowB2CCustomerActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectB2CCustomerAction;
                    break;
                case ActionPadActionEnum.ActionPadShowCatalogActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectCatalogAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> idList = new List<String>(actionInfo.ReferenceIds);
                        while (idList.Contains("$NONE$"))
                            idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowPriceCategoryActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectPriceCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> idList = new List<String>(actionInfo.ReferenceIds);
                        while (idList.Contains("$NONE$"))
                            idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowProductCategoryActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectProductCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> idList = new List<String>(actionInfo.ReferenceIds);
                        while (idList.Contains("$NONE$"))
                            idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowConsumerCategoryActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectConsumerCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> idList = new List<String>(actionInfo.ReferenceIds);
                        while (idList.Contains("$NONE$"))
                            idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowValidityCategoryActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectValidityCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> idList = new List<String>(actionInfo.ReferenceIds);
                        while (idList.Contains("$NONE$"))
                            idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowPassProductActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectProductAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> idList = new List<String>(actionInfo.ReferenceIds);
                        while (idList.Contains("$NONE$"))
                            idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowAddOnProductActions:
                case ActionPadActionEnum.ActionPadShowDiscountProductActions:
                case ActionPadActionEnum.ActionPadShowCreditProductActions:
                case ActionPadActionEnum.ActionPadShowDepositProductActions:
                    referenceAction = ActionPadActionEnum.ActionPadSelectProductAction;
                    // These four product kinds get null reference ids instead of a filtered list.
                    // Pass products keep their filtered ids.
                    actionInfo.ReferenceIds = null;
                    break;
            }


            // Login is passed as null when there is no context or login. The objects are rebuilt
            // from actionInfo after its ReferenceIds have been adjusted above, so the filtering
            // affects what the pad shows.
            if(referenceAction != ActionPadActionEnum.NotKnown)
            { 
            BaseView[] objects = this.GetObjectsArray(actionInfo);

            HelperClass.ComputesActionPad(_currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, HelperClass.ActionPadTypeToComputeEnum.BigSizeActionPad, objects,
                referenceAction, this.CashDeskPad, true);
            }
            

            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Applies a pad selection, using only the first reference id. Each case follows the same
        /// pattern: fetch the object unless the id is "$NONE$", validate it, show the validation
        /// message, and on a failed result fall back. Then the case calls SetCurrent and records
        /// the resulting id, or an empty string, as the last selected id. Some cases then adjust
        /// dependent categories.
        /// </summary>
        private void SelectObject(ActionInfoView actionInfo)
        {
            // The early return comes before the cursor is changed, so an empty call leaves the
            // cursor untouched.
            if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0 || _currentContext == null)
                return;

            Cursor = Cursors.WaitCursor;

            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.ActionPadSelectB2BCustomerAction:
                    #region b2b
                    B2BCustomerView b2bCustomer = null;
                    // A first id of "$NONE$" skips the lookup. Null then goes to SetCurrent and an
                    // empty string is stored as the last id.
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (b2bCustomer != null)
                    {
                        ValidationView validationView = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(_currentContext.Login,
                            _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, b2bCustomer);

                        // Called before the Value check, so it runs for accepted and rejected
                        // results alike.
                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        // A null validation counts as accepted. On rejection the previous current
                        // customer is kept if it differs from the rejected one, and otherwise the
                        // result is null. For example, with current id "10": rejecting "12" keeps
                        // "10", but rejecting "10" itself leaves null.
                        if (validationView != null && !validationView.Value)
                        {
                            if (this._b2bCustomer != null && b2bCustomer.Id != this._b2bCustomer.Id)
                                b2bCustomer = this._b2bCustomer;
                            else
                                b2bCustomer = null;
                        }
                    }

                    SetCurrent(b2bCustomer, _currentContext, true);
                    SetLastSelectedId(actionInfo, b2bCustomer != null && !String.IsNullOrEmpty(b2bCustomer.Id) ? b2bCustomer.Id : String.Empty);
                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectB2CCustomerAction:
                    #region b2c
                    B2CCustomerView b2cCustomer = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        b2cCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (b2cCustomer != null)
                    {
                        ValidationView validationView = B2CCustomerServiceManager.MyInstance.ValidateB2CCustomer(_currentContext.Login,
                            _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, b2cCustomer);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView != null && !validationView.Value)
                        {
                            if (this._b2cCustomer != null && b2cCustomer.Id != this._b2cCustomer.Id)
                                b2cCustomer = this._b2cCustomer;
                            else
                                b2cCustomer = null;
                        }
                    }

                    #region capture card
                    // Runs only when a card id has been captured and a customer remains after
                    // validation. The two data carrier updates are wrapped between
                    // BeginPersistence and EndPersistence. validationView carries over from step
                    // to step, so a failed BeginPersistence skips both updates, and a failed
                    // transaction update skips the product operation update.
                    if (!String.IsNullOrEmpty(_capturedCardId) && b2cCustomer != null)
                    {
                        // The carrier view is built from the captured card id and an empty second
                        // argument. Its Id is then compared with the context's DataCarrierId
                        // values below.
                        DataCarrierView captureCarrier = new DataCarrierView(_capturedCardId, String.Empty);


                        ValidationView validationView = TransactionServiceManager.MyInstance.BeginPersistence( _currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView == null || validationView.Value)
                        {
                            validationView = DataCarrierServiceManager.MyInstance.UpdateTransactionFromDataCarrier(_currentContext.Login,
                                _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, captureCarrier);

                            Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
                            // The TransactionImage change is raised after the transaction update,
                            // before the product operation update.
                            this.OnPropertyChanged(new PropertyChangedEventArgs("TransactionImage"));

                            // The id is translated only when the transaction now carries this
                            // captured carrier's Id.
                            if (!String.IsNullOrEmpty(_currentContext.Transaction.DataCarrierId) && _currentContext.Transaction.DataCarrierId == captureCarrier.Id)
                                DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(_currentContext.Login,
                                         _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _currentContext.Transaction.DataCarrierId);
                        }

                        if (validationView == null || validationView.Value)
                        {
                            validationView = DataCarrierServiceManager.MyInstance.UpdateProductOperationFromDataCarrier(_currentContext.Login,
                                _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, captureCarrier);

                            Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                            // This matches the transaction step above, applied to the product
                            // operation's DataCarrierId.
                            if (!String.IsNullOrEmpty(_currentContext.ProductOperation.DataCarrierId) && _currentContext.ProductOperation.DataCarrierId == captureCarrier.Id)
                                DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(_currentContext.Login,
                                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _currentContext.ProductOperation.DataCarrierId);
                        }
                        // The success flag reflects the last step that ran: the product operation
                        // update, the transaction update, or BeginPersistence if that failed.
                        // validationView is then replaced by EndPersistence's own result.
                        validationView = TransactionServiceManager.MyInstance.EndPersistence( validationView == null || validationView.Value);
                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
                        
                    }
                    #endregion capture card


                    // The card updates run before the customer becomes current, whether or not
                    // they succeeded.
                    SetCurrent(b2cCustomer);
                    SetLastSelectedId(actionInfo, b2cCustomer != null && !String.IsNullOrEmpty(b2cCustomer.Id) ? b2cCustomer.Id : String.Empty);
                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectCatalogAction:
                    #region catalog
                    CatalogView catalog = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        catalog = ProductOperationServiceManager.MyInstance.GetCatalog(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (catalog != null)
                    {
                        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateCatalog(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, catalog);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView != null && !validationView.Value)
                        {
                            if (this._catalog != null && catalog.Id != this._catalog.Id)
                                catalog = this._catalog;
                            else
                                catalog = null;
                        }
                    }

                    SetCurrent(catalog, true);
                    SetLastSelectedId(actionInfo, catalog != null && !String.IsNullOrEmpty(catalog.Id) ? catalog.Id : String.Empty);

                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectPriceCategoryAction:
                    #region pricecategory
                    PriceCategoryView priceCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        priceCategoryView = ProductOperationServiceManager.MyInstance.GetPriceCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (priceCategoryView != null)
                    {
                        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidatePriceCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, priceCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView != null && !validationView.Value)
                        {
                            if (this._priceCategory != null && priceCategoryView.Id != this._priceCategory.Id)
                                priceCategoryView = this._priceCategory;
                            else
                                priceCategoryView = null;
                        }
                    }

                    SetCurrent(priceCategoryView, true);
                    SetLastSelectedId(actionInfo, priceCategoryView != null && !String.IsNullOrEmpty(priceCategoryView.Id) ? priceCategoryView.Id : String.Empty);

                    // Only after a price category change are the preferred data for Date applied.
                    UpdateContextWithPreferredData(PreferredDataEnum.Date);

                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectProductCategoryAction:
                    #region productcategory
                    ProductCategoryView productCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        productCategoryView = ProductOperationServiceManager.MyInstance.GetProductCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (productCategoryView != null)
                    {
                        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateProductCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, productCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView != null && !validationView.Value)
                        {
                            if (this._productCategory != null && productCategoryView.Id != this._productCategory.Id)
                                productCategoryView = this._productCategory;
                            else
                                productCategoryView = null;
                        }
                    }

                    SetCurrent(productCategoryView, true);
                    SetLastSelectedId(actionInfo, productCategoryView != null && !String.IsNullOrEmpty(productCategoryView.Id) ? productCategoryView.Id : String.Empty);

                    // Checks whether the new product category still yields single products. If
                    // none, the consumer category is cleared, its preferred value is applied,
                    // products are updated from the categories, and the query is repeated. If
                    // there are still none, the validity category is cleared too and preferred
                    // data for both flags is applied. For example, if the first query returns 0
                    // products and the second returns 3, the validity category stays.
                    ProductView[] selectableProducts = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login,
                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductTypeFilterEnum.Single);

                    if (selectableProducts == null || selectableProducts.Length == 0)
                    {
                        //clear consumercategory
                        SetCurrent((ConsumerCategoryView)null, false);
                        UpdateContextWithPreferredData(PreferredDataEnum.ConsumerCategory);
                        UpdateProductFromCategories();

                        selectableProducts = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login,
                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductTypeFilterEnum.Single);

                        if (selectableProducts == null || selectableProducts.Length == 0)
                        {
                            //also clear validitycategory
                            SetCurrent((ConsumerCategoryView)null, false);
                            SetCurrent((ValidityCategoryView)null, false);
                            UpdateContextWithPreferredData(PreferredDataEnum.ValidityCategory | PreferredDataEnum.ConsumerCategory);
                            UpdateProductFromCategories();
                        }
                    }
                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectValidityCategoryAction:
                    #region validitycategory
                    ValidityCategoryView validityCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        validityCategoryView = ProductOperationServiceManager.MyInstance.GetValidityCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (validityCategoryView != null)
                    {
                        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateValidityCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, validityCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView != null && !validationView.Value)
                        {
                            if (this._validityCategory != null && validityCategoryView.Id != this._validityCategory.Id)
                                validityCategoryView = this._validityCategory;
                            else
                                validityCategoryView = null;
                        }
                    }

                    SetCurrent(validityCategoryView, true);
                    SetLastSelectedId(actionInfo, validityCategoryView != null && !String.IsNullOrEmpty(validityCategoryView.Id) ? validityCategoryView.Id : String.Empty);


                    // selectableProducts is declared in the product category section. Switch
                    // sections share one scope, so it is only assigned here, and moving or
                    // renaming that declaration breaks this case. Unlike the product category
                    // case, there is one fallback level here: only the consumer category is
                    // cleared.
                    selectableProducts = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login,
                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductTypeFilterEnum.Single);

                    if (selectableProducts == null || selectableProducts.Length == 0)
                    {
                        //also clear consumercategory
                        SetCurrent((ConsumerCategoryView)null, false);
                        UpdateContextWithPreferredData(PreferredDataEnum.ConsumerCategory);
                        UpdateProductFromCategories();
                    }

                    #endregion validitycategory
                    break;
                case ActionPadActionEnum.ActionPadSelectConsumerCategoryAction:
                    #region consumercategory
                    ConsumerCategoryView consumerCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        consumerCategoryView = ProductOperationServiceManager.MyInstance.GetConsumerCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (consumerCategoryView != null)
                    {
                        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateConsumerCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, consumerCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView != null && !validationView.Value)
                        {
                            if (this._consumerCategory != null && consumerCategoryView.Id != this._consumerCategory.Id)
                                consumerCategoryView = this._consumerCategory;
                            else
                                consumerCategoryView = null;
                        }
                    }

                    // No product availability check follows a consumer category change.
                    SetCurrent(consumerCategoryView, true);
                    SetLastSelectedId(actionInfo, consumerCategoryView != null && !String.IsNullOrEmpty(consumerCategoryView.Id) ? consumerCategoryView.Id : String.Empty);
                    #endregion consumercategory
                    break;
                case ActionPadActionEnum.ActionPadSelectProductAction:
                    #region product
                    ProductView productView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        productView = ProductOperationServiceManager.MyInstance.GetProduct(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (productView != null)
                    {
                        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateProduct(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, productView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

                        if (validationView != null && !validationView.Value)
                        {
                            if (this._product != null && productView.Id != this._product.Id)
                                productView = this._product;
                            else
                                productView = null;
                        }
                    }

                    // Unlike the category cases, SetCurrent for a product takes no second
                    // argument.
                    SetCurrent(productView);
                    SetLastSelectedId(actionInfo, productView != null && !String.IsNullOrEmpty(productView.Id) ? productView.Id : String.Empty);
                    #endregion product
                    break;
            }
            // This is reached only after the early return check has passed, so it pairs with the
            // wait cursor set above.
            Cursor = Cursors.Default;
        }

        #endregion Private Members
    }
}
