/*
 * Decides whether a single action pad button on the cash desk screen is enabled. It reads the
 * login, shift, transaction and product operation held in _currentContext, plus screen state flags
 * such as _showTransactionEnd, _operationsToDisplay, _b2bEnabled and
 * _actionPadAllowEmptyListOfData. The method first applies gates that every action shares: the pad
 * must be enabled, and no issuing run or order closing may be in progress. It then dispatches on
 * the action type to a rule that mostly asks a service manager singleton for a right, a list or a
 * capability. Rights come back as ValidationView objects, and a missing view means allowed in some
 * cases but denied in others, so each case must be read on its own. Entry and exit are traced
 * inside try/finally when method call tracking is on.
 */
using System;

using System.IO;
using System.Reflection;
using System.Windows.Forms;

using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.CRMApplication;
using Torvozo.ConfiguratorApplication;
using Torvozo.Helpers;
using Torvozo.PresentationLayer;
using Torvozo.Services;

using GCashDeskService;

using TorvoZo.Windows.Forms;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// This class hides all data and logic for the CashDesk main screen
    /// e.g. catalogs, price categories, ... And the logic how to handle the screen related to CR-Devices etc.
    /// </summary>
    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {

        #region Constructor & Destructor

        #endregion

        #region Public methods

        #region DisplayMode

        #endregion

        #region ActionPad


        #endregion

        #endregion

        #region Public fields

        #endregion

        #region Protected methods

        #endregion

        #region Private methods


        /// <summary>
        /// Decides whether one action pad button is enabled. Returns false for a null action and
        /// for every action when the pad itself is disabled. An action with no condition listed in
        /// the switch is enabled.
        /// </summary>
        private Boolean GetActionInfoEnabledValue(ActionInfoView actionInfo)
        {
            // The trace calls read actionInfo.Action only when actionInfo is not null, so a null
            // actionInfo reaches the null check below and returns false.
            if (TraceHelper.UseMethodCallTracking)
            {
                // The action name passed here is the same argument the finally block passes to
                // TraceMethodLeft, so entry and exit records for one button can be matched up.
                TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
            }
            // The try/finally makes the exit trace run for each of the many return statements
            // below, and also when a service call throws; the exception itself still reaches the
            // caller.
            try
            {
                // A disabled pad turns off all of its buttons before any service manager is asked,
                // so no rights or lists are looked up while the pad is off.
                if (actionInfo == null || !CashDeskPad.Enabled)
                {
                    return false;
                }

                // Because && binds tighter than ||, this reads (_showTransactionEnd &&
                // !IsIssuingDone()) || _waitClearIssuingDone || _closingOrders. For example, while
                // the transaction end is shown and issuing has finished, and neither flag is set,
                // the test fails and the switch below decides.
                if (_showTransactionEnd && !IssuingManager.IsIssuingDone() || _waitClearIssuingDone || _closingOrders)
                {
                    // While one of those states holds, every action except DeleteIssuings is
                    // disabled. DeleteIssuings is enabled here without the login mode and issuing
                    // checks that its own switch case applies below.
                    return actionInfo.Action == ActionPadActionEnum.DeleteIssuings;
                }

                // A transaction counts as an order transaction when its OrderId is non-empty. It
                // is computed once because several cases turn off for order transactions: customer
                // change, data carrier device actions, configurator pads, shift closing, order
                // actions and the cash drawer.
                var isOrderTransaction = !String.IsNullOrEmpty(_currentContext.Transaction.OrderId);

                // Each case returns directly, so the order of the labels does not matter; labels
                // stacked without a body share the body of the last one in the group.
                switch (actionInfo.Action)
                {
                    case ActionPadActionEnum.ValidityStartDateCurrentDayAndFollowingFilter:
                        // The shortcut for tomorrow as validity start is enabled only if the date
                        // filter exists, is not a pure DateTime type, is not set to Skip, and
                        // today plus one day lies in [MinValue, MaxValue] inclusive. For example,
                        // with MinValue at today and MaxValue at today plus 30 days it is enabled;
                        // with MaxValue at today it is disabled.
                        DateAttributeTypeView validityStartDateFilter = ProductOperationServiceManager.MyInstance.GetValidityStartDateFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                        return validityStartDateFilter != null
                        && validityStartDateFilter.DateType != DateAttributeTypeEnum.DateTime
                        && validityStartDateFilter.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Skip
                        && DateTime.Today.AddDays(1) >= validityStartDateFilter.MinValue
                        && DateTime.Today.AddDays(1) <= validityStartDateFilter.MaxValue;

                    case ActionPadActionEnum.ValidityStartDateFilter:
                        // These are the same filter tests as the tomorrow shortcut, without the
                        // range check, so a filter whose range excludes tomorrow still enables
                        // this general date picker.
                        DateAttributeTypeView ValidityStartDateFilter = ProductOperationServiceManager.MyInstance.GetValidityStartDateFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                        return ValidityStartDateFilter != null
                        && ValidityStartDateFilter.DateType != DateAttributeTypeEnum.DateTime
                        && ValidityStartDateFilter.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Skip;

                    case ActionPadActionEnum.ValidityStartTimeFilter:
                        // The time filter is rejected when its type is Date, which has no time
                        // part, rather than when it is DateTime as in the date cases.
                        DateAttributeTypeView ValidityStartTimeFilter = ProductOperationServiceManager.MyInstance.GetValidityStartTimeFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                        return ValidityStartTimeFilter != null
                        && ValidityStartTimeFilter.DateType != DateAttributeTypeEnum.Date
                        && ValidityStartTimeFilter.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Skip;

                    case ActionPadActionEnum.OutOfValidityProductsSale:
                        // A null right counts as granted here, so only an explicit false value
                        // disables selling out of validity products.
                        ValidationView validationView = ProductOperationServiceManager.MyInstance.GetProductRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductFunctionEnum.OutOfValidityProductsSale);
                        return validationView == null || validationView.Value;

                    case ActionPadActionEnum.New_B2CCustomer:
                        return CRMApplicationHelper.IsB2CCustomerObjectPadAllowed(_currentContext.Login.GetServicesLogin());
                    case ActionPadActionEnum.New_Family:
                        // Creating a family needs the customer pad right and a current B2C
                        // customer that already carries a non-empty FamilyId; with no customer
                        // loaded the button stays off.
                        return CRMApplicationHelper.IsB2CCustomerObjectPadAllowed(_currentContext.Login.GetServicesLogin()) && _b2cCustomer != null && !string.IsNullOrEmpty(_b2cCustomer.FamilyId);

                    case ActionPadActionEnum.GroupWizardMenu:
                        return CRMApplicationHelper.IsGroupWizardAllowed(_currentContext.Login.GetServicesLogin());

                    case ActionPadActionEnum.B2CCustomerByName:
                    case ActionPadActionEnum.B2CCustomerByCustomerNumber:
                    case ActionPadActionEnum.B2CCustomerByRemoteAuthentication:
                    case ActionPadActionEnum.B2CCustomerChangeAssignement:
                        // The four selection actions share one lookup of the selection right; the
                        // inner switch then adds extra conditions for the assignment change only.
                        bool isB2CCustomerSelectionAllowed = CRMApplicationHelper.IsB2CCustomerSelectionAllowed(_currentContext.Login.GetServicesLogin());
                        switch (actionInfo.Action)
                        {
                            case ActionPadActionEnum.B2CCustomerByName:
                            case ActionPadActionEnum.B2CCustomerByCustomerNumber:
                            case ActionPadActionEnum.B2CCustomerByRemoteAuthentication:
                                return isB2CCustomerSelectionAllowed;
                            case ActionPadActionEnum.B2CCustomerChangeAssignement:
                                // Changing the customer assignment also needs a login that is not
                                // in CashDeskAutomaton mode, a transaction that is not an order
                                // transaction, and a finished issuing run.
                                return isB2CCustomerSelectionAllowed && _currentContext.Login.LoginMode != LoginModeEnum.CashDeskAutomaton && !isOrderTransaction && IssuingManager.IsIssuingDone();
                        }
                        return false;
                    case ActionPadActionEnum.B2BCustomerByNumber:
                        // The button is off when B2B is disabled, or when the current B2C customer
                        // is already linked to a B2B customer through a non-empty B2BCustomerId.
                        if (!_b2bEnabled || (_b2cCustomer != null && !string.IsNullOrEmpty(_b2cCustomer.B2BCustomerId)))
                        {
                            return false;
                        }
                        ValidationView b2bvalidationView = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.B2BCustomerByCustomerNumber);
                        // Either of two rights is enough: the by-number right or the object pad
                        // right. A null view counts as granted, so the button turns off only when
                        // both views exist and hold false.
                        if (b2bvalidationView == null || b2bvalidationView.Value)
                        {
                            return true;
                        }
                        b2bvalidationView = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.B2BCustomerObjectPad);
                        if (b2bvalidationView == null || b2bvalidationView.Value)
                        {
                            return true;
                        }
                        return false;

                    case ActionPadActionEnum.B2BProjectCustomerByNumber:
                        // The project variant applies the same B2B gate as the customer lookup by
                        // number.
                        if (!_b2bEnabled || (_b2cCustomer != null && !string.IsNullOrEmpty(_b2cCustomer.B2BCustomerId)))
                        {
                            return false;
                        }
                        ValidationView b2bprojectvalidationView = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, B2BCustomerFunctionEnum.B2BCustomerByCustomerNumber);
                        // Unlike the customer lookup, only the by-number right is checked; the
                        // object pad right gives no fallback.
                        return b2bprojectvalidationView == null || b2bprojectvalidationView.Value;


                    case ActionPadActionEnum.B2BCustomerByDataCarrierNumber:
                    case ActionPadActionEnum.B2BCustomerByRemoteAuthentication:
                        // A data carrier already set on either the product operation or the
                        // transaction turns off both of these actions.
                        if (!String.IsNullOrEmpty(_currentContext.ProductOperation.DataCarrierId) ||
                            !String.IsNullOrEmpty(_currentContext.Transaction.DataCarrierId))
                        {
                            return false;
                        }
                        ValidationView validationView1 = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift,
                            _currentContext.Transaction, B2BCustomerFunctionEnum.B2BCustomerByCustomerNumber);
                        // Here a null by-number right does not block; only an explicit false value
                        // does. The B2B enabled and linked-customer checks match the lookup by
                        // number.
                        if ((validationView1 != null && !validationView1.Value) || (!_b2bEnabled || (_b2cCustomer != null && !string.IsNullOrEmpty(_b2cCustomer.B2BCustomerId))))
                        {
                            return false;
                        }
                        // Without reference ids, the button needs enough B2B customers in the
                        // list. The threshold is 0 when the administration right is explicitly
                        // denied, otherwise 1. For example, with one customer and the right
                        // denied, 1 > 0 enables it; with the right granted or null, at least two
                        // customers are needed.
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            ValidationView validationViewB2BAdminstration = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, 
                                B2BCustomerFunctionEnum.B2BCustomerAdministration);
                            B2BCustomerView[] b2bCustomerViews = B2BCustomerServiceManager.MyInstance.GetB2BCustomers(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            return b2bCustomerViews != null && b2bCustomerViews.Length > ((validationViewB2BAdminstration != null && !validationViewB2BAdminstration.Value) ? 0 : 1);
                        }
                        // When the button carries reference ids, no customer list is fetched and
                        // the button is enabled.
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxFirstText:
                    case ActionPadActionEnum.PropertyTextBoxInternationalFirstText:
                        // Free text entry buttons for catalogs need no data and are enabled as
                        // soon as the shared gates pass.
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxFirstNameFirstText:
                    case ActionPadActionEnum.PropertyTextBoxFirstReleasedCatalogFirst:
                        // With _actionPadAllowEmptyListOfData set, this and the matching list
                        // cases below skip every size check and enable the button even when no
                        // entries exist.
                        if (_actionPadAllowEmptyListOfData)
                        {
                            return true;
                        }
                        // Without reference ids, more than one catalog is needed. For example, a
                        // single catalog gives 1 > 1, which is false, so the button is off when
                        // there is nothing to choose between.
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            CatalogView[] catalogViews = ProductOperationServiceManager.MyInstance.GetCatalogs(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            return catalogViews != null && catalogViews.Length > 1;
                        }
                        return true;

                    case ActionPadActionEnum.PropertyNumericTrackBarPriceCategoryFirstNumericValues:
                    case ActionPadActionEnum.PropertyNumericTrackBarPriceCategoryAsNumericsFirstNumericValues:
                        // Price category track bars are enabled without any list check.
                        return true;

                    case ActionPadActionEnum.PropertyListChoicePriceCategoryFirstChoices:
                    case ActionPadActionEnum.PropertyListChoicePriceCategoryAsChoicesFirstChoices:

                        if (_actionPadAllowEmptyListOfData)
                        {
                            return true;
                        }
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            // Only enabled price categories are counted, and the loop returns as
                            // soon as the second one is seen. For example, [enabled, disabled,
                            // enabled] reaches a count of 2 at the third entry and returns true,
                            // while [enabled, disabled] ends the loop with a count of 1 and
                            // returns false.
                            PriceCategoryView[] priceCategoryViews = ProductOperationServiceManager.MyInstance.GetPriceCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            if (priceCategoryViews != null)
                            {
                                var count = 0;
                                foreach (var priceCategoryView in priceCategoryViews)
                                {
                                    if (priceCategoryView.Enabled)
                                    {
                                        count++;
                                    }
                                    if (count > 1)
                                    {
                                        return true;
                                    }
                                }
                            }
                            // A null array or fewer than two enabled price categories both end
                            // here.
                            return false;
                        }
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxProductCategoryFirstText:
                    case ActionPadActionEnum.PropertyTextBoxInternationalProductCategoryFirstText:
                        // Product category text entries need no list and are enabled.
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxFirstNameProductCategoryFirstText:
                    case ActionPadActionEnum.PropertyTextBoxFirstReleasedProductCategoryFirst:
                        if (_actionPadAllowEmptyListOfData)
                        {
                            return true;
                        }
                        // Without reference ids, at least two product categories are required; a
                        // null result counts as none.
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            ProductCategoryView[] productCategories = ProductOperationServiceManager.MyInstance.GetProductCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            return productCategories != null && productCategories.Length > 1;
                        }
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxConsumerCategoryFirstText:
                    case ActionPadActionEnum.PropertyTextBoxInternationalConsumerCategoryFirstText:
                        // Consumer category text entries need no list and are enabled.
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxFirstNameConsumerCategoryFirstText:
                    case ActionPadActionEnum.PropertyTextBoxFirstReleasedConsumerCategoryFirst:
                        if (_actionPadAllowEmptyListOfData)
                        {
                            return true;
                        }
                        // Without reference ids, at least two consumer categories are required; a
                        // null result counts as none.
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            ConsumerCategoryView[] consumerCategories = ProductOperationServiceManager.MyInstance.GetConsumerCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            return consumerCategories != null && consumerCategories.Length > 1;
                        }
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxValidityCategoryFirstText:
                    case ActionPadActionEnum.PropertyTextBoxInternationalValidityCategoryFirstText:
                        // Validity category text entries need no list and are enabled.
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxFirstNameValidityCategoryFirstText:
                    case ActionPadActionEnum.PropertyTextBoxFirstReleasedValidityCategoryFirst:
                        if (_actionPadAllowEmptyListOfData)
                        {
                            return true;
                        }
                        // Without reference ids, at least two validity categories are required; a
                        // null result counts as none.
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            ValidityCategoryView[] validityCategories = ProductOperationServiceManager.MyInstance.GetValidityCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            return validityCategories != null && validityCategories.Length > 1;
                        }
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxProductFirstText:
                    case ActionPadActionEnum.PropertyTextBoxInternationalProductFirstText:
                        // Product text entries need no list and are enabled.
                        return true;

                    case ActionPadActionEnum.PropertyTextBoxFirstNameFirstProduct:
                    case ActionPadActionEnum.PropertyTextBoxFirstReleasedProductFirst:
                        if (_actionPadAllowEmptyListOfData)
                        {
                            return true;
                        }
                        // Without reference ids, at least two products are required; a null result
                        // counts as none.
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            ProductView[] products = ProductOperationServiceManager.MyInstance.GetProducts(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            return products != null && products.Length > 1;
                        }
                        return true;

                    case ActionPadActionEnum.PropertyListChoiceProductCategoryFirstChoices:
                    case ActionPadActionEnum.PropertyListChoiceProductCategoryAsChoicesFirstChoices:
                    case ActionPadActionEnum.PropertyPreselectionListChoiceProductCategoryFirstChoices:
                    case ActionPadActionEnum.PropertyPreselectionListChoiceProductCategoryAsChoicesFirstChoices:
                    case ActionPadActionEnum.PropertyListChoiceProductAsChoicesFirstChoices:
                    case ActionPadActionEnum.PropertyPreselectionListChoiceProductAsChoicesFirstChoices:
                    case ActionPadActionEnum.PropertyListChoiceProductsFirstChoices:
                    case ActionPadActionEnum.PropertyPreselectionListChoiceProductsFirstChoices:
                        // Unlike the text box groups, these product list choices have no reference
                        // id shortcut: unless empty lists are allowed, the product list is fetched
                        // every time.
                        if (_actionPadAllowEmptyListOfData)
                        {
                            return true;
                        }
                        // All stays in effect for the two plain product category variants,
                        // PropertyListChoiceProductCategoryFirstChoices and its preselection twin,
                        // which the inner switch does not list.
                        ProductTypeFilterEnum productTypeFilter = ProductTypeFilterEnum.All;
                        switch (actionInfo.Action)
                        {
                            case ActionPadActionEnum.PropertyListChoiceProductCategoryAsChoicesFirstChoices:
                            case ActionPadActionEnum.PropertyPreselectionListChoiceProductCategoryAsChoicesFirstChoices:
                                productTypeFilter = ProductTypeFilterEnum.InstantProducts;
                                break;

                            case ActionPadActionEnum.PropertyListChoiceProductAsChoicesFirstChoices:
                            case ActionPadActionEnum.PropertyPreselectionListChoiceProductAsChoicesFirstChoices:
                                productTypeFilter = ProductTypeFilterEnum.QuantityProducts;
                                break;

                            case ActionPadActionEnum.PropertyListChoiceProductsFirstChoices:
                            case ActionPadActionEnum.PropertyPreselectionListChoiceProductsFirstChoices:
                                productTypeFilter = ProductTypeFilterEnum.DisplayProducts;
                                break;
                        }
                        // The filter chosen above narrows the products drawn from the categories;
                        // the button needs at least two of them.
                        var productView = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction,
                            _currentContext.ProductOperation, productTypeFilter);
                        return productView != null && productView.Length > 1;

                    case ActionPadActionEnum.PropertyTextBoxDiscountPercentFirstText:
                    case ActionPadActionEnum.PropertyTextBoxDiscountValueFirstText:
                    case ActionPadActionEnum.PropertyTextBoxAdditionalPercentFirstText:
                    case ActionPadActionEnum.PropertyTextBoxAdditionalValueFirstText:
                        // Discount and surcharge text entries are enabled without further checks.
                        return true;

                    case ActionPadActionEnum.PropertyNumericTrackBarDiscountPercentFirstNumericValues:
                    case ActionPadActionEnum.PropertyNumericTrackBarDiscountValueFirstNumericValues:
                    case ActionPadActionEnum.PropertyNumericTrackBarAdditionalPercentFirstNumericValues:
                    case ActionPadActionEnum.PropertyNumericTrackBarAdditionalValueFirstNumericValues:
                        // Discount and surcharge track bars are enabled without further checks.
                        return true;

                    case ActionPadActionEnum.ClearOperation:

                        // The first route covers the transaction end screen or an empty operation
                        // list: there the button needs a finished issuing run and a valid current
                        // operation.
                        if (_showTransactionEnd || _operationsToDisplay == null || _operationsToDisplay.Count == 0)
                        {
                            if (IssuingManager.IsIssuingDone() && _isCurrentOperationValid)
                            {
                                return true;
                            }
                        }
                        // The second route needs at least one displayed operation whose last entry
                        // is not a Cancel, plus a valid current operation. For example, with the
                        // transaction end hidden and the last displayed operation a Cancel, both
                        // routes fail and the button is off.
                        if (_operationsToDisplay != null && _operationsToDisplay.Count > 0 && _operationsToDisplay[(_operationsToDisplay.Count - 1)].Type != OperationTypeEnum.Cancel && _isCurrentOperationValid)
                        {
                            return true;
                        }
                        return false;

                    case ActionPadActionEnum.DispenseNew:
                        // Both lookups run before the return expression, so the product operations
                        // are fetched even when the clear transaction right alone decides the
                        // result.
                        ValidationView validationClearTransaction = ShiftServiceManager.MyInstance.GetShiftRight(_currentContext.Login, _currentContext.Shift, ShiftFunctionEnum.ClearTransaction);
                        ProductOperationView[] productOperationsForDispense = TransactionServiceManager.MyInstance.GetProductOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                        // A granted or null clear transaction right enables DispenseNew outright;
                        // otherwise it falls back to the same test the plain dispense actions use.
                        return validationClearTransaction == null || validationClearTransaction.Value || (_currentContext.Transaction != null && productOperationsForDispense != null && productOperationsForDispense.Length > 0 && !_showTransactionEnd);

                    case ActionPadActionEnum.Dispense:
                    case ActionPadActionEnum.DispenseAll:
                    case ActionPadActionEnum.DispenseSelected:
                        ProductOperationView[] productOperations = TransactionServiceManager.MyInstance.GetProductOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                        // Dispensing needs a transaction with at least one product operation, and
                        // the transaction end must not be shown.
                        return _currentContext.Transaction != null && productOperations != null && productOperations.Length > 0 && !_showTransactionEnd;

                    case ActionPadActionEnum.ClearIssuing:
                        // Clearing issuings is off in CashDeskAutomaton mode and while an issuing
                        // run is still going on; after that, a null issuing right counts as
                        // granted.
                        if (_currentContext.Login.LoginMode == LoginModeEnum.CashDeskAutomaton || !IssuingManager.IsIssuingDone())
                        {
                            return false;
                        }
                        ValidationView clearIssuingValidationVIew = IssuingServiceManager.MyInstance.GetIssuingRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, IssuingFunctionEnum.ClearIssuing);
                        return clearIssuingValidationVIew == null || clearIssuingValidationVIew.Value;

                    case ActionPadActionEnum.DeleteIssuings:
                        // This is the counterpart of ClearIssuing: it is enabled only while
                        // issuing is not done, and never in CashDeskAutomaton mode.
                        return _currentContext.Login.LoginMode != LoginModeEnum.CashDeskAutomaton && !IssuingManager.IsIssuingDone();

                    case ActionPadActionEnum.ReprintReceipt:
                        // Reprinting is offered only on the transaction end screen with at least
                        // one displayed operation.
                        return _showTransactionEnd && _operationsToDisplay.Count > 0;

                    case ActionPadActionEnum.EMailReceipt:
                        // E-mailing a receipt follows the same rule as reprinting.
                        return _showTransactionEnd && _operationsToDisplay.Count > 0;

                    case ActionPadActionEnum.AddDataCarrierToTransaction:
                    case ActionPadActionEnum.AddDataCarrierToSelectedOperation:
                        // Attaching a data carrier needs a finished issuing run and a login that
                        // is not in CashDeskAutomaton mode; then the right to change data carriers
                        // on transaction or operation level decides, with null counting as
                        // granted.
                        if (_currentContext.Login.LoginMode == LoginModeEnum.CashDeskAutomaton || !IssuingManager.IsIssuingDone())
                        {
                            return false;
                        }
                        ValidationView issuingValidationViewAccessToDataCarrierFunctionality = DataCarrierServiceManager.MyInstance.GetDataCarrierRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, DataCarrierFunctionEnum.ModifyOnTransactionOrOperationLevel);
                        return issuingValidationViewAccessToDataCarrierFunctionality == null || issuingValidationViewAccessToDataCarrierFunctionality.Value;

                    case ActionPadActionEnum.SearchDataCarrier:
                    case ActionPadActionEnum.RewindDataCarrier:
                    case ActionPadActionEnum.PassThroughDataCarrier:
                    case ActionPadActionEnum.CollectDataCarrier:
                        // These data carrier device actions need no right lookup, only a manual
                        // login, a transaction that is not an order transaction and a finished
                        // issuing run.
                        return _currentContext.Login.LoginMode != LoginModeEnum.CashDeskAutomaton && !isOrderTransaction && IssuingManager.IsIssuingDone();

                    case ActionPadActionEnum.Pay:
                        // Paying needs a selected operation and a login that is not in
                        // CashDeskAutomaton mode before the right to change issuing status is
                        // asked for.
                        if (_currentContext.Login.LoginMode == LoginModeEnum.CashDeskAutomaton || SelectedOperation == null)
                        {
                            return false;
                        }
                        ValidationView issuingValidationViewModifyIssuingStatus = IssuingServiceManager.MyInstance.GetIssuingRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, IssuingFunctionEnum.ModifyIssuingStatus);
                        return issuingValidationViewModifyIssuingStatus == null || issuingValidationViewModifyIssuingStatus.Value;

                    case ActionPadActionEnum.NumericKey:
                        // The key character comes from the first reference id, so a numeric key
                        // without reference ids is disabled.
                        if (actionInfo.ReferenceIds == null || actionInfo.ReferenceIds.Length == 0)
                        {
                            return false;
                        }
                        char actual = HelperClass.GetCharFromReferenceId(actionInfo.ReferenceIds[0]);

                        // The minus key is enabled when no quantity filter exists or the filter
                        // allows negatives. For example, MinValue 0 disables it and MinValue -5
                        // enables it.
                        if (actual == '-')
                        {
                            NumericAttributeTypeView quantityChangeFilter = ProductOperationServiceManager.MyInstance.GetQuantityFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                            return quantityChangeFilter == null || quantityChangeFilter.MinValue < 0;
                        }
                        // Any other key must pass IsOKForNumbers and must not equal
                        // HelperClass.CharDecimal, so the decimal separator key stays disabled.
                        return HelperClass.IsOKForNumbers(actual) && actual != HelperClass.CharDecimal;

                    case ActionPadActionEnum.DisplayPreferenceObjectPad:
                    case ActionPadActionEnum.ConfiguratorObjectPad:
                        // Display preference and configurator pads are off during order
                        // transactions; otherwise the configurator helper decides for both of
                        // them.
                        if (isOrderTransaction)
                        {
                            return false;
                        }
                        return ConfiguratorApplicationHelper.IsDisplayPreferenceObjectPadAllowed(_currentContext.Login.GetServicesLogin());

                    case ActionPadActionEnum.ExitApplication:
                        // Exiting is never offered in CashDeskAutomaton mode; for other logins a
                        // null exit right counts as granted.
                        if (_currentContext.Login.LoginMode == LoginModeEnum.CashDeskAutomaton)
                        {
                            return false;
                        }
                        ValidationView exitApplicationValidationView = LoginServiceManager.MyInstance.GetLoginRight(_currentContext.Login, LoginFunctionEnum.ExitApplication);
                        return exitApplicationValidationView == null || exitApplicationValidationView.Value;

                    case ActionPadActionEnum.ReplaceByTextBoxText:
                        // Replacement needs a non-empty first reference id; an empty or missing
                        // one disables the button.
                        return actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length > 0 && !String.IsNullOrEmpty(actionInfo.ReferenceIds[0]);

                    case ActionPadActionEnum.PrintReport:
                        // The first reference id is compared with the ToString text of
                        // ReportTypeEnum members to pick the report type.
                        if (actionInfo.ReferenceIds != null && actionInfo.ReferenceIds.Length != 0 && !string.IsNullOrEmpty(actionInfo.ReferenceIds[0]))
                        {
                            if (actionInfo.ReferenceIds[0] == ReportTypeEnum.ShiftReport.ToString())
                            {
                                ValidationView printShiftReportValidationView = ShiftServiceManager.MyInstance.GetShiftRight(_currentContext.Login, _currentContext.Shift, ShiftFunctionEnum.PrintShiftReport);
                                // For the shift report, a null right denies, unlike most of the
                                // rights in this method.
                                return printShiftReportValidationView != null && printShiftReportValidationView.Value;
                            }
                            if (actionInfo.ReferenceIds[0] == ReportTypeEnum.OrderReport.ToString())
                            {
                                return CRMApplicationHelper.IsOrderReportAllowed(_currentContext.Login.GetServicesLogin());
                            }
                            if (actionInfo.ReferenceIds[0] == ReportTypeEnum.CashDrawerReport.ToString())
                            {
                                ValidationView printCashDrawerValidationView = ShiftServiceManager.MyInstance.GetShiftRight(_currentContext.Login, _currentContext.Shift, ShiftFunctionEnum.PrintShiftReport);
                                // The cash drawer report needs both the shift report right, with
                                // null denying, and the order report permission.
                                return printCashDrawerValidationView != null && printCashDrawerValidationView.Value && CRMApplicationHelper.IsOrderReportAllowed(_currentContext.Login.GetServicesLogin());
                            }
                        }
                        // Report buttons without a reference id, or with a report type not matched
                        // above, are enabled.
                        return true;

                    case ActionPadActionEnum.CloseShift:
                    case ActionPadActionEnum.CloseRollReading:
                        if (isOrderTransaction)
                        {
                            return false;
                        }
                        // The right asked for follows the action: CloseShiftRollReading for roll
                        // reading, otherwise CloseShift. A null right denies.
                        var closeShiftRight = ShiftServiceManager.MyInstance.GetShiftRight(_currentContext.Login, _currentContext.Shift, actionInfo.Action == ActionPadActionEnum.CloseRollReading ? ShiftFunctionEnum.CloseShiftRollReading : ShiftFunctionEnum.CloseShift);
                        return closeShiftRight != null && closeShiftRight.Value;

                    case ActionPadActionEnum.CreateOrder:
                    case ActionPadActionEnum.SetOrderItemsToTransaction:
                    case ActionPadActionEnum.SetOrderItemsToOperation:
                    case ActionPadActionEnum.AssignFullOrderToTransaction:
                    case ActionPadActionEnum.FindOrder:
                        // Order actions are off during an order transaction, in CashDeskAutomaton
                        // mode, or while operations are displayed and the transaction end is not
                        // shown. For example, an open sale with one displayed operation disables
                        // them, while the same list on the transaction end screen does not.
                        if (isOrderTransaction || _currentContext.Login.LoginMode == LoginModeEnum.CashDeskAutomaton ||
                            (!_showTransactionEnd && _operationsToDisplay != null && _operationsToDisplay.Count > 0))
                        {
                            return false;
                        }
                        return CRMApplicationHelper.IsOrderObjectPadAllowed(_currentContext.Login.GetServicesLogin());

                    case ActionPadActionEnum.OpenCashDrawer:
                        // The cash drawer cannot be opened during an order transaction or in
                        // CashDeskAutomaton mode; after that, a null right counts as granted.
                        if (isOrderTransaction || _currentContext.Login.LoginMode == LoginModeEnum.CashDeskAutomaton)
                        {
                            return false;
                        }
                        ValidationView openCashDrawerValidationView = CashDrawerServiceManager.MyInstance.GetCashDrawerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, CashDrawerFunctionEnum.OpenCashDrawer);
                        return openCashDrawerValidationView == null || openCashDrawerValidationView.Value;

                    case ActionPadActionEnum.ShiftInventory:
                        // Shift inventory depends only on the issuing device's capabilities, not
                        // on any right.
                        return IssuingServiceManager.MyInstance.GetIssuingDeviceCapabilities() != IssuingDeviceCapabilityEnum.NotAvailable;

                    case ActionPadActionEnum.SoftwareUpdate:
                        ValidationView updateValidationView = ApplicationServiceManager.MyInstance.IsApplicationSoftwareUpdateAllowed(_currentContext.Login.GetServicesLogin());
                        // A null update right counts as granted.
                        return updateValidationView == null || updateValidationView.Value;

                    case ActionPadActionEnum.Help:
                        string helpFilePath = ApplicationServiceManager.MyInstance.GetHelpFilePath(_currentContext.Login.GetServicesLogin());
                        // The help button needs a configured path and a file that exists there;
                        // File.Exists returns false rather than throwing when the path is invalid
                        // or cannot be read.
                        return !string.IsNullOrEmpty(helpFilePath) && File.Exists(helpFilePath);

                    case ActionPadActionEnum.OptionChoicePriceCategoryFirstChoicesMagneticStripeSale:
                    case ActionPadActionEnum.OptionChoicePriceCategoryFirstChoicesChipCardSale:
                    case ActionPadActionEnum.OptionChoicePriceCategoryFirstChoicesRFIDCardSale:
                        IssuingMediaTypeEnum issuingMediaType = IssuingMediaTypeEnum.NotSet;
                        // The inner switch maps each of the three sale actions to its issuing
                        // media type, which the product operation then validates.
                        switch (actionInfo.Action)
                        {
                            case ActionPadActionEnum.OptionChoicePriceCategoryFirstChoicesMagneticStripeSale:
                                issuingMediaType = IssuingMediaTypeEnum.MagneticStripe;
                                break;

                            case ActionPadActionEnum.OptionChoicePriceCategoryFirstChoicesChipCardSale:
                                issuingMediaType = IssuingMediaTypeEnum.ChipCard;
                                break;

                            case ActionPadActionEnum.OptionChoicePriceCategoryFirstChoicesRFIDCardSale:
                                issuingMediaType = IssuingMediaTypeEnum.RFIDCard;
                                break;
                        }
                        ValidationView validationViewPreferredIssuingMediaType = ProductOperationServiceManager.MyInstance.ValidatePreferredIssuingMediaType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, issuingMediaType);
                        // A null validation result denies the preferred media type.
                        return validationViewPreferredIssuingMediaType != null && validationViewPreferredIssuingMediaType.Value;

                    case ActionPadActionEnum.IssuingVendingMachine:
                        var issuingVendingMachineValidationView = IssuingServiceManager.MyInstance.IsIssuingConfigurationModificationAllowed(_currentContext.Login);
                        // The issuing configuration screen needs an explicit grant, so a null view
                        // disables it.
                        return issuingVendingMachineValidationView != null && issuingVendingMachineValidationView.Value;

                    case ActionPadActionEnum.AccessAndAccessGroupSetup:
                        var accesValidationView = LoginServiceManager.MyInstance.GetLoginRight(_currentContext.Login, LoginFunctionEnum.AccessRightManagement);
                        // Unlike the other setup screens around it, access right management treats
                        // a null view as granted.
                        return accesValidationView == null || accesValidationView.Value;

                    case ActionPadActionEnum.FiscalDeviceSetup:
                        var validationViewFiscalDeviceSetup = FiscalDeviceConfigurationServiceManager.MyInstance.IsFiscalDeviceConfigurationModificationAllowed(_currentContext.Login);
                        // Fiscal device setup needs an explicit grant; a null view disables it.
                        return validationViewFiscalDeviceSetup != null && validationViewFiscalDeviceSetup.Value;

                    case ActionPadActionEnum.PaymentTerminalSetup:
                        var paymentSetupAllowed = PaymentTerminalConfigurationServiceManager.MyInstance.IsPaymentTerminalConfigurationModificationAllowed(_currentContext.Login);
                        // Payment terminal setup needs an explicit grant; a null view disables it.
                        return paymentSetupAllowed != null && paymentSetupAllowed.Value;

                    case ActionPadActionEnum.CustomerDisplaySetup:
                        var customerDisplaySetupAllowed = CustomerDisplayConfigurationServiceManager.MyInstance.IsCustomerDisplayConfigurationModificationAllowed(_currentContext.Login);
                        // Customer display setup needs an explicit grant; a null view disables it.
                        return customerDisplaySetupAllowed != null && customerDisplaySetupAllowed.Value;

                    case ActionPadActionEnum.TraceSetup:
                        var validationViewTraceSetup = TraceServiceManager.MyInstance.IsTraceConfigurationModificationAllowed(_currentContext.Login);
                        // Trace setup needs an explicit grant; a null view disables it.
                        return validationViewTraceSetup != null && validationViewTraceSetup.Value;

                    case ActionPadActionEnum.EMailSetup:
                        // This setup check takes the services login rather than
                        // _currentContext.Login itself, and a null view disables it.
                        var validationViewEMailSetup = EMailServiceManager.MyInstance.IsEMailConfigurationModificationAllowed(_currentContext.Login.GetServicesLogin());
                        return validationViewEMailSetup != null && validationViewEMailSetup.Value;

                    case ActionPadActionEnum.LetterSetup:
                        // Letter setup asks the CRM helper, which returns a Boolean directly
                        // instead of a ValidationView.
                        return CRMApplicationHelper.IsLetterConfigurationModificationAllowed(_currentContext.Login.GetServicesLogin());

                    case ActionPadActionEnum.TicketSetup:
                        var validationViewTicketSetup = ReceiptConfigurationServiceManager.MyInstance.IsReceiptConfigurationModificationAllowed(_currentContext.Login);
                        // Ticket setup is decided by the receipt configuration right; a null view
                        // disables it.
                        return validationViewTicketSetup != null && validationViewTicketSetup.Value;

                    case ActionPadActionEnum.PreferencesSetup:
                        ValidationView validationViewPreferenceSetup = PreferencesServiceManager.MyInstance.IsPreferencesModificationAllowed(_currentContext.Login);
                        // Preferences setup needs an explicit grant; a null view disables it.
                        return validationViewPreferenceSetup != null && validationViewPreferenceSetup.Value;

                    case ActionPadActionEnum.Display:
                        // Display is enabled only once a favorite custom panel has been assigned.
                        return _actionPadFavoriteCustomPanel != null;

                    // Not available execution
                    case ActionPadActionEnum.PropertyTextBoxSevenSummitsFirstText:
                    case ActionPadActionEnum.DataCarrierObjectPad:
                    case ActionPadActionEnum.PropertyTextBoxDisplayFirstText:
                    case ActionPadActionEnum.PropertyTextBoxInternationalDisplayFirstText:
                    case ActionPadActionEnum.PropertyTextBoxFirstNameSevenSummitsFirstText:
                    case ActionPadActionEnum.PropertyTextBoxFirstReleasedSevenSummitsFirst:
                    case ActionPadActionEnum.PropertyTextBoxFirstNameDisplayFirstText:
                    case ActionPadActionEnum.PropertyTextBoxFirstReleasedDisplayFirst:
                    case ActionPadActionEnum.PropertyNumericTrackBarSevenSummitsNumericValues:
                    case ActionPadActionEnum.PropertyNumericTrackBarDisplayValuesNumericValues:
                    case ActionPadActionEnum.PropertyListChoiceSevenSummitsChoices:
                    case ActionPadActionEnum.PropertyListChoiceSevenSummitsAsChoicesChoices:
                    case ActionPadActionEnum.PropertyListChoiceDisplayChoices:
                    case ActionPadActionEnum.PropertyListChoiceDisplayAsChoicesChoices:
                    case ActionPadActionEnum.PropertyPreselectionListChoiceDisplayChoices:
                        // These actions return false before any lookup, so no right or list can
                        // enable them.
                        return false;

                    // Manage executions
                    case ActionPadActionEnum.ExecuteMacro:
                    case ActionPadActionEnum.Repeat:
                    case ActionPadActionEnum.ExecutePanelSwitch:
                    case ActionPadActionEnum.ExecutePanel:
                    case ActionPadActionEnum.ExecutePanelSwitchBackwards:
                        return true;

                    // B2BProjects always allowed
                    case ActionPadActionEnum.PropertyTextBoxB2BProjectFirstText:
                        return true;

                    // B2BCustomers always allowed
                    case ActionPadActionEnum.PropertyTextBoxB2BCustomerFirstText:
                        return true;

                    default:
                        return true;
                }
            }
            finally
            {
                // This mirrors the entry trace with the same argument, so each traced entry gets a
                // matching exit record.
                if (TraceHelper.UseMethodCallTracking)
                {
                    TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod(), actionInfo != null ? actionInfo.Action.ToString() : String.Empty);
                }
            }
        }
        #endregion
    }


}
