/*
 * Configures an e-mail secondary window: a big window size, title and definition icons, and
 * localized title and definition texts. It also holds the EMail object the window edits. Each text
 * is looked up by a name built from the class name and an enum member, and the empty string is the
 * fallback. The EMail property raises PropertyChanged so a bound form can refresh. Both of its
 * accessors throw once the manager is disposed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Torvozo.Internationalization;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region (class) EMailWindowManager

    public class EMailWindowManager : SecondaryWindowManager, IEMailWindowManager
    {
        #region (enum) LocalizedTextEnum

        private enum LocalizedTextEnum
        {
            TitleText,
            DefinitionText
        }

        #endregion

        #region constructor

        public EMailWindowManager()
        {
            Size = PresentationLayerHelper.cSecondaryWindowBigSize;

            TitleIcon = _defaultIcon;
            TitleText = GetLocalizedText(LocalizedTextEnum.TitleText);

            DefinitionImage = _defaultImage;
            DefinitionText = GetLocalizedText(LocalizedTextEnum.DefinitionText);
        }
        #endregion

        #region properties

        public EMail EMail
        {
            get
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                return _eMail;
            }
            set
            {
                if (Disposed) throw new ObjectDisposedException(GetType().Name);

                _eMail = value;
                OnPropertyChanged(new PropertyChangedEventArgs("EMail"));
            }
        }

        #endregion

        #region private

        #region const & static fields

        /// <summary>
        /// Gives names such as "EMailWindowManager_TitleText" when joined with an enum member.
        /// </summary>
        private static string _localizationPrefix = typeof(EMailWindowManager).Name + "_";
        #endregion

        #region readonly fields

        /// <summary>
        /// The icon and bitmap are loaded per instance and owned by it; Dispose releases them.
        /// </summary>
        private readonly Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.At");
        private readonly Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.At", 32, 32);
        #endregion

        #region fields

        /// <summary>
        /// The field starts with an empty EMail, so the getter returns null only after null has
        /// been assigned.
        /// </summary>
        private EMail _eMail = new EMail();
        #endregion

        #region methods

        #region static

        private static string GetLocalizedText(LocalizedTextEnum localizedText)
        {
            return GetLocalizedText(localizedText, string.Empty);
        }

        /// <summary>
        /// If the localization source is already disposed, the default is returned instead of
        /// throwing; the one-argument overload passes an empty string.
        /// </summary>
        private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
        {
            var name = _localizationPrefix + localizedText;
            try
            {
                return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, name, default(LocalizedCultureEnum?), defaultValue);
            }
            catch (ObjectDisposedException)
            {
                return defaultValue;
            }
        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            // The images are released only on the first explicit disposal, but base disposal runs
            // on every call.
            if (!Disposed)
            {
                if (disposing)
                {
                    _defaultIcon.Dispose();
                    _defaultImage.Dispose();
                }
            }

            base.Dispose(disposing);
        }
        #endregion
        #endregion
    }
    #endregion
}
