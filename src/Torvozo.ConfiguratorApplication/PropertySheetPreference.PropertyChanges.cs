/*
 * Keeps the controls of a preference property sheet in step with the bound Preference object, and
 * sets the sheet's localized captions. Preference_PropertyChanged takes a property name and copies
 * that property's value into its control, or refreshes every control when the name is
 * "AllProperties". For id-valued properties it looks up selectable items in dictionaries such as
 * _owners, _products, _payments and the _actionPads* maps. Changes to Level or PriceCategoryId
 * fetch the owner and product lists again from PreferenceServiceManager and rebuild _owners and
 * _products before the OwnerId and ProductId branches read them. LoadMessages only assigns caption
 * texts through FindMessage and does not read the preference.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using PropertySheetControl = Torvozo.Application.PropertySheetControl;

namespace Torvozo.ConfiguratorApplication
{
    internal partial class PropertySheetPreference : PropertySheetControl
    {
        #region Event

        /// <summary>
        /// Each branch tests for its own property name or for "AllProperties", so one
        /// "AllProperties" notification runs every branch from top to bottom. That order matters:
        /// the Level branch rebuilds _owners before the OwnerId branch reads it, and the
        /// PriceCategoryId branch rebuilds _products before the ProductId branch. A name no branch
        /// matches changes nothing.
        /// </summary>
        void Preference_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // With no preference bound there is nothing to read, so the controls keep whatever
            // they last showed.
            if (Preference == null)
                return;

            if (e.PropertyName == "AutoRefundByCash" ||
                e.PropertyName == "AllProperties")
            {
                // Boolean properties map straight onto a checkbox's Checked state; the same
                // one-line pattern repeats for the other flags below.
                checkBoxAutoRefund.Checked = Preference.AutoRefundByCash;
            }
            if (e.PropertyName == "B2bCustomerId" ||
                e.PropertyName == "AllProperties")
            {
                // Id lookups check for an empty id and for a missing key before indexing. So a
                // null or empty id, or an id not loaded into the dictionary, clears the selection
                // instead of failing. The pad, owner, price category, product and payment branches
                // below follow the same rule.
                if (!String.IsNullOrEmpty(Preference.B2bCustomerId) && _b2bCustomers.ContainsKey(Preference.B2bCustomerId))
                {
                    oneToOneB2BCustomer.SelectedObject = _b2bCustomers[Preference.B2bCustomerId];
                }
                else
                {
                    oneToOneB2BCustomer.SelectedObject = null;
                }
            }
            if (e.PropertyName == "CancellationPeriod" ||
                e.PropertyName == "AllProperties")
            {
                // The cancellation period reaches the picker as text through ToString, so the
                // picker has to accept that string form rather than a DateTime value.
                dateTimePickerCancellationPeriod.Text = Preference.CancellationPeriod.ToString();
            }
            if (e.PropertyName == "CashDeskPadId" ||
                e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.CashDeskPadId) && _actionPadsCashDesk.ContainsKey(Preference.CashDeskPadId))
                {
                    oneToOnePadsCashDesk.SelectedObject = _actionPadsCashDesk[Preference.CashDeskPadId];
                }
                else
                {
                    oneToOnePadsCashDesk.SelectedObject = null;
                }
            }

            if (e.PropertyName == "Depot" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxDepot.Checked = Preference.Depot;
            }
            if (e.PropertyName == "DuplicateTicket" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxDuplicateTicket.Checked = Preference.DuplicateTicket;
            }
            if (e.PropertyName == "FavoritePadId" ||
                    e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.FavoritePadId) && _actionPadsFavorite.ContainsKey(Preference.FavoritePadId))
                {
                    oneToOnePadsFavorite.SelectedObject = _actionPadsFavorite[Preference.FavoritePadId];
                }
                else
                {
                    oneToOnePadsFavorite.SelectedObject = null;
                }
            }
            if (e.PropertyName == "ImmediatIssuing" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxImmediatTicket.Checked = Preference.ImmediatIssuing;
            }
            if (e.PropertyName == "RideStartDate" ||
                e.PropertyName == "AllProperties")
            {
                // Assigning Value on a DateTimePicker throws ArgumentOutOfRangeException when the
                // date lies outside the picker's MinDate/MaxDate range, so RideStartDate must stay
                // within that range.
                dateTimePickerStartRide.Value = Preference.RideStartDate;
            }
            // The S-prefixed properties and controls form a parallel set to the unprefixed Invoice
            // ones further down. Each flag is copied into its own checkbox in the same way.
            if (e.PropertyName == "SInvoiceCorporateName" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSCorporateName.Checked = Preference.SInvoiceCorporateName;
            }
            if (e.PropertyName == "SInvoiceCompanyLogo" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSCompanyLogo.Checked = Preference.SInvoiceCompanyLogo;
            }
            if (e.PropertyName == "SInvoiceCompanyAddress" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSCompanyAddress.Checked = Preference.SInvoiceCompanyAddress;
            }
            if (e.PropertyName == "SInvoiceCompanySIRET" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSCompanySIRET.Checked = Preference.SInvoiceCompanySIRET;
            }
            if (e.PropertyName == "SInvoiceTaxId" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSTaxId.Checked = Preference.SInvoiceTaxId;
            }
            if (e.PropertyName == "SInvoiceAddressee" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSAddressee.Checked = Preference.SInvoiceAddressee;
            }
            if (e.PropertyName == "SInvoiceOverwriteAddress" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSOverwrite.Checked = Preference.SInvoiceOverwriteAddress;
            }
            if (e.PropertyName == "SInvoiceKeycardSerial" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSInvoiceKeyCardSerial.Checked = Preference.SInvoiceKeycardSerial;
            }
            if (e.PropertyName == "SInvoiceShowOnCreditInformation" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSInvoiceShowOnCreditInformation.Checked = Preference.SInvoiceShowOnCreditInformation;
            }
            if (e.PropertyName == "SAutomaticInvoice" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSAutomaticInvoice.Checked = Preference.SAutomaticInvoice;
            }
            if (e.PropertyName == "SInvoiceQuantity" ||
                e.PropertyName == "AllProperties")
            {
                // The copy count is written straight into the numeric box's Value, with no range
                // adjustment here.
                numericBoxSNumberOfCopy.Value = Preference.SInvoiceQuantity;
            }
            if (e.PropertyName == "SInvoiceConfirmation" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxSConfirmation.Checked = Preference.SInvoiceConfirmation;
            }
            if (e.PropertyName == "SInvoiceDeliveryMode" ||
                e.PropertyName == "AllProperties")
            {
                // The delivery mode is used directly as a key without a ContainsKey check. So
                // _invoiceDeliveryModes must hold an entry for every value SInvoiceDeliveryMode
                // can take, or this lookup fails.
                oneToOneSDeliveryMode.SelectedObject = _invoiceDeliveryModes[Preference.SInvoiceDeliveryMode];
            }
            // This block mirrors the S-prefixed block above, using the unprefixed Invoice
            // properties and their own checkboxes.
            if (e.PropertyName == "InvoiceCorporateName" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxCorporateName.Checked = Preference.InvoiceCorporateName;
            }
            if (e.PropertyName == "InvoiceCompanyLogo" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxCompanyLogo.Checked = Preference.InvoiceCompanyLogo;
            }
            if (e.PropertyName == "InvoiceCompanyAddress" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxCompanyAddress.Checked = Preference.InvoiceCompanyAddress;
            }
            if (e.PropertyName == "InvoiceCompanySIRET" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxCompanySIRET.Checked = Preference.InvoiceCompanySIRET;
            }
            if (e.PropertyName == "InvoiceTaxId" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxTaxId.Checked = Preference.InvoiceTaxId;
            }
            if (e.PropertyName == "InvoiceAddressee" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxAddressee.Checked = Preference.InvoiceAddressee;
            }
            if (e.PropertyName == "InvoiceOverwriteAddress" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxOverwrite.Checked = Preference.InvoiceOverwriteAddress;
            }
            if (e.PropertyName == "InvoiceKeycardSerial" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxInvoiceKeyCardSerial.Checked = Preference.InvoiceKeycardSerial;
            }
            if (e.PropertyName == "InvoiceShowOnCreditInformation" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxInvoiceShowOnCreditInformation.Checked = Preference.InvoiceShowOnCreditInformation;
            }
            if (e.PropertyName == "AutomaticInvoice" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxAutomaticInvoice.Checked = Preference.AutomaticInvoice;
            }
            if (e.PropertyName == "InvoiceQuantity" ||
                e.PropertyName == "AllProperties")
            {
                numericBoxNumberOfCopy.Value = Preference.InvoiceQuantity;
            }
            if (e.PropertyName == "InvoiceConfirmation" ||
                e.PropertyName == "AllProperties")
            {
                checkBoxConfirmation.Checked = Preference.InvoiceConfirmation;
            }
            if (e.PropertyName == "InvoiceDeliveryMode" ||
                e.PropertyName == "AllProperties")
            {
                // As with the S-prefixed delivery mode, this lookup has no key check and relies on
                // _invoiceDeliveryModes covering every InvoiceDeliveryMode value.
                oneToOneDeliveryMode.SelectedObject = _invoiceDeliveryModes[Preference.InvoiceDeliveryMode];
            }
            if (e.PropertyName == "Level" ||
                e.PropertyName == "AllProperties")
            {
                // While _saving is set, a Level notification skips the service call and leaves
                // _owners and the owner list as they are.
                if (!_saving)
                {
                    List<OneToOneRelationStruct> oneToOneList = new List<OneToOneRelationStruct>();
                    // The owner list is requested for the whole current preference, converted to a
                    // view, so it reflects the new Level.
                    ShortView[] owners = PreferenceServiceManager.MyInstance.GetListItem(
                        _login,
                        Preference.PreferenceToPreferenceView(Preference),
                        PreferenceDataListEnum.Owner);
                    // Clearing first drops owners that belonged to the previous level. When the
                    // service returns null, _owners stays empty and the control gets an empty
                    // list.
                    _owners.Clear();
                    if (owners != null)
                    {
                        foreach (ShortView listItem in owners)
                        {
                            OneToOneRelationStruct oneToOne = new OneToOneRelationStruct(listItem, listItem.StringRepresentation);
                            oneToOneList.Add(oneToOne);
                            // Owners are stored by Id with the indexer, so a repeated Id replaces
                            // the earlier dictionary entry while both items remain in
                            // oneToOneList.
                            _owners[listItem.Id] = oneToOne;
                        }
                    }
                    oneToOneOwner.FillValuesList(oneToOneList.ToArray());
                    // With several owners the selection is cleared so one has to be picked. With
                    // zero or one, the OwnerId branch is run to show the stored owner. For
                    // example, three owners give no selection and enabled controls. One owner
                    // whose id matches OwnerId is selected, and the controls are disabled.
                    if (_owners.Count > 1)
                    {
                        oneToOneOwner.SelectedObject = null;
                    }
                    else
                    {
                        // A recursive call with just "OwnerId" runs only the OwnerId branch, which
                        // also updates the mandatory-data state. On an "AllProperties" pass that
                        // branch runs again afterwards anyway.
                        Preference_PropertyChanged(Preference, new PropertyChangedEventArgs("OwnerId"));
                    }

                    // The owner label and selector are usable only when there is more than one
                    // owner to choose from.
                    labelOwner.Enabled = _owners.Count > 1;
                    oneToOneOwner.Enabled = _owners.Count > 1;
                }
            }
            if (e.PropertyName == "OwnerId" ||
                e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.OwnerId) && _owners.ContainsKey(Preference.OwnerId))
                {
                    oneToOneOwner.SelectedObject = _owners[Preference.OwnerId];
                }
                else
                {
                    oneToOneOwner.SelectedObject = null;
                }
                // Mandatory data counts as filled whenever OwnerId is non-empty, even if that id
                // is not among the loaded owners and nothing is selected.
                SetMandatoryDataFilled(!String.IsNullOrEmpty(Preference.OwnerId));
            }
            if (e.PropertyName == "PaymentPadId" ||
                e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.PaymentPadId) && _actionPadsPayment.ContainsKey(Preference.PaymentPadId))
                {
                    oneToOnePadsPayment.SelectedObject = _actionPadsPayment[Preference.PaymentPadId];
                }
                else
                {
                    oneToOnePadsPayment.SelectedObject = null;
                }
            }
            if (e.PropertyName == "PriceCategoryId" ||
                e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.PriceCategoryId) && _priceCategories.ContainsKey(Preference.PriceCategoryId))
                {
                    oneToOnePriceCategory.SelectedObject = _priceCategories[Preference.PriceCategoryId];
                }
                else
                {
                    oneToOnePriceCategory.SelectedObject = null;
                }
                // The product list is fetched again on every PriceCategoryId change, with no
                // _saving check, because which products are offered depends on the preference's
                // current state.
                List<OneToOneRelationStruct> oneToOneList = new List<OneToOneRelationStruct>();
                ShortView[] products = PreferenceServiceManager.MyInstance.GetListItem(
                    _login,
                    Preference.PreferenceToPreferenceView(Preference),
                    PreferenceDataListEnum.Product);
                // Null is turned into an empty string so the ContainsKey check below never
                // receives null; an empty id then matches no product.
                string productId = !String.IsNullOrEmpty(Preference.ProductId) ? Preference.ProductId : String.Empty;
                _products.Clear();
                if (products != null)
                {
                    foreach (ShortView listItem in products)
                    {
                        OneToOneRelationStruct oneToOne = new OneToOneRelationStruct(listItem, listItem.StringRepresentation);
                        oneToOneList.Add(oneToOne);
                        // Like owners, products are keyed by Id, so a repeated Id keeps only the
                        // last item in _products.
                        _products[listItem.Id] = oneToOne;
                    }
                }

                // Product editing is enabled only when there is more than one product. With a
                // single product the controls are disabled, but that product can still be selected
                // below.
                massEditionProduct.Enabled = _products.Count > 1;
                oneToOneProduct.Enabled = _products.Count > 1;
                oneToOneProduct.FillValuesList(oneToOneList.ToArray());
                // After the refill, the current product stays selected only if the new list still
                // offers it; otherwise the selection is cleared.
                if (_products.ContainsKey(productId))
                {
                    oneToOneProduct.SelectedObject = _products[productId];
                }
                else
                {
                    oneToOneProduct.SelectedObject = null;
                }
            }
            // On an "AllProperties" pass this branch runs after the PriceCategoryId branch, so it
            // looks up ProductId in the freshly rebuilt _products.
            if (e.PropertyName == "ProductId" ||
                e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.ProductId) && _products.ContainsKey(Preference.ProductId))
                {
                    oneToOneProduct.SelectedObject = _products[Preference.ProductId];
                }
                else
                {
                    oneToOneProduct.SelectedObject = null;
                }
            }
            if (e.PropertyName == "PaymentId" ||
                e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.PaymentId) && _payments.ContainsKey(Preference.PaymentId))
                {
                    oneToOnePayment.SelectedObject = _payments[Preference.PaymentId];
                }
                else
                {
                    oneToOnePayment.SelectedObject = null;
                }
            }
            if (e.PropertyName == "QuantityValidation" ||
                e.PropertyName == "AllProperties")
            {
                numericBoxQuantityValidation.Value = Preference.QuantityValidation;
            }
            if (e.PropertyName == "ShiftHistoryPadId" ||
                e.PropertyName == "AllProperties")
            {
                if (!String.IsNullOrEmpty(Preference.ShiftHistoryPadId) && _actionPadsShiftHistory.ContainsKey(Preference.ShiftHistoryPadId))
                {
                    oneToOnePadsShiftHistory.SelectedObject = _actionPadsShiftHistory[Preference.ShiftHistoryPadId];
                }
                else
                {
                    oneToOnePadsShiftHistory.SelectedObject = null;
                }
            }
            if (e.PropertyName == "BeginningOfTransactionAction" ||
                e.PropertyName == "AllProperties")
            {
                // Indexed without a key check, so _beginningOfTransactionActions must contain
                // every BeginningOfTransactionAction value.
                oneToOneBeginningOfTransactionAction.SelectedObject = _beginningOfTransactionActions[Preference.BeginningOfTransactionAction];
            }
            if (e.PropertyName == "DayChangePreference" ||
                e.PropertyName == "AllProperties")
            {
                // Indexed without a key check as well, so _dayChangePreferences needs an entry for
                // every DayChangePreferenceEnum value.
                oneToOneDayChangePreference.SelectedObject = _dayChangePreferences[Preference.DayChangePreference];
                // The time picker is editable only for a non-Default day change preference.
                dateTimePickerDayChangeTime.Enabled = Preference.DayChangePreference != DayChangePreferenceEnum.Default;
                if (Preference.DayChangePreference != DayChangePreferenceEnum.Default)
                {
                    // Subtracting the time of day in hours moves the picker to midnight of the
                    // same date. For example, 14:30 gives TotalHours 14.5, and AddHours(-14.5)
                    // yields 00:00. On an "AllProperties" pass the DayChangeTime branch runs right
                    // after and writes the stored time over it.
                    dateTimePickerDayChangeTime.Value = dateTimePickerDayChangeTime.Value.AddHours(-1 * dateTimePickerDayChangeTime.Value.TimeOfDay.TotalHours);
                }
            }
            if (e.PropertyName == "DayChangeTime" ||
                e.PropertyName == "AllProperties")
            {
                // Only the time part of DayChangeTime is used; its date is ignored.
                DateTime time = Preference.DayChangeTime;
                // Each part is padded to two digits, so 6:05:09 becomes "06:05:09" and is written
                // to the picker as text.
                dateTimePickerDayChangeTime.Text = String.Concat(
                    time.Hour.ToString("00"), ":",
                    time.Minute.ToString("00"), ":",
                    time.Second.ToString("00"));
            }
            if (e.PropertyName == "TurnoverDisplay" ||
                e.PropertyName == "AllProperties")
            {
                // This is the last branch; no later branch depends on it.
                checkBoxTurnoverDisplay.Checked = Preference.TurnoverDisplay;
            }
        }

        /// <summary>
        /// Sets every caption from a LocalizationEnum key through FindMessage. It never reads
        /// Preference, so it works whether or not a preference is bound. The small-format and A4
        /// invoice sections use the same keys, so their matching captions always show the same
        /// text.
        /// </summary>
        private void LoadMessages()
        {
            tabPageFeatures.Text = FindMessage(LocalizationEnum.Feature);
            tabPageActionPads.Text = FindMessage(LocalizationEnum.ActionPad);
            tabPageDeliveryNote.Text = FindMessage(LocalizationEnum.Invoice);
            tabPageB2B.Text = FindMessage(LocalizationEnum.B2bPreference);
            groupBoxOwner.Text = FindMessage(LocalizationEnum.Owner);
            groupBoxFavorites.Text = FindMessage(LocalizationEnum.Favorites);
            groupBoxValidityStartDate.Text = FindMessage(LocalizationEnum.ValidityStartDate);
            groupBoxRefund.Text = FindMessage(LocalizationEnum.Refund);
            groupBoxCancellation.Text = FindMessage(LocalizationEnum.Cancellation);
            groupBoxTicketIssuing.Text = FindMessage(LocalizationEnum.TicketIssuing);
            // The two invoice groups differ only in this format caption; their inner labels and
            // checkboxes use the same keys below.
            groupBoxSmallInvoice.Text = FindMessage(LocalizationEnum.FormatSmall);
            groupBoxInvoice.Text = FindMessage(LocalizationEnum.FormatA4);
            groupBoxShift.Text = FindMessage(LocalizationEnum.Shift);
            labelOwner.Text = FindMessage(LocalizationEnum.OwnerLbl);
            massEditionPriceCat.Text = FindMessage(LocalizationEnum.PriceCat);
            massEditionProduct.Text = FindMessage(LocalizationEnum.Product);
            massEditionPayment.Text = FindMessage(LocalizationEnum.Payment);
            massEditionDepot.Text = FindMessage(LocalizationEnum.Depot);
            checkBoxDepot.Text = FindMessage(LocalizationEnum.SetAsPreference);
            massEditionBeginningOfTransactionAction.Text = FindMessage(LocalizationEnum.BeginningOfTransaction);
            massEditionDayChange.Text = FindMessage(LocalizationEnum.DayChange);
            massEditionAutomaticRefund.Text = FindMessage(LocalizationEnum.AutoRefund);
            checkBoxAutoRefund.Text = FindMessage(LocalizationEnum.ByCash);
            massEditionPeriod.Text = FindMessage(LocalizationEnum.Cancelperiod);
            massEditionImmediateTicket.Text = FindMessage(LocalizationEnum.TicketIssuingImmediate);
            checkBoxImmediatTicket.Text = FindMessage(LocalizationEnum.StartImmediately);
            massEditionDuplicateTicket.Text = FindMessage(LocalizationEnum.TicketIssuingDuplicate);
            checkBoxDuplicateTicket.Text = FindMessage(LocalizationEnum.AfterEndOfSeries);
            // Captions for the small-format invoice controls; the A4 set starting further down
            // repeats these keys one for one.
            labelSInvoiceHeader.Text = FindMessage(LocalizationEnum.InvoiceHeader);
            massEditionSCompany.Text = FindMessage(LocalizationEnum.Company);
            checkBoxSCorporateName.Text = FindMessage(LocalizationEnum.CorporateName);
            checkBoxSCompanyLogo.Text = FindMessage(LocalizationEnum.Logo);
            checkBoxSCompanyAddress.Text = FindMessage(LocalizationEnum.Address);
            checkBoxSCompanySIRET.Text = FindMessage(LocalizationEnum.SIRET);
            checkBoxSTaxId.Text = FindMessage(LocalizationEnum.TaxId);
            massEditionSAddressee.Text = FindMessage(LocalizationEnum.Addressee);
            checkBoxSOverwrite.Text = FindMessage(LocalizationEnum.OverwriteAddress);
            // The addressee checkbox reuses the Address key, the same text as the company address
            // checkbox above.
            checkBoxSAddressee.Text = FindMessage(LocalizationEnum.Address);
            labelSInvoiceDetail.Text = FindMessage(LocalizationEnum.InvoiceDetail);
            massEditionSInvoiceKeyCardSerial.Text = FindMessage(LocalizationEnum.KeyCardSerial);
            checkBoxSInvoiceKeyCardSerial.Text = FindMessage(LocalizationEnum.PrintOnEachLine);
            massEditionSInvoiceShowOnCreditInformation.Text = FindMessage(LocalizationEnum.OnCreditInformation);
            checkBoxSInvoiceShowOnCreditInformation.Text = FindMessage(LocalizationEnum.ShowAmounts);
            labelSInvoiceProduction.Text = FindMessage(LocalizationEnum.InvoiceProduction);
            massEditionSAutomaticInvoice.Text = FindMessage(LocalizationEnum.InvoiceAuto);
            checkBoxSAutomaticInvoice.Text = FindMessage(LocalizationEnum.StartAutomatically);
            massEditionSNumberOfCopy.Text = FindMessage(LocalizationEnum.InvoiceCopy);
            massEditionSDeliveryMode.Text = FindMessage(LocalizationEnum.DeliveryMode);
            massEditionSConfirmation.Text = FindMessage(LocalizationEnum.Confirmation);
            checkBoxSConfirmation.Text = FindMessage(LocalizationEnum.ConfirmationValue);
            // A4 counterpart of the small-format captions, using the same localization keys.
            labelInvoiceHeader.Text = FindMessage(LocalizationEnum.InvoiceHeader);
            massEditionCompany.Text = FindMessage(LocalizationEnum.Company);
            checkBoxCorporateName.Text = FindMessage(LocalizationEnum.CorporateName);
            checkBoxCompanyLogo.Text = FindMessage(LocalizationEnum.Logo);
            checkBoxCompanyAddress.Text = FindMessage(LocalizationEnum.Address);
            checkBoxCompanySIRET.Text = FindMessage(LocalizationEnum.SIRET);
            checkBoxTaxId.Text = FindMessage(LocalizationEnum.TaxId);
            massEditionAddressee.Text = FindMessage(LocalizationEnum.Addressee);
            // As in the small-format section, the addressee checkbox shares the Address key with
            // the company address checkbox.
            checkBoxAddressee.Text = FindMessage(LocalizationEnum.Address);
            checkBoxOverwrite.Text = FindMessage(LocalizationEnum.OverwriteAddress);
            labelInvoiceDetail.Text = FindMessage(LocalizationEnum.InvoiceDetail);
            massEditionInvoiceKeyCardSerial.Text = FindMessage(LocalizationEnum.KeyCardSerial);
            checkBoxInvoiceKeyCardSerial.Text = FindMessage(LocalizationEnum.PrintOnEachLine);
            massEditionInvoiceShowOnCreditInformation.Text = FindMessage(LocalizationEnum.OnCreditInformation);
            checkBoxInvoiceShowOnCreditInformation.Text = FindMessage(LocalizationEnum.ShowAmounts);
            labelInvoiceProduction.Text = FindMessage(LocalizationEnum.InvoiceProduction);
            massEditionAutomaticInvoice.Text = FindMessage(LocalizationEnum.InvoiceAuto);
            checkBoxAutomaticInvoice.Text = FindMessage(LocalizationEnum.StartAutomatically);
            massEditionNumberOfCopy.Text = FindMessage(LocalizationEnum.InvoiceCopy);
            massEditionDeliveryMode.Text = FindMessage(LocalizationEnum.DeliveryMode);
            massEditionConfirmation.Text = FindMessage(LocalizationEnum.Confirmation);
            checkBoxConfirmation.Text = FindMessage(LocalizationEnum.ConfirmationValue);
            massEditionTurnoverDisplay.Text = FindMessage(LocalizationEnum.TurnoverDisplay);
            checkBoxTurnoverDisplay.Text = FindMessage(LocalizationEnum.DisplayInCashDesk);
            // Captions for the action pad tab, covering the main and secondary pad groups and one
            // caption per pad selector.
            groupBoxSecondaryActionPads.Text = FindMessage(LocalizationEnum.SecondaryPad);
            groupBoxMainActionPads.Text = FindMessage(LocalizationEnum.MainPad);
            massEditionPadsPayment.Text = FindMessage(LocalizationEnum.PadsPayment);
            massEditionPadsFavorite.Text = FindMessage(LocalizationEnum.PadsProduct);
            massEditionPadsCashDesk.Text = FindMessage(LocalizationEnum.PadsCashDesk);
            massEditionPadsShiftHistory.Text = FindMessage(LocalizationEnum.PadsShiftHistory);
            groupBoxFavoritesB2B.Text = FindMessage(LocalizationEnum.FavoritesB2B);
            massEditionB2BCustomer.Text = FindMessage(LocalizationEnum.B2B);
            // Captions for the quantity validation and ride history groups, the last controls on
            // the sheet.
            groupBoxQuantity.Text = FindMessage(LocalizationEnum.QtyValidation);
            massEditionQtyValidation.Text = FindMessage(LocalizationEnum.QtyValidationLbl);
            groupBoxRideHistory.Text = FindMessage(LocalizationEnum.PanelRideHistory);
            massEditionRideStartDate.Text = FindMessage(LocalizationEnum.LabelRideStartDate);
        }
        #endregion
    }
}
