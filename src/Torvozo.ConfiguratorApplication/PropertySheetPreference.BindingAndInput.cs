/*
 * Lets the user edit one or more preference records in a modal property sheet. BindProperties
 * clones the first bound preference into a working copy and calls LoadControls to fill every
 * picker from the preference service. It then decides which controls are in play and which one
 * takes focus. The event handlers copy each user change from its control into that working copy,
 * always returning early while Preference is null. SaveBoundObjects then copies onto every bound
 * record each field whose control is enabled, and saves it, so a control's Enabled state decides
 * both what the user can change and what gets written.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
    internal partial class PropertySheetPreference : Torvozo.Application.PropertySheetControl
    {
        /// <summary>
        /// Builds the working copy and prepares the controls. With exactly one bound record, the
        /// owner becomes editable only when the sheet is not read-only and that record's view has
        /// no owner id. With several bound records the owner is never editable, and the working
        /// copy is seeded from the first record alone.
        /// </summary>
        protected override void BindProperties()
        {
            Boolean editInAllSites = true;
            if (boundObjects.Count == 1)
            {
                // OwnerId is copied onto the clone explicitly after Clone, so the working copy
                // carries the bound record's owner whatever Clone itself copies.
                Preference clone = (Preference)((Preference)boundObjects[0]).Clone();
                clone.OwnerId = ((Preference)boundObjects[0]).OwnerId;
                WorkingObject = (IStorableObject)clone;

                PreferenceView view = Preference.PreferenceToPreferenceView((Preference)WorkingObject);
                // Example: an editable sheet showing a preference whose view OwnerId is null or
                // empty gives true. A view with an owner set, a null view, or a read-only sheet
                // gives false.
                editInAllSites = IsReadOnly == false && view != null && String.IsNullOrEmpty(view.OwnerId);
            }
            else
            {
                // The other bound records take no part in building the working copy; they only
                // receive its values, field by field, in SaveBoundObjects.
                Preference pref = (Preference)boundObjects[0];
                WorkingObject = (IStorableObject)pref.Clone();
                ((Preference)WorkingObject).OwnerId = ((Preference)boundObjects[0]).OwnerId;

                editInAllSites = false;
            }
            // The lists are fetched for the view of the working copy. Preference is assigned only
            // afterwards, so while Preference is still null, any selection events raised during
            // filling stop at their null guard and write nothing into the working copy.
            LoadControls(Preference.PreferenceToPreferenceView((Preference)WorkingObject));
            Preference = (Preference)WorkingObject;

            // A null answer about the touch-screen right is treated the same as a granted right,
            // so only an explicit false value takes the Remove branch.
            ValidationView valid = Torvozo.Services.TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            if (valid == null || valid.Value == true)
            {
                // This branch and the other one pass the same nineteen controls through Add and
                // Remove respectively, so a control added to one list must be added to the other
                // too.
                oneToOneOwner.Add();
                oneToOnePriceCategory.Add();
                oneToOneProduct.Add();
                oneToOnePayment.Add();
                oneToOneBeginningOfTransactionAction.Add();
                oneToOneDayChangePreference.Add();
                dateTimePickerDayChangeTime.Add();
                numericBoxQuantityValidation.Add();
                dateTimePickerCancellationPeriod.Add();
                dateTimePickerStartRide.Add();
                oneToOnePadsCashDesk.Add();
                oneToOnePadsShiftHistory.Add();
                oneToOnePadsFavorite.Add();
                oneToOnePadsPayment.Add();
                numericBoxSNumberOfCopy.Add();
                numericBoxNumberOfCopy.Add();
                oneToOneDeliveryMode.Add();
                oneToOneSDeliveryMode.Add();
                oneToOneB2BCustomer.Add();
            }
            else
            {
                oneToOneOwner.Remove();
                oneToOnePriceCategory.Remove();
                oneToOneProduct.Remove();
                oneToOnePayment.Remove();
                oneToOneBeginningOfTransactionAction.Remove();
                oneToOneDayChangePreference.Remove();
                dateTimePickerDayChangeTime.Remove();
                numericBoxQuantityValidation.Remove();
                dateTimePickerCancellationPeriod.Remove();
                dateTimePickerStartRide.Remove();
                oneToOnePadsCashDesk.Remove();
                oneToOnePadsShiftHistory.Remove();
                oneToOnePadsFavorite.Remove();
                oneToOnePadsPayment.Remove();
                numericBoxSNumberOfCopy.Remove();
                numericBoxNumberOfCopy.Remove();
                // oneToOneDeliveryMode and oneToOneSDeliveryMode are added in the other branch and
                // are removed here.
                oneToOneDeliveryMode.Remove();
                oneToOneSDeliveryMode.Remove();
                oneToOneB2BCustomer.Remove();
            }

            // Because SaveBoundObjects copies OwnerId only while oneToOneOwner is enabled, this
            // assignment also decides whether the owner is written back on save.
            labelOwner.Enabled = editInAllSites;
            oneToOneOwner.Enabled = editInAllSites;
            // Focus goes to the owner picker when it is editable and otherwise to the price
            // category picker. That picker may itself be disabled when LoadControls found at most
            // one price category.
            if (editInAllSites)
            {
                oneToOneOwner.Select();
                oneToOneOwner.Focus();
            }
            else
            {
                oneToOnePriceCategory.Select();
                oneToOnePriceCategory.Focus();
            }

            // The level of the working copy picks the caption; a level outside the three cases
            // leaves TypeDisplay unchanged.
            if (Preference != null)
            {
                switch (Preference.Level)
                {
                    case SettingsLevelEnum.CashDesk:
                        TypeDisplay = HelperClass.PreferenceCashDeskTypeDisplay;
                        break;
                    case SettingsLevelEnum.SaleProfile:
                        TypeDisplay = HelperClass.PreferenceSaleProfileTypeDisplay;
                        break;
                    case SettingsLevelEnum.User:
                        TypeDisplay = HelperClass.PreferenceUserTypeDisplay;
                        break;
                }
            }
        }

        #region PropertySheetControl Members

        /// <summary>
        /// The sheet always asks to be shown as a modal dialog.
        /// </summary>
        public override Boolean ShowAsModalDialog
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// BindProperties reads this value when deciding whether the owner may be edited.
        /// </summary>
        public override Boolean IsReadOnly
        {
            get
            {
                return _isReadOnly;
            }
        }

        /// <summary>
        /// Writes the working copy back onto every bound record, and returns at once when there is
        /// no working preference. Each field is copied only when its control is enabled, so in a
        /// multi-record edit any field whose control stays disabled keeps each record's own value.
        /// </summary>
        public override void SaveBoundObjects()
        {
            if (Preference == null)
                return;

            // _saving is true for the span of the copy-and-save loop and is reset after it.
            _saving = true;

            if (WorkingObject is Preference)
            {
                if (boundObjects.Count > 0)
                {
                    foreach (Preference pref in boundObjects)
                    {
                        // oneToOneOwner.Enabled was set from editInAllSites in BindProperties. So
                        // with several bound records, and unless the control is enabled again, no
                        // record's owner is changed.
                        if (oneToOneOwner.Enabled == true)
                            pref.OwnerId = Preference.OwnerId;
                        if (oneToOnePriceCategory.Enabled == true)
                            pref.PriceCategoryId = Preference.PriceCategoryId;
                        if (oneToOneProduct.Enabled == true)
                            pref.ProductId = Preference.ProductId;
                        if (oneToOnePayment.Enabled == true)
                            pref.PaymentId = Preference.PaymentId;
                        if (checkBoxDepot.Enabled == true)
                            pref.Depot = Preference.Depot;
                        if (oneToOneBeginningOfTransactionAction.Enabled == true)
                            pref.BeginningOfTransactionAction = Preference.BeginningOfTransactionAction;
                        if (oneToOneDayChangePreference.Enabled == true)
                            pref.DayChangePreference = Preference.DayChangePreference;
                        // The time is also copied whenever the working DayChangePreference is
                        // Default, even with the picker disabled. Example: a Default preference
                        // with a disabled time picker still writes the working copy's
                        // DayChangeTime onto each record.
                        if (dateTimePickerDayChangeTime.Enabled == true || Preference.DayChangePreference == DayChangePreferenceEnum.Default)
                            pref.DayChangeTime = Preference.DayChangeTime;
                        if (checkBoxAutoRefund.Enabled == true)
                            pref.AutoRefundByCash = Preference.AutoRefundByCash;
                        if (numericBoxQuantityValidation.Enabled == true)
                            pref.QuantityValidation = Preference.QuantityValidation;
                        if (checkBoxImmediatTicket.Enabled == true)
                            pref.ImmediatIssuing = Preference.ImmediatIssuing;
                        if (checkBoxDuplicateTicket.Enabled == true)
                            pref.DuplicateTicket = Preference.DuplicateTicket;
                        if (checkBoxTurnoverDisplay.Enabled == true)
                            pref.TurnoverDisplay = Preference.TurnoverDisplay;
                        if (dateTimePickerCancellationPeriod.Enabled == true)
                            pref.CancellationPeriod = Preference.CancellationPeriod;
                        if (dateTimePickerStartRide.Enabled == true)
                            pref.RideStartDate = Preference.RideStartDate;
                        if (oneToOnePadsCashDesk.Enabled == true)
                            pref.CashDeskPadId = Preference.CashDeskPadId;
                        if (oneToOnePadsShiftHistory.Enabled == true)
                            pref.ShiftHistoryPadId = Preference.ShiftHistoryPadId;
                        if (oneToOnePadsFavorite.Enabled == true)
                            pref.FavoritePadId = Preference.FavoritePadId;
                        if (oneToOnePadsPayment.Enabled == true)
                            pref.PaymentPadId = Preference.PaymentPadId;

                        // The S-prefixed invoice fields here and the plain invoice fields below
                        // follow the same rule: each is copied only when its own control is
                        // enabled.
                        if (checkBoxSCorporateName.Enabled == true)
                            pref.SInvoiceCorporateName = Preference.SInvoiceCorporateName;
                        if (checkBoxSCompanyLogo.Enabled == true)
                            pref.SInvoiceCompanyLogo = Preference.SInvoiceCompanyLogo;
                        if (checkBoxSCompanyAddress.Enabled == true)
                            pref.SInvoiceCompanyAddress = Preference.SInvoiceCompanyAddress;
                        if (checkBoxSCompanySIRET.Enabled == true)
                            pref.SInvoiceCompanySIRET = Preference.SInvoiceCompanySIRET;
                        if (checkBoxSTaxId.Enabled == true)
                            pref.SInvoiceTaxId = Preference.SInvoiceTaxId;
                        if (checkBoxSAddressee.Enabled == true)
                            pref.SInvoiceAddressee = Preference.SInvoiceAddressee;
                        if (checkBoxSOverwrite.Enabled == true)
                            pref.SInvoiceOverwriteAddress = Preference.SInvoiceOverwriteAddress;
                        if (checkBoxSInvoiceKeyCardSerial.Enabled == true)
                            pref.SInvoiceKeycardSerial = Preference.SInvoiceKeycardSerial;
                        if (checkBoxSInvoiceShowOnCreditInformation.Enabled == true)
                            pref.SInvoiceShowOnCreditInformation = Preference.SInvoiceShowOnCreditInformation;
                        if (checkBoxSAutomaticInvoice.Enabled == true)
                            pref.SAutomaticInvoice = Preference.SAutomaticInvoice;
                        if (numericBoxSNumberOfCopy.Enabled == true)
                            pref.SInvoiceQuantity = Preference.SInvoiceQuantity;
                        if (checkBoxSConfirmation.Enabled == true)
                            pref.SInvoiceConfirmation = Preference.SInvoiceConfirmation;
                        if (oneToOneSDeliveryMode.Enabled == true)
                            pref.SInvoiceDeliveryMode = Preference.SInvoiceDeliveryMode;

                        if (checkBoxCorporateName.Enabled == true)
                            pref.InvoiceCorporateName = Preference.InvoiceCorporateName;
                        if (checkBoxCompanyLogo.Enabled == true)
                            pref.InvoiceCompanyLogo = Preference.InvoiceCompanyLogo;
                        if (checkBoxCompanyAddress.Enabled == true)
                            pref.InvoiceCompanyAddress = Preference.InvoiceCompanyAddress;
                        if (checkBoxCompanySIRET.Enabled == true)
                            pref.InvoiceCompanySIRET = Preference.InvoiceCompanySIRET;
                        if (checkBoxTaxId.Enabled == true)
                            pref.InvoiceTaxId = Preference.InvoiceTaxId;
                        if (checkBoxAddressee.Enabled == true)
                            pref.InvoiceAddressee = Preference.InvoiceAddressee;
                        if (checkBoxOverwrite.Enabled == true)
                            pref.InvoiceOverwriteAddress = Preference.InvoiceOverwriteAddress;
                        if (checkBoxInvoiceKeyCardSerial.Enabled == true)
                            pref.InvoiceKeycardSerial = Preference.InvoiceKeycardSerial;
                        if (checkBoxInvoiceShowOnCreditInformation.Enabled == true)
                            pref.InvoiceShowOnCreditInformation = Preference.InvoiceShowOnCreditInformation;
                        if (checkBoxAutomaticInvoice.Enabled == true)
                            pref.AutomaticInvoice = Preference.AutomaticInvoice;
                        if (numericBoxNumberOfCopy.Enabled == true)
                            pref.InvoiceQuantity = Preference.InvoiceQuantity;
                        if (checkBoxConfirmation.Enabled == true)
                            pref.InvoiceConfirmation = Preference.InvoiceConfirmation;
                        if (oneToOneDeliveryMode.Enabled == true)
                            pref.InvoiceDeliveryMode = Preference.InvoiceDeliveryMode;
                        if (oneToOneB2BCustomer.Enabled == true)
                            pref.B2bCustomerId = Preference.B2bCustomerId;
                        // Each record is saved inside the loop. If a later Save fails, the records
                        // before it have already been saved.
                        pref.Save();
                    }

                    // After a save the owner controls are disabled, so a later save from this
                    // sheet no longer copies OwnerId, and the owner selection handler stops
                    // writing into the working copy.
                    labelOwner.Enabled = false;
                    oneToOneOwner.Enabled = false;
                }
            }

            _saving = false;
        }
        #endregion PropertySheetControl Members

        #region store

        /// <summary>
        /// Fills every picker, then enables or disables each one. Each service-backed list is
        /// queried by the view when there is one and by level otherwise. Its items are added in the
        /// returned order both to an array for the control and to a field keyed by item Id. A
        /// picker and its mass-edition toggle are enabled only when that keyed field holds more
        /// than one entry. The fixed enum lists are built from localized captions and are always
        /// filled.
        /// </summary>
        private void LoadControls(PreferenceView pref)
        {
            //1 - charge les objets com liés, et établi leur lien

            _level = SettingsLevelEnum.CashDesk;
            // The level defaults to CashDesk and comes from the view when there is one. When the
            // view is null it is the only key sent to the service for every list below.
            if (pref != null)
                _level = pref.Level;

            // The variable priceCategories is reused to hold the result of every service-backed
            // query in this method, not only the price categories.
            ShortView[] priceCategories = null;
            if (pref != null)
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, pref, PreferenceDataListEnum.PriceCategory);
            else
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, _level, PreferenceDataListEnum.PriceCategory);
            if (priceCategories != null)
            {
                List<OneToOneRelationStruct> listPriceCategories = new List<OneToOneRelationStruct>(priceCategories.Length);
                foreach (ShortView sv in priceCategories)
                {
                    listPriceCategories.Add(new OneToOneRelationStruct(sv, sv.StringRepresentation));
                    // The keyed entry points to the same struct that was just added to the list,
                    // found through the last index.
                    _priceCategories[sv.Id] = listPriceCategories[listPriceCategories.Count - 1];
                }
                oneToOnePriceCategory.FillValuesList(listPriceCategories.ToArray());
            }
            // Example: one returned category gives a count of 1, so both the picker and its toggle
            // are disabled and SaveBoundObjects will not copy PriceCategoryId. When the service
            // returns null, the count is whatever the field already held.
            massEditionPriceCat.Enabled = (_priceCategories.Count > 1);
            oneToOnePriceCategory.Enabled = (_priceCategories.Count > 1);

            if (pref != null)
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, pref, PreferenceDataListEnum.Payment);
            else
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, _level, PreferenceDataListEnum.Payment);
            if (priceCategories != null)
            {
                List<OneToOneRelationStruct> listPriceCategories = new List<OneToOneRelationStruct>(priceCategories.Length);
                foreach (ShortView sv in priceCategories)
                {
                    listPriceCategories.Add(new OneToOneRelationStruct(sv, sv.StringRepresentation));
                    // Payment items are keyed into _payments, although the local names still say
                    // price categories.
                    _payments[sv.Id] = listPriceCategories[listPriceCategories.Count - 1];
                }
                oneToOnePayment.FillValuesList(listPriceCategories.ToArray());
            }
            massEditionPayment.Enabled = (_payments.Count > 1);
            oneToOnePayment.Enabled = (_payments.Count > 1);

            // Each fixed choice pairs an enum value with a caption from FindMessage. The enum
            // value becomes the RelatedObject that the matching selection handler casts back.
            _beginningOfTransactionActions.Add(BeginningOfTransactionActionEnum.BackToToday, new OneToOneRelationStruct(BeginningOfTransactionActionEnum.BackToToday, FindMessage(LocalizationEnum.ValidityStartDateSetToToday)));
            _beginningOfTransactionActions.Add(BeginningOfTransactionActionEnum.KeepSelectedDate, new OneToOneRelationStruct(BeginningOfTransactionActionEnum.KeepSelectedDate, FindMessage(LocalizationEnum.ValidityStartDateKeepSelectedDate)));
            // The values are copied into an array in the collection's enumeration order, which
            // FillValuesList receives.
            OneToOneRelationStruct[] values = new OneToOneRelationStruct[_beginningOfTransactionActions.Values.Count];
            _beginningOfTransactionActions.Values.CopyTo(values, 0);
            oneToOneBeginningOfTransactionAction.FillValuesList(values);

            _invoiceDeliveryModes.Add(InvoiceDeliveryModeEnum.Paper, new OneToOneRelationStruct(InvoiceDeliveryModeEnum.Paper, FindMessage(LocalizationEnum.DeliveryModePaper)));
            _invoiceDeliveryModes.Add(InvoiceDeliveryModeEnum.Email, new OneToOneRelationStruct(InvoiceDeliveryModeEnum.Email, FindMessage(LocalizationEnum.DeliveryModeEmail)));
            _invoiceDeliveryModes.Add(InvoiceDeliveryModeEnum.PaperAndEmail, new OneToOneRelationStruct(InvoiceDeliveryModeEnum.PaperAndEmail, FindMessage(LocalizationEnum.DeliveryModePaperOrEmail)));
            values = new OneToOneRelationStruct[_invoiceDeliveryModes.Values.Count];
            _invoiceDeliveryModes.Values.CopyTo(values, 0);

            // Both delivery-mode pickers receive the same array of structs, so the two offer
            // identical choices.
            oneToOneDeliveryMode.FillValuesList(values);
            oneToOneSDeliveryMode.FillValuesList(values);

            _dayChangePreferences.Add(DayChangePreferenceEnum.Default, new OneToOneRelationStruct(DayChangePreferenceEnum.Default, FindMessage(LocalizationEnum.ValidityStartDateDefault)));
            _dayChangePreferences.Add(DayChangePreferenceEnum.TomorrowFrom, new OneToOneRelationStruct(DayChangePreferenceEnum.TomorrowFrom, FindMessage(LocalizationEnum.ValidityStartDateTomorrowFrom)));
            _dayChangePreferences.Add(DayChangePreferenceEnum.YesterdayUntil, new OneToOneRelationStruct(DayChangePreferenceEnum.YesterdayUntil, FindMessage(LocalizationEnum.ValidityStartDateYesterdayUntil)));
            values = new OneToOneRelationStruct[_dayChangePreferences.Values.Count];
            _dayChangePreferences.Values.CopyTo(values, 0);
            // The day-change choices are always filled; their picker is not enabled or disabled by
            // an item count here.
            oneToOneDayChangePreference.FillValuesList(values);

            if (pref != null)
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, pref, PreferenceDataListEnum.FavoriteActionPad);
            else
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, _level, PreferenceDataListEnum.FavoriteActionPad);
            if (priceCategories != null)
            {
                List<OneToOneRelationStruct> listPriceCategories = new List<OneToOneRelationStruct>(priceCategories.Length);
                foreach (ShortView sv in priceCategories)
                {
                    listPriceCategories.Add(new OneToOneRelationStruct(sv, sv.StringRepresentation));
                    _actionPadsFavorite[sv.Id] = listPriceCategories[listPriceCategories.Count - 1];
                }
                oneToOnePadsFavorite.FillValuesList(listPriceCategories.ToArray());
            }
            // The same rule applies to each action-pad list: more than one entry enables the
            // picker and its mass-edition toggle, and one or zero disables both, so that pad id is
            // then skipped on save.
            massEditionPadsFavorite.Enabled = (_actionPadsFavorite.Count > 1);
            oneToOnePadsFavorite.Enabled = (_actionPadsFavorite.Count > 1);

            if (pref != null)
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, pref, PreferenceDataListEnum.PaymentsActionPad);
            else
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, _level, PreferenceDataListEnum.PaymentsActionPad);
            if (priceCategories != null)
            {
                List<OneToOneRelationStruct> listPriceCategories = new List<OneToOneRelationStruct>(priceCategories.Length);
                foreach (ShortView sv in priceCategories)
                {
                    listPriceCategories.Add(new OneToOneRelationStruct(sv, sv.StringRepresentation));
                    _actionPadsPayment[sv.Id] = listPriceCategories[listPriceCategories.Count - 1];
                }
                oneToOnePadsPayment.FillValuesList(listPriceCategories.ToArray());
            }
            massEditionPadsPayment.Enabled = (_actionPadsPayment.Count > 1);
            oneToOnePadsPayment.Enabled = (_actionPadsPayment.Count > 1);

            if (pref != null)
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, pref, PreferenceDataListEnum.CashDeskActionPad);
            else
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, _level, PreferenceDataListEnum.CashDeskActionPad);
            if (priceCategories != null)
            {
                List<OneToOneRelationStruct> listPriceCategories = new List<OneToOneRelationStruct>(priceCategories.Length);
                foreach (ShortView sv in priceCategories)
                {
                    listPriceCategories.Add(new OneToOneRelationStruct(sv, sv.StringRepresentation));
                    _actionPadsCashDesk[sv.Id] = listPriceCategories[listPriceCategories.Count - 1];
                }
                oneToOnePadsCashDesk.FillValuesList(listPriceCategories.ToArray());
            }
            massEditionPadsCashDesk.Enabled = (_actionPadsCashDesk.Count > 1);
            oneToOnePadsCashDesk.Enabled = (_actionPadsCashDesk.Count > 1);

            if (pref != null)
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, pref, PreferenceDataListEnum.ShiftHistoryActionPad);
            else
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, _level, PreferenceDataListEnum.ShiftHistoryActionPad);
            if (priceCategories != null)
            {
                List<OneToOneRelationStruct> listPriceCategories = new List<OneToOneRelationStruct>(priceCategories.Length);
                foreach (ShortView sv in priceCategories)
                {
                    listPriceCategories.Add(new OneToOneRelationStruct(sv, sv.StringRepresentation));
                    _actionPadsShiftHistory[sv.Id] = listPriceCategories[listPriceCategories.Count - 1];
                }
                oneToOnePadsShiftHistory.FillValuesList(listPriceCategories.ToArray());
            }
            massEditionPadsShiftHistory.Enabled = (_actionPadsShiftHistory.Count > 1);
            oneToOnePadsShiftHistory.Enabled = (_actionPadsShiftHistory.Count > 1);

            if (pref != null)
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, pref, PreferenceDataListEnum.B2BCustomer);
            else
                priceCategories = PreferenceServiceManager.MyInstance.GetListItem(_login, _level, PreferenceDataListEnum.B2BCustomer);
            if (priceCategories != null)
            {
                List<OneToOneRelationStruct> listPriceCategories = new List<OneToOneRelationStruct>(priceCategories.Length);
                foreach (ShortView sv in priceCategories)
                {
                    listPriceCategories.Add(new OneToOneRelationStruct(sv, sv.StringRepresentation));
                    _b2bCustomers[sv.Id] = listPriceCategories[listPriceCategories.Count - 1];
                }
                oneToOneB2BCustomer.FillValuesList(listPriceCategories.ToArray());
            }
            massEditionB2BCustomer.Enabled = (_b2bCustomers.Count > 1);
            // The B2B customer picker follows the same count rule, so with a single customer on
            // offer B2bCustomerId is never copied on save.
            oneToOneB2BCustomer.Enabled = (_b2bCustomers.Count > 1);

            // A null issuing right counts as granted. In Windows Forms a child of a disabled
            // container reports Enabled as false, so when this group is disabled, any field whose
            // control sits in it is skipped by SaveBoundObjects.
            ValidationView valid = PreferenceServiceManager.MyInstance.GetIssuingRight(_login);
            groupBoxTicketIssuing.Enabled = valid == null || valid.Value == true;
        }

        #endregion

        #region oter

        /// <summary>
        /// Starts from _windowManagerOwner and replaces it with the Manager of the hosting
        /// SecondaryWindowForm when there is one. When FindForm returns null, the type test fails
        /// and the owner is kept.
        /// </summary>
        private IWindowManager GetWindowManagerToUse()
        {
            IWindowManager wm = _windowManagerOwner;
            Form parent = FindForm();
            if (parent is SecondaryWindowForm)
                wm = ((SecondaryWindowForm)parent).Manager;

            return wm;
        }

        #endregion oter

        /// <summary>
        /// Once the control has loaded, _firstPresentation is cleared.
        /// </summary>
        private void PropertySheetPreference_Load(object sender, EventArgs e)
        {
            _firstPresentation = false;
        }

        /// <summary>
        /// Re-running the selection handler when the enabled state changes keeps the working object
        /// in step with the control.
        /// </summary>
        /// <summary>
        /// The three selection handlers write the chosen item into the working preference; a
        /// disabled control (mass edition not taken up) writes nothing.
        /// </summary>
        private void oneToOnePriceCategory_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOnePriceCategory.Enabled || !(oneToOnePriceCategory.SelectedObject is OneToOneRelationStruct))
                return;

            // LoadControls wraps each ShortView from the service as the RelatedObject, so this
            // cast recovers the chosen item's Id.
            Preference.PriceCategoryId = ((ShortView)((OneToOneRelationStruct)oneToOnePriceCategory.SelectedObject).RelatedObject).Id;
        }

        private void oneToOnePayment_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOnePayment.Enabled || !(oneToOnePayment.SelectedObject is OneToOneRelationStruct))
                return;

            // This follows the same pattern as the price category: the Id of the selected
            // ShortView is stored as PaymentId.
            Preference.PaymentId = ((ShortView)((OneToOneRelationStruct)oneToOnePayment.SelectedObject).RelatedObject).Id;
        }

        private void oneToOneDayChangePreference_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOneDayChangePreference.Enabled || !(oneToOneDayChangePreference.SelectedObject is OneToOneRelationStruct))
                return;

            // Here RelatedObject is the enum value boxed by LoadControls, so the cast unboxes it
            // straight into DayChangePreference.
            Preference.DayChangePreference = (DayChangePreferenceEnum)((OneToOneRelationStruct)oneToOneDayChangePreference.SelectedObject).RelatedObject;
        }

        private void oneToOneOwner_SelectedObjectChanged(object sender, EventArgs e)
        {
            // While BindProperties or SaveBoundObjects keeps the owner picker disabled, owner
            // selections never reach the working copy.
            if (Preference == null || !oneToOneOwner.Enabled || !(oneToOneOwner.SelectedObject is OneToOneRelationStruct))
                return;

            Preference.OwnerId = ((ShortView)((OneToOneRelationStruct)oneToOneOwner.SelectedObject).RelatedObject).Id;
        }

        private void oneToOneProduct_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOneProduct.Enabled || !(oneToOneProduct.SelectedObject is OneToOneRelationStruct))
                return;

            // This expects each product item's RelatedObject to be a ShortView; any other item
            // type makes the cast throw.
            Preference.ProductId = ((ShortView)((OneToOneRelationStruct)oneToOneProduct.SelectedObject).RelatedObject).Id;
        }

        private void oneToOneB2BCustomer_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOneB2BCustomer.Enabled || !(oneToOneB2BCustomer.SelectedObject is OneToOneRelationStruct))
                return;

            Preference.B2bCustomerId = ((ShortView)((OneToOneRelationStruct)oneToOneB2BCustomer.SelectedObject).RelatedObject).Id;
        }

        private void oneToOnePadsCashDesk_SelectedObjectChanged(object sender, EventArgs e)
        {
            // Each action-pad handler stores the selected ShortView's Id into its own pad id
            // field, and only while its picker is enabled.
            if (Preference == null || !oneToOnePadsCashDesk.Enabled || !(oneToOnePadsCashDesk.SelectedObject is OneToOneRelationStruct))
                return;

            Preference.CashDeskPadId = ((ShortView)((OneToOneRelationStruct)oneToOnePadsCashDesk.SelectedObject).RelatedObject).Id;
        }

        private void oneToOnePadsShiftHistory_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOnePadsShiftHistory.Enabled || !(oneToOnePadsShiftHistory.SelectedObject is OneToOneRelationStruct))
                return;

            Preference.ShiftHistoryPadId = ((ShortView)((OneToOneRelationStruct)oneToOnePadsShiftHistory.SelectedObject).RelatedObject).Id;
        }

        private void oneToOnePadsFavorite_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOnePadsFavorite.Enabled || !(oneToOnePadsFavorite.SelectedObject is OneToOneRelationStruct))
                return;

            Preference.FavoritePadId = ((ShortView)((OneToOneRelationStruct)oneToOnePadsFavorite.SelectedObject).RelatedObject).Id;
        }

        private void oneToOnePadsPayment_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOnePadsPayment.Enabled || !(oneToOnePadsPayment.SelectedObject is OneToOneRelationStruct))
                return;

            Preference.PaymentPadId = ((ShortView)((OneToOneRelationStruct)oneToOnePadsPayment.SelectedObject).RelatedObject).Id;
        }

        private void oneToOneBeginningOfTransaction_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOneBeginningOfTransactionAction.Enabled || !(oneToOneBeginningOfTransactionAction.SelectedObject is OneToOneRelationStruct))
                return;

            // The enum value boxed in LoadControls is cast back to
            // BeginningOfTransactionActionEnum.
            Preference.BeginningOfTransactionAction = (BeginningOfTransactionActionEnum)((OneToOneRelationStruct)oneToOneBeginningOfTransactionAction.SelectedObject).RelatedObject;
        }

        private void oneToOneRelationSDeliveryMode_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOneSDeliveryMode.Enabled || !(oneToOneSDeliveryMode.SelectedObject is OneToOneRelationStruct))
                return;

            // Both delivery-mode handlers unbox the same InvoiceDeliveryModeEnum values but write
            // to separate fields: SInvoiceDeliveryMode here and InvoiceDeliveryMode below.
            Preference.SInvoiceDeliveryMode = (InvoiceDeliveryModeEnum)((OneToOneRelationStruct)oneToOneSDeliveryMode.SelectedObject).RelatedObject;
        }

        private void oneToOneRelationDeliveryMode_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Preference == null || !oneToOneDeliveryMode.Enabled || !(oneToOneDeliveryMode.SelectedObject is OneToOneRelationStruct))
                return;

            Preference.InvoiceDeliveryMode = (InvoiceDeliveryModeEnum)((OneToOneRelationStruct)oneToOneDeliveryMode.SelectedObject).RelatedObject;
        }

        private void oneToOnePriceCategory_EnabledChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            // When the control has just become disabled, the inner handler stops at its Enabled
            // guard, so the working copy keeps the last value chosen.
            oneToOnePriceCategory_SelectedObjectChanged(sender, e);
        }

        private void oneToOnePayment_EnabledChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            oneToOnePayment_SelectedObjectChanged(sender, e);
        }

        private void oneToOneDayChangePreference_EnabledChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            oneToOneDayChangePreference_SelectedObjectChanged(sender, e);
        }

        /// <summary>
        /// Unlike the list handlers, this one has no Enabled guard, so the time is written into the
        /// working copy whenever the picker's value changes.
        /// </summary>
        private void dateTimePickerDayChangeTime_ValueChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            Preference.DayChangeTime = dateTimePickerDayChangeTime.Value;
        }

        /// <summary>
        /// The picker value is formatted with its CustomFormat and split on ':'. That format must
        /// yield three numeric parts: hours, minutes and seconds. Example: "01:30:00" becomes a
        /// TimeSpan of one hour and thirty minutes.
        /// </summary>
        private void dateTimePickerCancellationPeriod_ValueChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            Boolean ok = true;
            String[] data = dateTimePickerCancellationPeriod.Value.ToString(dateTimePickerCancellationPeriod.CustomFormat).Split(':');
            Int32 hour = 0;
            Int32 min = 0;
            Int32 sec = 0;
            if (Int32.TryParse(data[0], out hour) == true &&
                Int32.TryParse(data[1], out min) == true &&
                Int32.TryParse(data[2], out sec) == true)
            {
                // Hours above 23 or minutes or seconds above 59 are rejected, and the stored
                // CancellationPeriod is left as it was.
                if (hour > 23 ||
                    min > 59 ||
                    sec > 59)
                {
                    ok = false;
                }
                else
                    Preference.CancellationPeriod = new TimeSpan(hour, min, sec);
            }
            else
                ok = false;

            // A rejected value resets only the picker's text to zero; the working copy keeps its
            // previous CancellationPeriod.
            if (ok == false)
                dateTimePickerCancellationPeriod.Text = "00:00:00";
        }

        /// <summary>
        /// This accepts any converted value strictly between Int32.MinValue and Int32.MaxValue.
        /// Exactly MaxValue, or an exception during the conversion, puts the stored
        /// QuantityValidation back into the box.
        /// </summary>
        private void numericBoxQuantityValidation_ValueChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            try
            {
                Int32 value = (Int32)(numericBoxQuantityValidation.Value);
                if (value > Int32.MinValue && value < Int32.MaxValue)
                    Preference.QuantityValidation = value;
                else
                    numericBoxQuantityValidation.Value = Preference.QuantityValidation;
            }
            catch
            {
                numericBoxQuantityValidation.Value = Preference.QuantityValidation;
            }
        }

        /// <summary>
        /// This follows the same rule as the quantity box, except that zero is also rejected.
        /// Example: entering 0 restores the current SInvoiceQuantity, say 2, instead of storing 0.
        /// </summary>
        private void numericBoxSNumberOfCopy_ValueChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            try
            {
                Int32 value = (Int32)(numericBoxSNumberOfCopy.Value);
                if (value != 0 && value > Int32.MinValue && value < Int32.MaxValue)
                    Preference.SInvoiceQuantity = value;
                else
                    numericBoxSNumberOfCopy.Value = Preference.SInvoiceQuantity;
            }
            catch
            {
                numericBoxSNumberOfCopy.Value = Preference.SInvoiceQuantity;
            }
        }

        /// <summary>
        /// The check boxes copy Checked straight into the working preference with no Enabled guard;
        /// their Enabled state matters only when SaveBoundObjects decides what to write.
        /// </summary>
        private void checkBoxDepot_CheckedChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            Preference.Depot = checkBoxDepot.Checked;
        }

        private void checkBoxAutoRefund_CheckedChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            Preference.AutoRefundByCash = checkBoxAutoRefund.Checked;
        }

        /// <summary>
        /// The immediate-issuing setting is stored as soon as the box changes, but it is saved only
        /// if checkBoxImmediatTicket is enabled at save time.
        /// </summary>
        private void checkBoxImmediatTicket_CheckedChanged(object sender, EventArgs e)
        {
            if (Preference == null)
                return;

            Preference.ImmediatIssuing = checkBoxImmediatTicket.Checked;
        }
    }
}
