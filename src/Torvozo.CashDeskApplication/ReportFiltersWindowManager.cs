/*
 * Sets up a generic report-filter window with a localized title and description, the report icon
 * and image, and touch support decided by the touch-screen right. The title and description are
 * replaced only when the lookup in domain 55 returns non-empty text, so a missing entry leaves the
 * base class value in place. The dialog result starts as Cancel.
 */
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    public class ReportFiltersWindowManager : GenericWindowManager
    {
        #region Constructors

        public ReportFiltersWindowManager()
        {
            var title = FindMessage(LocalizationEnum.TitleText);
            if (!string.IsNullOrEmpty(title))
            {
                TitleText = title;
            }
            
            TitleIcon = _defaultIcon;
            
            var definition = FindMessage(LocalizationEnum.DefinitionText);
            if (!string.IsNullOrEmpty(definition))
            {
                DefinitionText = definition;
            }

            DefinitionImage = _defaultImage;

            // touch screen extension
            var touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // Null means the right was not denied, so touch support is on; only a right whose
            // value is false turns it off.
            UseTouchScreenExtension = touchScreenRight == null || touchScreenRight.Value;

            DialogResult = DialogResult.Cancel;
        }
        #endregion Constructors

        #region Private Methods
        private enum LocalizationEnum
        {
            TitleText=0,
            DefinitionText=1
        }

        private readonly Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Report");
        private readonly Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Report", 32, 32);
        private const int _cLocalizationDomain = 55;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// On explicit disposal, releases the icon and bitmap loaded by the field initializers,
        /// then lets the base class release its own resources.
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
        #endregion Private Method
    }
}
