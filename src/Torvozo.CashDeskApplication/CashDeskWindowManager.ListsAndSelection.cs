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
        /// Opens a modal list window for the requested category with the previously chosen entry
        /// preselected. When the cashier confirms, it clears the transaction, makes the choice
        /// current, and records its id.
        /// </summary>
        private void ShowList(ActionInfoView actionInfo)
        {
            Cursor = Cursors.WaitCursor;

            PresentationLayer.IListWindowManager _manager = null;   
            object[] actionObjects = GetObjectsArray(actionInfo);

            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.ActionPadShowB2BCustomerList:
                    _manager = new B2BCustomerListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<B2BCustomerView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowB2CCustomerList:
                    _manager = new B2CCustomerListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<B2CCustomerView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowCatalogList:
                    _manager = new CatalogListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<CatalogView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowPriceCategoryList:
                    _manager = new PriceCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<PriceCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowProductCategoryList:
                    _manager = new ProductCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ProductCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowConsumerCategoryList:
                    _manager = new ConsumerCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ConsumerCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowValidityCategoryList:
                    _manager = new ValidityCategoryListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ValidityCategoryView>.FromArray(actionObjects));
                    break;
                case ActionPadActionEnum.ActionPadShowPassProductList:
                // All product-type list actions share one product list window. The action decides
                // only which objects are supplied.
                case ActionPadActionEnum.ActionPadShowAddOnProductList:
                case ActionPadActionEnum.ActionPadShowDiscountProductList:
                case ActionPadActionEnum.ActionPadShowCreditProductList:
                case ActionPadActionEnum.ActionPadShowDepositProductList:
                    _manager = new ProductListWindowManager(_currentContext.Login.GetServicesLogin(), HelperClass.ConvertArray<ProductView>.FromArray(actionObjects));
                    break;
            }

            // Actions that are not list actions create no manager, so nothing is shown or disposed
            // for them.
            if (_manager != null)
            {
                // Preselection matches the remembered id against the Id of each supported view
                // type. With no match, SelectedObject is set to null rather than left as the
                // manager's default.
                string _lastSelectedId = this.GetLastSelectedId(actionInfo); 
                if (_lastSelectedId != null && _manager != null && _manager.Objects != null)
                {
                    object _selectedObject = null;
                    for (int i = 0; i < _manager.Objects.GetLength(0); i++)
                    {
                        if (((_manager.Objects[i] is B2BCustomerView && ((B2BCustomerView)_manager.Objects[i]).Id == _lastSelectedId) ||
                            (_manager.Objects[i] is B2CCustomerView && ((B2CCustomerView)_manager.Objects[i]).Id == _lastSelectedId) ||
                            (_manager.Objects[i] is CatalogView && ((CatalogView)_manager.Objects[i]).Id == _lastSelectedId) ||
                            (_manager.Objects[i] is PriceCategoryView && ((PriceCategoryView)_manager.Objects[i]).Id == _lastSelectedId) ||
                            (_manager.Objects[i] is ProductCategoryView && ((ProductCategoryView)_manager.Objects[i]).Id == _lastSelectedId) ||
                            (_manager.Objects[i] is ConsumerCategoryView && ((ConsumerCategoryView)_manager.Objects[i]).Id == _lastSelectedId) ||
                            (_manager.Objects[i] is ValidityCategoryView && ((ValidityCategoryView)_manager.Objects[i]).Id == _lastSelectedId) ||
                            (_manager.Objects[i] is ProductView && ((ProductView)_manager.Objects[i]).Id == _lastSelectedId)))
                        {
                            _selectedObject = _manager.Objects[i];
                            break;
                        }
                    }
                    _manager.SelectedObject = _selectedObject;
                }

                // The secondary window is shown modally by the handler. DialogResult is read only
                // after it returns.
                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(_manager, null));
                Cursor = Cursors.WaitCursor;

                if (_manager.DialogResult == System.Windows.Forms.DialogResult.OK)
                {
                    // Confirming any list choice first clears the transaction, so every selection
                    // made here starts from an empty transaction.
                    ClearTransaction();

                    switch (actionInfo.Action)
                    {
                        case ActionPadActionEnum.ActionPadShowB2BCustomerList:
                            SetCurrent((B2BCustomerView)_manager.SelectedObject, _currentContext, true);
                            // For B2B the stored id comes from the field set by SetCurrent, and is
                            // an empty string when none is set. Other categories read the id back
                            // from the product operation, so SetCurrent must run first.
                            SetLastSelectedId(actionInfo, _b2bCustomer != null ?  _b2bCustomer.Id : String.Empty);
                            break;
                        case ActionPadActionEnum.ActionPadShowB2CCustomerList:
                            SetCurrent((B2CCustomerView)_manager.SelectedObject);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.B2CCustomerId);
                            break;
                        case ActionPadActionEnum.ActionPadShowCatalogList:
                            SetCurrent((CatalogView)_manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.CatalogId);
                            break;
                        case ActionPadActionEnum.ActionPadShowPriceCategoryList:
                            SetCurrent((PriceCategoryView)_manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.PriceCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowProductCategoryList:
                            SetCurrent((ProductCategoryView)_manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ProductCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowConsumerCategoryList:
                            SetCurrent((ConsumerCategoryView)_manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ConsumerCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowValidityCategoryList:
                            SetCurrent((ValidityCategoryView)_manager.SelectedObject, true);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ValidityCategoryId);
                            break;
                        case ActionPadActionEnum.ActionPadShowPassProductList:
                        case ActionPadActionEnum.ActionPadShowAddOnProductList:
                        case ActionPadActionEnum.ActionPadShowDiscountProductList:
                        case ActionPadActionEnum.ActionPadShowCreditProductList:
                        case ActionPadActionEnum.ActionPadShowDepositProductList:
                            // The product SetCurrent overload takes no flag, unlike the category
                            // overloads, which pass true.
                            SetCurrent((ProductView)_manager.SelectedObject);
                            SetLastSelectedId(actionInfo, _currentContext.ProductOperation.ProductId);
                            break;
                    }
                }
                // The manager is disposed whether or not the dialog was confirmed.
                _manager.Dispose();
            }
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Fills the cash-desk pad with the objects for the requested category. Each button is
        /// bound to the matching select action, which SelectObject later handles.
        /// </summary>
        private void ShowActionPad(ActionInfoView actionInfo)
        {            
            Cursor = Cursors.WaitCursor;
            ActionPadActionEnum _referenceAction = ActionPadActionEnum.NotKnown;

            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.ActionPadShowB2BCustomerActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectB2BCustomerAction;

                    //Remove the empty id if b2c can be changed afterward
                    if (actionInfo.ReferenceIds != null)
                    {
                        ValidationView b2cChangeRight = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.B2CCustomerChangeAfterward);

                        if (b2cChangeRight != null && b2cChangeRight.Value)
                        {
                            List<String> _idList = new List<String>(actionInfo.ReferenceIds);
                            // Remove deletes one occurrence per call, so the loop is needed to
                            // strip duplicates of "$NONE$".
                            while (_idList.Contains("$NONE$"))
                                _idList.Remove("$NONE$");
                            actionInfo.ReferenceIds = _idList.ToArray();
                        }
                    }

                    break;
                case ActionPadActionEnum.ActionPadShowB2CCustomerActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectB2CCustomerAction;
                    break;
                case ActionPadActionEnum.ActionPadShowCatalogActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectCatalogAction;
                    // Catalog, category and pass product pads always drop the "$NONE$" entry, so
                    // the pad never offers an empty choice for them.
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> _idList = new List<String>(actionInfo.ReferenceIds);
                        while (_idList.Contains("$NONE$"))
                            _idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = _idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowPriceCategoryActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectPriceCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> _idList = new List<String>(actionInfo.ReferenceIds);
                        while (_idList.Contains("$NONE$"))
                            _idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = _idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowProductCategoryActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectProductCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> _idList = new List<String>(actionInfo.ReferenceIds);
                        while (_idList.Contains("$NONE$"))
                            _idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = _idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowConsumerCategoryActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectConsumerCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> _idList = new List<String>(actionInfo.ReferenceIds);
                        while (_idList.Contains("$NONE$"))
                            _idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = _idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowValidityCategoryActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectValidityCategoryAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> _idList = new List<String>(actionInfo.ReferenceIds);
                        while (_idList.Contains("$NONE$"))
                            _idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = _idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowPassProductActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectProductAction;
                    if (actionInfo.ReferenceIds != null)
                    {
                        List<String> _idList = new List<String>(actionInfo.ReferenceIds);
                        while (_idList.Contains("$NONE$"))
                            _idList.Remove("$NONE$");
                        actionInfo.ReferenceIds = _idList.ToArray();
                    }
                    break;
                case ActionPadActionEnum.ActionPadShowAddOnProductActions:
                case ActionPadActionEnum.ActionPadShowDiscountProductActions:
                case ActionPadActionEnum.ActionPadShowCreditProductActions:
                case ActionPadActionEnum.ActionPadShowDepositProductActions:
                    _referenceAction = ActionPadActionEnum.ActionPadSelectProductAction;
                    // Add-on, discount, credit and deposit pads take no reference ids. The objects
                    // shown come from GetObjectsArray alone.
                    actionInfo.ReferenceIds = null;
                    break;
            }


            // Unrecognised actions leave the reference action as NotKnown, and no pad is computed.
            // The cursor is still reset.
            if(_referenceAction != ActionPadActionEnum.NotKnown)
            { 
            BaseView[] objects = this.GetObjectsArray(actionInfo);

            // The services login is passed as null when there is no context or login, so the pad
            // computes without it rather than throwing.
            HelperClass.ComputesActionPad(_currentContext != null && _currentContext.Login != null ? _currentContext.Login.GetServicesLogin() : null, HelperClass.ActionPadTypeToComputeEnum.BigSizeActionPad, objects,
                _referenceAction, this.CashDeskPad, true);
            }
            

            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Applies a choice made on an action pad. It looks up the referenced object, validates it
        /// against the current shift, transaction and product operation, and falls back or clears
        /// on rejection. It then makes the result current and remembers its id for the next list or
        /// pad.
        /// </summary>
        private void SelectObject(ActionInfoView actionInfo)
        {
            // Only the first reference id is ever used. A missing or empty id list, or no current
            // context, leaves the selection unchanged and skips the cursor change.
            if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0 || _currentContext == null)
                return;

            Cursor = Cursors.WaitCursor;

            switch (actionInfo.Action)
            {
                case ActionPadActionEnum.ActionPadSelectB2BCustomerAction:
                    #region b2b
                    B2BCustomerView _b2bCustomer = null;
                    // A first reference id of "$NONE$" skips the lookup. The object stays null,
                    // and the selection is cleared through SetCurrent below.
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_b2bCustomer != null)
                    {
                        ValidationView _validationView = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(_currentContext.Login,
                            _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _b2bCustomer);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        // If validation fails, the previously selected customer is restored when
                        // it exists and differs from the rejected one. Otherwise the selection is
                        // cleared, including when the rejected id equals the current one. The
                        // message is shown before this decision, whether validation passed or
                        // failed.
                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._b2bCustomer != null && _b2bCustomer.Id != this._b2bCustomer.Id)
                                _b2bCustomer = this._b2bCustomer;
                            else
                                _b2bCustomer = null;
                        }
                    }

                    SetCurrent(_b2bCustomer, _currentContext, true);
                    // The last selected id is stored as an empty string, never null, when nothing
                    // is selected.
                    SetLastSelectedId(actionInfo, _b2bCustomer != null && !String.IsNullOrEmpty(_b2bCustomer.Id) ? _b2bCustomer.Id : String.Empty);
                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectB2CCustomerAction:
                    #region b2c
                    B2CCustomerView _b2cCustomer = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _b2cCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_b2cCustomer != null)
                    {
                        ValidationView _validationView = B2CCustomerServiceManager.MyInstance.ValidateB2CCustomer(_currentContext.Login,
                            _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _b2cCustomer);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._b2cCustomer != null && _b2cCustomer.Id != this._b2cCustomer.Id)
                                _b2cCustomer = this._b2cCustomer;
                            else
                                _b2cCustomer = null;
                        }
                    }

                    #region capture card
                    // A captured card is linked only when a customer remains selected after
                    // validation. Every step runs inside one BeginPersistence/EndPersistence
                    // bracket, so the transaction update and the product-operation update succeed
                    // or fail together.
                    if (!String.IsNullOrEmpty(_capturedCardId) && _b2cCustomer != null)
                    {
                        DataCarrierView _captureCarrier = new DataCarrierView(_capturedCardId, String.Empty);


                        // A null ValidationView counts as success throughout this block. Only an
                        // explicit false Value stops the later steps.
                        ValidationView _validationView = TransactionServiceManager.MyInstance.BeginPersistence( _currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView == null || _validationView.Value)
                        {
                            _validationView = DataCarrierServiceManager.MyInstance.UpdateTransactionFromDataCarrier(_currentContext.Login,
                                _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _captureCarrier);

                            Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);
                            // The transaction image is refreshed right after the transaction
                            // update, before the product-operation update that follows.
                            this.OnPropertyChanged(new PropertyChangedEventArgs("TransactionImage"));

                            // The carrier id is translated only if the update actually adopted the
                            // captured card's id. An empty or different id means the transaction
                            // kept another carrier, and translating would act on the wrong one.
                            if (!String.IsNullOrEmpty(_currentContext.Transaction.DataCarrierId) && _currentContext.Transaction.DataCarrierId == _captureCarrier.Id)
                                DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(_currentContext.Login,
                                         _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _currentContext.Transaction.DataCarrierId);
                        }

                        // This reads the result of the last step that ran. So the product
                        // operation is updated only if both BeginPersistence and the transaction
                        // update passed.
                        if (_validationView == null || _validationView.Value)
                        {
                            _validationView = DataCarrierServiceManager.MyInstance.UpdateProductOperationFromDataCarrier(_currentContext.Login,
                                _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _captureCarrier);

                            Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                            if (!String.IsNullOrEmpty(_currentContext.ProductOperation.DataCarrierId) && _currentContext.ProductOperation.DataCarrierId == _captureCarrier.Id)
                                DataCarrierServiceManager.MyInstance.TranslateDataCarrierId(_currentContext.Login,
                                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _currentContext.ProductOperation.DataCarrierId);
                        }
                        // EndPersistence receives whether every step in the chain succeeded. It is
                        // always called once BeginPersistence was attempted, so the bracket is
                        // closed even after a failure.
                        _validationView = TransactionServiceManager.MyInstance.EndPersistence( _validationView == null || _validationView.Value);
                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);
                        
                    }
                    #endregion capture card


                    SetCurrent(_b2cCustomer);
                    SetLastSelectedId(actionInfo, _b2cCustomer != null && !String.IsNullOrEmpty(_b2cCustomer.Id) ? _b2cCustomer.Id : String.Empty);
                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectCatalogAction:
                    #region catalog
                    CatalogView _catalog = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _catalog = ProductOperationServiceManager.MyInstance.GetCatalog(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_catalog != null)
                    {
                        ValidationView _validationView = ProductOperationServiceManager.MyInstance.ValidateCatalog(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, _catalog);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._catalog != null && _catalog.Id != this._catalog.Id)
                                _catalog = this._catalog;
                            else
                                _catalog = null;
                        }
                    }

                    SetCurrent(_catalog, true);
                    SetLastSelectedId(actionInfo, _catalog != null && !String.IsNullOrEmpty(_catalog.Id) ? _catalog.Id : String.Empty);

                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectPriceCategoryAction:
                    #region pricecategory
                    PriceCategoryView _priceCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _priceCategoryView = ProductOperationServiceManager.MyInstance.GetPriceCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_priceCategoryView != null)
                    {
                        ValidationView _validationView = ProductOperationServiceManager.MyInstance.ValidatePriceCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, _priceCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._priceCategory != null && _priceCategoryView.Id != this._priceCategory.Id)
                                _priceCategoryView = this._priceCategory;
                            else
                                _priceCategoryView = null;
                        }
                    }

                    SetCurrent(_priceCategoryView, true);
                    SetLastSelectedId(actionInfo, _priceCategoryView != null && !String.IsNullOrEmpty(_priceCategoryView.Id) ? _priceCategoryView.Id : String.Empty);

                    // Changing the price category refreshes the preferred date, because the
                    // context's date-dependent data follows the price category.
                    UpdateContextWithPreferredData(PreferredDataEnum.Date);

                    #endregion
                    break;
                case ActionPadActionEnum.ActionPadSelectProductCategoryAction:
                    #region productcategory
                    ProductCategoryView _productCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _productCategoryView = ProductOperationServiceManager.MyInstance.GetProductCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_productCategoryView != null)
                    {
                        ValidationView _validationView = ProductOperationServiceManager.MyInstance.ValidateProductCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, _productCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._productCategory != null && _productCategoryView.Id != this._productCategory.Id)
                                _productCategoryView = this._productCategory;
                            else
                                _productCategoryView = null;
                        }
                    }

                    SetCurrent(_productCategoryView, true);
                    SetLastSelectedId(actionInfo, _productCategoryView != null && !String.IsNullOrEmpty(_productCategoryView.Id) ? _productCategoryView.Id : String.Empty);

                    // Changing the product category can leave no single product that fits the
                    // current choices. If so, the dependent categories are cleared in stages,
                    // re-querying after each stage.
                    ProductView[] _selectableProducts = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login,
                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductTypeFilterEnum.Single);

                    // First stage: clear only the consumer category and let preferred data and the
                    // product derivation refill it. If products now exist, the validity category
                    // is kept.
                    if (_selectableProducts == null || _selectableProducts.Length == 0)
                    {
                        //clear consumercategory
                        SetCurrent((ConsumerCategoryView)null, false);
                        // SetCurrent is called with false here, unlike the user-driven selection
                        // above. Preferred data then fills the cleared category before products
                        // are derived again.
                        UpdateContextWithPreferredData(PreferredDataEnum.ConsumerCategory);
                        UpdateProductFromCategories();

                        _selectableProducts = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login,
                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductTypeFilterEnum.Single);

                        // Second stage: nothing fits even without a consumer category, so the
                        // validity category is cleared too and both are refilled from preferred
                        // data. There is no further fallback, so the product list may still be
                        // empty here.
                        if (_selectableProducts == null || _selectableProducts.Length == 0)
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
                    ValidityCategoryView _validityCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _validityCategoryView = ProductOperationServiceManager.MyInstance.GetValidityCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_validityCategoryView != null)
                    {
                        ValidationView _validationView = ProductOperationServiceManager.MyInstance.ValidateValidityCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, _validityCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._validityCategory != null && _validityCategoryView.Id != this._validityCategory.Id)
                                _validityCategoryView = this._validityCategory;
                            else
                                _validityCategoryView = null;
                        }
                    }

                    SetCurrent(_validityCategoryView, true);
                    SetLastSelectedId(actionInfo, _validityCategoryView != null && !String.IsNullOrEmpty(_validityCategoryView.Id) ? _validityCategoryView.Id : String.Empty);


                    // After a validity change, only the consumer category is cleared and refilled
                    // when no single product fits. The product category is never touched from this
                    // branch.
                    _selectableProducts = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login,
                        _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductTypeFilterEnum.Single);

                    if (_selectableProducts == null || _selectableProducts.Length == 0)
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
                    ConsumerCategoryView _consumerCategoryView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _consumerCategoryView = ProductOperationServiceManager.MyInstance.GetConsumerCategory(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_consumerCategoryView != null)
                    {
                        ValidationView _validationView = ProductOperationServiceManager.MyInstance.ValidateConsumerCategory(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, _consumerCategoryView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._consumerCategory != null && _consumerCategoryView.Id != this._consumerCategory.Id)
                                _consumerCategoryView = this._consumerCategory;
                            else
                                _consumerCategoryView = null;
                        }
                    }

                    SetCurrent(_consumerCategoryView, true);
                    SetLastSelectedId(actionInfo, _consumerCategoryView != null && !String.IsNullOrEmpty(_consumerCategoryView.Id) ? _consumerCategoryView.Id : String.Empty);
                    #endregion consumercategory
                    break;
                case ActionPadActionEnum.ActionPadSelectProductAction:
                    #region product
                    ProductView _productView = null;
                    if (actionInfo.ReferenceIds[0] != "$NONE$")
                        _productView = ProductOperationServiceManager.MyInstance.GetProduct(_currentContext.Login, actionInfo.ReferenceIds[0]);

                    if (_productView != null)
                    {
                        ValidationView _validationView = ProductOperationServiceManager.MyInstance.ValidateProduct(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, _currentContext.ProductOperation, _productView);

                        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, _validationView);

                        if (_validationView != null && !_validationView.Value)
                        {
                            if (this._product != null && _productView.Id != this._product.Id)
                                _productView = this._product;
                            else
                                _productView = null;
                        }
                    }

                    SetCurrent(_productView);
                    SetLastSelectedId(actionInfo, _productView != null && !String.IsNullOrEmpty(_productView.Id) ? _productView.Id : String.Empty);
                    #endregion product
                    break;
            }
            Cursor = Cursors.Default;
        }

        #endregion Private Members
    }
}
