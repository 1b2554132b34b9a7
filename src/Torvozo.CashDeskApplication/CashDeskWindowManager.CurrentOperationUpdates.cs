/*
 * Keeps the cash desk's current product operation in step with the chosen product and rebuilds
 * what the window shows for it: the validity line, the prices, the short and long text, and which
 * actions are enabled. SetCurrent(ProductView) validates a product against the context, falls back
 * to other products when validation fails, aligns the three categories, and then calls
 * UpdateCurrentOperation. UpdateCurrentOperation runs the validity-date step, then the price step,
 * then builds the text, and ends by recomputing enabled actions. Every step reads and writes
 * _currentContext.ProductOperation in place. Cached text fields are compared with their old values
 * so most PropertyChanged events are raised only when a displayed value actually changes.
 */
namespace Torvozo.CashDeskApplication
{
  #region Usings

  using System;
  using System.Linq;
  using System.ComponentModel;
  using System.Drawing;
  using System.Reflection;
  using System.Windows.Forms;
  using CrystalDecisions.Shared;
  using DevExpress.XtraEditors;
  using TorvoZo.Drawing;
  using TorvoZo.Windows.Forms;
  using TorvoZo.Windows.Forms.CrystalReportControls;
  using Torvozo.Application;
  using Torvozo.Application.Configurator;
  using Torvozo.CashDeskPresentationLayer;
  using Torvozo.CashDeskServices;
  using Torvozo.CRMApplication;
  using Torvozo.Helpers;
  using Torvozo.Internationalization;
  using Torvozo.PresentationLayer;
  using Torvozo.Services;
  #endregion
  internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
  {
    #region Private Methods

    #region SetCurrent

    /// <summary>
    /// Makes a product current and validates it with a chain of fallbacks: the given product, then
    /// the preferred product, then the first product from GetProducts, and finally none. Each
    /// fallback is applied by calling this method again, so the chosen product is validated once
    /// more on entry. For example, if A is invalid and preferred P is invalid but products[0] Q is
    /// valid, the method calls SetCurrent(Q), which validates Q again, accepts it and syncs its
    /// categories.
    /// </summary>
    private void SetCurrent(ProductView product)
    {
      // Nothing is redone when both products are null or both have the same Id. A product whose Id
      // is null or empty never counts as equal, so it is processed again every time.
      if ((product == null && _product == null) ||
          (product != null && !string.IsNullOrEmpty(product.Id) && _product != null && product.Id == _product.Id))
      {
        return;
      }
      _product = product;
      // The candidate's id goes into the operation before ValidateProduct, because the service
      // receives the operation as well as the product. A missing id becomes an empty string, never
      // null.
      _currentContext.ProductOperation.ProductId = _product != null && !string.IsNullOrEmpty(_product.Id) ? _product.Id : string.Empty;

      ValidationView validationView;

      if (_product != null)
      {
        validationView = ProductOperationServiceManager.MyInstance.ValidateProduct(_currentContext.Login, _currentContext.Shift,
                                                                                           _currentContext.Transaction, _currentContext.ProductOperation, _product);
        // Only an explicit false result starts the fallback; a null ValidationView is treated as
        // valid.
        if (validationView != null && !validationView.Value)
        {
          ProductView preferredProduct = ProductOperationServiceManager.MyInstance.GetPreferredProduct(_currentContext.Login, _currentContext.Shift,
                                                                                           _currentContext.Transaction, _currentContext.ProductOperation);
          // The operation is switched to the preferred product's id before that product is
          // validated, following the same rule as above; preferredProduct may be null, giving an
          // empty id.
          _currentContext.ProductOperation.ProductId = preferredProduct != null && !string.IsNullOrEmpty(preferredProduct.Id) ?
                                                          preferredProduct.Id : string.Empty;

          validationView = ProductOperationServiceManager.MyInstance.ValidateProduct(_currentContext.Login, _currentContext.Shift,
                                                                                             _currentContext.Transaction, _currentContext.ProductOperation, preferredProduct);
          if (validationView != null && !validationView.Value)
          {
            // Only the first element of this list is tried, unlike UpdateProductFromCategories,
            // which walks the whole list.
            ProductView[] products = ProductOperationServiceManager.MyInstance.GetProducts(_currentContext.Login, _currentContext.Shift,
                                                                                           _currentContext.Transaction, _currentContext.ProductOperation);
            if (products != null && products.Length > 0)
            {
              _currentContext.ProductOperation.ProductId = products[0] != null && !string.IsNullOrEmpty(products[0].Id) ?
                                                                      products[0].Id : string.Empty;
              validationView = ProductOperationServiceManager.MyInstance.ValidateProduct(_currentContext.Login, _currentContext.Shift,
                                                                                                 _currentContext.Transaction, _currentContext.ProductOperation, products[0]);
              // Null or true accepts products[0]; the recursive call then re-runs validation and
              // the category sync for it.
              if (validationView == null || validationView.Value)
              {
                SetCurrent(products[0]);
                return;
              }
            }

            // No usable product was found, so the method recurses with null, which lands in the
            // branch that picks preferred categories.
            SetCurrent((ProductView)null);
            return;
          }

          // The preferred product passed validation (or the result was null). If preferredProduct
          // itself is null, the recursion takes the no-product path.
          SetCurrent(preferredProduct);
          return;
        }
      }

      // With no product, the categories are filled from preferred data first, and then a product
      // matching them is searched; that search may call back into this method.
      if (_product == null)
      {
        UpdateContextWithPreferredData(PreferredDataEnum.ProductCategory | PreferredDataEnum.ValidityCategory |
                                       PreferredDataEnum.ConsumerCategory);
        UpdateProductFromCategories();
        return;
      }

      // Each category is taken from the product's own category id. When that lookup returns null,
      // the current category is set to null and then to the preferred category for the operation.
      // Product, validity and consumer categories are handled in that order, each with false as
      // the second argument.
      ProductCategoryView productCategory = ProductOperationServiceManager.MyInstance.GetProductCategory(_currentContext.Login,
                                                                                                                _product.ProductCategoryId);
      if (productCategory != null)
      {
        SetCurrent(productCategory, false);
      }
      else
      {
        SetCurrent((ProductCategoryView)null, false);
        SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredProductCategory(_currentContext.Login, _currentContext.Shift,
                                                                                         _currentContext.Transaction, _currentContext.ProductOperation), false);
      }

      ValidityCategoryView validityCategory = ProductOperationServiceManager.MyInstance.GetValidityCategory(_currentContext.Login,
                                                                                                             _product.ValidityCategoryId);
      if (validityCategory != null)
      {
        SetCurrent(validityCategory, false);
      }
      else
      {
        SetCurrent((ValidityCategoryView)null, false);
        SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredValidityCategory(_currentContext.Login, _currentContext.Shift,
                                                                                          _currentContext.Transaction, _currentContext.ProductOperation), false);
      }

