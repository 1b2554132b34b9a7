/*
 * Loads the preferred settings for the cash desk's current product operation and manages the list
 * of operations for the open transaction. UpdateContextWithPreferredData takes a flag mask and
 * runs one section for each selected kind of data. Each section asks a service manager singleton
 * for the preferred value and writes it into _currentContext.ProductOperation or into one of the
 * mode fields (deposit, date, time, ticket medium, frontal feeding).
 * CreateNewCurrentProductOperation copies the current operation into a new one, puts it in the
 * context, and only then reapplies the quantity, date and issuing-media preferences, so that those
 * sections work on the new object. UpdateOperationsToShowWithTransactionData rebuilds the
 * operation dictionary, the bound display list and the running balance from the transaction's
 * product and payment operations.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.CRMApplication;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    internal partial class CashDeskWindowManager : Torvozo.CashDeskPresentationLayer.CashDeskWindowManager
    {
        #region Methods

        /// <summary>
        /// Runs one section for each flag selected in preferredData, in a fixed order: operation
        /// type, start pad, favorite pad, quantity, date/time, data carrier, customers, currency,
        /// categories, product, issuing media type. Later service calls receive the current
        /// ProductOperation as it stands after the earlier sections have changed it. Sections that
        /// change something shown on the action pad only set needActionPadUpdate, and the pad is
        /// redrawn once at the end.
        /// </summary>
        private void UpdateContextWithPreferredData(PreferredDataEnum preferredData)
        {
            // Entry and exit tracing are paired through the finally block, so the exit trace is
            // written even when a section throws.
            if (TraceHelper.UseMethodCallTracking)
                TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod(), preferredData.ToString());
            try
            {
                // Any section that changes a mode or a pad panel sets this flag. One
                // UpdateActionPad call at the end then covers all sections, instead of one redraw
                // per section.
                bool needActionPadUpdate = false;

                // Every section uses this test. The equality check against All comes first, so All
                // selects every section whatever bits it holds. Any other mask selects a section
                // only when that flag's bits are all set.
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.CurrentActionType) == PreferredDataEnum.CurrentActionType)
                {
                    CurrentOperationTypeIsSale = true;
                }


                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.CashDeskPad) == PreferredDataEnum.CashDeskPad)
                {
                    needActionPadUpdate = true;

                    // The pad is cleared and the start panel reference is dropped before loading.
                    // If the load returns no panels, _actionPadStartPanel stays null and does not
                    // point at a control that was removed.
                    HelperClass.ClearActionPad(CashDeskPad);

                    _actionPadStartPanel = null;

                    // When _currentContext or its Login is null, the null-conditional chain passes
                    // null as the login to GetMainActionPad. Only the first loaded panel is kept
                    // as the start panel.
                    List<Control> panels = HelperClass.LoadActionPadView(ActionPadServiceManager.MyInstance.GetMainActionPad(_currentContext?.Login?.GetServicesLogin(), ActionPadRoleEnum.CashDeskStart), CashDeskPad);
                    if (panels.Count > 0)
                    {
                        _actionPadStartPanel = panels[0];
                    }
                }

                // The favorite custom panel is loaded into CashDeskPad like the start pad, but the
                // pad is not cleared here. The previous favorite panel is disposed because it is
                // about to be replaced.
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.FavoriteCustomPad) == PreferredDataEnum.FavoriteCustomPad)
                {
                    needActionPadUpdate = true;

                    if (_actionPadFavoriteCustomPanel != null)
                    {
                        _actionPadFavoriteCustomPanel.Dispose();
                    }
                    _actionPadFavoriteCustomPanel = null;

                    List<Control> panels = HelperClass.LoadActionPadView(ActionPadServiceManager.MyInstance.GetMainActionPad(_currentContext?.Login?.GetServicesLogin(), ActionPadRoleEnum.FavoriteCustom), CashDeskPad);
                    if (panels.Count > 0)
                    {
                        _actionPadFavoriteCustomPanel = panels[0];
                    }
                }


                // Resets quantity concatenation and sets Quantity to int.MinValue before the
                // lookup. When the service returns no quantity filter, Quantity stays
                // int.MinValue.
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.Quantity) == PreferredDataEnum.Quantity)
                {
                    _withQuantityConcat = false;

                    _currentContext.ProductOperation.Quantity = int.MinValue;
                    NumericAttributeTypeView quantityFilter = ProductOperationServiceManager.MyInstance.GetQuantityFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if (quantityFilter != null)
                    {
                        // An int DefaultValue is used as is. A decimal is truncated toward zero by
                        // Decimal.ToInt32 (2.9 becomes 2). Any other type is parsed from its
                        // string form.
                        if (quantityFilter.DefaultValue is int)
                        {
                            _currentContext.ProductOperation.Quantity = (int)quantityFilter.DefaultValue;
                        }
                        else if (quantityFilter.DefaultValue is decimal)
                        {
                            _currentContext.ProductOperation.Quantity = Decimal.ToInt32((decimal)quantityFilter.DefaultValue);
                        }
                        else
                        {
                            decimal value;
                            // Decimal.TryParse uses the current culture. For example, "3" becomes
                            // 3. A string that cannot be parsed falls back to the filter's
                            // MinValue.
                            if (Decimal.TryParse(quantityFilter.DefaultValue.ToString(), out value))
                            {
                                _currentContext.ProductOperation.Quantity = Decimal.ToInt32(value);
                            }
                            else
                            {
                                // Decimal.ToInt32 throws OverflowException for values outside the
                                // int range. The exception goes through the finally block and out
                                // of this method.
                                _currentContext.ProductOperation.Quantity = Decimal.ToInt32(quantityFilter.MinValue);
                            }
                        }
                    }

                    // Raised whether or not a filter was found, so bound controls re-read the
                    // quantity even when it stayed int.MinValue.
                    OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("CurrentOperationQuantity"));
                }


                // Three steps in order: deposit mode, validity start date, then validity start
                // time. The time step reads the _dateMode that the date step just set.
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.Date) == PreferredDataEnum.Date)
                {
                    // Stays null until a step needs it. The tomorrow check below then reuses any
                    // preference already fetched in the deposit step instead of calling the
                    // service again.
                    ValidityStartDatePreferenceView validityStartDatePreference = null;
                    bool updateFilter = true;


                    // DepositAndBlocked is kept unless the service explicitly reports that the
                    // Deposit right is not granted (Value false). A null validation also keeps the
                    // blocked mode.
                    if (_depositMode == DepositMode.DepositAndBlocked)
                    {
                        updateFilter = false;

                        ValidationView depositRightValidation = ProductOperationServiceManager.MyInstance.GetProductRight(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, ProductFunctionEnum.Deposit);
                        if (depositRightValidation != null && !depositRightValidation.Value)
                        {
                            updateFilter = true;
                        }
                    }

                    if (updateFilter)
                    {
                        // The mode before recalculation is saved, so that a change can be detected
                        // and reported to the action pad.
                        DepositMode lastDepositMode = _depositMode;
                        
                        // The recalculated mode is None unless the preference has Deposit set, in
                        // which case it becomes Deposit.
                        _depositMode = DepositMode.None;

                        if (validityStartDatePreference == null)
                        {
                            validityStartDatePreference = ProductOperationServiceManager.MyInstance.GetValidityStartDatePreference(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                        }
                        if (validityStartDatePreference != null && validityStartDatePreference.Deposit)
                        {
                            _depositMode = DepositMode.Deposit;
                        }
                        
                        // ProductOperation.Deposit is written only when the mode actually changed.
                        // With an unchanged mode, the operation's current Deposit value is left as
                        // it is.
                        if (lastDepositMode != _depositMode)
                        {
                            needActionPadUpdate = true;

                            _currentContext.ProductOperation.Deposit = (_depositMode == DepositMode.Deposit || _depositMode == DepositMode.DepositAndBlocked);
                        }
                    }


                    // The date step is skipped when there is no filter or the attribute is
                    // time-only (DateType Time).
                    DateAttributeTypeView validityStartDateFilter = ProductOperationServiceManager.MyInstance.GetValidityStartDateFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if (validityStartDateFilter != null && validityStartDateFilter.DateType != DateAttributeTypeEnum.Time)
                    {
                        updateFilter = true;

                        // A blocked date mode is kept while the last selected date lies within the
                        // filter's MinValue..MaxValue, bounds included. For example, a last date
                        // on the 10th with a range from the 1st to the 5th forces a recalculation.
                        if (_dateMode == DateMode.SpecificDateAndBlocked || _dateMode == DateMode.TomorrowAndBlocked)
                        {
                            updateFilter = false;

                            if (_lastSelectedValidityStartDate < validityStartDateFilter.MinValue || validityStartDateFilter.MaxValue < _lastSelectedValidityStartDate)
                            {
                                updateFilter = true;
                            }
                        }

                        if (updateFilter)
                        {
                            DateMode lastDateMode = _dateMode;

                            // Today and today's date are the fallback when the filter's
                            // DefaultValue is not a DateTime.
                            _dateMode = DateMode.Today;

                            _lastSelectedValidityStartDate = DateTime.Today;


                            if (validityStartDateFilter.DefaultValue is DateTime)
                            {
                                // .Date drops the time part before comparing. A default equal to
                                // today gives Today, tomorrow gives a tomorrow mode, and any other
                                // date gives SpecificDate.
                                _lastSelectedValidityStartDate = ((DateTime)validityStartDateFilter.DefaultValue).Date;

                                if (DateTime.Today == _lastSelectedValidityStartDate)
                                {
                                    _dateMode = DateMode.Today;
                                }
                                else if (DateTime.Today.AddDays(1) == _lastSelectedValidityStartDate)
                                {
                                    if (validityStartDatePreference == null)
                                    {
                                        validityStartDatePreference = ProductOperationServiceManager.MyInstance.GetValidityStartDatePreference(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                                    }

                                    // TomorrowAfterHour needs a preference whose TomorrowHour time
                                    // of day is after midnight, with the current time at or past
                                    // that hour. With TomorrowHour 18:00, 19:30 gives
                                    // TomorrowAfterHour and 17:00 gives Tomorrow. A TomorrowHour
                                    // at exactly midnight always gives Tomorrow.
                                    _dateMode = (validityStartDatePreference != null && validityStartDatePreference.TomorrowHour.TimeOfDay > TimeSpan.Zero && DateTime.Now.TimeOfDay >= validityStartDatePreference.TomorrowHour.TimeOfDay) ? DateMode.TomorrowAfterHour : DateMode.Tomorrow;
                                }
                                else
                                {
                                    _dateMode = DateMode.SpecificDate;
                                }
                            }

                            // Only a change of mode asks for a redraw. Moving from one specific
                            // date to another, with the mode staying SpecificDate, does not.
                            if (lastDateMode != _dateMode)
                            {
                                needActionPadUpdate = true;
                            }
                        }
                    }


                    // The same variable is reused for the time filter. This step is skipped when
                    // there is no filter or the attribute is date-only (DateType Date).
                    validityStartDateFilter = ProductOperationServiceManager.MyInstance.GetValidityStartTimeFilter(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if (validityStartDateFilter != null && validityStartDateFilter.DateType != DateAttributeTypeEnum.Date)
                    {
                        updateFilter = true;

                        // SpecificTimeAndBlocked is kept while the last time lies within the
                        // time-of-day parts of MinValue and MaxValue, bounds included. The
                        // calendar dates of those bounds are ignored.
                        if (_timeMode == TimeMode.SpecificTimeAndBlocked)
                        {
                            updateFilter = false;

                            if (_lastSelectedValidityStartTime < validityStartDateFilter.MinValue.TimeOfDay || validityStartDateFilter.MaxValue.TimeOfDay < _lastSelectedValidityStartTime)
                            {
                                updateFilter = true;
                            }
                        }

                        if (updateFilter)
                        {
                            TimeMode lastTimeMode = _timeMode;

                            // Now and the current time of day are the fallback when DefaultValue
                            // is not a DateTime.
                            _timeMode = TimeMode.Now;

                            _lastSelectedValidityStartTime = DateTime.Now.TimeOfDay;


                            if (validityStartDateFilter.DefaultValue is DateTime)
                            {
                                _lastSelectedValidityStartTime = ((DateTime)validityStartDateFilter.DefaultValue).TimeOfDay;

                                // This depends on the date step having already run. A Tomorrow or
                                // TomorrowAndBlocked date with a midnight default time gives Now.
                                // TomorrowAfterHour is not included in this check.
                                if ((_dateMode == DateMode.Tomorrow || _dateMode == DateMode.TomorrowAndBlocked) && _lastSelectedValidityStartTime == TimeSpan.Zero)
                                {
                                    _timeMode = TimeMode.Now;
                                }
                                else if (Math.Abs((DateTime.Now.TimeOfDay - _lastSelectedValidityStartTime).TotalMinutes) < 1)
                                {
                                    _timeMode = TimeMode.Now;
                                }
                                else
                                {
                                    _timeMode = TimeMode.SpecificTime;
                                }
                            }

                            if (lastTimeMode != _timeMode)
                            {
                                needActionPadUpdate = true;
                            }
                        }
                    }
                }


                // ApplicationId is cleared before the data carrier service fills the operation.
                // The returned validation is passed to ShowValidationViewMessage together with
                // this window.
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.DataCarrierMode) == PreferredDataEnum.DataCarrierMode)
                {
                    _currentContext.ProductOperation.ApplicationId = null;

                    ValidationView updateProductOperationFromDataCarrierValidation = DataCarrierServiceManager.MyInstance.UpdateProductOperationFromDataCarrier(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, null);
                    Torvozo.Application.HelperClass.ShowValidationViewMessage(this, updateProductOperationFromDataCarrierValidation);
                }


                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.B2BCustomer) == PreferredDataEnum.B2BCustomer)
                {
                    // The third argument is false when the mask is All or also selects
                    // PriceCategory or Product, that is, when those sections will run later in
                    // this same call. Otherwise it is true.
                    SetCurrent(B2BCustomerServiceManager.MyInstance.GetPreferredB2BCustomer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation),
                        _currentContext,
                        !(preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.PriceCategory) == PreferredDataEnum.PriceCategory || (preferredData & PreferredDataEnum.Product) == PreferredDataEnum.Product));
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.B2CCustomer) == PreferredDataEnum.B2CCustomer)
                {
                    // The preferred customer is reloaded by Id through GetB2CCustomer, so
                    // SetCurrent receives the object that call returns, not the preference result.
                    // When there is no preferred customer, the current one is cleared.
                    B2CCustomerView b2cCustomer = B2CCustomerServiceManager.MyInstance.GetPreferredB2CCustomer(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                    if (b2cCustomer != null)
                    {
                        SetCurrent(B2CCustomerServiceManager.MyInstance.GetB2CCustomer(_currentContext.Login, b2cCustomer.Id));
                    }
                    else
                    {
                        // The cast makes the null argument bind to the B2CCustomerView overload of
                        // SetCurrent.
                        SetCurrent((B2CCustomerView)null);
                    }
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.Currency) == PreferredDataEnum.Currency)
                {
                    CurrencyView mainCurrency = CurrencyServiceManager.MyInstance.GetMainCurrency(_currentContext.Login);
                    // When no main currency is returned, the operation keeps its previous
                    // CurrencyId.
                    if (mainCurrency != null)
                    {
                        _currentContext.ProductOperation.CurrencyId = mainCurrency.Id;
                    }
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.Catalog) == PreferredDataEnum.Catalog)
                {
                    // Catalog, price category, product category, validity category and consumer
                    // category are set in this order, each with false as the second argument. Each
                    // lookup sees the operation after the preceding sections have run.
                    SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredCatalog(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation),
                        false);
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.PriceCategory) == PreferredDataEnum.PriceCategory)
                {
                    SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredPriceCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation),
                        false);
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.ProductCategory) == PreferredDataEnum.ProductCategory)
                {
                    SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredProductCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation),
                        false);
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.ValidityCategory) == PreferredDataEnum.ValidityCategory)
                {
                    SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredValidityCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation),
                        false);
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.ConsumerCategory) == PreferredDataEnum.ConsumerCategory)
                {
                    SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredConsumerCategory(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation),
                        false);
                }
                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.Product) == PreferredDataEnum.Product)
                {
                    // Product is set last, after all the categories, and uses the single-argument
                    // SetCurrent overload.
                    SetCurrent(ProductOperationServiceManager.MyInstance.GetPreferredProduct(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation));
                }


                if (preferredData == PreferredDataEnum.All || (preferredData & PreferredDataEnum.IssuingMediaType) == PreferredDataEnum.IssuingMediaType)
                {
                    bool updateFilter = true;
                    // A blocked medium mode is kept while its medium still validates for the
                    // operation. It is recalculated only when validation explicitly returns false;
                    // a null validation keeps it.
                    if (_ticketMediumTypeMode == TicketMediumTypeMode.KeycardAndBlocked || _ticketMediumTypeMode == TicketMediumTypeMode.BarcodeAndBlocked || _ticketMediumTypeMode == TicketMediumTypeMode.SwatchAndBlocked)
                    {
                        updateFilter = false;

                        // Keycard is the starting value and covers KeycardAndBlocked. The switch
                        // replaces it only for the Barcode and Swatch blocked modes.
                        IssuingMediaTypeEnum issuingMediaType = IssuingMediaTypeEnum.Keycard;
                        switch (_ticketMediumTypeMode)
                        {
                            case TicketMediumTypeMode.BarcodeAndBlocked:
                                issuingMediaType = IssuingMediaTypeEnum.Barcode;
                                break;
                            case TicketMediumTypeMode.SwatchAndBlocked:
                                issuingMediaType = IssuingMediaTypeEnum.Swatch;
                                break;
                        }

                        ValidationView validatePreferredIssuingMediaTypeTypeValidation = ProductOperationServiceManager.MyInstance.ValidatePreferredIssuingMediaType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, issuingMediaType);
                        if (validatePreferredIssuingMediaTypeTypeValidation != null && !validatePreferredIssuingMediaTypeTypeValidation.Value)
                        {
                            updateFilter = true;
                        }
                    }

                    if (updateFilter)
                    {
                        ValidationView validatePreferredIssuingMediaTypeTypeValidation = null;


                        IssuingMediaTypeEnum? issuingMediaType = ProductOperationServiceManager.MyInstance.GetPreferredIssuingMediaType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation);
                        // A null preferred type or None skips straight to the fallback chain
                        // below, with the validation still null.
                        if (issuingMediaType != null && issuingMediaType != IssuingMediaTypeEnum.None)
                        {
                            validatePreferredIssuingMediaTypeTypeValidation = ProductOperationServiceManager.MyInstance.ValidatePreferredIssuingMediaType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, issuingMediaType.Value);
                            if (validatePreferredIssuingMediaTypeTypeValidation != null && validatePreferredIssuingMediaTypeTypeValidation.Value)
                            {
                                switch (issuingMediaType)
                                {
                                    case IssuingMediaTypeEnum.Keycard:
                                        // Each case changes state only when the mode belongs to
                                        // another medium or the operation's
                                        // PreferredIssuingMediaType differs. Repeating the same
                                        // preference causes no redraw.
                                        if ((_ticketMediumTypeMode != TicketMediumTypeMode.Keycard && _ticketMediumTypeMode != TicketMediumTypeMode.KeycardAndBlocked) || _currentContext.ProductOperation.PreferredIssuingMediaType != IssuingMediaTypeEnum.Keycard)
                                        {
                                            needActionPadUpdate = true;

                                            // The blocked variant is kept if it was already set.
                                            // Coming from any other medium gives the plain mode.
                                            _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.KeycardAndBlocked) ? TicketMediumTypeMode.KeycardAndBlocked : TicketMediumTypeMode.Keycard;

                                            _currentContext.ProductOperation.PreferredIssuingMediaType = IssuingMediaTypeEnum.Keycard;
                                        }
                                        break;
                                    case IssuingMediaTypeEnum.Barcode:
                                        if ((_ticketMediumTypeMode != TicketMediumTypeMode.Barcode && _ticketMediumTypeMode != TicketMediumTypeMode.BarcodeAndBlocked) || _currentContext.ProductOperation.PreferredIssuingMediaType != IssuingMediaTypeEnum.Barcode)
                                        {
                                            needActionPadUpdate = true;

                                            _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.BarcodeAndBlocked) ? TicketMediumTypeMode.BarcodeAndBlocked : TicketMediumTypeMode.Barcode;

                                            _currentContext.ProductOperation.PreferredIssuingMediaType = IssuingMediaTypeEnum.Barcode;
                                        }
                                        break;
                                    case IssuingMediaTypeEnum.Swatch:
                                        if ((_ticketMediumTypeMode != TicketMediumTypeMode.Swatch && _ticketMediumTypeMode != TicketMediumTypeMode.SwatchAndBlocked) || _currentContext.ProductOperation.PreferredIssuingMediaType != IssuingMediaTypeEnum.Swatch)
                                        {
                                            needActionPadUpdate = true;

                                            _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.SwatchAndBlocked) ? TicketMediumTypeMode.SwatchAndBlocked : TicketMediumTypeMode.Swatch;

                                            _currentContext.ProductOperation.PreferredIssuingMediaType = IssuingMediaTypeEnum.Swatch;
                                        }
                                        break;
                                }
                            }
                        }


                        // Fallback order when the preferred type is missing, fails validation or
                        // returns no validation: Keycard, then Barcode, then Swatch. The first one
                        // that validates is applied, and each later step runs only if the earlier
                        // one did not validate.
                        if (validatePreferredIssuingMediaTypeTypeValidation == null || !validatePreferredIssuingMediaTypeTypeValidation.Value)
                        {
                            validatePreferredIssuingMediaTypeTypeValidation = ProductOperationServiceManager.MyInstance.ValidatePreferredIssuingMediaType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, IssuingMediaTypeEnum.Keycard);
                            if (validatePreferredIssuingMediaTypeTypeValidation != null && validatePreferredIssuingMediaTypeTypeValidation.Value)
                            {
                                if ((_ticketMediumTypeMode != TicketMediumTypeMode.Keycard && _ticketMediumTypeMode != TicketMediumTypeMode.KeycardAndBlocked) || _currentContext.ProductOperation.PreferredIssuingMediaType != IssuingMediaTypeEnum.Keycard)
                                {
                                    needActionPadUpdate = true;

                                    _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.KeycardAndBlocked) ? TicketMediumTypeMode.KeycardAndBlocked : TicketMediumTypeMode.Keycard;

                                    _currentContext.ProductOperation.PreferredIssuingMediaType = IssuingMediaTypeEnum.Keycard;
                                }
                            }


                            // When none of the three media validates, the mode and the operation's
                            // PreferredIssuingMediaType keep their previous values.
                            if (validatePreferredIssuingMediaTypeTypeValidation == null || !validatePreferredIssuingMediaTypeTypeValidation.Value)
                            {
                                validatePreferredIssuingMediaTypeTypeValidation = ProductOperationServiceManager.MyInstance.ValidatePreferredIssuingMediaType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, IssuingMediaTypeEnum.Barcode);
                                if (validatePreferredIssuingMediaTypeTypeValidation != null && validatePreferredIssuingMediaTypeTypeValidation.Value)
                                {
                                    if ((_ticketMediumTypeMode != TicketMediumTypeMode.Barcode && _ticketMediumTypeMode != TicketMediumTypeMode.BarcodeAndBlocked) || _currentContext.ProductOperation.PreferredIssuingMediaType != IssuingMediaTypeEnum.Barcode)
                                    {
                                        needActionPadUpdate = true;

                                        _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.BarcodeAndBlocked) ? TicketMediumTypeMode.BarcodeAndBlocked : TicketMediumTypeMode.Barcode;

                                        _currentContext.ProductOperation.PreferredIssuingMediaType = IssuingMediaTypeEnum.Barcode;
                                    }
                                }


                                if (validatePreferredIssuingMediaTypeTypeValidation == null || !validatePreferredIssuingMediaTypeTypeValidation.Value)
                                {
                                    validatePreferredIssuingMediaTypeTypeValidation = ProductOperationServiceManager.MyInstance.ValidatePreferredIssuingMediaType(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction, _currentContext.ProductOperation, IssuingMediaTypeEnum.Swatch);
                                    if (validatePreferredIssuingMediaTypeTypeValidation != null && validatePreferredIssuingMediaTypeTypeValidation.Value)
                                    {
                                        if ((_ticketMediumTypeMode != TicketMediumTypeMode.Swatch && _ticketMediumTypeMode != TicketMediumTypeMode.SwatchAndBlocked) || _currentContext.ProductOperation.PreferredIssuingMediaType != IssuingMediaTypeEnum.Swatch)
                                        {
                                            needActionPadUpdate = true;

                                            _ticketMediumTypeMode = (_ticketMediumTypeMode == TicketMediumTypeMode.SwatchAndBlocked) ? TicketMediumTypeMode.SwatchAndBlocked : TicketMediumTypeMode.Swatch;

                                            _currentContext.ProductOperation.PreferredIssuingMediaType = IssuingMediaTypeEnum.Swatch;
                                        }
                                    }
                                }
                            }
                        }
                    }


                    // Whenever the issuing media section runs, frontal feeding is switched off and
                    // ForceManualFeed is cleared. This happens even when the blocked medium mode
                    // was kept above.
                    if (_frontalFeedingMode == FrontalFeedingMode.FrontalFeeding)
                    {
                        _frontalFeedingMode = FrontalFeedingMode.None;

                        _currentContext.ProductOperation.ForceManualFeed = false;
                        needActionPadUpdate = true;
                    }
                }


                // One redraw covers every change made by the sections above.
                if (needActionPadUpdate)
                {
                    UpdateActionPad();
                }
            }
            finally
            {
                if (TraceHelper.UseMethodCallTracking)
                    TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod(), preferredData.ToString());
            }
        }

        /// <summary>
        /// Does nothing when the context has no current operation. Otherwise it builds a new
        /// operation from the current one's field values, resets VariableValue, installs it,
        /// reapplies a subset of preferences, and refreshes the current operation.
        /// </summary>
        private void CreateNewCurrentProductOperation()
        {
            if (_currentContext.ProductOperation != null)
            {
                ProductOperationView productOperation = new ProductOperationView();
                if (CurrentOperationTypeIsSale)
                {
                    productOperation.Type = ProductOperationTypeEnum.Sale;
                }
                else
                {
                    productOperation.Type = ProductOperationTypeEnum.Cancel;
                }

                // Customer, catalog, category, product, currency, price and validity fields are
                // carried over, so those selections survive into the new operation.
                productOperation.Amount = _currentContext.ProductOperation.Amount;
                productOperation.ApplicationId = _currentContext.ProductOperation.ApplicationId;
                productOperation.B2CCustomerId = _currentContext.ProductOperation.B2CCustomerId;
                productOperation.CatalogId = _currentContext.ProductOperation.CatalogId;
                productOperation.ConsumerCategoryId = _currentContext.ProductOperation.ConsumerCategoryId;
                productOperation.CurrencyId = _currentContext.ProductOperation.CurrencyId;
                productOperation.DataCarrierId = _currentContext.ProductOperation.DataCarrierId;
                productOperation.Deposit = _currentContext.ProductOperation.Deposit;
                productOperation.ForceManualFeed = _currentContext.ProductOperation.ForceManualFeed;
                productOperation.MainProductOperationId = _currentContext.ProductOperation.MainProductOperationId;
                productOperation.NoUnitPrice = _currentContext.ProductOperation.NoUnitPrice;
                productOperation.NoValidityEndDate = _currentContext.ProductOperation.NoValidityEndDate;
                productOperation.OrderVoucher = _currentContext.ProductOperation.OrderVoucher;
                productOperation.PreferredIssuingMediaType = _currentContext.ProductOperation.PreferredIssuingMediaType;
                productOperation.PriceCategoryId = _currentContext.ProductOperation.PriceCategoryId;
                productOperation.PrimaryShortStringRepresentation = _currentContext.ProductOperation.PrimaryShortStringRepresentation;
                productOperation.ProductCategoryId = _currentContext.ProductOperation.ProductCategoryId;
                productOperation.ProductId = _currentContext.ProductOperation.ProductId;
                productOperation.Quantity = _currentContext.ProductOperation.Quantity;
                productOperation.QuantityPerMainProduct = _currentContext.ProductOperation.QuantityPerMainProduct;
                productOperation.SecondaryShortStringRepresentation = _currentContext.ProductOperation.SecondaryShortStringRepresentation;
                productOperation.SourceId = _currentContext.ProductOperation.SourceId;
                productOperation.SourceParameterIds = _currentContext.ProductOperation.SourceParameterIds;
                productOperation.StringRepresentation = _currentContext.ProductOperation.StringRepresentation;
                productOperation.Type = _currentContext.ProductOperation.Type;
                productOperation.UnitPrice = _currentContext.ProductOperation.UnitPrice;
                productOperation.ValidityCategoryId = _currentContext.ProductOperation.ValidityCategoryId;
                productOperation.ValidityEndDate = _currentContext.ProductOperation.ValidityEndDate;
                productOperation.ValidityStartDate = _currentContext.ProductOperation.ValidityStartDate;
                // VariableValue is not carried over; it starts at 0 on the new operation.
                productOperation.VariableValue = 0;

                // The new operation must be in the context before the preference update, because
                // every section reads and writes _currentContext.ProductOperation.
                _currentContext.ProductOperation = productOperation;

                // Only Quantity, Date and IssuingMediaType are reapplied. The quantity section
                // overwrites the copied Quantity, and the issuing media section also clears
                // frontal feeding. The other copied selections stay as they were.
                UpdateContextWithPreferredData(PreferredDataEnum.Quantity | PreferredDataEnum.Date | PreferredDataEnum.IssuingMediaType);

                // Runs after the preferences so that it sees the final quantity, dates and medium.
                UpdateCurrentOperation();
            }
        }

        /// <summary>
        /// Rebuilds the displayed operations and the balance from scratch on each call. Product
        /// amounts are added, cancellations subtracted, and payments (amount plus difference)
        /// subtracted. It then raises change notifications and refreshes the order voucher and
        /// enabled actions.
        /// </summary>
        private void UpdateOperationsToShowWithTransactionData()
        {
            if (TraceHelper.UseMethodCallTracking)
                TraceHelper.TraceMethodEntered(MethodBase.GetCurrentMethod());
            try
            {
                // The balance is recomputed from zero, not adjusted, so repeated calls do not add
                // up.
                _transactionAmountInMainCurrency = 0;

                // Both collections are replaced with new instances rather than cleared. The
                // "Operations" notification below tells bound controls to read the new list.
                _operations = new Dictionary<string, Operation>();
                _operationsToDisplay = new System.ComponentModel.BindingList<Operation>();

                Operation operation = null;

                ProductOperationView[] productOperations = TransactionServiceManager.MyInstance.GetProductOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);

                // The wait cursor is set after the product operations are fetched, so only the
                // payment fetch and the rest of the rebuild run under it.
                Cursor = Cursors.WaitCursor;

                // Product operations are shown only when the context has a transaction and the
                // service returned an array.
                if (_currentContext.Transaction != null && productOperations != null)
                {
                    foreach (ProductOperationView productOperation in productOperations)
                    {
                        operation = HelperClass.ProductOperationViewToOperation(_currentContext, productOperation);

                        // Operations whose conversion returns null or that have no Identifier are
                        // skipped. For duplicate identifiers the first one wins, and later
                        // duplicates are neither shown nor counted in the balance.
                        if (operation != null && operation.Identifier != null && _operations.ContainsKey(operation.Identifier) == false)
                        {
                            _operations.Add(operation.Identifier, operation);
                            _operationsToDisplay.Add(operation);

                            // Order vouchers appear in the list but do not count in the balance. A
                            // sale of 50 and a cancellation of 20 give a balance of 30.
                            if (!productOperation.OrderVoucher)
                            {
                                _transactionAmountInMainCurrency += (productOperation.Type == ProductOperationTypeEnum.Cancel ? -1 : 1) * productOperation.Amount;
                            }
                        }
                    }
                }


                PaymentOperationView[] paymentOperations = TransactionServiceManager.MyInstance.GetPaymentOperations(_currentContext.Login, _currentContext.Shift, _currentContext.Transaction);
                if (_currentContext.Transaction != null && paymentOperations != null && paymentOperations.Length > 0)
                {
                    foreach (PaymentOperationView paymentOperation in paymentOperations)
                    {
                        // Payments are converted with only the login and transaction, unlike
                        // product operations, which receive the whole context.
                        operation = HelperClass.PaymentOperationViewToOperation(_currentContext.Login, _currentContext.Transaction, paymentOperation);

                        if (operation != null && operation.Identifier != null && _operations != null && _operations.ContainsKey(operation.Identifier) == false)
                        {
                            _operations.Add(operation.Identifier, operation);
                            _operationsToDisplay.Add(operation);

                            // Each payment lowers the balance by its main-currency amount plus its
                            // difference. A balance of 30 with a payment of 25 and a difference of
                            // 5 ends at 0.
                            _transactionAmountInMainCurrency -= paymentOperation.AmountInMainCurrency + paymentOperation.AmountDifferenceInMainCurrency;
                        }
                    }
                }


                // B2B is enabled when there are no product or payment operations, or when there
                // are some and _showTransactionEnd is set. It is disabled when operations exist
                // and _showTransactionEnd is false. The test counts the returned arrays, including
                // entries skipped above.
                if ((productOperations == null || productOperations.Length == 0) && (paymentOperations == null || paymentOperations.Length == 0) ||
                    ((productOperations != null && productOperations.Length > 0 && _showTransactionEnd) || (paymentOperations != null && paymentOperations.Length > 0 && _showTransactionEnd)))
                {
                    _b2bEnabled = true;
                }
                else
                {
                    _b2bEnabled = false;
                }


                // Raised after the collections are complete, so bound controls read a finished
                // list.
                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("Operations"));

                // The order voucher and the enabled actions are refreshed after the list is
                // rebuilt. The TransactionAmountValue notification comes last, once the balance is
                // final.
                UpdateCurrentOperationOrderVoucher();
                UpdateEnabledActions(false);

                OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("TransactionAmountValue"));
            }
            finally
            {
                // Resetting the cursor in finally restores it even when a service call or a
                // conversion throws.
                Cursor = Cursors.Default;
                if (TraceHelper.UseMethodCallTracking)
                    TraceHelper.TraceMethodLeft(MethodBase.GetCurrentMethod());
            }
        }

        /// <summary>
        /// Forwards the request unchanged to OnSecondaryWindowRequired, so other types in the
        /// assembly can ask this manager to raise it.
        /// </summary>
        internal void ShowSecondaryWindow(SecondaryWindowEventArgs e)
        {
            OnSecondaryWindowRequired(e);
        }

        #endregion Methods
    }
}
