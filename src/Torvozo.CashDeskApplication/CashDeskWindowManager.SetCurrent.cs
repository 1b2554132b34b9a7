/*
 * Sets what the cash desk is currently working on: an order payment, the B2B and B2C customers,
 * and a chain of category dimensions on _currentContext.ProductOperation. The order-payment path
 * checks the payment's customers, applies them through the B2B and B2C setters, and updates the
 * shift inside a BeginPersistence/EndPersistence bracket before the transaction end is shown and
 * ticket issuing starts. The dimension setters form a cascade: catalog, then price, product,
 * validity and consumer category, each calling the next with that level's stored field. At each
 * level the value is stored, its Id is written into the product operation and it is validated; if
 * invalid, the setter falls back to the preferred value, then to the first listed value, then to
 * null. The end of the chain can call UpdateProductFromCategories, and the customer setters
 * restart the cascade through SetCurrent(_catalog, true).
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.ConfiguratorApplication;
using Torvozo.CRMApplication;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;

using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
  #region CachDeskWindowManager class

  internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
  {
    #region SetCurrent methods

    /// <summary>
    /// Returns false when a B2B check or a persistence step fails and true otherwise. A null
    /// orderPayment changes nothing and also returns true. The saved cursor is put back before
    /// every return.
    /// </summary>
    private Boolean SetCurrent(OrderPaymentView orderPayment)
    {
      //
      //  SET_CURRENT_ORDER_PAYMENT function
      //

      Cursor cursor = Cursor;
      // The previous cursor is kept in the local so that each exit path, including the early
      // failure returns, can restore it.
      Cursor = Cursors.WaitCursor;

      // All work, including the persistence bracket and ticket issuing, happens only for a
      // non-null payment.
      if (orderPayment != null)
      {
        ShortView tempPayer = B2CCustomerServiceManager.MyInstance.GetB2CCustomerShortView(_currentContext.Login, orderPayment.B2CCustomerId);

        // Need to be loadad from the database because of possible B2BCustomerStatus change
        ShortView orderPaymentShortView = OrderServiceManager.MyInstance.GetOrderPaymentShortView(_currentContext.Login, orderPayment.Id);

        // If this lookup returns null, the B2B checks and the B2B setter are skipped entirely. The
        // B2C setter below still runs with a fresh lookup.
        B2CCustomerView b2cCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, orderPayment.B2CCustomerId);

        if (b2cCustomer != null)
        {
          B2BCustomerView b2bCustomer = null;

          // A B2B customer id on the payment itself wins over the one recorded on the B2C
          // customer.
          if (!String.IsNullOrEmpty(orderPayment.B2BCustomerId))
            b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, orderPayment.B2BCustomerId);
          else
            b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, b2cCustomer.B2BCustomerId);

          // No B2B customer could be resolved. When the B2B right check returns a true Value, a
          // B2B customer is required, so the payment is refused with a localized message before
          // any context is changed.
          if (b2bCustomer == null)
          {
            ValidationView b2bRight = B2BCustomerServiceManager.MyInstance.GetB2BCustomerRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, B2BCustomerFunctionEnum.B2BCustomer);
            if (b2bRight != null && b2bRight.Value)
            {
              b2bRight = new ValidationView(false, FindMessage(LocalizationEnum.B2BCustomerIsMandatory));
              HelperClass.ShowValidationViewMessage(this, b2bRight);
              Cursor = cursor;
              return false;
            }
          }

          if (b2bCustomer != null)
          {
            // The validation message is shown whatever the result. A failing result returns false
            // before the B2B customer is applied to the transaction.
            ValidationView validation = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(this._currentContext.Login, this._currentContext.Shift,
              this._currentContext.Transaction, this._currentContext.ProductOperation, b2bCustomer);
            HelperClass.ShowValidationViewMessage(this, validation);
            if (validation != null && !validation.Value)
            {
              Cursor = cursor;
              return false;
            }
          }

          // Applies the resolved B2B customer, which may be null when none is required. With the
          // last argument true, this also refreshes the invoice reports and reruns the category
          // cascade from the current catalog.
          SetCurrent(b2bCustomer, _currentContext, true);
        }

        // The B2C customer is fetched again here rather than reused. This call is made even when
        // the earlier lookup returned null.
        SetCurrent(B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, orderPayment.B2CCustomerId));

        // A null ValidationView counts as success here, as it does throughout this file.
        // EndPersistence is called below even when BeginPersistence reported failure, and it
        // receives the combined success flag.
        ValidationView validationView = TransactionServiceManager.MyInstance.BeginPersistence(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
        HelperClass.ShowValidationViewMessage(this, validationView);

        Boolean newOperationPersistence = (validationView == null || validationView.Value);

        if (newOperationPersistence)
        {
          ValidationView updateShiftValidationView = OrderServiceManager.MyInstance.
            UpdateShiftFromOrderPayment(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, orderPayment);
          // The message reads "<end label>: <short name>", with an empty name when the short view
          // could not be loaded, and it is shown together with the shift-update result.
          String message = FindMessage(LocalizationEnum.OrderPaymentEndLabel) + LocalizedText.Colon + " " + (orderPaymentShortView != null ? orderPaymentShortView.ShortName : String.Empty);
          HelperClass.ShowValidationViewMessage(this, updateShiftValidationView, message);

          // Success is ANDed across the steps, so any single failing step makes the whole
          // persistence fail.
          newOperationPersistence = (newOperationPersistence && (updateShiftValidationView == null || updateShiftValidationView.Value));
        }

        validationView = TransactionServiceManager.MyInstance.EndPersistence(newOperationPersistence);
        HelperClass.ShowValidationViewMessage(this, validationView);

        // A failure reported by EndPersistence also makes the whole operation count as failed.
        newOperationPersistence = (newOperationPersistence && (validationView == null || validationView.Value));

        // The B2BCustomerInfo change is announced on both the success and the failure paths.
        OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerInfo"));

        // On failure, the preferred B2C and B2B data are put back into the context and false is
        // returned. The transaction-end state below is then not set.
        if (!newOperationPersistence)
        {
          UpdateContextWithPreferredData(PreferredDataEnum.B2CCustomer);
          UpdateContextWithPreferredData(PreferredDataEnum.B2BCustomer);
          Cursor = cursor;
          return false;
        }

        if (newOperationPersistence)
        {

          // The label starts with " - <customer>" only when the customer was loaded. Otherwise the
          // payment part is appended to whatever _endOrderTransactionLabel already held. Example:
          // customer "C1", end label "Payment" and short name "P7" give " - C1 - Payment (P7)".
          if (b2cCustomer != null)
          {
            _endOrderTransactionLabel = " - " + b2cCustomer.StringRepresentation;
          }
          _endOrderTransactionLabel = _endOrderTransactionLabel + " - " + FindMessage(LocalizationEnum.OrderPaymentEndLabel) + " ("
            + (orderPaymentShortView != null ? orderPaymentShortView.ShortName : String.Empty)
            + ")";
        }

        // Marks the transaction as ended and remembers it, refreshes the listed operations, then
        // clears the current B2C customer through the B2C setter.
        _showTransactionEnd = true;
        _lastTransaction = _currentContext.Transaction;
        UpdateOperationsToShowWithTransactionData();
        SetCurrent((B2CCustomerView)null);

        // Ticket issuing is started for the whole context. _waitIssuingDoneNewTransaction is set
        // only after that call returns.
        IssuingManager.StartTransactionTicketsIssuing(_currentContext, false);
        _waitIssuingDoneNewTransaction = true;

      }
      
      Cursor = cursor;
      return true;
    }

    /// <summary>
    /// Returns without doing anything when there is nothing to change. That is the case when the
    /// argument, _b2bCustomer and the transaction's B2B id are all empty, or when the argument, the
    /// field and the transaction carry the same non-empty Id.
    /// </summary>
    private void SetCurrent(B2BCustomerView b2bCustomer, Context context, Boolean withOtherDimensionsUpdate)
    {
      //
      //  SET_CURRENT_B2B_CUSTOMER function
      //
      Boolean nothing = ((b2bCustomer == null) && (_b2bCustomer == null) && String.IsNullOrEmpty(context.Transaction.B2BCustomerId));
      // All three ids must match for a no-op. Example: argument "B1", field "B1" and transaction
      // "B1" skip the update; if the transaction holds "B2", the update runs.
      Boolean present = ((b2bCustomer != null) && !String.IsNullOrEmpty(b2bCustomer.Id)
        && (_b2bCustomer != null) && (b2bCustomer.Id == _b2bCustomer.Id)
        && (b2bCustomer.Id == context.Transaction.B2BCustomerId));

      if (!(nothing || present))
      {
        // The field is set from the argument only to hand it to the service. Afterwards it is
        // rebuilt from context.Transaction.B2BCustomerId, so whatever B2B customer the transaction
        // holds after the call becomes the current one.
        _b2bCustomer = b2bCustomer;
        // Has to be a synchronous operation, because the transaction dimension is used in
        // ValidateB2BCustomers method
        B2BCustomerServiceManager.MyInstance.SetTransactionB2BCustomer(
              context.Login, context.Shift, context.Transaction,
              context.ProductOperation, _b2bCustomer);

        // A null or empty transaction B2B id clears the current B2B customer. Otherwise the
        // customer is reloaded by that id.
        if ((context.Transaction.B2BCustomerId == null) || (context.Transaction.B2BCustomerId == String.Empty))
        {
          _b2bCustomer = null;
        }
        else
        {
          _b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, context.Transaction.B2BCustomerId);
        }

        // The change is announced and the order voucher of the current operation is refreshed on
        // every path that gets past the no-op check.
        OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerInfo"));
        UpdateCurrentOperationOrderVoucher();
 
        // With the flag true, the invoice reports are reloaded and invoice-on-demand is reset.
        // ChangePriceCategoryForFlexible is also set, so that the cascade started from the current
        // catalog uses the preferred price category instead of the stored one.
        if (withOtherDimensionsUpdate)
        {
          _invoiceReports = TransactionServiceManager.MyInstance.GetInvoiceReportsForEndTransaction(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
          _invoiceOnDemand = false;
          ChangePriceCategoryForFlexible = true;
          SetCurrent(_catalog, true);
        }
      }
    }

    /// <summary>
    /// Does nothing when the argument is null and the operation has no B2C id, or when the
    /// argument's non-empty Id already equals the operation's B2C id. Otherwise the customer is
    /// either set (after validation) or cleared.
    /// </summary>
    private void SetCurrent(B2CCustomerView b2cCustomer)
    {
      //
      // SET_CURRENT_B2C_CUSTOMER function
      //

      if (!((b2cCustomer == null) && String.IsNullOrEmpty(_currentContext.ProductOperation.B2CCustomerId)) &&
          !((b2cCustomer != null) && !String.IsNullOrEmpty(b2cCustomer.Id) && b2cCustomer.Id == _currentContext.ProductOperation.B2CCustomerId))
      {
        ValidationView validationView;

        Boolean b2cCustomerChanged = false;

        // Path for a real customer with an Id. A non-null customer with an empty Id falls through
        // to the clearing branch when the operation currently holds an id.
        if ((b2cCustomer != null) && !string.IsNullOrEmpty(b2cCustomer.Id))
        {
          // When B2B is not enabled, a customer tied to a different B2B customer than the
          // transaction's is refused with a warning box, and nothing is changed.
          if (!_b2bEnabled)
          {
            if (!String.IsNullOrEmpty(b2cCustomer.B2BCustomerId) && (b2cCustomer.B2BCustomerId != _currentContext.Transaction.B2BCustomerId))
            {
              OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(
                FindMessage(LocalizationEnum.B2BCustomersAreNotCompatible),
                ApplicationServiceManager.MyInstance.GetApplicationTitle(),
                StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning));
              return;
            }
          }
          else if (!String.IsNullOrEmpty(b2cCustomer.B2BCustomerId))
          {
              B2BCustomerView b2bCustomer = B2BCustomerServiceManager.MyInstance.GetB2BCustomer(_currentContext.Login, b2cCustomer.B2BCustomerId);
              validationView = B2BCustomerServiceManager.MyInstance.ValidateB2BCustomer(this._currentContext.Login, this._currentContext.Shift,
              this._currentContext.Transaction, this._currentContext.ProductOperation, b2bCustomer);
            if(validationView != null && !validationView.Value)
            {
              HelperClass.ShowValidationViewMessage(this, validationView);
              return;
            }
          }

          // The B2C validation message is always shown. A null result or a true Value accepts the
          // customer.
          validationView = B2CCustomerServiceManager.MyInstance.ValidateB2CCustomer(this._currentContext.Login, this._currentContext.Shift,
            this._currentContext.Transaction, this._currentContext.ProductOperation, b2cCustomer);
          HelperClass.ShowValidationViewMessage(this, validationView);
          if ((validationView == null) || validationView.Value)
          {
            // The customer is stored in both the field and the product operation before the B2B
            // list is requested, so the service call below receives a product operation that
            // carries the new B2C id.
            _b2cCustomer = b2cCustomer;
            _currentContext.ProductOperation.B2CCustomerId = _b2cCustomer.Id;
            b2cCustomerChanged = true;
            OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationData4thLine"));

            // No compatible B2B customers clears the transaction's B2B customer. Exactly one,
            // equal to the customer's own B2B customer, is applied. Any other result leaves the
            // B2B customer as it is.
            B2BCustomerView[] b2bCustomers = B2BCustomerServiceManager.MyInstance.GetB2BCustomers(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);

            if (b2bCustomers == null || b2bCustomers.Length == 0)
            {
              // B2B Customer does not compatible with selected b2c customer
              SetCurrent((B2BCustomerView)null, _currentContext, true);
            }
            else if (b2bCustomers != null && (b2bCustomers.Length == 1) && (b2bCustomers[0] != null) && (_b2cCustomer.B2BCustomerId == b2bCustomers[0].Id))
            {
              // B2B Customer is compatible with selected b2c customer
              SetCurrent(b2bCustomers[0], _currentContext, true);
            }

            // The customer change can make the current price category invalid. A non-empty
            // category list reapplies the preferred price category. A null list also reapplies the
            // data carrier mode. An empty array triggers neither, but the product is still
            // refreshed from the categories.
            validationView = ProductOperationServiceManager.MyInstance.ValidatePriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _priceCategory);
            if ((validationView != null) && !validationView.Value)
            {
              PriceCategoryView[] allPriceCategories = ProductOperationServiceManager.MyInstance.GetPriceCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
              if (allPriceCategories != null && (allPriceCategories.Length > 0))
              {
                UpdateContextWithPreferredData(PreferredDataEnum.PriceCategory);
              }
              else if (allPriceCategories == null)
              {
                UpdateContextWithPreferredData(PreferredDataEnum.PriceCategory | PreferredDataEnum.DataCarrierMode);
              }

              UpdateProductFromCategories();
            }
          }
          else
          {
            // A failed validation clears the customer. The recursive call with null takes the
            // clearing branch when the operation already holds a B2C id, and is a no-op otherwise.
            SetCurrent((B2CCustomerView)null);
          }
        }
        else if (!String.IsNullOrEmpty(_currentContext.ProductOperation.B2CCustomerId))
        {
          // Clearing a customer also reapplies the preferred data carrier mode, and the preferred
          // price category when the current one no longer validates.
          _b2cCustomer = null;
          _currentContext.ProductOperation.B2CCustomerId = String.Empty;
          b2cCustomerChanged = true;
          OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationData4thLine"));
          UpdateContextWithPreferredData(PreferredDataEnum.DataCarrierMode);

          validationView = ProductOperationServiceManager.MyInstance.ValidatePriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _priceCategory);
          if ((validationView != null) && !validationView.Value)
          {
            UpdateContextWithPreferredData(PreferredDataEnum.PriceCategory);
            UpdateProductFromCategories();
          }
        }

        // Refresh faimly from customer & vice versa        
        FamilyView preferredFamily = B2CCustomerServiceManager.MyInstance.GetPreferredFamily(_currentContext.Login, _b2cCustomer);
        // The preferred family is fetched and written back for _b2cCustomer, which may be null at
        // this point. The validation message from that call is shown whatever the result.
        validationView = B2CCustomerServiceManager.MyInstance.SetPreferredFamily(
          _currentContext.Login, _b2cCustomer, (preferredFamily != null ? preferredFamily.Id : null));
        HelperClass.ShowValidationViewMessage(this, validationView);
        if (_b2cCustomer != null)
        {
          // The cached customer is reloaded when its FamilyId differs from the preferred family's
          // Id. A null family counts as a null Id in that comparison.
          if (_b2cCustomer.FamilyId != (preferredFamily != null ? preferredFamily.Id : null))
            _b2cCustomer = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, _b2cCustomer.Id);
        }

        // Update CodeLine
        UpdateCurrentOperation();

        // The action pad is refreshed only when this call actually set or cleared the customer.
        // The current operation is refreshed in every case that passed the outer check.
        if (b2cCustomerChanged)
          UpdateActionPad();
      }
    }


    /// <summary>
    /// Start of the dimension cascade. The Id is written before validation, so the ProductOperation
    /// passed to ValidateCatalog already carries the candidate's Id. Example: catalog X is invalid,
    /// preferred P is invalid, and the list is [A, B] with A valid; then SetCurrent(A) runs and
    /// continues to the price category. If A fails too, the catalog becomes null with an empty
    /// CatalogId.
    /// </summary>
    private void SetCurrent(CatalogView catalog, Boolean withCurrentOperationUpdate)
    {
      //
      //  SET_CURRENT_CATALOG function
      //

      _catalog = catalog;
      _currentContext.ProductOperation.CatalogId = (_catalog != null && !String.IsNullOrEmpty(_catalog.Id)) ? _catalog.Id : String.Empty;

      if (_catalog != null)
      {
        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateCatalog(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _catalog);
        if ((validationView != null) && !validationView.Value)
        {
          // Geopefrerte Werte anwenden
          CatalogView prefCatalog = ProductOperationServiceManager.MyInstance.GetPreferredCatalog(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
          // The preferred catalog's Id is written into the operation before it is validated,
          // mirroring the first attempt.
          _currentContext.ProductOperation.CatalogId = (prefCatalog != null && !String.IsNullOrEmpty(prefCatalog.Id)) ? prefCatalog.Id : String.Empty;
          validationView = ProductOperationServiceManager.MyInstance.ValidateCatalog(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, prefCatalog);

          if ((validationView != null) && !validationView.Value)
          {
            // Backward compatibility
            CatalogView[] allCatalogs = ProductOperationServiceManager.MyInstance.GetCatalogs(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
            if (allCatalogs != null && allCatalogs.Length > 0)
            {
              // Only the first listed catalog is tried as a fallback. Later entries are never
              // considered.
              _currentContext.ProductOperation.CatalogId = (allCatalogs[0] != null && !String.IsNullOrEmpty(allCatalogs[0].Id)) ? allCatalogs[0].Id : String.Empty;
              validationView = ProductOperationServiceManager.MyInstance.ValidateCatalog(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, allCatalogs[0]);

              if ((validationView == null) || validationView.Value)
              {
                // Each fallback recurses and returns, so the next level is reached exactly once,
                // from the innermost call. This means UpdateProductFromCategories runs at most
                // once per outer call.
                SetCurrent(allCatalogs[0], withCurrentOperationUpdate);
                return;
              }
            }

            SetCurrent(null as CatalogView, withCurrentOperationUpdate);
            return;
          }

          SetCurrent(prefCatalog, withCurrentOperationUpdate);
          return;
        }
      }

      // Reached only with a null or valid catalog. The currently stored price category is passed
      // on, so one call revalidates every dimension below the catalog.
      SetCurrent(_priceCategory, withCurrentOperationUpdate);
    }

    /// <summary>
    /// Same pattern as the catalog. When ChangePriceCategoryForFlexible is set, the argument is
    /// ignored and the preferred price category is loaded instead. The flag is cleared at once, so
    /// recursive fallback calls use their own argument.
    /// </summary>
    private void SetCurrent(PriceCategoryView priceCategory, Boolean withCurrentOperationUpdate)
    {
      //
      //  SET_CURRENT_PRICE_CATEGORY function
      //
      if (ChangePriceCategoryForFlexible)
      {
        _priceCategory = ProductOperationServiceManager.MyInstance.GetPreferredPriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
        ChangePriceCategoryForFlexible = false;
      }
      else
      {
        _priceCategory = priceCategory;
      }
      // An empty string, not null, is written when there is no category or it has no Id. The other
      // levels follow the same rule.
      _currentContext.ProductOperation.PriceCategoryId = (_priceCategory != null && !String.IsNullOrEmpty(_priceCategory.Id)) ? _priceCategory.Id : String.Empty;

      if (_priceCategory != null)
      {
        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidatePriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _priceCategory);
        if ((validationView != null) && !validationView.Value)
        {
          // Geopefrerte Werte anwenden
          PriceCategoryView prefPriceCategory = ProductOperationServiceManager.MyInstance.GetPreferredPriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
          _currentContext.ProductOperation.PriceCategoryId = (prefPriceCategory != null && !String.IsNullOrEmpty(prefPriceCategory.Id)) ? prefPriceCategory.Id : String.Empty;
          validationView = ProductOperationServiceManager.MyInstance.ValidatePriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, prefPriceCategory);

          if ((validationView != null) && !validationView.Value)
          {
            // Backward compatibility
            PriceCategoryView[] allPriceCategories = ProductOperationServiceManager.MyInstance.GetPriceCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);

            if (allPriceCategories != null && allPriceCategories.Length > 0)
            {
              _currentContext.ProductOperation.PriceCategoryId = (allPriceCategories[0] != null && !String.IsNullOrEmpty(allPriceCategories[0].Id)) ? allPriceCategories[0].Id : String.Empty;
              validationView = ProductOperationServiceManager.MyInstance.ValidatePriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, allPriceCategories[0]);

              if ((validationView == null) || validationView.Value)
              {
                SetCurrent(allPriceCategories[0], withCurrentOperationUpdate);
                return;
              }
            }

            SetCurrent(null as PriceCategoryView, withCurrentOperationUpdate);
            return;
          }

          SetCurrent(prefPriceCategory, withCurrentOperationUpdate);
          return;
        }
      }

      // Continues the cascade with the stored product category.
      SetCurrent(_productCategory, withCurrentOperationUpdate);
    }

    /// <summary>
    /// Same store, validate, then preferred, first-listed or null fallback as the catalog level,
    /// applied to the product category.
    /// </summary>
    private void SetCurrent(ProductCategoryView productCategory, Boolean withCurrentOperationUpdate)
    {
      //
      //   SET_CURRENT_PRODUCT_CATEGORY function
      //

      _productCategory = productCategory;
      _currentContext.ProductOperation.ProductCategoryId = (_productCategory != null && !String.IsNullOrEmpty(_productCategory.Id)) ? _productCategory.Id : String.Empty;

      if (_productCategory != null)
      {
        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateProductCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _productCategory);
        if ((validationView != null) && !validationView.Value)
        {
          // geopefrerte Werte anwenden
          ProductCategoryView prefProductCategory = ProductOperationServiceManager.MyInstance.GetPreferredProductCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
          _currentContext.ProductOperation.ProductCategoryId = (prefProductCategory != null && !String.IsNullOrEmpty(prefProductCategory.Id)) ? prefProductCategory.Id : String.Empty;
          validationView = ProductOperationServiceManager.MyInstance.ValidateProductCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, prefProductCategory);

          if ((validationView != null) && !validationView.Value)
          {
            // Backward compatibility
            ProductCategoryView[] allProductCategories = ProductOperationServiceManager.MyInstance.GetProductCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
            if (allProductCategories != null && allProductCategories.Length > 0)
            {
              _currentContext.ProductOperation.ProductCategoryId = (allProductCategories[0] != null && !String.IsNullOrEmpty(allProductCategories[0].Id)) ? allProductCategories[0].Id : String.Empty;
              validationView = ProductOperationServiceManager.MyInstance.ValidateProductCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, allProductCategories[0]);

              if ((validationView == null) || validationView.Value)
              {
                SetCurrent(allProductCategories[0], withCurrentOperationUpdate);
                return;
              }
            }

            SetCurrent(null as ProductCategoryView, withCurrentOperationUpdate);
            return;
          }

          SetCurrent(prefProductCategory, withCurrentOperationUpdate);
          return;
        }
      }

      // Continues the cascade with the stored validity category.
      SetCurrent(_validityCategory, withCurrentOperationUpdate);
    }

    /// <summary>
    /// Same fallback pattern, applied to the validity category.
    /// </summary>
    private void SetCurrent(ValidityCategoryView validityCategory, Boolean withCurrentOperationUpdate)
    {
      //
      //   SET_CURRENT_VALIDITY_CATEGORY function
      //

      _validityCategory = validityCategory;
      _currentContext.ProductOperation.ValidityCategoryId = (_validityCategory != null && !String.IsNullOrEmpty(_validityCategory.Id)) ? _validityCategory.Id : String.Empty;

      if (_validityCategory != null)
      {
        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateValidityCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _validityCategory);
        if ((validationView != null) && !validationView.Value)
        {
          // Geopefrerte Werte anwenden
          ValidityCategoryView prefValidityCategory = ProductOperationServiceManager.MyInstance.GetPreferredValidityCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
          _currentContext.ProductOperation.ValidityCategoryId = (prefValidityCategory != null && !String.IsNullOrEmpty(prefValidityCategory.Id)) ? prefValidityCategory.Id : String.Empty;
          validationView = ProductOperationServiceManager.MyInstance.ValidateValidityCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, prefValidityCategory);

          if ((validationView != null) && !validationView.Value)
          {
            // Backward compatibility
            ValidityCategoryView[] allValidityCategories = ProductOperationServiceManager.MyInstance.GetValidityCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
            if (allValidityCategories != null && allValidityCategories.Length > 0)
            {
              _currentContext.ProductOperation.ValidityCategoryId = (allValidityCategories[0] != null && !String.IsNullOrEmpty(allValidityCategories[0].Id)) ? allValidityCategories[0].Id : String.Empty;
              validationView = ProductOperationServiceManager.MyInstance.ValidateValidityCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, allValidityCategories[0]);

              if ((validationView == null) || validationView.Value)
              {
                SetCurrent(allValidityCategories[0], withCurrentOperationUpdate);
                return;
              }
            }

            SetCurrent(null as ValidityCategoryView, withCurrentOperationUpdate);
            return;
          }

          SetCurrent(prefValidityCategory, withCurrentOperationUpdate);
          return;
        }
      }

      // Continues to the last level with the stored consumer category.
      SetCurrent(_consumerCategory, withCurrentOperationUpdate);
    }

    /// <summary>
    /// Last level of the cascade. It uses the same fallback pattern and can end by refreshing the
    /// product from all the categories.
    /// </summary>
    private void SetCurrent(ConsumerCategoryView consumerCategory, Boolean withCurrentOperationUpdate)
    {
      //
      //   SET_CURRENT_CONSUMER_CATEGORY function
      //
      _consumerCategory = consumerCategory;
      _currentContext.ProductOperation.ConsumerCategoryId = (_consumerCategory != null && !String.IsNullOrEmpty(consumerCategory.Id)) ? consumerCategory.Id : String.Empty;

      if (_consumerCategory != null)
      {
        ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateConsumerCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, _consumerCategory);
        if ((validationView != null) && !validationView.Value)
        {
          // Geopefrerte Werte anwenden
          ConsumerCategoryView prefConsumerCategory = ProductOperationServiceManager.MyInstance.GetPreferredConsumerCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
          _currentContext.ProductOperation.ConsumerCategoryId = (prefConsumerCategory != null && !String.IsNullOrEmpty(prefConsumerCategory.Id)) ? prefConsumerCategory.Id : String.Empty;
          validationView = ProductOperationServiceManager.MyInstance.ValidateConsumerCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, prefConsumerCategory);

          if ((validationView != null) && !validationView.Value)
          {
            // Backward compatibility
            ConsumerCategoryView[] allConsumerCategories = ProductOperationServiceManager.MyInstance.GetConsumerCategories(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
            if (allConsumerCategories != null && allConsumerCategories.Length > 0)
            {
              _currentContext.ProductOperation.ConsumerCategoryId = (allConsumerCategories[0] != null && !String.IsNullOrEmpty(allConsumerCategories[0].Id)) ? allConsumerCategories[0].Id : String.Empty;
              validationView = ProductOperationServiceManager.MyInstance.ValidateConsumerCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, allConsumerCategories[0]);

              if ((validationView == null) || validationView.Value)
              {
                SetCurrent(allConsumerCategories[0], withCurrentOperationUpdate);
                return;
              }
            }

            SetCurrent(null as ConsumerCategoryView, withCurrentOperationUpdate);
            return;
          }

          SetCurrent(prefConsumerCategory, withCurrentOperationUpdate);
          return;
        }
      }

      // The product is recomputed only when the caller asked for it. With fallbacks, this runs in
      // the innermost call only, so the product is refreshed once, after every dimension has
      // settled.
      if (withCurrentOperationUpdate)
      {
        UpdateProductFromCategories();
      }
    }

    #endregion SetCurrent methods
  }
  #endregion CachDeskWindowManager class
}
