/*
 * Holds the text that FormInformationData displays and raises PropertyChanged with
 * "InformationText" when a different string is assigned. The constructor sets the small secondary
 * window size, the task layout, the Info icon and image, and localized title and definition texts.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public class InformationDataWindowManager : SecondaryWindowManager, IInformationDataWindowManager
    {
        # region Localization
        /// <summary>
        /// Same domain number and enum values as GlobalSearchWindowManager, so both classes read
        /// the same TitleText and DefinitionText entries.
        /// </summary>
        private const int _cLocalizationDomain = 39;

        internal enum LocalizationEnum
        {
            TitleText,
            DefinitionText
        }

        internal static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                                                                                           _cLocalizationDomain,
                                                                                           (int) localizationNumber);
        }
        # endregion

        private Icon _defaultIcon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Status.Info");
        private Image _defaultImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Info", 32, 32);
        /// <summary>
        /// Starts empty rather than null, so the first read returns text even if nothing has been
        /// assigned yet.
        /// </summary>
        private string _informationText = string.Empty;

        public InformationDataWindowManager()
        {
            Size = Torvozo.PresentationLayer.PresentationLayerHelper.cSecondaryWindowSmallSize;
            ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.TaskLayout;

            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            DefinitionImage = _defaultImage;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
        }

        public virtual string InformationText
        {
            get
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                return _informationText;
            }
            set
            {
                if (Disposed) { throw new ObjectDisposedException(GetType().Name); }
                // String inequality compares values, so assigning equal text raises no event. Null
                // and empty count as different, so switching between them does raise one.
                if (InformationText != value)
                {
                    _informationText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("InformationText"));
                }
            }
        }

        /// <summary>
        /// Releases the Info icon and image created by the field initializers before base disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_defaultIcon != null) { _defaultIcon.Dispose(); }
                if (_defaultImage != null) { _defaultImage.Dispose(); }
            }
            base.Dispose(disposing);
        }
    }
}
