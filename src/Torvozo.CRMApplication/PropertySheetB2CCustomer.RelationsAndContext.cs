/*
 * Handles the events and the setup of a customer property sheet. Clicking send opens an e-mail
 * window, built from the stored SMTP settings, addressed to the customer. Radio buttons, a
 * checkbox and relation pickers copy their values onto the customer. Family pickers let the user
 * browse for a family or edit one. Setup runs in two stages: InitializeGeneralContextOfUsing works
 * without a customer, and InitializeSpecificContextOfUsing recomputes the hidden and disabled
 * property masks for the current customer, swaps tabs and fills the lookup lists. The family
 * handlers and the specific setup share _families, _familiesInList and _lastAffectedFamilyId, and
 * _refreshingFamilyList stops the selection handler from reacting while the family list is being
 * refilled.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using System.Net.Mail;
using System.Net;
using ObjectPadWindowManager = Torvozo.Application.ObjectPadWindowManager;
using GenericDisplayerControlManager = Torvozo.Application.GenericDisplayerControlManager;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetB2CCustomer : Torvozo.Application.PropertySheetControl
    {
        #region Events

        /// <summary>
        /// Builds a mail window addressed to the current customer and shows it as a secondary
        /// window. It does nothing in generic management mode, when the mail settings fail
        /// validation, or when the customer has no e-mail address.
        /// </summary>
        private void buttonSend_Click(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _isGenericManagement)
                return;

            EMailConfigurationView eMailConfiguration = EMailServiceManager.MyInstance.GetEMailConfiguration();

            // A null validation result counts as a pass; only a result whose Value is false stops
            // the send and shows the message to the user.
            ValidationView validation = Torvozo.Application.HelperClass.ValidateEMailConfiguration(eMailConfiguration);
            if ((validation != null) && !validation.Value)
            {
                Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validation);
                return;
            }

            // If validation passed but no configuration was returned, the click silently does
            // nothing.
            if (eMailConfiguration != null)
            {
                using (EMailWindowManager em = new EMailWindowManager())
                {
                    em.EMail.SmtpClient.Host = eMailConfiguration.SMTPServerAddress;
                    // A port number of zero means no port was configured, so the client is built
                    // from the host alone and keeps the SmtpClient default port; any other value
                    // is passed through as the port.
                    if (eMailConfiguration.SMTPPortNumber == 0)
                    {
                        em.EMail.SmtpClient = new SmtpClient(eMailConfiguration.SMTPServerAddress);
                    }
                    else
                    {
                        em.EMail.SmtpClient = new SmtpClient(eMailConfiguration.SMTPServerAddress, eMailConfiguration.SMTPPortNumber);
                    }
                    // An empty or null login selects the current Windows user's default network
                    // credentials; otherwise the stored login and password are sent as explicit
                    // credentials.
                    if (String.IsNullOrEmpty(eMailConfiguration.Login))
                    {
                        em.EMail.SmtpClient.Credentials = CredentialCache.DefaultNetworkCredentials;
                    }
                    else
                    {
                        em.EMail.SmtpClient.Credentials = new NetworkCredential(eMailConfiguration.Login, eMailConfiguration.Password);
                    }
                    em.EMail.SmtpClient.DeliveryMethod = SmtpDeliveryMethod.Network;
                    em.EMail.SmtpClient.EnableSsl = eMailConfiguration.UseSSLEncryption;

                    em.EMail.AddressFrom = eMailConfiguration.ShipperAddress;
                    // A customer without an e-mail address returns here, before the window is
                    // shown; the using block still disposes the window manager on that path.
                    if (this.B2CCustomer != null && !String.IsNullOrEmpty(this.B2CCustomer.EMail))
                    {
                        em.EMail.AddAddressTo(this.B2CCustomer.EMail);
                    }
                    else
                    {
                        return;
                    }
                    // Sender and recipient are locked, and CC, BCC and attachments are hidden, so
                    // the window only lets the user write a message from the configured shipper
                    // address to this one customer.
                    em.EMail.AddressFromEnabled = false;
                    em.EMail.AddressesToEnabled = false;
                    em.EMail.AddressesCCVisible = false;
                    em.EMail.AddressesBCCVisible = false;
                    em.EMail.AttachmentsVisible = false;

                    // The window manager is disposed when the using block ends, which is after
                    // this call returns.
                    PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new SecondaryWindowEventArgs(em, null));
                }
            }
        }

        /// <summary>
        /// CheckedChanged fires both on the button that becomes checked and on the one that loses
        /// its check. The Checked test keeps only the first case, so each switch writes
        /// CardsQuantityAllowed once.
        /// </summary>
        private void radioButtonOneCard_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || !radioButtonOneCard.Checked)
                return;

            this.B2CCustomer.CardsQuantityAllowed = CardQuantityEnum.One;
        }

        private void radioButtonSeveralCards_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || !radioButtonSeveralCards.Checked)
                return;

            this.B2CCustomer.CardsQuantityAllowed = CardQuantityEnum.Several;
        }

        /// <summary>
        /// After a card is removed, re-runs this sheet's B2CCustomer_PropertyChanged handler as if
        /// CardsQuantityAllowed had changed, so whatever it updates for that property is
        /// recomputed.
        /// </summary>
        private void oneToNRelationCards_DeleteClicked(object sender, EventArgs e)
        {
            B2CCustomer_PropertyChanged(this.B2CCustomer, new System.ComponentModel.PropertyChangedEventArgs("CardsQuantityAllowed"));
        }

        /// <summary>
        /// Same refresh as for deletion, raised after a card is added through the card relation
        /// control.
        /// </summary>
        private void oneToNRelationCards_AddClicked(object sender, EventArgs e)
        {
            B2CCustomer_PropertyChanged(this.B2CCustomer, new System.ComponentModel.PropertyChangedEventArgs("CardsQuantityAllowed"));
        }

        #region oneToOneRelationFamily

        /// <summary>
        /// Opens a family picker seeded with the customer's last name and assigns the chosen
        /// family. The picker's choice is reloaded from the service, and the family list is rebuilt
        /// to hold only the "none" entry and that family.
        /// </summary>
        private void oneToOneRelationFamily_BrowseButtonClicked(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null)
                return;

            // The original cursor is saved here and restored at the end. A wait cursor is shown
            // while the picker is being built and is switched back to the default before the
            // picker is displayed.
            Cursor cursor = this.Cursor;
            Cursor = Cursors.WaitCursor;
            // Starts from the current family id, so cancelling the picker or selecting nothing
            // keeps the existing family.
            string foundFamilyId = this.B2CCustomer.FamilyId;
            using (ObjectPadWindowManager object_pad_wm = new FamilyObjectPadWindowManager(_login, this.B2CCustomer.LastName))
            {
                Cursor = Cursors.Default;
                PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new SecondaryWindowEventArgs(object_pad_wm, null));
                // Only an OK result with exactly one selected id replaces the family; zero or
                // several selections leave the previous id in place.
                if ((object_pad_wm.DialogResult == DialogResult.OK) && (object_pad_wm.SelectedIds != null) && (object_pad_wm.SelectedIds.Length == 1))
                {
                    foundFamilyId = (string)object_pad_wm.SelectedIds[0];
                    // The id is remembered so that InitializeSpecificContextOfUsing can rebuild
                    // the family list around this family on a later call.
                    _lastAffectedFamilyId = foundFamilyId;
                }
            }
            if (!String.IsNullOrEmpty(foundFamilyId))
            {
                // If the service no longer returns this family, the id is dropped and FamilyId
                // ends up null below.
                ShortView select_family = FamilyServiceManager.MyInstance.GetShortView(_login, foundFamilyId);
                if (select_family == null)
                {
                    foundFamilyId = null;
                }
                else
                {
                    _families.Clear();
                    _familiesInList.Clear();

                    _familiesInList.Add(_familyNone);

                    OneToOneRelationStruct fsi = new OneToOneRelationStruct(select_family, select_family.StringRepresentation);
                    _familiesInList.Add(fsi);
                    // The lookup key joins the family Id with its ToString() text rather than
                    // using the Id alone.
                    _families[select_family.Id + select_family.ToString()] = fsi;

                    // The flag makes oneToOneRelationFamily_SelectedObjectChanged ignore the
                    // selection changes that FillValuesList raises while the list is replaced; it
                    // is cleared right after.
                    _refreshingFamilyList = true;
                    this.oneToOneRelationFamily.FillValuesList(_familiesInList.ToArray());
                    _refreshingFamilyList = false;
                }
            }

            // FamilyId is first set to null and then to the found id, so the property always
            // passes through null, even when the chosen id equals the current one. If no id was
            // found, the customer is left without a family.
            this.B2CCustomer.FamilyId = null;
            if (!String.IsNullOrEmpty(foundFamilyId))
            {
                this.B2CCustomer.FamilyId = foundFamilyId;
            }
            Cursor = cursor;
        }

        /// <summary>
        /// Opens the selected family in its own property sheet window. It then re-runs
        /// B2CCustomer_PropertyChanged for FamilyId, so anything this sheet shows about the family
        /// is refreshed after the edit.
        /// </summary>
        private void oneToOneRelationFamily_EditButtonClicked(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null)
                return;

            Cursor cursor = this.Cursor;
            Cursor = Cursors.WaitCursor;
            // Only a selected entry whose related object is a ShortView can be edited; for any
            // other selection nothing opens and only the cursor is restored.
            if ((oneToOneRelationFamily.SelectedObject is OneToOneRelationStruct) && (((OneToOneRelationStruct)oneToOneRelationFamily.SelectedObject).RelatedObject is ShortView))
            {
                string editFamilyId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationFamily.SelectedObject).RelatedObject).Id;
                if (!String.IsNullOrEmpty(editFamilyId))
                {
                    // The full view returned by the service is cast to FamilyView; a null result
                    // skips the edit window and the refresh.
                    FamilyView selectFamily = (FamilyView)FamilyServiceManager.MyInstance.GetFullView(_login, editFamilyId.ToString());

                    if (selectFamily != null)
                    {
                        Cursor = Cursors.Default;

                        using (FamilyPropertySheetWindowManager fpswm = new FamilyPropertySheetWindowManager(_login, selectFamily, false))
                        {
                            PresentationLayerHelper.OnSecondaryWindowRequired(this.FindForm(), new SecondaryWindowEventArgs(fpswm, null));
                        }

                        B2CCustomer_PropertyChanged(this.B2CCustomer, new System.ComponentModel.PropertyChangedEventArgs("FamilyId"));
                    }
                }
            }
            Cursor = cursor;
        }

        /// <summary>
        /// Copies the family picked in the drop-down list onto the customer. Events raised while
        /// the list is being refilled are ignored through _refreshingFamilyList.
        /// </summary>
        private void oneToOneRelationFamily_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null || _refreshingFamilyList)
                return;

            // An entry with a related object sets FamilyId to that object's Id, and only writes it
            // when it differs. Any other selection, including none, clears FamilyId if it was set.
            if ((oneToOneRelationFamily.SelectedObject is OneToOneRelationStruct) &&
                (oneToOneRelationFamily.SelectedObject != null) &&
                (((OneToOneRelationStruct)oneToOneRelationFamily.SelectedObject).RelatedObject != null))
            {
                string familyId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationFamily.SelectedObject).RelatedObject).Id;
                if (this.B2CCustomer.FamilyId != familyId)
                {
                    this.B2CCustomer.FamilyId = familyId;
                }
            }
            else if (this.B2CCustomer.FamilyId != null)
            {
                this.B2CCustomer.FamilyId = null;
            }
        }

        /// <summary>
        /// The family head flag mirrors the checkbox directly, with no check on whether the
        /// customer has a family.
        /// </summary>
        private void checkBoxFamilyHead_CheckedChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null)
                return;

            this.B2CCustomer.FamilyHead = this.checkBoxFamilyHead.Checked;
        }

        /// <summary>
        /// Same mapping as the family selection, but for the filiation bond, and without a refresh
        /// guard, because the bond list is only filled during initialization.
        /// </summary>
        private void oneToOneRelationFiliationBond_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (this.B2CCustomer == null)
                return;

            if ((oneToOneRelationFiliationBond.SelectedObject is OneToOneRelationStruct) &&
                (((OneToOneRelationStruct)oneToOneRelationFiliationBond.SelectedObject).RelatedObject != null))
            {
                string filiationBondId = ((ShortView)((OneToOneRelationStruct)oneToOneRelationFiliationBond.SelectedObject).RelatedObject).Id;
                if (this.B2CCustomer.FiliationBondId != filiationBondId)
                {
                    this.B2CCustomer.FiliationBondId = filiationBondId;
                }
            }
            else if (this.B2CCustomer.FiliationBondId != null)
            {
                this.B2CCustomer.FiliationBondId = null;
            }
        }

        #endregion oneToOneRelationFamily

        #endregion Events

        #region Methods

        #region Private

        #region Initialization

        /// <summary>
        /// Customer-independent setup. Runs before a customer is bound and computes the property
        /// masks with a null customer.
        /// </summary>
        private void InitializeGeneralContextOfUsing()
        {
            // All tab pages share the sheet's BindingContext, so controls on different pages that
            // bind to the same data source share one currency manager and stay on the same
            // position.
            this.tabPageFeatures.BindingContext = this.BindingContext;
            this.tabPageGenericFeatures.BindingContext = this.BindingContext;
            this.tabPageCards.BindingContext = this.BindingContext;
            this.tabPageGroups.BindingContext = this.BindingContext;
            this.tabPageSaleHistory.BindingContext = this.BindingContext;
            this.tabPageRideHistory.BindingContext = this.BindingContext;
            this.tabPageOrderHistory.BindingContext = this.BindingContext;
            this.tabPageFamily.BindingContext = this.BindingContext;
            this.tabPageMilesHistory.BindingContext = this.BindingContext;

            // The family tab is removed only when the right to open the family picker is
            // explicitly refused; a null result keeps the tab.
            ValidationView rightFamilyWindowManagerIn = FamilyServiceManager.MyInstance.GetObjectPadRight(this._login, ObjectPadFunctionEnum.Open);
            if ((rightFamilyWindowManagerIn != null) && !rightFamilyWindowManagerIn.Value)
            {
                this.tabControl.TabPages.Remove(this.tabPageFamily);
            }

            this.oneToNRelationB2CCustomerLinksParents.InitializeGeneralContextOfUsing(this._login, _windowManagerOwner);
            this.oneToNRelationB2CCustomerLinksChildren.InitializeGeneralContextOfUsing(this._login, _windowManagerOwner);

            this.oneToNRelationCards.InitializeGeneralContextOfUsing(this._login, _windowManagerOwner);
            // These handlers are added on each call, so calling this method again would subscribe
            // them a second time.
            this.oneToNRelationCards.AddClicked += new EventHandler(oneToNRelationCards_AddClicked);
            this.oneToNRelationCards.DeleteClicked += new EventHandler(oneToNRelationCards_DeleteClicked);

            // Masks are computed here with a null customer. If reading passwords is refused, the
            // Password flag is OR-ed into the hidden mask.
            this._hiddenProperties = B2CCustomerServiceManager.MyInstance.GetHiddenProperties(this._login, null);
            this._disabledProperties = B2CCustomerServiceManager.MyInstance.GetDisabledProperties(this._login, null);
            ValidationView readPasswordValidation = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(this._login, null, B2CCustomerFunctionEnum.ReadPassword);
            if (readPasswordValidation != null && !readPasswordValidation.Value)
            {
                this._hiddenProperties = this._hiddenProperties | AvailableProperties4B2CCustomerWindow.Password;
            }
            // Called only after the password flag has been merged, so UpdatePropertyContext sees
            // the final hidden mask.
            UpdatePropertyContext();
        }

        /// <summary>
        /// Customer-specific setup. It recomputes the masks for the bound customer, then either
        /// switches to generic feature display or fills every lookup list and preselects the
        /// customer's current values.
        /// </summary>
        private void InitializeSpecificContextOfUsing()
        {
            // Generic management applies only when the customer exists and has at least one
            // generic attribute type. The same value also turns on the display of saving errors.
            this._isGenericManagement = (this.B2CCustomer != null) && (this.B2CCustomer.GenericAttributeTypes != null) && (this.B2CCustomer.GenericAttributeTypes.Count > 0);
            this._displaySavingError = this._isGenericManagement;
            // The three service calls below each convert the customer to a view separately, so the
            // masks and the password right are evaluated against the current customer's data.
            this._hiddenProperties = B2CCustomerServiceManager.MyInstance.GetHiddenProperties(this._login, BasicB2CCustomer.BasicB2CCustomerToB2CCustomerView(this.B2CCustomer));
            this._disabledProperties = B2CCustomerServiceManager.MyInstance.GetDisabledProperties(this._login, BasicB2CCustomer.BasicB2CCustomerToB2CCustomerView(this.B2CCustomer));
            ValidationView readPasswordValidation = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(this._login, BasicB2CCustomer.BasicB2CCustomerToB2CCustomerView(this.B2CCustomer), B2CCustomerFunctionEnum.ReadPassword);
            if (readPasswordValidation != null && !readPasswordValidation.Value)
            {
                this._hiddenProperties = this._hiddenProperties | AvailableProperties4B2CCustomerWindow.Password;
            }
            UpdatePropertyContext();
            LoadMessages();
            if (this.B2CCustomer != null)
            {
                this.TypeDisplay = this.B2CCustomer.TypeDisplay;
            }

            // The Contains checks make the tab swap repeatable: each call leaves exactly one of
            // the two feature tabs present, whatever state the previous call left.
            if (this._isGenericManagement)
            {
                if (!this.tabControl.TabPages.Contains(this.tabPageGenericFeatures))
                {
                    this.tabControl.TabPages.Add(this.tabPageGenericFeatures);
                }
                if (this.tabControl.TabPages.Contains(this.tabPageFeatures))
                {
                    this.tabControl.TabPages.Remove(this.tabPageFeatures);
                }
                // B2CCustomer is known to be non-null here, because _isGenericManagement is only
                // true when a customer exists.
                this._createdGenericDisplayerControlManager = new GenericDisplayerControlManager(this._windowManagerOwner, this.B2CCustomer.GenericAttributeTypes);

                this.oneToNRelationB2CCustomerLinksParents.InitializeSpecificContextOfUsing(this.B2CCustomer, OneToNRelationB2CCustomerLinks.ManagedLinkTypeEnum.Parents, false, _isReadOnly);
                this.oneToNRelationB2CCustomerLinksChildren.InitializeSpecificContextOfUsing(this.B2CCustomer, OneToNRelationB2CCustomerLinks.ManagedLinkTypeEnum.Children, false, _isReadOnly);
            }
            else
            {
                if (!this.tabControl.TabPages.Contains(this.tabPageFeatures))
                {
                    this.tabControl.TabPages.Add(this.tabPageFeatures);
                }
                if (this.tabControl.TabPages.Contains(this.tabPageGenericFeatures))
                {
                    this.tabControl.TabPages.Remove(this.tabPageGenericFeatures);
                }

                // Each lookup below follows the same pattern. It fetches the items, wraps each one
                // in a struct, indexes the struct by Id in a dictionary, fills the control, and
                // selects the customer's current entry or an empty struct when the id is empty or
                // unknown. A null list leaves the control untouched.
                ShortView[] arrayCreateNationalityItems = B2CCustomerServiceManager.MyInstance.GetListItem(this._login, B2CCustomerDataListEnum.Nationality);
                if (arrayCreateNationalityItems != null)
                {
                    List<OneToOneRelationStruct> arrayNationalityStructs = new List<OneToOneRelationStruct>(arrayCreateNationalityItems.Length);
                    foreach (ShortView nationalityItem in arrayCreateNationalityItems)
                    {
                        arrayNationalityStructs.Add(new OneToOneRelationStruct(nationalityItem, nationalityItem.StringRepresentation));
                        // The dictionary is written through its indexer and never cleared. A
                        // duplicate Id keeps the later struct, and entries from earlier calls
                        // remain.
                        this._nationalities[nationalityItem.Id] = arrayNationalityStructs[arrayNationalityStructs.Count - 1];
                    }
                    OneToOneRelationStruct structNationalityItemDefault = new OneToOneRelationStruct(null, null);
                    // This branch reads B2CCustomer without a null check, so a customer must be
                    // bound before the non-generic path runs.
                    if (!String.IsNullOrEmpty(this.B2CCustomer.NationalityId) && _nationalities.ContainsKey(this.B2CCustomer.NationalityId))
                    {
                        structNationalityItemDefault = this._nationalities[this.B2CCustomer.NationalityId];
                    }
                    this.oneToOneRelationNationality.FillValuesList(arrayNationalityStructs.ToArray());
                    this.oneToOneRelationNationality.SelectedObject = structNationalityItemDefault;
                }

                // Heading list, built and preselected with the same pattern as nationality.
                ShortView[] arrayCreateHeadingItems = B2CCustomerServiceManager.MyInstance.GetListItem(this._login, B2CCustomerDataListEnum.Heading);
                if (arrayCreateHeadingItems != null)
                {
                    List<OneToOneRelationStruct> arrayHeadingStructs = new List<OneToOneRelationStruct>(arrayCreateHeadingItems.Length);
                    foreach (ShortView headingItem in arrayCreateHeadingItems)
                    {
                        arrayHeadingStructs.Add(new OneToOneRelationStruct(headingItem, headingItem.StringRepresentation));
                        this._headings[headingItem.Id] = arrayHeadingStructs[arrayHeadingStructs.Count - 1];
                    }
                    OneToOneRelationStruct structHeadingItemDefault = new OneToOneRelationStruct(null, null);
                    if (!String.IsNullOrEmpty(this.B2CCustomer.HeadingId) && _headings.ContainsKey(this.B2CCustomer.HeadingId))
                    {
                        structHeadingItemDefault = this._headings[this.B2CCustomer.HeadingId];
                    }
                    this.oneToOneRelationHeading.FillValuesList(arrayHeadingStructs.ToArray());
                    this.oneToOneRelationHeading.SelectedObject = structHeadingItemDefault;
                }

                // Company customer list, with the same pattern; the customer's B2BCustomerId picks
                // the preselected entry.
                ShortView[] arrayCreateB2BCustomerItems = B2CCustomerServiceManager.MyInstance.GetListItem(this._login, B2CCustomerDataListEnum.B2BCustomer);
                if (arrayCreateB2BCustomerItems != null)
                {
                    List<OneToOneRelationStruct> arrayB2BCustomerStructs = new List<OneToOneRelationStruct>(arrayCreateB2BCustomerItems.Length);
                    foreach (ShortView B2BCustomerItem in arrayCreateB2BCustomerItems)
                    {
                        arrayB2BCustomerStructs.Add(new OneToOneRelationStruct(B2BCustomerItem, B2BCustomerItem.StringRepresentation));
                        this._b2bCustomers[B2BCustomerItem.Id] = arrayB2BCustomerStructs[arrayB2BCustomerStructs.Count - 1];
                    }
                    OneToOneRelationStruct structB2BCustomerItemDefault = new OneToOneRelationStruct(null, null);
                    if (!String.IsNullOrEmpty(this.B2CCustomer.B2BCustomerId) && _b2bCustomers.ContainsKey(this.B2CCustomer.B2BCustomerId))
                    {
                        structB2BCustomerItemDefault = this._b2bCustomers[this.B2CCustomer.B2BCustomerId];
                    }
                    this.oneToOneRelationB2BCustomer.FillValuesList(arrayB2BCustomerStructs.ToArray());
                    this.oneToOneRelationB2BCustomer.SelectedObject = structB2BCustomerItemDefault;
                }

                // Customer type list, with the same pattern, keyed by B2CCustomerTypeId.
                ShortView[] arrayCreateCustomerTypeItems = B2CCustomerServiceManager.MyInstance.GetListItem(this._login, B2CCustomerDataListEnum.B2CCustomerType);
                if (arrayCreateCustomerTypeItems != null)
                {
                    List<OneToOneRelationStruct> arrayCustomerTypeStructs = new List<OneToOneRelationStruct>(arrayCreateCustomerTypeItems.Length);
                    foreach (ShortView customerTypeItem in arrayCreateCustomerTypeItems)
                    {
                        arrayCustomerTypeStructs.Add(new OneToOneRelationStruct(customerTypeItem, customerTypeItem.StringRepresentation));
                        this._b2cCustomerTypes[customerTypeItem.Id] = arrayCustomerTypeStructs[arrayCustomerTypeStructs.Count - 1];
                    }
                    OneToOneRelationStruct structCustomerTypeItemDefault = new OneToOneRelationStruct(null, null);
                    if (!String.IsNullOrEmpty(this.B2CCustomer.B2CCustomerTypeId) && _b2cCustomerTypes.ContainsKey(this.B2CCustomer.B2CCustomerTypeId))
                    {
                        structCustomerTypeItemDefault = this._b2cCustomerTypes[this.B2CCustomer.B2CCustomerTypeId];
                    }
                    this.oneToOneRelationB2CCustomerType.FillValuesList(arrayCustomerTypeStructs.ToArray());
                    this.oneToOneRelationB2CCustomerType.SelectedObject = structCustomerTypeItemDefault;
                }

                // Country list, with the same pattern, keyed by CountryId.
                ShortView[] arrayCreateCountryItems = B2CCustomerServiceManager.MyInstance.GetListItem(this._login, B2CCustomerDataListEnum.Country);
                if (arrayCreateCountryItems != null)
                {
                    List<OneToOneRelationStruct> arrayCountryStructs = new List<OneToOneRelationStruct>(arrayCreateCountryItems.Length);
                    foreach (ShortView countryItem in arrayCreateCountryItems)
                    {
                        arrayCountryStructs.Add(new OneToOneRelationStruct(countryItem, countryItem.StringRepresentation));
                        this._countries[countryItem.Id] = arrayCountryStructs[arrayCountryStructs.Count - 1];
                    }
                    OneToOneRelationStruct structCountryItemDefault = new OneToOneRelationStruct(null, null);
                    if (!String.IsNullOrEmpty(this.B2CCustomer.CountryId) && _countries.ContainsKey(this.B2CCustomer.CountryId))
                    {
                        structCountryItemDefault = this._countries[this.B2CCustomer.CountryId];
                    }
                    this.oneToOneRelationCountry.FillValuesList(arrayCountryStructs.ToArray());
                    this.oneToOneRelationCountry.SelectedObject = structCountryItemDefault;
                }

                // Filiation bond list, with the same pattern. Setting SelectedObject may raise
                // oneToOneRelationFiliationBond_SelectedObjectChanged, which writes back the same
                // id or clears it for the empty struct.
                ShortView[] arrayCreateFiliationBondItems = B2CCustomerServiceManager.MyInstance.GetListItem(this._login, B2CCustomerDataListEnum.FiliationBond);
                if (arrayCreateFiliationBondItems != null)
                {
                    List<OneToOneRelationStruct> arrayFiliationBondStructs = new List<OneToOneRelationStruct>(arrayCreateFiliationBondItems.Length);
                    foreach (ShortView filiationBondItem in arrayCreateFiliationBondItems)
                    {
                        arrayFiliationBondStructs.Add(new OneToOneRelationStruct(filiationBondItem, filiationBondItem.StringRepresentation));
                        this._filiationBonds[filiationBondItem.Id] = arrayFiliationBondStructs[arrayFiliationBondStructs.Count - 1];
                    }
                    OneToOneRelationStruct structFiliationBondItemDefault = new OneToOneRelationStruct(null, null);
                    if (!String.IsNullOrEmpty(this.B2CCustomer.FiliationBondId) && _filiationBonds.ContainsKey(this.B2CCustomer.FiliationBondId))
                    {
                        structFiliationBondItemDefault = this._filiationBonds[this.B2CCustomer.FiliationBondId];
                    }
                    this.oneToOneRelationFiliationBond.FillValuesList(arrayFiliationBondStructs.ToArray());
                    this.oneToOneRelationFiliationBond.SelectedObject = structFiliationBondItemDefault;
                }

                #region Family

                // The family list is rebuilt only when a family was chosen by browsing earlier;
                // otherwise the family control keeps whatever list it already had.
                if (!String.IsNullOrEmpty(_lastAffectedFamilyId))
                {
                    // The lists are cleared first, so calling this again does not add another
                    // "none" entry.
                    this._families.Clear();
                    this._familiesInList.Clear();
                    this._familiesInList.Add(this._familyNone);

                    ShortView select_family = FamilyServiceManager.MyInstance.GetShortView(this._login, _lastAffectedFamilyId);
                    // If the family can no longer be fetched, the list keeps only the "none"
                    // entry.
                    if (select_family != null)
                    {
                        OneToOneRelationStruct fsi = new OneToOneRelationStruct(select_family, select_family.StringRepresentation);
                        this._familiesInList.Add(fsi);
                        this._families[select_family.Id + select_family.ToString()] = fsi;
                    }
                    this._refreshingFamilyList = true;
                    this.oneToOneRelationFamily.FillValuesList(this._familiesInList.ToArray());
                    this._refreshingFamilyList = false;
                }

                #endregion Family

                // The old button image is disposed unless it is the shared capture image itself.
                // This keeps repeated calls from disposing the image that is about to be assigned
                // again.
                if (this.buttonCapture.Image != null && this.buttonCapture.Image != this._photoCaptureImage)
                {
                    this.buttonCapture.Image.Dispose();
                }
                this.buttonCapture.Image = this._photoCaptureImage;

                // The card relation control is initialized last, with the customer and the
                // read-only flag.
                this.oneToNRelationCards.InitializeSpecificContextOfUsing(this.B2CCustomer, this._isReadOnly);
            }
        }

        #endregion Initialization

        #region Property helpers

        /// <summary>
        /// True unless every bit of the given property is set in the hidden mask. For example, with
        /// a property value of 6 (bits 2 and 4) and a mask of 2, 2 &amp; 6 = 2 is not 6, so the
        /// control counts as visible. For a single-flag property this reduces to "flag not set".
        /// </summary>
        private bool IsVisibleControl(AvailableProperties4B2CCustomerWindow property)
        {
            return ((this._hiddenProperties & property) != property);
        }

        /// <summary>
        /// Same bit test against the disabled mask: the control is enabled unless all bits of the
        /// property are set there.
        /// </summary>
        private bool IsEnabledControl(AvailableProperties4B2CCustomerWindow property)
        {
            return ((this._disabledProperties & property) != property);
        }

        #endregion  Property helpers

        #endregion Private

        #endregion Methods
    }
}
