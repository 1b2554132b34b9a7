/*
 * Keeps a B2C customer property sheet and its bound customer object in step, in both directions.
 * The PropertyChanged handler copies model values into text boxes, check boxes, radio buttons and
 * relation pickers, either for the one named property or for all of them when the name is
 * "AllProperties". The input handlers do the reverse and write each edited control value back to
 * the customer. Both directions do nothing when no customer is bound or when the sheet runs in
 * generic management mode; in that mode Load hosts a generic displayer instead. Tab selection
 * loads history and family reports lazily, once per refresh flag, and photo capture and
 * drag-and-drop replace the customer's photo.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Helpers;
using Torvozo.AddOnCGL;

using TorvoZo.Windows.Forms;
using TorvoZo.Resources;
using Torvozo.Services;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

namespace Torvozo.CRMApplication
{
    internal partial class PropertySheetB2CCustomer : Torvozo.Application.PropertySheetControl
    {
        #region Property handling

        /// <summary>
        /// Called by object B2Customer when property have been updated. Update our field
        /// </summary>
        private void B2CCustomer_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Nothing can be read without a bound customer, so the handler returns before touching
            // any control.
            if (B2CCustomer == null) { return; }

            // In generic management mode the dedicated controls are not fed from the model at all,
            // so every block below is skipped.
            if (!_isGenericManagement)
            {
                #region Address1 changed
                // Each block runs for its own property name or for "AllProperties", so one event
                // carrying that name refreshes every control in the order the blocks appear.
                if ((e.PropertyName == "Address1") || (e.PropertyName == "AllProperties"))
                {
                    // Setting Text raises textBoxAddress1_TextChanged, which writes the same
                    // string back into Address1, because that handler checks only the customer and
                    // the mode.
                    textBoxAddress1.Text = B2CCustomer.Address1;
                }
                #endregion

                #region Address2 changed
                if ((e.PropertyName == "Address2") || (e.PropertyName == "AllProperties"))
                {
                    textBoxAddress2.Text = B2CCustomer.Address2;
                }
                #endregion

                #region Address3 changed
                if ((e.PropertyName == "Address3") || (e.PropertyName == "AllProperties"))
                {
                    textBoxAddress3.Text = B2CCustomer.Address3;
                }
                #endregion

                #region Address4 changed
                if ((e.PropertyName == "Address4") || (e.PropertyName == "AllProperties"))
                {
                    textBoxAddress4.Text = B2CCustomer.Address4;
                }
                #endregion

                #region B2BCustomerId changed
                if ((e.PropertyName == "B2BCustomerId") || (e.PropertyName == "AllProperties"))
                {
                    // An empty id, or an id missing from _b2bCustomers, clears the picker instead
                    // of reaching the dictionary indexer, which would throw KeyNotFoundException.
                    if (!string.IsNullOrEmpty(B2CCustomer.B2BCustomerId) && _b2bCustomers.ContainsKey(B2CCustomer.B2BCustomerId))
                    {
                        oneToOneRelationB2BCustomer.SelectedObject = _b2bCustomers[B2CCustomer.B2BCustomerId];
                    }
                    else { oneToOneRelationB2BCustomer.SelectedObject = null; }
                }
                #endregion

                #region B2CCustomerTypeId changed
                if ((e.PropertyName == "B2CCustomerTypeId") || (e.PropertyName == "AllProperties"))
                {
                    // Same lookup rule as the B2B customer: the picker shows the cached relation
                    // entry only when the id is non-empty and present in _b2cCustomerTypes.
                    if (!string.IsNullOrEmpty(B2CCustomer.B2CCustomerTypeId) && _b2cCustomerTypes.ContainsKey(B2CCustomer.B2CCustomerTypeId))
                    {
                        oneToOneRelationB2CCustomerType.SelectedObject = _b2cCustomerTypes[B2CCustomer.B2CCustomerTypeId];
                    }
                    else { oneToOneRelationB2CCustomerType.SelectedObject = null; }
                }
                #endregion

                #region BadAddress changed
                if ((e.PropertyName == "BadAddress") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxBadAddress.Checked = B2CCustomer.BadAddress;
                }
                #endregion

                #region BirthDate changed
                if ((e.PropertyName == "BirthDate") || (e.PropertyName == "AllProperties"))
                {
                    // The value must lie within the picker's MinDate and MaxDate range, because
                    // the DateTimePicker.Value setter throws ArgumentOutOfRangeException
                    // otherwise.
                    dateTimePickerBirthDate.Value = B2CCustomer.BirthDate;
                }
                #endregion

                #region BirthDateUnknown changed
                if ((e.PropertyName == "BirthDateUnknown") || (e.PropertyName == "AllProperties"))
                {
                    // CheckedChanged fires only when the state actually changes, so the date
                    // picker's Enabled state is refreshed by
                    // checkBoxBirthDateUnknown_CheckedChanged only in that case.
                    checkBoxBirthDateUnknown.Checked = B2CCustomer.BirthDateUnknown;
                }
                #endregion

                #region Comment changed
                if ((e.PropertyName == "Comment") || (e.PropertyName == "AllProperties"))
                {
                    textBoxComment.Text = B2CCustomer.Comment;
                }
                #endregion

                #region CountryId changed
                if ((e.PropertyName == "CountryId") || (e.PropertyName == "AllProperties"))
                {
                    if (!string.IsNullOrEmpty(B2CCustomer.CountryId) && _countries.ContainsKey(B2CCustomer.CountryId))
                    {
                        oneToOneRelationCountry.SelectedObject = _countries[B2CCustomer.CountryId];
                    }
                    else { oneToOneRelationCountry.SelectedObject = null; }
                }
                #endregion

                #region EMail changed
                if ((e.PropertyName == "EMail") || (e.PropertyName == "AllProperties"))
                {
                    textBoxEMail.Text = B2CCustomer.EMail;
                }
                #endregion

                #region ExternalReference changed
                if ((e.PropertyName == "ExternalReference") || (e.PropertyName == "AllProperties"))
                {
                    textBoxExternalRef.Text = B2CCustomer.ExternalReference;
                }
                #endregion

                #region FaxNumber changed
                if ((e.PropertyName == "FaxNumber") || (e.PropertyName == "AllProperties"))
                {
                    textBoxFax.Text = B2CCustomer.FaxNumber;
                }
                #endregion

                #region FirstName changed
                if ((e.PropertyName == "FirstName") || (e.PropertyName == "AllProperties"))
                {
                    textBoxFirstName.Text = B2CCustomer.FirstName;
                }
                #endregion

                #region HeadingId changed
                if ((e.PropertyName == "HeadingId") || (e.PropertyName == "AllProperties"))
                {
                    // The heading picker follows the same rule: it shows the cached entry for a
                    // known id and clears for an empty or unknown one.
                    if (!string.IsNullOrEmpty(B2CCustomer.HeadingId) && _headings.ContainsKey(B2CCustomer.HeadingId))
                    {
                        oneToOneRelationHeading.SelectedObject = _headings[B2CCustomer.HeadingId];
                    }
                    else { oneToOneRelationHeading.SelectedObject = null; }
                }
                #endregion

                #region InternalReference changed
                if ((e.PropertyName == "InternalReference") || (e.PropertyName == "AllProperties"))
                {
                    textBoxInternalRef.Text = B2CCustomer.InternalReference;
                }
                #endregion

                #region Kind changed
                if ((e.PropertyName == "Kind") || (e.PropertyName == "AllProperties"))
                {
                    // Female and Male each check exactly one radio button, the zero value clears
                    // both, and any other enum value leaves both buttons as they were.
                    switch (B2CCustomer.Kind)
                    {
                        case B2CCustomerKindEnum.Female:
                            radioButtonFemale.Checked = true;
                            radioButtonMale.Checked = false;
                            break;
                        case B2CCustomerKindEnum.Male:
                            radioButtonFemale.Checked = false;
                            radioButtonMale.Checked = true;
                            break;
                        // This label matches the enum's zero value; if Female or Male were zero
                        // the switch would have duplicate case labels and would not compile, so
                        // zero is always a third, distinct value here.
                        case default(B2CCustomerKindEnum):
                            radioButtonMale.Checked =
                                radioButtonFemale.Checked = false;
                            break;
                    }
                }
                #endregion

                #region LastName changed
                if ((e.PropertyName == "LastName") || (e.PropertyName == "AllProperties"))
                {
                    textBoxName.Text = B2CCustomer.LastName;
                    // Mandatory data counts as filled only when LastName has a character other
                    // than whitespace; for example "  " trims to "" and gives false, and the null
                    // test comes first because Trim on null would throw.
                    UpdateMandatoryDataFilled(B2CCustomer.LastName != null && !string.IsNullOrEmpty(B2CCustomer.LastName.Trim()));
                }
                #endregion

                #region MailingAllowed changed
                if ((e.PropertyName == "MailingAllowed") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxMailingAllowed.Checked = B2CCustomer.MailingAllowed;
                }
                #endregion

                #region CommercialMailingAllowed changed
                if ((e.PropertyName == "CommercialMailingAllowed") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxCommercialOffers.Checked = B2CCustomer.CommercialMailingAllowed;
                }
                #endregion

                #region ThirdPartMailingAllowed changed
                if ((e.PropertyName == "ThirdPartMailingAllowed") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxThirdPartMailing.Checked = B2CCustomer.ThirdPartMailingAllowed;
                }
                #endregion

                #region MobilePhoneNumber changed
                if ((e.PropertyName == "MobilePhoneNumber") || (e.PropertyName == "AllProperties"))
                {
                    textBoxMobilePhone.Text = B2CCustomer.MobilePhoneNumber;
                }
                #endregion

                #region NationalityId changed
                if ((e.PropertyName == "NationalityId") || (e.PropertyName == "AllProperties"))
                {
                    // The nationality picker is matched against _nationalities with the same
                    // empty-or-unknown-clears rule.
                    if (!string.IsNullOrEmpty(B2CCustomer.NationalityId) && _nationalities.ContainsKey(B2CCustomer.NationalityId))
                    {
                        oneToOneRelationNationality.SelectedObject = _nationalities[B2CCustomer.NationalityId];
                    }
                    else { oneToOneRelationNationality.SelectedObject = null; }
                }
                #endregion

                #region PhoneNumber changed
                if ((e.PropertyName == "PhoneNumber") || (e.PropertyName == "AllProperties"))
                {
                    textBoxPhone.Text = B2CCustomer.PhoneNumber;
                }
                #endregion

                #region Photo changed
                if ((e.PropertyName == "Photo") || (e.PropertyName == "AllProperties"))
                {
                    // The photo image is passed straight to UpdatePanelPhoto, which is the only
                    // place this handler shows the picture.
                    UpdatePanelPhoto(B2CCustomer.Photo);
                }
                #endregion

                #region Town changed
                if ((e.PropertyName == "Town") || (e.PropertyName == "AllProperties"))
                {
                    textBoxTown.Text = B2CCustomer.Town;
                }
                #endregion

                #region ZipCode changed
                if ((e.PropertyName == "ZipCode") || (e.PropertyName == "AllProperties"))
                {
                    textBoxZipCode.Text = B2CCustomer.ZipCode;
                }
                #endregion

                #region FamilyId changed
                if ((e.PropertyName == "FamilyId") || (e.PropertyName == "AllProperties"))
                {
                    // The family list holds at most the "none" entry plus the current family, and
                    // _families keys each entry by Id followed by ToString().
                    string familyId = B2CCustomer.FamilyId;
                    ShortView currentFamily = null;
                    // An empty FamilyId selects the "none" entry without calling the service or
                    // rebuilding the list.
                    if (string.IsNullOrEmpty(familyId)) { oneToOneRelationFamily.SelectedObject = _familyNone; }
                    else
                    {
                        // The service may return null for an id it cannot resolve; in that case
                        // the list is rebuilt with only the "none" entry, and that entry is
                        // selected.
                        currentFamily = FamilyServiceManager.MyInstance.GetShortView(_login, familyId);
                        bool familyAlreadyInList = false;
                        if (currentFamily != null)
                        {
                            // Because the key joins Id with the display text, the same family
                            // whose ToString() text has changed counts as absent and forces a
                            // rebuild.
                            familyAlreadyInList = _families.ContainsKey(currentFamily.Id + currentFamily.ToString());
                        }

                        if (!familyAlreadyInList)
                        {
                            // The rebuild drops every earlier family so the list shrinks back to
                            // "none" plus at most the current one, with "none" always first.
                            _families.Clear();
                            _familiesInList.Clear();
                            _familiesInList.Add(_familyNone);
                            if (currentFamily != null)
                            {
                                OneToOneRelationStruct family = new OneToOneRelationStruct(currentFamily, currentFamily.StringRepresentation);
                                _familiesInList.Add(family);
                                _families[currentFamily.Id + currentFamily.ToString()] = family;
                                familyAlreadyInList = true;
                            }
                            // _refreshingFamilyList is true only while FillValuesList runs,
                            // marking that the picker is being refilled rather than changed by the
                            // user.
                            _refreshingFamilyList = true;
                            oneToOneRelationFamily.FillValuesList(_familiesInList.ToArray());
                            _refreshingFamilyList = false;
                        }
                        if (familyAlreadyInList)
                        {
                            // currentFamily cannot be null here, because familyAlreadyInList
                            // becomes true only on paths where the service returned a view.
                            oneToOneRelationFamily.SelectedObject = _families[currentFamily.Id + currentFamily.ToString()];
                        }
                        else
                        {
                            oneToOneRelationFamily.SelectedObject = _familyNone;
                        }
                    }

                    // The customer counts as having a family only when the id is set and the
                    // service resolved it, so an unresolvable id counts as no family.
                    _b2cHasFamily = !string.IsNullOrEmpty(familyId) && currentFamily != null;

                    // UpdatePropertyContext runs after _b2cHasFamily has been updated.
                    UpdatePropertyContext();

                    // When a family exists and no family refresh is pending, the flag is set and
                    // tabControl_Selecting is called with the current tab. The report reloads at
                    // once only if the family tab is showing; otherwise the flag stays set until
                    // that tab is next selected.
                    if ((!_refreshFamily) && _b2cHasFamily)
                    {
                        _refreshFamily = true;
                        // Passing the current tab can also load that tab's own report, if its
                        // refresh flag happens to be set.
                        tabControl_Selecting(this, new TabControlCancelEventArgs(tabControl.SelectedTab, tabControl.SelectedIndex, false, TabControlAction.Selecting));
                    }
                }
                #endregion

                #region FamilyHead changed
                if ((e.PropertyName == "FamilyHead") || (e.PropertyName == "AllProperties"))
                {
                    checkBoxFamilyHead.Checked = B2CCustomer.FamilyHead;
                }
                #endregion

                #region FiliationBondId changed
                if ((e.PropertyName == "FiliationBondId") || (e.PropertyName == "AllProperties"))
                {
                    // The filiation bond is looked up in _filiationBonds; an empty or unknown id
                    // clears the picker.
                    if (!string.IsNullOrEmpty(B2CCustomer.FiliationBondId) && _filiationBonds.ContainsKey(B2CCustomer.FiliationBondId))
                    {
                        oneToOneRelationFiliationBond.SelectedObject = _filiationBonds[B2CCustomer.FiliationBondId];
                    }
                    else { oneToOneRelationFiliationBond.SelectedObject = null; }
                }
                #endregion

                #region CardsQuantityAllowed changed
                if ((e.PropertyName == "CardsQuantityAllowed") || (e.PropertyName == "AllProperties"))
                {
                    // CardQuantityEnum.One checks the single-card button, and any other value
                    // checks the several-cards button, so exactly one of the two is checked.
                    radioButtonOneCard.Checked = (B2CCustomer.CardsQuantityAllowed == CardQuantityEnum.One);
                    radioButtonSeveralCards.Checked = !radioButtonOneCard.Checked;

                    // UpdatePropertyContext runs after both radio buttons are set, and then the
                    // cards relation refreshes its available actions.
                    UpdatePropertyContext();

                    oneToNRelationCards.UpdateActions();
                    // The bond is cleared only on a direct change of the card quantity, not during
                    // an "AllProperties" reload, so loading a customer keeps its stored bond,
                    // which the earlier FiliationBondId block has already shown.
                    if (e.PropertyName == "CardsQuantityAllowed") { oneToOneRelationFiliationBond.SelectedObject = null; }
                }
                #endregion
            }
        }

        #endregion

        #region Load Methods

        /// <summary>
        /// If the B2CCustomer is new instance then call the Save and stay in Edit mode.
        /// </summary>
        private void PropertySheetB2CCustomer_Load(object sender, EventArgs e)
        {
            // The generic displayer is built at most once: only in generic mode, only when a
            // manager exists, and only while no displayer has been created yet.
            if (_isGenericManagement && _createdGenericDisplayerControlManager != null && _createdControlGenericDisplayer == null)
            {
                _createdControlGenericDisplayer = new ControlGenericDisplayer(_createdGenericDisplayerControlManager);
                _createdControlGenericDisplayer.Dock = DockStyle.Fill;

                // The mandatory state is taken from the manager before the displayer is added and
                // before OneValueChanged is subscribed, so the sheet starts with the right state.
                UpdateMandatoryDataFilled(_createdGenericDisplayerControlManager.IsMandatoryDataFilled);

                panelFeatures.Controls.Add(_createdControlGenericDisplayer);

                if(_createdGenericDisplayerControlManager != null)
                {
                    _createdGenericDisplayerControlManager.OneValueChanged += GenericDisplayerControlManager_OneValueChanged;
                }

                // Save New B2CCustomer
                if (B2CCustomer.IsObjectCreating) { B2CCustomer.OnSaveRequired(EventArgs.Empty); }
            }
        }

        #endregion

        #region Folder Methods

        /// <summary>
        /// Each page has a refresh flag; its list or report is loaded only when that page is being
        /// selected and the flag is set, and the flag is then cleared so later selections reuse the
        /// loaded content. At most one branch runs per call, and the wait cursor is shown for its
        /// duration.
        /// </summary>
        private void tabControl_Selecting(object sender, TabControlCancelEventArgs e)
        {
            Cursor originalCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // The cards page only clears its flag; nothing is loaded for it here.
            if ((e.TabPage == tabPageCards) && _refreshCards)
            {
                _refreshCards = false;
            }

            #region Groups page
            else if ((e.TabPage == tabPageGroups) && _refreshGroups)
            {
                // Each group list updates only if AvailableProperties4B2CCustomerWindow marks its
                // control as visible, but the flag is cleared either way, so a hidden list is not
                // retried on the next selection.
                if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.ParentsList))
                {
                    oneToNRelationB2CCustomerLinksParents.UpdateList();
                }
                if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.ChildrenList))
                {
                    oneToNRelationB2CCustomerLinksChildren.UpdateList();
                }
                _refreshGroups = false;
            }
            #endregion

            #region SaleHistory page
            else if ((e.TabPage == tabPageSaleHistory) && _refreshSaleHistory)
            {
                if (B2CCustomer != null)
                {
                    // Each history report is requested with a short view built from the current
                    // customer; with no customer the viewer is emptied and the flag is still
                    // cleared.
                    controlReportViewerSaleHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetSaleHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(B2CCustomer));
                }
                else
                {
                    controlReportViewerSaleHistory.ReportDocument = null;
                }

                _refreshSaleHistory = false;
            }
            #endregion

            #region RideHistory page
            else if ((e.TabPage == tabPageRideHistory) && _refreshRideHistory)
            {
                if (B2CCustomer != null)
                {
                    controlReportViewerRideHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetRideHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(B2CCustomer));
                }
                else
                {
                    controlReportViewerRideHistory.ReportDocument = null;
                }

                _refreshRideHistory = false;
            }
            #endregion

            #region OrderHistory page
            else if ((e.TabPage == tabPageOrderHistory) && _refreshOrderHistory)
            {
                if (B2CCustomer != null)
                {
                    controlReportViewerOrderHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetOrderHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(B2CCustomer));
                }
                else
                {
                    controlReportViewerOrderHistory.ReportDocument = null;
                }

                _refreshOrderHistory = false;
            }
            #endregion

            #region Family page
            else if ((e.TabPage == tabPageFamily) && _refreshFamily)
            {
                if (B2CCustomer != null)
                {
                    // Unlike the history reports, the family members report is built from a full
                    // customer view rather than a short view.
                    controlReportViewerFamily.ReportDocument = B2CCustomerServiceManager.MyInstance.GetFamilyMembersReport(_login, BasicB2CCustomer.BasicB2CCustomerToB2CCustomerView(B2CCustomer));
                }
                else
                {
                    controlReportViewerFamily.ReportDocument = null;
                }

                _refreshFamily = false;
            }
            #endregion

            #region MilesHistory page
            else if ((e.TabPage == tabPageMilesHistory) && _refreshMilesHistory)
            {
                if (B2CCustomer != null)
                {
                    // Miles history follows the same pattern: it is loaded once per refresh flag,
                    // and the viewer is emptied when no customer is bound.
                    controlReportViewerMilesHistory.ReportDocument = B2CCustomerServiceManager.MyInstance.GetMilesHistoryReport(_login, BasicB2CCustomer.BasicB2CCustomerToShortView(B2CCustomer));
                }
                else
                {
                    controlReportViewerMilesHistory.ReportDocument = null;
                }

                _refreshMilesHistory = false;
            }
            #endregion

            Cursor = originalCursor;
        }

        #endregion
                
        #region Personal Information page

        /// <summary>
        /// textBoxSurname_TextChanged
        /// </summary>
        private void textBoxSurname_TextChanged(object sender, EventArgs e)
        {
            // Like every input handler below, this one writes the control value into the matching
            // customer property and is skipped when no customer is bound or in generic mode.
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.LastName = textBoxName.Text;
        }

        /// <summary>
        /// textBoxFirstName_TextChanged
        /// </summary>
        private void textBoxFirstName_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.FirstName = textBoxFirstName.Text;
        }

        /// <summary>
        /// checkBoxBirthDateUnknown_CheckedChanged
        /// </summary>
        private void checkBoxBirthDateUnknown_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.BirthDateUnknown = checkBoxBirthDateUnknown.Checked;

            // While the birth date is marked unknown the picker is disabled, but BirthDate keeps
            // whatever value it last held.
            dateTimePickerBirthDate.Enabled = !checkBoxBirthDateUnknown.Checked;
        }

        /// <summary>
        /// dateTimePickerBirthDate_ValueChanged
        /// </summary>
        private void dateTimePickerBirthDate_ValueChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.BirthDate = dateTimePickerBirthDate.Value;
        }

        /// <summary>
        /// OneToOneRelationNationality_SelectedObjectChanged
        /// </summary>
        private void oneToOneRelationNationality_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            if (oneToOneRelationNationality.SelectedObject is OneToOneRelationStruct)
            {
                // The selected item must be an OneToOneRelationStruct whose RelatedObject is a
                // BaseView; the cast throws InvalidCastException for any other related type.
                string nationalityId = ((BaseView)((OneToOneRelationStruct)oneToOneRelationNationality.SelectedObject).RelatedObject).Id;
                // The id is assigned only when it differs, so re-selecting the stored entry, as
                // the PropertyChanged handler does, does not set NationalityId again.
                if (B2CCustomer.NationalityId != nationalityId) { B2CCustomer.NationalityId = nationalityId; }
            }
            else if (B2CCustomer.NationalityId != null) { B2CCustomer.NationalityId = null; }
        }

        /// <summary>
        /// radioButtonFemale_CheckedChanged
        /// </summary>
        private void radioButtonFemale_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            // Only the button that becomes checked writes Kind; the unchecking event is ignored,
            // so switching from Male to Female writes Kind once. Neither handler ever sets Kind
            // back to its zero value.
            if (radioButtonFemale.Checked) { B2CCustomer.Kind = B2CCustomerKindEnum.Female; }

        }

        /// <summary>
        /// radioButtonMale_CheckedChanged   
        /// </summary>
        private void radioButtonMale_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            // The male button follows the same rule as the female one: it acts only when it
            // becomes checked.
            if (radioButtonMale.Checked) { B2CCustomer.Kind = B2CCustomerKindEnum.Male; }
        }

        /// <summary>
        /// textBoxComment_TextChanged
        /// </summary>
        private void textBoxComment_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.Comment = textBoxComment.Text;
        }

        #region Contact Information

        /// <summary>
        /// textBoxPhone_TextChanged
        /// </summary>
        private void textBoxPhone_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            // Phone, mobile, fax and address fields store the raw text exactly as typed, with no
            // format check.
            B2CCustomer.PhoneNumber = textBoxPhone.Text;
        }


        /// <summary>
        /// textBoxMobilePhone_TextChanged
        /// </summary>
        private void textBoxMobilePhone_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.MobilePhoneNumber = textBoxMobilePhone.Text;
        }

        /// <summary>
        /// textBoxFax_TextChanged
        /// </summary>
        private void textBoxFax_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.FaxNumber = textBoxFax.Text;
        }

        /// <summary>
        /// textBoxEMail_TextChanged
        /// </summary>
        private void textBoxEMail_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            // The model receives the text whatever its validity; only the Send button depends on
            // the address check.
            B2CCustomer.EMail = textBoxEMail.Text;

            // Send is enabled only when the text is non-empty and EMailHelper.IsEmailAddress
            // accepts it; an empty box short-circuits before the helper runs.
            buttonSend.Enabled = !string.IsNullOrEmpty(textBoxEMail.Text) && EMailHelper.IsEmailAddress(textBoxEMail.Text);
        }

        /// <summary>
        /// checkBoxMailingAllowed_CheckedChanged
        /// </summary>
        private void checkBoxMailingAllowed_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            // Each mailing consent check box maps one-to-one onto its own Boolean property on the
            // customer.
            B2CCustomer.MailingAllowed = checkBoxMailingAllowed.Checked;
        }

        /// <summary>
        /// checkBoxCommercialOffers_CheckedChanged
        /// </summary>
        private void checkBoxCommercialOffers_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.CommercialMailingAllowed = checkBoxCommercialOffers.Checked;
        }

            /// <summary>
        /// checkBoxThirdPartMailing_CheckedChanged
        /// </summary>
        private void checkBoxThirdPartMailing_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.ThirdPartMailingAllowed = checkBoxThirdPartMailing.Checked;
        }

        #endregion

        #region Others Information

        /// <summary>
        /// OneToOneRelationHeading_SelectedObjectChanged
        /// </summary>
        private void oneToOneRelationHeading_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            if (oneToOneRelationHeading.SelectedObject is OneToOneRelationStruct)
            {
                string headingId = ((BaseView)((OneToOneRelationStruct)oneToOneRelationHeading.SelectedObject).RelatedObject).Id;
                // The heading handler follows the same rule as the other pickers: it assigns only
                // a changed id, and clears the id when the selection is not an
                // OneToOneRelationStruct.
                if (B2CCustomer.HeadingId != headingId) { B2CCustomer.HeadingId = headingId; }
            }
            else if (B2CCustomer.HeadingId != null) { B2CCustomer.HeadingId = null; }
        }

        /// <summary>
        /// buttonCapture_Click
        /// </summary>
        private void buttonCapture_Click(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            // The wait cursor covers building the dialog and starting the camera, the default
            // cursor is shown during the modal dialog, and the wait cursor returns afterwards
            // until the original cursor is restored.
            Cursor originalCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // The capture control starts from the customer's current photo; the form is disposed
            // first, then the camera is stopped, and the capture control is disposed last.
            using (ControlPhoto photo = new ControlPhoto(B2CCustomer.Photo))
            {
                using (SecondaryWindowForm capturePhotoForm = new SecondaryWindowForm(new PhotoWindowManager()))
                {
                    capturePhotoForm.UserControl = photo;
                    capturePhotoForm.Manager.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.OkCancel;
                    capturePhotoForm.Manager.ControlHeader = string.Empty;
                    capturePhotoForm.StartPosition = FormStartPosition.CenterScreen;
                    // The dialog has a fixed size of 630 by 407 pixels, is centred on screen and
                    // is owned by the sheet's form when one is found.
                    capturePhotoForm.Size = new Size(630, 407);
                    Form parentForm = FindForm();
                    if (parentForm != null)
                    {
                        capturePhotoForm.Owner = parentForm;
                    }

                    // CreateControl forces the window and its children to be created before
                    // StartCamera, so the camera starts on a control that already exists.
                    capturePhotoForm.CreateControl();
                    photo.StartCamera();

                    Cursor = Cursors.Default;

                    DialogResult res = capturePhotoForm.ShowDialog(parentForm);

                    Cursor = Cursors.WaitCursor;
                    // DoEvents handles pending window messages, such as repaints after the dialog
                    // closes, before the photo is assigned.
                    System.Windows.Forms.Application.DoEvents();

                    if (res == DialogResult.OK)
                    {
                        // Only OK replaces the photo; Cancel or closing the dialog leaves the
                        // customer's photo unchanged.
                        B2CCustomer.Photo = photo.Photo;
                    }
                }

                // StopCamera runs after the form has been disposed, whatever the dialog result.
                photo.StopCamera();
            }

            Cursor = originalCursor;
        }

        #endregion

        #region B2B And B2CType

        /// <summary>
        /// oneToOneRelationB2BCustomer_SelectedObjectChanged
        /// </summary>
        private void oneToOneRelationB2BCustomer_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            if (oneToOneRelationB2BCustomer.SelectedObject is OneToOneRelationStruct)
            {
                // The B2B customer handler writes only a changed id and writes null when nothing
                // valid is selected, like the other pickers.
                string b2BCustomerId = ((BaseView)((OneToOneRelationStruct)oneToOneRelationB2BCustomer.SelectedObject).RelatedObject).Id;
                if (B2CCustomer.B2BCustomerId != b2BCustomerId) { B2CCustomer.B2BCustomerId = b2BCustomerId; }
            }
            else if (B2CCustomer.B2BCustomerId != null) { B2CCustomer.B2BCustomerId = null; }
        }


        /// <summary>
        /// OneToOneRelationB2CCustomerType_SelectedObjectChanged
        /// </summary>
        private void oneToOneRelationB2CCustomerType_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            if (oneToOneRelationB2CCustomerType.SelectedObject is OneToOneRelationStruct)
            {
                string b2CCustomerTypeId = ((BaseView)((OneToOneRelationStruct)oneToOneRelationB2CCustomerType.SelectedObject).RelatedObject).Id;
                // The customer type is written the same way: a changed id from the selected
                // BaseView, or null otherwise.
                if (B2CCustomer.B2CCustomerTypeId != b2CCustomerTypeId) { B2CCustomer.B2CCustomerTypeId = b2CCustomerTypeId; }
            }
            else if (B2CCustomer.B2CCustomerTypeId != null) { B2CCustomer.B2CCustomerTypeId = null; }
        }

        #endregion

        #region B2CAddress page

        /// <summary>
        /// textBoxAddress1_TextChanged
        /// </summary>
        private void textBoxAddress1_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.Address1 = textBoxAddress1.Text; 
        }


        /// <summary>
        /// textBoxAddress2_TextChanged
        /// </summary>
        private void textBoxAddress2_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.Address2 = textBoxAddress2.Text;
        }


        /// <summary>
        /// textBoxAddress3_TextChanged
        /// </summary>
        private void textBoxAddress3_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.Address3 = textBoxAddress3.Text;
        }


        /// <summary>
        /// textBoxAddress4_TextChanged
        /// </summary>
        private void textBoxAddress4_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.Address4 = textBoxAddress4.Text;
        }

        /// <summary>
        /// textBoxZipCode_TextChanged
        /// </summary>
        private void textBoxZipCode_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.ZipCode = textBoxZipCode.Text;        
        }

        /// <summary>
        /// textBoxTown_TextChanged
        /// </summary>
        private void textBoxTown_TextChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            B2CCustomer.Town = textBoxTown.Text;        
        }

        /// <summary>
        /// oneToOneRelationCountry_SelectedObjectChanged
        /// </summary>
        private void oneToOneRelationCountry_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            if (oneToOneRelationCountry.SelectedObject is OneToOneRelationStruct)
            {
                string countryId = ((BaseView)((OneToOneRelationStruct)oneToOneRelationCountry.SelectedObject).RelatedObject).Id;
                // The country handler uses the same compare-then-assign rule, so reselection from
                // the model does not reassign CountryId.
                if (B2CCustomer.CountryId != countryId) { B2CCustomer.CountryId = countryId; }
            }
            else if (B2CCustomer.CountryId != null) { B2CCustomer.CountryId = null; }
        }


        /// <summary>
        /// checkBoxBadAddress_CheckedChanged
        /// </summary>
        private void checkBoxBadAddress_CheckedChanged(object sender, EventArgs e)
        {
            if (B2CCustomer == null || _isGenericManagement) { return; }

            // While the address is flagged bad, all four address lines, the zip code, the town and
            // the country picker are disabled, but their values stay in the model.
            B2CCustomer.BadAddress = checkBoxBadAddress.Checked;

            textBoxAddress1.Enabled =
            textBoxAddress2.Enabled =
            textBoxAddress3.Enabled =
            textBoxAddress4.Enabled =
            textBoxZipCode.Enabled =
            textBoxTown.Enabled =
            oneToOneRelationCountry.Enabled = !checkBoxBadAddress.Checked;        
        }

        #endregion

        #endregion

        #region Resize
        /// <summary>
        /// Update Mandatory Panel On Resize
        /// </summary>
        private void groupBoxPersonalInformation_Resize(object sender, EventArgs e)
        {
            // Resize and Layout both pass the group box to the same helper, so the mandatory panel
            // is recalculated whichever event fires.
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        /// <summary>
        /// Update Mandatory Panel On Layout
        /// </summary>
        private void groupBoxPersonalInformation_Layout(object sender, LayoutEventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }
        #endregion Resize

        #region Image Drag And Drop

        private void panelPhoto_DragEnter(object sender, DragEventArgs e)
        {
            // A bitmap or a file drop is offered a Copy effect; any other data gets None, so
            // dropping it does nothing.
            if (e.Data.GetDataPresent(DataFormats.Bitmap) || e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else { e.Effect = DragDropEffects.None; }
        }

        private void panelPhoto_DragDrop(object sender, DragEventArgs e)
        {
            // A drop is ignored when no customer is bound or in generic mode, even though
            // DragEnter accepted it.
            if (B2CCustomer == null || _isGenericManagement) { return; }
            // When the data carries both a bitmap and a file list, the bitmap is used and the
            // files are ignored.
            if (e.Data.GetDataPresent(DataFormats.Bitmap))
            {
                B2CCustomer.Photo = (Image)e.Data.GetData(DataFormats.Bitmap);
            }
            else if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                string filename = string.Empty;
                object dropData = e.Data.GetData(DataFormats.FileDrop);
                // A file drop normally carries a string array, of which only the first file is
                // used; a single string is also accepted.
                if (dropData is string) { filename = dropData.ToString(); }
                else if (dropData is string[]) { filename = ((string[])dropData)[0]; }
                // An empty name or a path that no longer exists ends the drop silently without
                // changing the photo.
                if (string.IsNullOrEmpty(filename) || !File.Exists(filename)) { return; }

                // Any exception raised while opening or decoding the file is swallowed, so an
                // unreadable or non-image file leaves the photo as it was.
                try
                {
                    using (FileStream stream = new FileStream(filename, FileMode.Open, FileAccess.Read))
                    {
                        // Image.FromStream needs its stream to stay open for as long as the image
                        // lives, so copying it into a new Bitmap gives an independent image, and
                        // the stream and the decoded image can then be disposed.
                        using (Image image = Image.FromStream(stream))
                        {
                            B2CCustomer.Photo = new Bitmap(image);
                        }
                        stream.Close();
                    }
                }
                catch { }
            }
        }

        #endregion
    }
}
