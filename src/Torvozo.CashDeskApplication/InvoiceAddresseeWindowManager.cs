/*
 * Sets up a small secondary capture window for an invoice addressee, with localized title, header
 * and definition texts, a receipt icon and image, and the touch-screen setting. When generic
 * attributes are requested, the constructor asks the transaction service for the attribute types
 * of this invoice and addressee. It indexes them by Id and hands them to a
 * GenericDisplayerControlManager, which then becomes the window's control manager. Attributes
 * later reads the captured values back from that same manager, and Dispose releases the icon, the
 * image and the manager.
 */
using System;
using System.Collections.Generic;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Class representing the <see cref="InvoiceAddresseeWindow"/>.
    /// </summary>
    public class InvoiceAddresseeWindowManager : GenericCaptureWindowManager
    {
        #region constants

        /// <summary>
        /// Localization domain passed to every FindMessage lookup; it is paired with a
        /// LocalizationEnum ordinal to pick the text.
        /// </summary>
        private const int _cLocalizationDomain = 6;

        #endregion constants

        #region fields

        /// <summary>
        /// The field initializer loads this per instance, so the icon and image exist before the
        /// constructor body runs; this class disposes them in Dispose.
        /// </summary>
        private System.Drawing.Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Receipt");
        private System.Drawing.Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Receipt", 32, 32);
        /// <summary>
        /// Stays null unless generic attributes were requested and the service returned at least
        /// one attribute type; Attributes and Dispose both check for null.
        /// </summary>
        private Torvozo.Application.GenericDisplayerControlManager _createdGenericDisplayerControlManager;

        #endregion fields

        #region constructors

        /// <summary>
        /// Constructs a new instance of the <see cref="InvoiceAddresseeWindowManager"/>.
        /// </summary>
        /// <param name="login">The corresponding <see cref="LoginView"/>.</param>
        /// <param name="shift">The corresponding <see cref="ShiftView"/>.</param>
        /// <param name="transaction">The corresponding <see cref="TransactionView"/>.</param>
        /// <param name="invoiceReport">The <see cref="InvoiceReportView"/> returned from a billing.</param>
        /// <param name="addresseeId">The ID of the <see cref="InvoiceAddresseeView"/> returned from a billing.</param>
        /// <param name="useGenericAttributes"><c>true</c> whether or not the generic attributes specified by <see cref="AttributeTypeView"/>s should be used.</param>
        public InvoiceAddresseeWindowManager(LoginView login, ShiftView shift, TransactionView transaction, InvoiceReportView invoiceReport, string addresseeId, bool useGenericAttributes)
        {
            Size = PresentationLayerHelper.cSecondaryWindowSmallSize;
            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            ControlHeader = FindMessage(LocalizationEnum.PluralText);
            DefinitionImage = _defaultImage;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);

            ValidationView validation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // The touch-screen extension is on when the service returns no right at all; otherwise
            // it follows the right's Value.
            UseTouchScreenExtension = validation == null || validation.Value;

            if (useGenericAttributes)
            {
                AttributeTypeView[] attributeTypeViews = TransactionServiceManager.MyInstance.GetInvoiceAttributeTypes(login, shift, transaction, addresseeId, invoiceReport);

                if ((attributeTypeViews != null) && (attributeTypeViews.Length > 0))
                {
                    // Keyed by attribute type Id: entries that are null or have an empty Id are
                    // skipped, and a later entry with the same Id replaces the earlier one.
                    Dictionary<string, AttributeTypeView> attributeTypeViewsByNameDictionary = new Dictionary<string, AttributeTypeView>();

                    foreach (AttributeTypeView attributeTypeView in attributeTypeViews)
                    {
                        if ((attributeTypeView != null) && !String.IsNullOrEmpty(attributeTypeView.Id))
                        {
                            attributeTypeViewsByNameDictionary[attributeTypeView.Id] = attributeTypeView;
                        }
                    }

                    _createdGenericDisplayerControlManager = new Torvozo.Application.GenericDisplayerControlManager(this, attributeTypeViewsByNameDictionary);
                }
                // This is assigned even when no attribute types came back, and in that case the
                // control manager is set to null.
                ControlManager = _createdGenericDisplayerControlManager;
            }

            // Cancel is the starting result, so the window reports Cancel unless something later
            // sets another result.
            DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        #endregion constructors

        #region properties

        /// <summary>
        /// Collects the values held by the displayer control manager into a new array; it returns
        /// null, not an empty array, when no manager exists or the manager holds no values.
        /// </summary>
        internal AttributeView[] Attributes
        {
            get
            {
                if (_createdGenericDisplayerControlManager != null)
                {
                    Dictionary<string, AttributeView> resultAttributeViewsByName = _createdGenericDisplayerControlManager.GetAttributeViews();

                    if ((resultAttributeViewsByName != null) && (resultAttributeViewsByName.Count > 0))
                    {
                        AttributeView[] result = new AttributeView[resultAttributeViewsByName.Count];
                        resultAttributeViewsByName.Values.CopyTo(result, 0);

                        return result;
                    }
                }

                return null;
            }
        }

        #endregion properties

        #region methods

        /// <summary>
        /// Returns a localized string for the given <see cref="LocalizationEnum"/>.
        /// </summary>
        /// <param name="localizationNumber">The localization number whose string to return.</param>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The enum member's ordinal is the message number, so PluralText asks domain 6 for
            // message 1.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Try to dispose any managed resources. 
        /// </summary>
        /// <param name="disposing">If true, managed resources should be disposed.</param>
        protected override void Dispose(bool disposing)
        {
            // Managed resources are released only on the first call with disposing set;
            // base.Dispose still runs every time.
            if (!Disposed)
            {
                if (disposing)
                {
                    if (_defaultIcon != null)
                    {
                        _defaultIcon.Dispose();
                    }

                    if (_defaultImage != null)
                    {
                        _defaultImage.Dispose();
                    }

                    if (_createdGenericDisplayerControlManager != null)
                    {
                        _createdGenericDisplayerControlManager.Dispose();
                    }
                }
            }

            base.Dispose(disposing);
        }

        #endregion methods

        #region LocalizationEnum

        private enum LocalizationEnum
        {
            TitleText,
            PluralText,
            DefinitionText,
        }

        #endregion LocalizationEnum
    }
}
