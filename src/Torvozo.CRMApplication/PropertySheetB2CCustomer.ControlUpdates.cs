/*
 * Adapts the B2C customer property sheet's controls to the current context. UpdatePropertyContext
 * adds or removes tab pages and shows, hides, enables or disables fields according to
 * IsVisibleControl and IsEnabledControl, and LoadMessages fills the captions with localized text.
 * The flags _isGenericManagement, _b2cHasFamily and _calledBycashDesk choose which controls take
 * part. UpdateMandatoryDataFilled locks the link and card lists while mandatory data is missing.
 * It is called from the generic displayer's value-change handler. Dispose puts every tab page back
 * before the base disposal runs, then unhooks events and releases the images and report viewers.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Linq;
using System.ComponentModel;
using Torvozo.Internationalization;
using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Application.SignatureLibrary;
using Torvozo.Helpers;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Application.ServicesAccess;
using TorvoZo.Resources.CashDeskServices;


namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Control d'édition d'un client B2C
    /// </summary>
    internal partial class PropertySheetB2CCustomer : Torvozo.Application.PropertySheetControl
    {

        #region Méthodes privées

        /// <summary>
        /// Met à jour les contrôles en fonction du contexte
        /// </summary>
        private void UpdatePropertyContext()
        {
            // The features tab is added only when it is visible and the sheet is not in generic
            // management. It is removed only when it is not visible, so in generic mode a page
            // that is already present stays.
            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.Feature))
            {
                if (!tabControl.TabPages.Contains(tabPageFeatures) && !_isGenericManagement)
                {
                    tabControl.TabPages.Add(tabPageFeatures);
                }
            }
            else
            {
                tabControl.TabPages.Remove(tabPageFeatures);
            }

            // The field-level settings below apply only while the features tab is present. When it
            // is absent, these controls keep whatever state they had before.
            if (tabControl.TabPages.Contains(tabPageFeatures))
            {
                massEditionLabelNationality.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.Nationality);
                oneToOneRelationNationality.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.Nationality);

                massEditionLabelHeading.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.Heading);
                oneToOneRelationHeading.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.Heading);

                textBoxComment.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.Comment);
                massEditionLabelComment.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.Comment);

                buttonSend.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.RequestSigning);
                // The mail layout uses two columns when the send button is shown and one column
                // when it is hidden.
                tableLayoutPanelMail.ColumnCount = IsVisibleControl(AvailableProperties4B2CCustomerWindow.RequestSigning) ? 2 : 1;

                massEditionLabelB2BCustomer.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.B2BCustomer);
                oneToOneRelationB2BCustomer.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.B2BCustomer);

                massEditionLabelExternalRef.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.ExternalRef);
                textBoxExternalRef.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.ExternalRef);
                textBoxInternalRef.Enabled = IsEnabledControl(AvailableProperties4B2CCustomerWindow.InternalRef);
                oneToOneRelationB2CCustomerType.Enabled = IsEnabledControl(AvailableProperties4B2CCustomerWindow.CustomerKind);
                // Sending is possible only with a non-empty address that EMailHelper accepts.
                // IsNullOrEmpty short-circuits, so the helper is never called with a null or empty
                // text.
                buttonSend.Enabled = !string.IsNullOrEmpty(textBoxEMail.Text) && EMailHelper.IsEmailAddress(textBoxEMail.Text);
            }


            // The other tabs follow the same pattern: if visible, add the page unless it is
            // already there; if not, remove it. The Contains check keeps a page from being added
            // twice.
            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.Family))
            {
                if (!tabControl.TabPages.Contains(tabPageFamily))
                    tabControl.TabPages.Add(tabPageFamily);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageFamily);
            }

            //Groupe familial
            massEditionLabelStatus.Visible = _b2cHasFamily && IsVisibleControl(AvailableProperties4B2CCustomerWindow.FamilyStatus);
            // Family status, filiation bond and the family report require two things: the customer
            // must have a family (_b2cHasFamily) and the matching visibility right must be
            // granted. If either is missing, the control is hidden.
            checkBoxFamilyHead.Visible = _b2cHasFamily && IsVisibleControl(AvailableProperties4B2CCustomerWindow.FamilyStatus);

            massEditionLabelFiliationBond.Visible = _b2cHasFamily && IsVisibleControl(AvailableProperties4B2CCustomerWindow.FamilyFiliationBond);
            oneToOneRelationFiliationBond.Visible = _b2cHasFamily && IsVisibleControl(AvailableProperties4B2CCustomerWindow.FamilyFiliationBond);

            controlReportViewerFamily.Visible = _b2cHasFamily && IsVisibleControl(AvailableProperties4B2CCustomerWindow.FamilyList);

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.Groups))
            {
                if (!tabControl.TabPages.Contains(tabPageGroups))
                    tabControl.TabPages.Add(tabPageGroups);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageGroups);
            }

            // These panels follow their own visibility rights, independently of whether the groups
            // tab itself is present.
            panelGroupParents.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.GroupsParents);
            panelGroupChildren.Visible = IsVisibleControl(AvailableProperties4B2CCustomerWindow.GroupsChildrens);

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.CardList))
            {
                if (!tabControl.TabPages.Contains(tabPageCards))
                    tabControl.TabPages.Add(tabPageCards);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageCards);
            }

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.SaleHistory))
            {
                if (!tabControl.TabPages.Contains(tabPageSaleHistory))
                    tabControl.TabPages.Add(tabPageSaleHistory);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageSaleHistory);
            }

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.RidesHistory))
            {
                if (!tabControl.TabPages.Contains(tabPageRideHistory))
                    tabControl.TabPages.Add(tabPageRideHistory);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageRideHistory);
            }

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.OrdersHistory))
            {
                if (!tabControl.TabPages.Contains(tabPageOrderHistory))
                    tabControl.TabPages.Add(tabPageOrderHistory);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageOrderHistory);
            }

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.MilesAccountList))
            {
                if (!tabControl.TabPages.Contains(tabPageMilesHistory))
                    tabControl.TabPages.Add(tabPageMilesHistory);
            }
            else
            {
                tabControl.TabPages.Remove(tabPageMilesHistory);
            }

            // Both card-mode choices are locked once the customer has two or more cards. For
            // example, with CardsQuantity 1 and OneCardAllowed enabled, the first radio button
            // stays enabled. With CardsQuantity 2 it is disabled whatever the right says.
            radioButtonOneCard.Enabled = ((oneToNRelationCards.CardsQuantity < 2) && IsEnabledControl(AvailableProperties4B2CCustomerWindow.OneCardAllowed));
            radioButtonSeveralCards.Enabled = ((oneToNRelationCards.CardsQuantity < 2) && IsEnabledControl(AvailableProperties4B2CCustomerWindow.SeveralCardsAllowed));
            // Selecting a card is offered only when the sheet was opened by the cash desk and at
            // least one card exists.
            cmdSelect.Enabled = this._calledBycashDesk && oneToNRelationCards.CardsQuantity > 0;
            // UpdateActions receives the negation of IsEnabledControl, so true is passed when
            // editing the group links is not allowed.
            oneToNRelationB2CCustomerLinksChildren.UpdateActions(!IsEnabledControl(AvailableProperties4B2CCustomerWindow.GroupsChildrens));
            oneToNRelationB2CCustomerLinksParents.UpdateActions(!IsEnabledControl(AvailableProperties4B2CCustomerWindow.GroupsParents));
        }
        // Charger les messages
        private void LoadMessages()
        {
            // The localized colon is appended to every field label so that its punctuation follows
            // the current language.
            string sColon = LocalizedText.Colon;

            // Tab titles are set in both modes. The normal and generic features tabs share the
            // same Features caption.
            tabPageFeatures.Text = this.FindMessage(LocalizationEnum.Features);
            tabPageGenericFeatures.Text = this.FindMessage(LocalizationEnum.Features);
            tabPageGroups.Text = this.FindMessage(LocalizationEnum.GroupTab);
            tabPageCards.Text = this.FindMessage(LocalizationEnum.Cards);
            tabPageSaleHistory.Text = this.FindMessage(LocalizationEnum.SaleHistory);
            tabPageRideHistory.Text = this.FindMessage(LocalizationEnum.RideHistory);
            tabPageOrderHistory.Text = this.FindMessage(LocalizationEnum.OrderHistory);
            tabPageFamily.Text = this.FindMessage(LocalizationEnum.Family);
            tabPageMilesHistory.Text = this.FindMessage(LocalizationEnum.MilesHistory);
            // The fixed personal, contact, mailing, general and address captions are set only
            // outside generic management. In generic mode those controls keep their designer text.
            if (!_isGenericManagement)
            {
                // Informations personnelles
                groupBoxPersonalInformation.Text = this.FindMessage(LocalizationEnum.PersonalInformations);
                massEditionLabelName.Text = this.FindMessage(LocalizationEnum.Name) + sColon;
                massEditionLabelFirstName.Text = this.FindMessage(LocalizationEnum.FirstName) + sColon;
                massEditionLabelBirthDate.Text = this.FindMessage(LocalizationEnum.BirthDate) + sColon;
                checkBoxBirthDateUnknown.Text = this.FindMessage(LocalizationEnum.Unknown);
                massEditionLabelNationality.Text = this.FindMessage(LocalizationEnum.Nationality) + sColon;
                massEditionLabelKind.Text = this.FindMessage(LocalizationEnum.Kind) + sColon;
                radioButtonFemale.Text = this.FindMessage(LocalizationEnum.Female);
                radioButtonMale.Text = this.FindMessage(LocalizationEnum.Male);
                massEditionLabelHeading.Text = this.FindMessage(LocalizationEnum.Heading) + sColon;
                //Informations de contact
                groupBoxContactInformation.Text = this.FindMessage(LocalizationEnum.ContactInformations);
                massEditionLabelPhone.Text = this.FindMessage(LocalizationEnum.Phone) + sColon;
                massEditionLabelMobilePhone.Text = this.FindMessage(LocalizationEnum.MobilePhone) + sColon;
                massEditionLabelFax.Text = this.FindMessage(LocalizationEnum.Fax) + sColon;
                massEditionLabelEMail.Text = this.FindMessage(LocalizationEnum.EMail) + sColon;
                //Mailing
                groupBoxMailing.Text = this.FindMessage(LocalizationEnum.Mailing);
                massEditionLabelMailingAllowed.Text = this.FindMessage(LocalizationEnum.Authorized) + sColon;
                checkBoxMailingAllowed.Text = this.FindMessage(LocalizationEnum.NewsLetter);
                checkBoxCommercialOffers.Text = this.FindMessage(LocalizationEnum.CommercialOffers);
                checkBoxThirdPartMailing.Text = this.FindMessage(LocalizationEnum.ThidPart);

                //Photo
                groupBoxPhoto.Text = this.FindMessage(LocalizationEnum.Photo);

                //Informations générales
                groupBoxGeneralInformation.Text = this.FindMessage(LocalizationEnum.GeneralInformations);
                massEditionLabelB2BCustomer.Text = this.FindMessage(LocalizationEnum.B2BCustomer) + sColon;
                massEditionLabelB2CType.Text = this.FindMessage(LocalizationEnum.B2CType) + sColon;
                massEditionLabelInternalRef.Text = this.FindMessage(LocalizationEnum.InternalRef) + sColon;
                massEditionLabelExternalRef.Text = this.FindMessage(LocalizationEnum.ExternalRef) + sColon;
                massEditionLabelComment.Text = this.FindMessage(LocalizationEnum.Comment) + sColon;

                // Adresse
                groupBoxAddress.Text = string.Empty;
                massEditionLabelAddress.Text = this.FindMessage(LocalizationEnum.Address) + sColon;
                checkBoxBadAddress.Text = this.FindMessage(LocalizationEnum.Unknown);
                massEditionLabelZipCode.Text = this.FindMessage(LocalizationEnum.ZipCode) + sColon;
                massEditionLabelTown.Text = this.FindMessage(LocalizationEnum.Town) + sColon;
                massEditionLabelCountry.Text = this.FindMessage(LocalizationEnum.Country) + sColon;
            }

            // The captions for cards, groups and family are set in both modes.
            radioButtonOneCard.Text = this.FindMessage(LocalizationEnum.OneCardAllowed);
            radioButtonSeveralCards.Text = this.FindMessage(LocalizationEnum.SeveralCardsAllowed);
            cmdSelect.Text = this.FindMessage(LocalizationEnum.UseCard);
            labelGroupParents.Text = this.FindMessage(LocalizationEnum.GroupParents) + sColon;
            labelGroupChildren.Text = this.FindMessage(LocalizationEnum.GroupChildren) + sColon;
            massEditionLabelFamily.Text = this.FindMessage(LocalizationEnum.Family) + sColon;
            massEditionLabelStatus.Text = this.FindMessage(LocalizationEnum.Status) + sColon;
            checkBoxFamilyHead.Text = this.FindMessage(LocalizationEnum.FamilyHead);
            massEditionLabelFiliationBond.Text = this.FindMessage(LocalizationEnum.FiliationBond) + sColon;
        }


        /// <summary>
        /// Handles value changes from the generic attribute displayer. It does nothing when there
        /// is no customer or when the sheet is not in generic management.
        /// </summary>
        private void GenericDisplayerControlManager_OneValueChanged(object sender, ValueChangedEventArgs e)
        {
            if (this.B2CCustomer == null || !_isGenericManagement)
                return;

            // Every generic value change marks the customer as needing to be saved.
            this.B2CCustomer.OnSaveRequired(EventArgs.Empty);

            // The mandatory-data check runs only when the customer has generic attribute types.
            // With a null or empty list, the current mandatory state is left as it is.
            if (this.B2CCustomer.GenericAttributeTypes != null && this.B2CCustomer.GenericAttributeTypes.Count > 0)
            {
                UpdateMandatoryDataFilled(_createdGenericDisplayerControlManager.IsMandatoryDataFilled);
            }
        }
        /// <summary>
        /// Scales the photo to fit inside panelPhoto while keeping its aspect ratio, and stores the
        /// scaled copy as the panel's background.
        /// </summary>
        private void UpdatePanelPhoto(Image photo)
        {
            // The previous background is a bitmap created by this method, so it is disposed before
            // being replaced. This also happens when the new photo is null.
            if (panelPhoto.BackgroundImage != null)
            {
                panelPhoto.BackgroundImage.Dispose();
            }
            if (photo != null)
            {
                int height = 0;
                int width = 0;
                // A landscape photo is fitted to the panel width first. For a 120x160 panel and a
                // 400x300 photo: width = 120, height = 300*120/400 = 90, which fits. Square photos
                // take the other branch.
                if (photo.Width > photo.Height)
                {
                    width = panelPhoto.Width;
                    height = photo.Height * panelPhoto.Width / photo.Width;
                    // If the fitted height overflows, both sides shrink to the panel height. For a
                    // 200x100 panel and a 400x300 photo: height = 150 > 100, so width =
                    // 200*100/150 = 133 (integer division) and height = 100.
                    if (height > panelPhoto.Height)
                    {
                        width = width * panelPhoto.Height / height;
                        height = panelPhoto.Height;
                    }
                }
                else
                {
                    height = panelPhoto.Height;
                    // A portrait or square photo is fitted to the panel height first. For a
                    // 120x160 panel and a 300x600 photo: height = 160, width = 300*160/600 = 80.
                    width = photo.Width * panelPhoto.Height / photo.Height;
                    if (width > panelPhoto.Width)
                    {
                        height = height * panelPhoto.Width / width;
                        width = panelPhoto.Width;
                    }
                }
                // The scaled copy is drawn into a new bitmap that the panel then holds. That
                // bitmap is released on the next call or in Dispose.
                Bitmap newPhotoCaptureImage = new Bitmap(width, height);
                using (Graphics gfx = Graphics.FromImage(newPhotoCaptureImage))
                {
                    gfx.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear;
                    gfx.DrawImage(photo, 0, 0, width, height);
                }
                panelPhoto.BackgroundImage = newPhotoCaptureImage;
            }
            else
                panelPhoto.BackgroundImage = null;
        }
        /// <summary>
        /// Locks the parent and child link lists and the card list while mandatory data is missing,
        /// then reports the state to the base sheet.
        /// </summary>
        private void UpdateMandatoryDataFilled(bool isMandatoryDataFilled)
        {
            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.GroupsParents))
            {
                // Parent links are read-only when mandatory data is missing or editing them is not
                // allowed. The child links below follow the same rule.
                oneToNRelationB2CCustomerLinksParents.UpdateActions(((!isMandatoryDataFilled) || !IsEnabledControl(AvailableProperties4B2CCustomerWindow.GroupsParents)));
            }

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.GroupsChildrens))
            {
                oneToNRelationB2CCustomerLinksChildren.UpdateActions(((!isMandatoryDataFilled) || !IsEnabledControl(AvailableProperties4B2CCustomerWindow.GroupsChildrens)));
            }

            if (IsVisibleControl(AvailableProperties4B2CCustomerWindow.CardActions))
            {
                // Card actions depend only on the mandatory state, and only when card actions are
                // visible.
                oneToNRelationCards.UpdateActions((!isMandatoryDataFilled));
            }

            // The base sheet is informed last, after the lists have been updated.
            base.SetMandatoryDataFilled(isMandatoryDataFilled);
        }
        /// <summary>
        /// On the cash-desk path, records the selected card and closes both the sheet's form and
        /// its owner.
        /// </summary>
        private void cmdSelect_Click(object sender, EventArgs e)
        {
            // Nothing happens when there is no selection or when several cards are selected.
            // Exactly one card must be chosen.
            if (oneToNRelationCards.SelectedObjects == null)
                return;

            if (oneToNRelationCards.SelectedObjects.Length > 1)
                return;

            CardView cardView = (CardView)oneToNRelationCards.SelectedObjects[0];

            if (cardView != null)
            {
                // The selected card's id is handed to CardServiceManager for the current login.
                CardServiceManager.MyInstance.SetCapturedCardId(_login, cardView.Id);
            }

            // The sheet's form closes with OK, then its owner closes with OK, so both dialogs
            // report success to their callers.
            this.ParentForm.DialogResult = DialogResult.OK;
            this.ParentForm.Close();
            this.ParentForm.Owner.DialogResult = DialogResult.OK;
            this.ParentForm.Owner.Close();
        }

        #endregion

        #region Méthodes de base

        /// <summary>
        /// Dispose all used object
        /// </summary>
        /// <param name="disposing">True if disposing</param>
        protected override void Dispose(bool disposing)
        {
            // Pages removed by UpdatePropertyContext are no longer children of tabControl. They
            // are put back so the base disposal, which disposes child controls, reaches them as
            // well.
            if (!tabControl.TabPages.Contains(tabPageCards))
                tabControl.TabPages.Add(tabPageCards);
            if (!tabControl.TabPages.Contains(tabPageFamily))
                tabControl.TabPages.Add(tabPageFamily);
            if (!tabControl.TabPages.Contains(tabPageFeatures))
                tabControl.TabPages.Add(tabPageFeatures);
            if (!tabControl.TabPages.Contains(tabPageGenericFeatures))
                tabControl.TabPages.Add(tabPageGenericFeatures);
            if (!tabControl.TabPages.Contains(tabPageGroups))
                tabControl.TabPages.Add(tabPageGroups);
            if (!tabControl.TabPages.Contains(tabPageMilesHistory))
                tabControl.TabPages.Add(tabPageMilesHistory);
            if (!tabControl.TabPages.Contains(tabPageOrderHistory))
                tabControl.TabPages.Add(tabPageOrderHistory);
            if (!tabControl.TabPages.Contains(tabPageRideHistory))
                tabControl.TabPages.Add(tabPageRideHistory);
            if (!tabControl.TabPages.Contains(tabPageSaleHistory))
                tabControl.TabPages.Add(tabPageSaleHistory);

            // Managed resources are released only on an explicit Dispose call. The tab restoration
            // above and the base call below run in both cases.
            if (disposing)
            {
                // Outside generic management, the fixed field controls and the card list are
                // removed. In generic mode, the parent and child link lists are removed instead.
                if (!_isGenericManagement)
                {
                    dateTimePickerBirthDate.Remove();
                    oneToOneRelationB2BCustomer.Remove();
                    oneToOneRelationB2CCustomerType.Remove();
                    oneToOneRelationCountry.Remove();
                    oneToOneRelationHeading.Remove();
                    oneToOneRelationNationality.Remove();
                    textBoxComment.Remove();
                    textBoxAddress1.Remove();
                    textBoxAddress2.Remove();
                    textBoxAddress3.Remove();
                    textBoxAddress4.Remove();
                    textBoxEMail.Remove();
                    textBoxExternalRef.Remove();
                    textBoxFax.Remove();
                    textBoxFirstName.Remove();
                    textBoxInternalRef.Remove();
                    textBoxMobilePhone.Remove();
                    textBoxName.Remove();
                    textBoxPhone.Remove();
                    textBoxTown.Remove();
                    textBoxZipCode.Remove();
                    oneToOneRelationFamily.Remove();
                    oneToOneRelationFiliationBond.Remove();
                    oneToNRelationCards.Remove();
                    // The touch-screen extension of the card list is switched off after its
                    // removal.
                    oneToNRelationCards.UseTouchScreenExtension = false;
                }
                else
                {
                    oneToNRelationB2CCustomerLinksParents.Remove();
                    oneToNRelationB2CCustomerLinksChildren.Remove();
                }

                // The five report viewers are removed in both modes.
                controlReportViewerFamily.Remove();
                controlReportViewerMilesHistory.Remove();
                controlReportViewerOrderHistory.Remove();
                controlReportViewerRideHistory.Remove();
                controlReportViewerSaleHistory.Remove();

                // The captured photo is disposed and cleared so that a second Dispose call finds
                // null.
                if (_photoCaptureImage != null)
                {
                    _photoCaptureImage.Dispose();
                    _photoCaptureImage = null;
                }
                // This is the scaled bitmap set by UpdatePanelPhoto. It is disposed here because
                // the panel does not own it through the designer.
                if (panelPhoto.BackgroundImage != null)
                {
                    panelPhoto.BackgroundImage.Dispose();
                    panelPhoto.BackgroundImage = null;
                }

                // Events
                ParentChanged -= new EventHandler(PropertySheetB2CCustomer_ParentChanged);
                // FormClosing is unhooked only when a parent form was recorded.
                if (_parentForm != null)
                {
                    _parentForm.FormClosing -= new FormClosingEventHandler(ParentForm_FormClosing);
                }
                // The card list's add and delete handlers are detached so the list no longer calls
                // back into this sheet.
                oneToNRelationCards.AddClicked -= new EventHandler(oneToNRelationCards_AddClicked);
                oneToNRelationCards.DeleteClicked -= new EventHandler(oneToNRelationCards_DeleteClicked);

                // The generic displayer control and its manager are disposed and set to null, so
                // repeated calls skip them.
                if (_createdControlGenericDisplayer != null)
                {
                    _createdControlGenericDisplayer.Dispose();
                    _createdControlGenericDisplayer = null;
                }
                if (_createdGenericDisplayerControlManager != null)
                {
                    // The value-change handler is detached before the manager is disposed, so this
                    // sheet no longer receives its notifications.
                    _createdGenericDisplayerControlManager.OneValueChanged -= new ValueChangedEventHandler(GenericDisplayerControlManager_OneValueChanged);
                    _createdGenericDisplayerControlManager.Dispose();
                    _createdGenericDisplayerControlManager = null;
                }

				// For each report viewer holding a document, the document is detached and then the
				// viewer is disposed. Each step has its own try block, so an exception in one is
				// swallowed and the following steps still run.
				if (controlReportViewerSaleHistory.ReportDocument != null)
				{
					try
					{
						controlReportViewerSaleHistory.ReportDocument = null;
					}
					catch { }
					try
					{
						controlReportViewerSaleHistory.Dispose();
					}
					catch { }
				}
				// Same detach-then-dispose sequence for the ride history viewer.
				if (controlReportViewerRideHistory.ReportDocument != null)
				{
					try
					{
						controlReportViewerRideHistory.ReportDocument = null;
					}
					catch { }
					try
					{
						controlReportViewerRideHistory.Dispose();
					}
					catch { }
				}
				// Same detach-then-dispose sequence for the order history viewer.
				if (controlReportViewerOrderHistory.ReportDocument != null)
				{
					try
					{
						controlReportViewerOrderHistory.ReportDocument = null;
					}
					catch { }
					try
					{
						controlReportViewerOrderHistory.Dispose();
					}
					catch { }
				}
				// Same detach-then-dispose sequence for the family viewer.
				if (controlReportViewerFamily.ReportDocument != null)
				{
					try
					{
						controlReportViewerFamily.ReportDocument = null;
					}
					catch { }
					try
					{
						controlReportViewerFamily.Dispose();
					}
					catch { }
				}
				// Same detach-then-dispose sequence for the miles history viewer.
				if (controlReportViewerMilesHistory.ReportDocument != null)
				{
					try
					{
						controlReportViewerMilesHistory.ReportDocument = null;
					}
					catch { }
					try
					{
						controlReportViewerMilesHistory.Dispose();
					}
					catch { }
				}
                // The customer's PropertyChanged handler is unhooked only when a customer is
                // attached.
                if (this.B2CCustomer != null)
                    this.B2CCustomer.PropertyChanged -= new PropertyChangedEventHandler(B2CCustomer_PropertyChanged);
				// The designer's component container is disposed when it was created.
				if (components != null)
				{
					components.Dispose();
				}

            }

            // After the base disposal, a garbage collection is forced and the call waits for
            // pending finalizers. This happens on every Dispose call, whatever the value of
            // disposing.
            base.Dispose(disposing);
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }
        #endregion
    }
}
