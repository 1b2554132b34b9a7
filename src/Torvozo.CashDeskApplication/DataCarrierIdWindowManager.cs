/*
 * Sets up a generic dialog that shows only a serial number field, for entering a data carrier id.
 * The constructor fills the title, definition and label from localization domain 36 and starts
 * with a Cancel result. It also loads a ticket icon and image, which Dispose later releases.
 */
using Torvozo.Application;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;
using System.Drawing;
using TorvoZo.Resources;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    public class DataCarrierIdWindowManager : GenericWindowManager
    {
        /// <summary>
        /// Used together with a LocalizationEnum value cast to int as the message number in
        /// FindMessage. The enum's order therefore decides which text each entry gets; TitleText is
        /// 0 and SerialNumber is 3.
        /// </summary>
        private const int _cLocalizationDomain = 36;

        private enum LocalizationEnum
        {
            TitleText,
            PluralText,
            DefinitionText,
            SerialNumber,
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Each instance loads its own icon and its own 32x32 image from resources. Both are
        /// disposed in Dispose(true).
        /// </summary>
        private System.Drawing.Icon _defaultIcon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Ticket-View");
        private System.Drawing.Image _defaultImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Ticket-View", 32, 32);

        public DataCarrierIdWindowManager(Context context): base()
        {
            string text = FindMessage(LocalizationEnum.TitleText);
            // Empty or missing localized text keeps the base class's title, and the same holds for
            // the definition text. The serial number label below is assigned even when its text is
            // empty.
            if (!string.IsNullOrEmpty(text))
            {
                TitleText = text;
            }
            TitleIcon = _defaultIcon;

            string definitionText = FindMessage(LocalizationEnum.DefinitionText);
            if (!string.IsNullOrEmpty(definitionText))
            {
                DefinitionText = definitionText;
            }
            DefinitionImage = _defaultImage;

            this.FirstTextBoxLabel = FindMessage(LocalizationEnum.SerialNumber);

            ValidationView useTouchScreenOK = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            this.UseTouchScreenExtension = ((useTouchScreenOK == null) || (useTouchScreenOK.Value));

            // Serial number is the only control that is both shown and enabled.
            this.VisibleControls = Controls4GenericWindowEnum.SerialNumber;
            this.EnabledControls = Controls4GenericWindowEnum.SerialNumber;

            //patch: the dialogresult should be in Cancel mode for security
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }


        /// <summary>
        /// The managed icon and image are released only on an explicit dispose, before the base
        /// class cleans up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _defaultIcon.Dispose();
                _defaultImage.Dispose();
            }
                
            base.Dispose(disposing);
        }
    }
}