      ConsumerCategoryView consumerCategory = ProductOperationServiceManager.MyInstance.GetConsumerCategory(_currentContext.Login,
                                                                                                            _product.ConsumerCategoryId);
      if (consumerCategory != null)
      {
        SetCurrent(consumerCategory, false);
      }
      else
      {
        SetCurrent((ConsumerCategoryView)null, false);
        SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredConsumerCategory(_currentContext.Login, _currentContext.Shift,
                                                                                          _currentContext.Transaction, _currentContext.ProductOperation), false);
      }

      // Only the non-null product path reaches here: date and issuing media type come from
      // preferred data, then the operation is recomputed and the action pad refreshed.
      UpdateContextWithPreferredData(PreferredDataEnum.Date | PreferredDataEnum.IssuingMediaType);
      UpdateCurrentOperation();
      UpdateActionPad();
    }

    /// <summary>
    /// Picks the first product that fits the current categories. Each candidate's id is written
    /// into the operation before it is validated, and a null or true result accepts it. For
    /// example, with [X invalid, Y valid, Z], Y is chosen and Z is never checked. If the list is
    /// empty or nothing passes, product stays null.
    /// </summary>
    private void UpdateProductFromCategories()
    {
      ProductView product = null;

      ProductView[] products = ProductOperationServiceManager.MyInstance.GetProductsFromCategories(_currentContext.Login, _currentContext.Shift,
                                                                                                     _currentContext.Transaction, _currentContext.ProductOperation, ProductTypeFilterEnum.All);
      if (products != null && products.Length > 0)
      {
        foreach (ProductView tempProduct in products)
        {
          _currentContext.ProductOperation.ProductId = tempProduct != null && !string.IsNullOrEmpty(tempProduct.Id) ? tempProduct.Id : string.Empty;
          ValidationView validationView = ProductOperationServiceManager.MyInstance.ValidateProduct(_currentContext.Login, _currentContext.Shift,
                                                                                                                                            _currentContext.Transaction, _currentContext.ProductOperation, tempProduct);
          if (validationView == null || validationView.Value)
          {
            product = tempProduct;
            break;
          }
        }
      }
      // The loop left the id of the last candidate tried in the operation, so it is reset here to
      // the chosen product, or to empty when none was chosen.
      _currentContext.ProductOperation.ProductId = product != null && !string.IsNullOrEmpty(product.Id) ? product.Id : string.Empty;

      // When the choice matches the current product, or both are null, only the operation is
      // recomputed. Calling SetCurrent in that case would return early and skip
      // UpdateCurrentOperation entirely.
      if ((product == null && _product == null) ||
          (product != null && !string.IsNullOrEmpty(product.Id) && _product != null && product.Id == _product.Id))
      {
        UpdateCurrentOperation();
        return;
      }
      SetCurrent(product);
    }

    #endregion

    #region UpdateCurrentOperation..

    /// <summary>
    /// Validity dates are written into the operation before the price step runs, and both come
    /// before the string representations are requested. Trace entry and exit sit in try/finally, so
    /// the exit is traced even when an exception is thrown.
    /// </summary>
    private void UpdateCurrentOperation()
    {
      if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod());
      try
      {
        UpdateCurrentOperationValidityDates();
        UpdateCurrentOperationPrices();

        ValidationView validationView = ProductOperationServiceManager.MyInstance.SetProductOperationStringRepresentations(_currentContext.Login, _currentContext.Shift,
                                                                                                                           _currentContext.Transaction, _currentContext.ProductOperation);

        // Display message if current product operation is not valid
        Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

        // Here a null result counts as failure, unlike the validation checks elsewhere in this
        // file. The text is then built locally. Primary is the product text. Secondary is the
        // catalog text, joined to the price category text with the localized hyphen format when
        // both exist. The long text joins primary and secondary the same way. For example, primary
        // "A", empty catalog and price category "C" give secondary "C" and long text
        // Format(hyphen, "A", "C"). With an empty primary, the long text is just "C".
        if (validationView == null || !validationView.Value)
        {
          _currentContext.ProductOperation.PrimaryShortStringRepresentation = _product != null && !string.IsNullOrEmpty(_product.StringRepresentation) ? _product.StringRepresentation : string.Empty;
          _currentContext.ProductOperation.SecondaryShortStringRepresentation = _catalog != null && !string.IsNullOrEmpty(_catalog.StringRepresentation) ? _catalog.StringRepresentation : string.Empty;
          if (_priceCategory != null && !string.IsNullOrEmpty(_priceCategory.StringRepresentation))
          {
            if (string.IsNullOrEmpty(_currentContext.ProductOperation.SecondaryShortStringRepresentation))
            {
              _currentContext.ProductOperation.SecondaryShortStringRepresentation = _priceCategory.StringRepresentation;
            }
            else
            {
              _currentContext.ProductOperation.SecondaryShortStringRepresentation = string.Format(LocalizedText.StringConcatenationHyphen, _currentContext.ProductOperation.SecondaryShortStringRepresentation, _priceCategory.StringRepresentation);
            }
          }

          // Update also long string representaion
          _currentContext.ProductOperation.StringRepresentation = _currentContext.ProductOperation.PrimaryShortStringRepresentation;
          if (!string.IsNullOrEmpty(_currentContext.ProductOperation.SecondaryShortStringRepresentation))
          {
            if (string.IsNullOrEmpty(_currentContext.ProductOperation.StringRepresentation))
            {
              _currentContext.ProductOperation.StringRepresentation = _currentContext.ProductOperation.SecondaryShortStringRepresentation;
            }
            else
            {
              _currentContext.ProductOperation.StringRepresentation = string.Format(LocalizedText.StringConcatenationHyphen, _currentContext.ProductOperation.StringRepresentation, _currentContext.ProductOperation.SecondaryShortStringRepresentation);
            }
          }
        }

        OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationData1stLine"));
        OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationData2ndLine"));

        // False asks for a full recompute of enabled actions rather than the selection-only
        // shortcut.
        UpdateEnabledActions(false);
      }
      finally
      {
        if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod());
      }
    }

    /// <summary>
    /// Sets the operation's validity start date and builds the text and colour of the third display
    /// line. The end date and the period text come from service calls made after the start date is
    /// set.
    /// </summary>
    private void UpdateCurrentOperationValidityDates()
    {
      if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod());
      try
      {
        string validityDateString = string.Empty;
        // The base line colour is the default. It is kept, with empty text, when there is no
        // product operation.
        Color validityDateStringColor = base.CurrentOperationData3rdLine.Color;

        if (_currentContext.ProductOperation != null)
        {
          if (_dateMode == DateMode.Today)
          {
            // In Today mode the remembered start date is refreshed to today on every call, and the
            // remembered time is refreshed only in Now time mode.
            _lastSelectedValidityStartDate = System.DateTime.Today;
            if (_timeMode == TimeMode.Now)
            {
              _lastSelectedValidityStartTime = System.DateTime.Now.TimeOfDay;
            }
          }
          else
          {
            if (_timeMode == TimeMode.Now)
            {
              // Set the validity start time to zero if date mode is not today
              // By this way, if next option for time mode is "now", time mode
              // will start from midnight. If this option
              // is manual date mode, there is no side effect.
              _lastSelectedValidityStartTime = TimeSpan.Zero;
            }
          }

          // By default the start is date-only and shown in Anthracite. The branches below may add
          // the remembered time, or replace the start date with the current moment.
          _currentContext.ProductOperation.ValidityStartDate = _lastSelectedValidityStartDate.Date;

          validityDateStringColor = Colors.Anthracite;
          // Worked cases for the start date. Today with time mode Now gives the date plus the
          // current time in the default colour. A time-based validity category gives the date plus
          // the remembered time in Anthracite, for example today at 14:30. A non-time-based
          // category in Today mode gives DateTime.Now in the default colour. Any other case stays
          // date-only in Anthracite.
          if (_dateMode == DateMode.Today && _timeMode == TimeMode.Now)
          {
            _currentContext.ProductOperation.ValidityStartDate = _lastSelectedValidityStartDate.Date.Add(_lastSelectedValidityStartTime);
            validityDateStringColor = base.CurrentOperationData3rdLine.Color;
          }
          else if (!string.IsNullOrEmpty(_currentContext.ProductOperation.ValidityCategoryId))
          {
            ValidityCategoryView resultValidityCategory = ProductOperationServiceManager.MyInstance.GetValidityCategory(_currentContext.Login, _currentContext.ProductOperation.ValidityCategoryId);
            if (resultValidityCategory != null)
            {
              if (resultValidityCategory.IsTimeBased)
              {
                _currentContext.ProductOperation.ValidityStartDate = _lastSelectedValidityStartDate.Date.Add(_lastSelectedValidityStartTime);
                validityDateStringColor = Colors.Anthracite;
              }
              else
              {
                if (_dateMode == DateMode.Today)
                {
                  _currentContext.ProductOperation.ValidityStartDate = System.DateTime.Now;
                  validityDateStringColor = base.CurrentOperationData3rdLine.Color;
                }
              }
            }
          }

          // The end date is seeded equal to the start, with NoValidityEndDate set to true, before
          // the operation is passed to SetProductValidityEndDate. The end-date text below appears
          // only if that flag is false afterwards.
          _currentContext.ProductOperation.ValidityEndDate = _currentContext.ProductOperation.ValidityStartDate;
          _currentContext.ProductOperation.NoValidityEndDate = true;

          ValidationView validationViewSetProductValidityEndDate = ProductOperationServiceManager.MyInstance.SetProductValidityEndDate(_currentContext.Login,
                                                                                                                                        _currentContext.Shift,
                                                                                                                                        _currentContext.Transaction,
                                                                                                                                        _currentContext.ProductOperation);

          Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationViewSetProductValidityEndDate);

          string validityPeriods = ProductOperationServiceManager.MyInstance.FormatProductValidityPeriod(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
          // Any non-null period text from the service, even an empty one, is used as it stands,
          // and all of the local formatting below is skipped.
          if (validityPeriods != null)
          {
            validityDateString = validityPeriods;
          }
          else
          {
            bool isDeposit = false;
            // The line counts as a deposit only when the operation's Deposit flag is set and
            // ValidateDeposit returns null or true.
            if (_currentContext.ProductOperation.Deposit)
            {
              ValidationView validationViewDeposit = ProductOperationServiceManager.MyInstance.ValidateDeposit(_currentContext.Login,
                                                                                                             _currentContext.Shift,
                                                                                                             _currentContext.Transaction,
                                                                                                             _currentContext.ProductOperation);

              // Depot qui repose sur le périmètre ?
              isDeposit = (validationViewDeposit == null || validationViewDeposit.Value);

            }

            // Display validity date start (always)
            if (_currentContext.ProductOperation.ValidityStartDate != DateTime.MinValue)
            {
              // A start at exactly midnight is shown as a short date; any other time of day is
              // shown as a full date-time string in the current culture.
              if (_currentContext.ProductOperation.ValidityStartDate.TimeOfDay == TimeSpan.Zero)
              {
                validityDateString = _currentContext.ProductOperation.ValidityStartDate.ToShortDateString();
              }
              else
              {
                validityDateString = _currentContext.ProductOperation.ValidityStartDate.ToString();
              }
            }


            // Display validity date end (if valid because can have refresh above)
            if (validationViewSetProductValidityEndDate == null || validationViewSetProductValidityEndDate.Value)
            {
              if (!isDeposit)
              {
                // Si la case  date-fin (obligatoire) n'est pas coché
                // On affiche une flèche + la date de fin.
                if (!_currentContext.ProductOperation.NoValidityEndDate)
                {
                  if (_currentContext.ProductOperation.ValidityEndDate != System.DateTime.MaxValue)
                  {
                    if (_currentContext.ProductOperation.ValidityStartDate < _currentContext.ProductOperation.ValidityEndDate)
                    {
                      if (_currentContext.ProductOperation.ValidityEndDate.TimeOfDay == TimeSpan.Zero)
                      {
                        validityDateString = string.Format(LocalizedText.StringConcatenationArrow, validityDateString, _currentContext.ProductOperation.ValidityEndDate.ToShortDateString());
                      }
                      else
                      {
                        validityDateString = string.Format(LocalizedText.StringConcatenationArrow, validityDateString, _currentContext.ProductOperation.ValidityEndDate.ToString());
                      }
                    }
                  }
                }
              }
            }

            // Display deposit text
            if (isDeposit)
            {
              // Deposit lines put the localized deposit word before the dates, joined with the
              // hyphen format.
              validityDateString = string.Format(LocalizedText.StringConcatenationHyphen, FindMessage(LocalizationEnum.Deposit), validityDateString);
            }
          }
        }

        // The event fires when either the text or the colour differs, so a change of colour alone
        // still refreshes the line.
        if (_currentOperationData3rdLineText != validityDateString || _currentOperationData3rdLineColor != validityDateStringColor)
        {
          _currentOperationData3rdLineText = validityDateString;
          _currentOperationData3rdLineColor = validityDateStringColor;

          OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationData3rdLine"));
        }
      }
      finally
      {
        if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod());
      }
    }

    /// <summary>
    /// Recomputes the unit and total price text. NoUnitPrice is cleared and any earlier calculator
    /// is dropped, so a new one is built only for an operation that passes ProductOperationIsValid.
    /// Pricing runs only if the calculator's product validation returns null or true. The wait
    /// cursor is shown only while the calculator works.
    /// </summary>
    private void UpdateCurrentOperationPrices()
    {
      if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod());
      try
      {
        _currentContext.ProductOperation.NoUnitPrice = false;

        // Might have created a processor in UpdateCurrentOperation...
        if (_currentProductOperationPriceCalculator != null)
        {
          _currentProductOperationPriceCalculator = null;
        }

        // These defaults mean that an invalid operation, or one rejected by product validation,
        // leaves the mode at None and both price texts empty.
        CurrentProductOperationPriceCalculator.PriceCalculationModeEnum priceCalculationMode = CurrentProductOperationPriceCalculator.PriceCalculationModeEnum.None;
        decimal discountUnitPrice = 0;
        decimal discountPrice = 0;

        _isCurrentOperationValid = HelperClass.ProductOperationIsValid(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);

        string priceString;
        if (_isCurrentOperationValid)
        {
          // start "wait" cursor
          this.Cursor = Cursors.WaitCursor;

          _currentProductOperationPriceCalculator = new CurrentProductOperationPriceCalculator(_currentContext);

          ValidationView validationView = _currentProductOperationPriceCalculator.ValidateProducts();

          Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);

          if (validationView == null || validationView.Value)
          {
            validationView = _currentProductOperationPriceCalculator.UpdateUnitPrice(out priceCalculationMode, out discountUnitPrice, out discountPrice);

            Torvozo.Application.HelperClass.ShowValidationViewMessage(this, validationView);
          }
          // Validity is read again after the calculator has run, so _isCurrentOperationValid
          // reflects the operation as it stands after pricing.
          _isCurrentOperationValid = HelperClass.ProductOperationIsValid(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);

          // stop "wait" cursor
          this.Cursor = Cursors.Default;
        }

        string oldLine2AdditionalInfo = _currentOperationData2ndLineAdditionalInfo;

        if (priceCalculationMode == CurrentProductOperationPriceCalculator.PriceCalculationModeEnum.MainAndMandatoryProducts)
        {
          _currentOperationData2ndLineAdditionalInfo = FindMessage(LocalizationEnum.WithMandatoryAdditionalProductsPrices);
        }
        else
        {
          _currentOperationData2ndLineAdditionalInfo = null;
        }

        if (oldLine2AdditionalInfo != _currentOperationData2ndLineAdditionalInfo)
        {
          this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationData2ndLine"));
        }

        string oldCurrentOperationUnitPriceText = _currentOperationUnitPriceText;
        string oldCurrentOperationPriceText = _currentOperationPriceText;

        _currentOperationUnitPriceText = string.Empty;
        _currentOperationPriceText = string.Empty;

        // Both prices use the currency named by the operation. A null format result becomes empty
        // text, and mode None leaves both texts empty.
        if (priceCalculationMode != CurrentProductOperationPriceCalculator.PriceCalculationModeEnum.None)
        {
          CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency(_currentContext.Login,
                                                                                           _currentContext.ProductOperation.CurrencyId);

          string priceFormating = CurrencyServiceManager.MyInstance.Format(discountUnitPrice, currency);
          _currentOperationUnitPriceText = priceFormating != null ? priceFormating : string.Empty;

          priceString = CurrencyServiceManager.MyInstance.Format(discountPrice, currency);
          _currentOperationPriceText = priceString != null ? priceString : string.Empty;
        }

        // Unit price and total are announced separately, each only when its own text changed.
        if (oldCurrentOperationUnitPriceText != _currentOperationUnitPriceText)
        {
          this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationUnitPrice"));
        }

        if (oldCurrentOperationPriceText != _currentOperationPriceText)
        {
          this.OnPropertyChanged(new PropertyChangedEventArgs("CurrentOperationPrice"));
        }
      }
      finally
      {
        if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod());
      }
    }

    #endregion

    /// <summary>
    /// Keeps the operation's OrderVoucher flag in line with the B2B customer. The flag is cleared
    /// when there is no customer or the customer does not require vouchers. When vouchers are
    /// required and operations are already listed, the flag is kept only if the last listed row is
    /// a product operation that has OrderVoucher set. An off flag is switched on only when the
    /// customer requires vouchers and the list is empty. For example, a requiring customer with an
    /// empty list turns the flag on.
    /// </summary>
    private void UpdateCurrentOperationOrderVoucher()
    {
      bool oldOrderVoucherProperty = _currentContext.ProductOperation.OrderVoucher;
      if (_currentContext.ProductOperation.OrderVoucher)
      {
        if (_b2bCustomer == null || !_b2bCustomer.MustUseOrderVoucher)
        {
          _currentContext.ProductOperation.OrderVoucher = false;
        }
        else
        {
          // Indiquer obligatoire pour la première opération.
          if (_operationsToDisplay != null && _operationsToDisplay.Count > 0)
          {
            if (!(_operationsToDisplay[_operationsToDisplay.Count - 1].Tag is ProductOperationView) ||
                !((ProductOperationView)_operationsToDisplay[_operationsToDisplay.Count - 1].Tag).OrderVoucher)
            {
              // Si la dernière opé n'est pas indiqué
              _currentContext.ProductOperation.OrderVoucher = false;
            }
          }
        }
      }
      else
      {
        if (_b2bCustomer != null && _b2bCustomer.MustUseOrderVoucher)
        {
          if (_operationsToDisplay == null || _operationsToDisplay.Count == 0)
          {
            _currentContext.ProductOperation.OrderVoucher = true;
          }
        }
      }

      bool needToUpdateLightsMode = false;
      // The information area and LightsMode change only when the flag actually flips. Turning it
      // on shows the capture message and the customer's text, and turning it off clears the
      // information data.
      if (!oldOrderVoucherProperty && _currentContext.ProductOperation.OrderVoucher)
      {
        // _b2bCustomer cannot be null here: a flag that was off is turned on only in the branch
        // that has already checked the customer is non-null.
        UpdateInformationData(false, FindMessage(LocalizationEnum.OrderVoucherCapture), _b2bCustomer.StringRepresentation);
        needToUpdateLightsMode = true;
      }
      else if (oldOrderVoucherProperty && !_currentContext.ProductOperation.OrderVoucher)
      {
        UpdateInformationData(true, null, null);
        needToUpdateLightsMode = true;
      }

      if (needToUpdateLightsMode)
      {
        OnPropertyChanged(new PropertyChangedEventArgs("LightsMode"));
      }
    }

    #region UpdateEnabledActions

    /// <summary>
    /// Computes the EnabledActions flags. While any wait flag is set or the pad is disabled, every
    /// action is turned off and the recompute is deferred. With
    /// onlyUpdateEnabledActionsFromSelectedOperation true, only Delete and Edit are recomputed from
    /// the selected row and the other bits are kept. Otherwise Sale, AddCurrentOperation and
    /// AdvanceOperation are rebuilt from scratch.
    /// </summary>
    private void UpdateEnabledActions(bool onlyUpdateEnabledActionsFromSelectedOperation)
    {
      if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodEntered(System.Reflection.MethodBase.GetCurrentMethod());
      try
      {
        // Actuellement on utilise le moteur ActionPad pour gérer les timeout. 
        // Hors pour ActionPad le paramétrage de l'état enabled (propriété GuiElement.Enabled) des actions n'est pas
        // rattaché au timeout (le timeout est dissocié de l'état de l'action). Bizarre mais c'est comme ça !
        if (_waitRefreshFromConstructor || _waitEnabledActionsRefreshFromUserAction || _waitClearIssuingDone || _waitIssuingDoneNewTransaction || !CashDeskPad.Enabled)
        {
          // Records that the actions were set to None without being computed.
          _refreshEnabledActionsNeeded = true;

          EnabledActions = EnabledActions4CashDeskWindowEnum.None;
        }
        else
        {
          _refreshEnabledActionsNeeded = false;

          EnabledActions4CashDeskWindowEnum newValue = EnabledActions4CashDeskWindowEnum.None;

          // Mode optimisation : Mettre à jour l'état des actions disponibles en provenance de la sélection sur le premier niveau du menu.
          if (onlyUpdateEnabledActionsFromSelectedOperation)
          {
            // The earlier flags are kept, and only the two selection-dependent bits are cleared so
            // the block below can set them again.
            newValue = EnabledActions;

            // Attention : Ces 2 actions sont prise en compte dans ce mode...
            newValue = newValue & ~EnabledActions4CashDeskWindowEnum.DeleteOperation;
            newValue = newValue & ~EnabledActions4CashDeskWindowEnum.EditOperation;
          }
          else
          {
            ValidationView validationView = TransactionServiceManager.MyInstance.GetTransactionRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, TransactionFunctionEnum.Sale);
            // A null right check counts as granted, so TransactionSale is enabled.
            if (validationView == null || validationView.Value)
            {
              newValue |= EnabledActions4CashDeskWindowEnum.TransactionSale;
            }
            else
            {
              CurrentOperationTypeIsSale = true;
            }

            // Adding the current operation needs it valid. In addition, either the end is being
            // shown or the list is empty with issuing done, or the last listed operation is not an
            // information line.
            if ((_showTransactionEnd || _operationsToDisplay == null || _operationsToDisplay.Count == 0) && IssuingManager.IsIssuingDone())
            {
              // For example, with a non-empty list, the end not shown, and an Information row
              // last, Add stays off even for a valid operation. An empty list with issuing not
              // done also leaves Add off, because the second test needs at least one row.
              if (_isCurrentOperationValid)
              {
                newValue |= EnabledActions4CashDeskWindowEnum.AddCurrentOperation;
              }
            }
            else if (_operationsToDisplay != null && _operationsToDisplay.Count > 0 && _operationsToDisplay[_operationsToDisplay.Count - 1].Type != OperationTypeEnum.Information)
            {
              if (_isCurrentOperationValid)
              {
                newValue |= EnabledActions4CashDeskWindowEnum.AddCurrentOperation;
              }
            }

            if (_operationsToDisplay != null && _operationsToDisplay.Count > 0)
            {
              // AdvanceOperation needs at least one listed operation and does not depend on the
              // current operation's validity.
              newValue |= EnabledActions4CashDeskWindowEnum.AdvanceOperation;
            }
          }

          // Delete and Edit are considered only when the end is not shown, issuing is done, no
          // issuing clear is pending, orders are not closing, and the selected row's Tag is a
          // ProductOperationView. A null deletion mode, or any mode other than the two handled
          // cases, adds neither action.
          if (!(_showTransactionEnd) && IssuingManager.IsIssuingDone() && !_waitClearIssuingDone && !_closingOrders && SelectedOperation != null && SelectedOperation.Tag is ProductOperationView)
          {
            System.Nullable<ProductOperationDeletionModeEnum> deletionMode = TransactionServiceManager.MyInstance.GetProductOperationDeletionMode(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, (ProductOperationView)SelectedOperation.Tag);
            if (deletionMode != null)
            {
              switch (deletionMode)
              {
                // In this mode the line can always be deleted, and it can also be edited when
                // the selected row is a product operation.
                case ProductOperationDeletionModeEnum.TransactionEndCaptureRestrictedRefund:
                  {
                    newValue |= EnabledActions4CashDeskWindowEnum.DeleteOperation;
                    if (SelectedOperation.Type == OperationTypeEnum.ProductOperation)
                    {
                      newValue |= EnabledActions4CashDeskWindowEnum.EditOperation;
                    }
                  }
                  break;
                case ProductOperationDeletionModeEnum.CancellationRestrictedRefund:
                  {
                    // In this mode deleting additionally needs the Cancel transaction right; a
                    // null result counts as granted. Other deletion modes add no line action.
                    ValidationView validationView = TransactionServiceManager.MyInstance.GetTransactionRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, TransactionFunctionEnum.Cancel);
                    if (validationView == null || validationView.Value)
                    {
                      newValue |= EnabledActions4CashDeskWindowEnum.DeleteOperation;
                    }

                  }
                  break;
              }
            }
          }

          // The computed flags are assigned in one step at the end, rather than bit by bit as they
          // are found.
          EnabledActions = newValue;
        }
      }
      finally
      {
        if (TraceHelper.UseMethodCallTracking) TraceHelper.TraceMethodLeft(System.Reflection.MethodBase.GetCurrentMethod());
      }
    }
    #endregion

    #endregion
  }
}
