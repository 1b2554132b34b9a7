/*
 * Lets the user pick an issuing medium and a tray position for an IssuingMediaConfiguration. Edits
 * go into a private copy, so the caller's object changes only when the dialog ends with OK. The
 * constructor copies both values into _localIssuingMedia, fills the two selectors and selects the
 * current values. The SelectedObjectChanged handlers write each non-null pick into the copy, and
 * OnClosed writes the copy back to the caller's instance when DialogResult is OK.
 */
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// class to edit an issuing media configuration
    /// </summary>
    internal partial class FormIssuingMediaConfiguration : SecondaryWindowForm
    {
        /// <summary>
        /// Domain number sent with every lookup in FindMessage; together with a LocalizationEnum
        /// value it selects one text.
        /// </summary>
        private const int _cLocalizationDomain = 31;

        /// <summary>
        /// Each member's integer value is the key passed to the lookup (IssuingMedia is 0,
        /// TrayPosition is 1), so reordering or inserting members changes which text each label
        /// gets.
        /// </summary>
        private enum LocalizationEnum
        {
            IssuingMedia,
            TrayPosition
        }

        /// <summary>
        /// Local issuing media to edit without changing the original instance
        /// </summary>
        private IssuingMediaConfiguration _localIssuingMedia;

        /// <summary>
        /// issuing media object to edit
        /// </summary>
        private IssuingMediaConfiguration _issuingMediaToUpdate;

        /// <summary>
        /// Finds a message from the database with a locKeyId
        /// </summary>
        /// <param name="localizationNumber">locKeyId of the message</param>
        /// <returns>the resulting message</returns>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The enum is cast to its ordinal, e.g. TrayPosition gives key 1 in domain 31, and the
            // text is read from the file named by MyLocalization.MdbFileName.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                _cLocalizationDomain,
                (int)localizationNumber);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FormIssuingMediaConfiguration"/> class.
        /// </summary>
        public FormIssuingMediaConfiguration()
            : this(null, new IssuingMediaConfiguration(), null, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FormIssuingMediaConfiguration"/> class.
        /// </summary>
        public FormIssuingMediaConfiguration(ISecondaryWindowManager manager,
            IssuingMediaConfiguration issuingMediaConfig,
            OneToOneRelationStruct[] availableTrayPositions,
            OneToOneRelationStruct[] availableIssuingMedias)
        {
            // call to the Windoes Forms designer
            InitializeComponent();

            // Keeps the caller's reference so OnClosed can write the accepted values into that
            // same instance.
            _issuingMediaToUpdate = issuingMediaConfig;
            // The copy exists before the selectors are filled, so if setting SelectedObject below
            // raises SelectedObjectChanged, the handlers already have an object to write into.
            _localIssuingMedia = new IssuingMediaConfiguration();
            _localIssuingMedia.IssuingMedia = issuingMediaConfig.IssuingMedia;
            _localIssuingMedia.FeedPositions = issuingMediaConfig.FeedPositions;

            // Without a list of choices the selector gets a one-entry list holding the current
            // medium, so it can still show that value but offers nothing else.
            if (availableIssuingMedias != null)
            {
                oneToOneRelationIssuingMedia.FillValuesList(availableIssuingMedias);
                oneToOneRelationIssuingMedia.SelectedObject = issuingMediaConfig.IssuingMedia;
            }
            else
            {
                oneToOneRelationIssuingMedia.FillValuesList(new OneToOneRelationStruct[] { issuingMediaConfig.IssuingMedia });
                oneToOneRelationIssuingMedia.SelectedObject = issuingMediaConfig.IssuingMedia;
            }

            oneToOneRelationTrayPositions.FillValuesList(availableTrayPositions);
            oneToOneRelationTrayPositions.SelectedObject = issuingMediaConfig.FeedPositions;

            // The form's own Manager takes over the title, definition text, image and touch screen
            // setting of the given manager; with a null manager, as from the parameterless
            // constructor, these keep their defaults.
            if (manager != null)
            {
                Manager.DefinitionImage = manager.DefinitionImage;
                Manager.DefinitionText = manager.DefinitionText;
                Manager.TitleIcon = manager.TitleIcon;
                Manager.TitleText = manager.TitleText;
                Manager.UseTouchScreenExtension = manager.UseTouchScreenExtension;

                // Both selectors are registered only when touch screen support is on; Dispose
                // removes them again.
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(oneToOneRelationIssuingMedia);
                    TouchScreenExtension.Add(oneToOneRelationTrayPositions);
                }
            }

            // Skipped in the designer so the localization lookup runs only at run time; each label
            // then reads as the localized text followed by a colon.
            if (!DesignMode)
            {
                labelIssuingMedia.Text = FindMessage(LocalizationEnum.IssuingMedia) + LocalizedText.Colon;
                labelTrayPositions.Text = FindMessage(LocalizationEnum.TrayPosition) + LocalizedText.Colon;
            }
        }

        /// <summary>
        /// Raises the <see cref="ActionForm.Closed"/> event.
        /// </summary>
        protected override void OnClosed(System.EventArgs e)
        {
            base.OnClosed(e);

            // Any other result, such as Cancel, discards the edits because only the copy was
            // changed.
            if (DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                _issuingMediaToUpdate.FeedPositions = _localIssuingMedia.FeedPositions;
                _issuingMediaToUpdate.IssuingMedia = _localIssuingMedia.IssuingMedia;
            }
        }

        private void oneToOneRelationTrayPositions_SelectedObjectChanged(object sender, System.EventArgs e)
        {
            // A null selection is ignored, so the copy keeps the last non-null tray position.
            if (oneToOneRelationTrayPositions.SelectedObject != null)
            {
                _localIssuingMedia.FeedPositions = (OneToOneRelationStruct)oneToOneRelationTrayPositions.SelectedObject;
            }
        }

        private void oneToOneRelationIssuingMedia_SelectedObjectChanged(object sender, System.EventArgs e)
        {
            if (oneToOneRelationIssuingMedia.SelectedObject != null)
            {
                _localIssuingMedia.IssuingMedia = (OneToOneRelationStruct)oneToOneRelationIssuingMedia.SelectedObject;
            }
        }

        #region IDisposable Members

        /// <summary>
        /// Touch screen registrations and the components container are released only on explicit
        /// disposal; the Manager reference is cleared after the base class has disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing) TouchScreenExtension.Remove(oneToOneRelationIssuingMedia);
            if (disposing) TouchScreenExtension.Remove(oneToOneRelationTrayPositions);
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
            Manager = null;
        }
        #endregion //IDisposable Members
    }
}
