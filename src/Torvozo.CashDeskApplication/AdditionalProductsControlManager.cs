/*
 * Cash-desk version of the product control for additional products. The constructor hands the main
 * operation and the mandatory, recommended and optional product dictionaries to the base, and
 * localizes the three amount labels. When the base asks for the additional product dialog, this
 * class builds an AdditionalProductWindowManager and sets its validation, size, touch mode and
 * header. It then records the manager and raises OnSecondaryWindowRequired so that the owner
 * displays it. Every manager recorded this way is disposed together with this control.
 */
using System;
using System.Collections.Generic;
using TorvoZo.Windows.Forms;
using Torvozo.CashDeskServices;
using TorvoZo.Windows.Forms.GridControls;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Layout;
using TorvoZo.Resources;
using Torvozo.CashDeskPresentationLayer;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.CashDeskApplication
{
    internal class AdditionalProductsControlManager : BasicProductsControlManager
    {
        #region COMMENT Nested Localization Types
        /// <summary>
        /// The integer value of each member is its message number, so the member order must match
        /// the localization data.
        /// </summary>
        private enum LocalizationEnum
        {
            AdditionalProductsAmount,
            WithoutAdditionalProductsAmount,
            WithAdditionalProductsAmount
        }
        #endregion

        #region ATTRIBUTE Internationalization
        private const int _cLocalizationDomain = 2;
        #endregion
        #region FUNCTION Internationalization
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(
                    MyLocalization.MdbFileName,
                    _cLocalizationDomain,
                    (int)localizationNumber);
        }
        #endregion

        #region ATTRIBUTE Fields
        /// <summary>
        /// Used only to choose between the sale and delete pictures of each dialog; it may be null.
        /// </summary>
        ProductOperationView _mainProductOperation;
        /// <summary>
        /// Created on the first dialog request and only ever added to. It therefore holds every
        /// dialog manager this control has created until Dispose releases them.
        /// </summary>
        List<ISecondaryWindowManager> _createdWindowManagers;
        #endregion

        #region CONSTRUCTION
        public AdditionalProductsControlManager(
            WindowManager windowManagerOwner,
            Context context,
            ProductOperationView mainProductOperation,
            bool useExtendedProductOperationAdding,
            Dictionary<string, ProductOperationView> mandatoryProducts,
            Dictionary<string, ProductOperationView> recommendedProducts,
            Dictionary<string, ProductOperationView> optionalProducts)
            :base(windowManagerOwner, context, mainProductOperation, useExtendedProductOperationAdding, mandatoryProducts, recommendedProducts, optionalProducts, null, null, null, false)
        {
            _mainProductOperation = mainProductOperation;

            // Each label shows its localized text followed by the localized colon string.
            this.LabelAdditionalProductsAmount.Text = FindMessage(LocalizationEnum.AdditionalProductsAmount) + LocalizedText.Colon;
            this.LabelAmountWithout.Text = FindMessage(LocalizationEnum.WithoutAdditionalProductsAmount) + LocalizedText.Colon;
            this.LabelAmountWith.Text = FindMessage(LocalizationEnum.WithAdditionalProductsAmount) + LocalizedText.Colon;
        }
        #endregion
        #region FUNCTION Show additional product window
        /// <summary>
        /// Forwards the limits and enabled actions unchanged, derives the sale flag from the main
        /// operation, and returns the same instance it announces through the event.
        /// </summary>
        protected override Torvozo.CashDeskPresentationLayer.IAdditionalProductWindowManager ShowAdditionalProductWindowManager(
            bool displayQuantity, 
            int minFirstQuantity, 
            int maxFirstQuantity, 
            int defaultFirstQuantity, 
            int minSecondQuantity, 
            int maxSecondQuantity, 
            int defaultSecondQuantity,
            decimal minUnitPrice, 
            decimal maxUnitPrice, 
            decimal defaultUnitPrice, 
            bool unitPriceDecimalAllowed, 
            string header,
            EnabledActions4AdditionalProductWindowEnum enabledActions)
        {
            AdditionalProductWindowManager additionalProductWindowManager = new
                AdditionalProductWindowManager(
                    _mainProductOperation == null ? true : (_mainProductOperation.Type == ProductOperationTypeEnum.Sale),
                    displayQuantity,
                    minFirstQuantity, 
                    maxFirstQuantity, 
                    defaultFirstQuantity,
                    minSecondQuantity, 
                    maxSecondQuantity, 
                    defaultSecondQuantity,
                    minUnitPrice, 
                    maxUnitPrice, 
                    defaultUnitPrice, 
                    unitPriceDecimalAllowed,
                    enabledActions);
            // Both validation flags are combined, so the dialog shows error icons and reports
            // errors, and the required-controls behaviour is enabled as well.
            additionalProductWindowManager.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.DisplayIconAndReportErrors | SecondaryWindowForm.ValidationLayoutEnum.RequiredControlsCloseWindow;
            additionalProductWindowManager.Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowBigSize;
            // Copied from this control so that the dialog uses the same touch-screen mode as the
            // screen that opened it.
            additionalProductWindowManager.UseTouchScreenExtension = this.UseTouchScreenExtension;

            // A null header becomes String.Empty, so ControlHeader is never left null.
            if (header != null)
            {
                additionalProductWindowManager.ControlHeader = header;
            }
            else
            {
                additionalProductWindowManager.ControlHeader = String.Empty;
            }

            if (_createdWindowManagers == null)
            {
                _createdWindowManagers = new List<ISecondaryWindowManager>();
            }
            // The manager is recorded before the event is raised, so it is still disposed later
            // even if a handler throws.
            _createdWindowManagers.Add(additionalProductWindowManager);
            // The second event argument is passed as null.
            OnSecondaryWindowRequired(new SecondaryWindowEventArgs(additionalProductWindowManager, null));
            return additionalProductWindowManager;
        }
        #endregion

        #region FUNCTION Dispose
        /// <summary>
        /// When disposing is true, disposes each recorded dialog manager, then lets the base
        /// release its own resources; a null or empty list skips the loop.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_createdWindowManagers != null &&
                    _createdWindowManagers.Count > 0)
                {
                    foreach (ISecondaryWindowManager mySecondaryWindowManager in _createdWindowManagers)
                    {
                        mySecondaryWindowManager.Dispose();
                    }
                }
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
