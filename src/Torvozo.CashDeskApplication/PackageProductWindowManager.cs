/*
 * Sets up the secondary window shown for a package product on top of the shared additional-product
 * window behaviour. The constructor passes every limit and default through to the base class, then
 * sets a localized title and definition text and chooses the icons. A sale uses the plain package
 * icon, and any other case uses the package icon combined with the cancel icon. Dispose releases
 * the icon and image set here before the base class disposes its own resources.
 */
using System;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskApplication
{
    internal class PackageProductWindowManager : AdditionalProductWindowManager
    {
        /// <summary>
        /// Localization domain for this window's texts; the enum values below are the message
        /// numbers inside it.
        /// </summary>
        private const int _cLocalizationDomain = 5;

        private enum LocalizationEnum
        {
            TitleText,
            DefinitionText
        }

        /// <summary>
        /// The enum value is cast to its integer, so TitleText reads message 0 and DefinitionText
        /// message 1 of the domain.
        /// </summary>
        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int) localizationNumber);
        }

        public PackageProductWindowManager(bool isSaleAdditionalProduct, bool displayQuantity, int minFirstQuantity, int maxFirstQuantity, int defaultFirstQuantity, int minSecondQuantity,
                                           int maxSecondQuantity, int defaultSecondQuantity, decimal minUnitPrice, decimal maxUnitPrice, decimal defaultUnitPrice,
                                           bool unitPriceDecimalAllowed, EnabledActions4AdditionalProductWindowEnum enabledActions)
            : base(
            isSaleAdditionalProduct, displayQuantity, minFirstQuantity, maxFirstQuantity, defaultFirstQuantity, minSecondQuantity,
            maxSecondQuantity, defaultSecondQuantity, minUnitPrice, maxUnitPrice, defaultUnitPrice, unitPriceDecimalAllowed, enabledActions)
        {
            this.TitleText = PackageProductWindowManager.FindMessage(LocalizationEnum.TitleText);
            this.DefinitionText = PackageProductWindowManager.FindMessage(LocalizationEnum.DefinitionText);

            if (isSaleAdditionalProduct)
            {
                this.TitleIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Package");
                this.DefinitionImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Package", 32, 32);
            }
            else
            {
                // Both the icon and the bitmap come from the same resource assembly, with the
                // cancel icon merged onto the package icon under CombinationRule.Return.
                this.TitleIcon = HelperClass.CombineIcons(typeof(TorvoZo.Resources.ResourceAccessorNew).Assembly.FullName, "TorvoZo.Resources.Objects.Package", typeof(TorvoZo.Resources.ResourceAccessorNew).Assembly.FullName,
                                                          "TorvoZo.Resources.Actions.Cancel", CombinationRule.Return);
                this.DefinitionImage = HelperClass.CombineIconsToBitmap(typeof(TorvoZo.Resources.ResourceAccessorNew).Assembly.FullName, "TorvoZo.Resources.Objects.Package",
                                                                        typeof(TorvoZo.Resources.ResourceAccessorNew).Assembly.FullName, "TorvoZo.Resources.Actions.Cancel", CombinationRule.Return);
            }
        }

        /// <summary>
        /// The icon and image set in the constructor are disposed before the base class runs its
        /// own disposal.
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
    }
}
