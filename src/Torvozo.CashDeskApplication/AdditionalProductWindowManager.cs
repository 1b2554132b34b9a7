/*
 * Configures the cash-desk version of the additional product dialog. The quantity limits,
 * unit-price limits and enabled actions pass unchanged to the base manager. The constructor then
 * sets the localized title and definition texts. It also picks a title icon and a 32x32 image: a
 * product picture for a sale, or a product-delete picture otherwise. Dispose releases that icon
 * and image before the base cleanup runs.
 */
using TorvoZo.Windows.Forms;
using TorvoZo.Resources;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskApplication
{
    internal class AdditionalProductWindowManager : Torvozo.CashDeskPresentationLayer.AdditionalProductWindowManager
    {
        #region COMMENT Nested Localization Types
        /// <summary>
        /// Each value is cast to int and used as a message number in the localization domain, so
        /// the member order decides which text is fetched; reordering or inserting members changes
        /// the texts shown.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText,
            DefinitionText
        }
        #endregion

        #region ATTRIBUTE Internationalization
        private const int _cLocalizationDomain = 3;
        #endregion
        #region FUNCTION Internationalization
        /// <summary>
        /// Combines the localization file name, the class's fixed domain and the enum's integer
        /// value, e.g. DefinitionText becomes message 1 in domain 3.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(
                    MyLocalization.MdbFileName,
                    _cLocalizationDomain,
                    (int)localizationNumber);
        }
        #endregion
        #region FUNCTION Construction
        public AdditionalProductWindowManager(
            bool isSaleAdditionalProduct,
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
            EnabledActions4AdditionalProductWindowEnum enabledActions
            ): base(displayQuantity, minFirstQuantity, maxFirstQuantity, defaultFirstQuantity, minSecondQuantity, maxSecondQuantity, defaultSecondQuantity, minUnitPrice, maxUnitPrice, defaultUnitPrice, unitPriceDecimalAllowed, enabledActions)
        {
            this.TitleText = FindMessage(LocalizationEnum.TitleText);
            this.DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            // Both the icon and the image come from the same resource name, so the title bar and
            // the dialog body always show the same picture.
            if (isSaleAdditionalProduct)
            {
              this.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Product");
              this.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Product", 32, 32);
            }
            else
            {
              this.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Product-Delete");
              this.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Product-Delete", 32, 32);
            }
        }
        #endregion

        #region FUNCTION Dispose
        /// <summary>
        /// When disposing is true, disposes whatever TitleIcon and DefinitionImage hold and skips
        /// null ones; when it is false, only the base cleanup runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.TitleIcon != null)
                {
                    this.TitleIcon.Dispose();
                }
                if (this.DefinitionImage != null)
                {
                    this.DefinitionImage.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
