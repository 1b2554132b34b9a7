/*
 * Lets the user pick an issuing medium and set print and erase intensity percentages for an
 * IssuingMediaPrintConfiguration. Edits go into a private copy, so the caller's object changes
 * only when the dialog ends with OK. The constructor copies the three values into
 * _localIssuingMedia, fills the media selector and positions both track bars. The ValueChanged
 * handlers copy each track bar value into the copy and show it as a percentage, the selection
 * handler stores non-null media picks, and OnClosed writes the copy back when DialogResult is OK.
 */
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// class to edit an issuing media print configuration
    /// </summary>
    internal partial class FormIssuingMediaPrintConfiguration : SecondaryWindowForm
    {
        /// <summary>
        /// Domain number for this form's texts; FindMessage pairs it with a LocalizationEnum value.
        /// </summary>
        private const int _cLocalizationDomain = 37;

        /// <summary>
        /// Ordinals are the lookup keys: IssuingMedia 0, groupBoxHeating 1, PrintIntensity 2,
        /// EraseIntensity 3, so reordering or inserting members changes which text each control
        /// gets.
        /// </summary>
        private enum LocalizationEnum
        {
            IssuingMedia,
            groupBoxHeating,
            PrintIntensity,
            EraseIntensity
        }

        /// <summary>
        /// Local issuing media to edit without changing the original instance
        /// </summary>
        private IssuingMediaPrintConfiguration _localIssuingMedia;

        /// <summary>
        /// issuing media object to edit
        /// </summary>
        private IssuingMediaPrintConfiguration _issuingMediaToUpdate;

        /// <summary>
        /// Finds a message from the database with a locKeyId
        /// </summary>
        /// <param name="localizationNumber">locKeyId of the message</param>
        /// <returns>the resulting message</returns>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The enum is cast to its integer, e.g. EraseIntensity gives key 3 in domain 37.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                _cLocalizationDomain,
                (int)localizationNumber);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FormIssuingMediaPrintConfiguration"/> class.
        /// </summary>
        public FormIssuingMediaPrintConfiguration()
            : this(null, new IssuingMediaPrintConfiguration(), null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FormIssuingMediaPrintConfiguration"/> class.
        /// </summary>
        public FormIssuingMediaPrintConfiguration(ISecondaryWindowManager manager,
            IssuingMediaPrintConfiguration issuingMediaConfig,
            OneToOneRelationStruct[] availableIssuingMedias)
        {
            // call to the Windoes Forms designer
            InitializeComponent();

            _issuingMediaToUpdate = issuingMediaConfig;
            // A new IssuingMediaPrintConfiguration starts with both intensities at 100, and the
            // next lines overwrite them with the caller's values. The copy is created before the
            // controls are set, so any change events those settings raise have a target.
            _localIssuingMedia = new IssuingMediaPrintConfiguration();
            _localIssuingMedia.IssuingMedia = issuingMediaConfig.IssuingMedia;
            _localIssuingMedia.PrintIntensity = issuingMediaConfig.PrintIntensity;
            _localIssuingMedia.EraseIntensity = issuingMediaConfig.EraseIntensity;

            // Without a list of choices the selector gets a one-entry list holding the current
            // medium, so it shows that value and offers nothing else.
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

            // The track bars accept 50 to 150, and a value outside that range makes the TrackBar
            // setter throw ArgumentOutOfRangeException. ValueChanged fires only when the value
            // differs from the designer default of 100, e.g. 120 sets labelMaxPrint to "120 %",
            // while 100 leaves the designer text "100 %", which already matches.
            trackBarPrintIntensity.Value = issuingMediaConfig.PrintIntensity;
            trackBarEraseIntensity.Value = issuingMediaConfig.EraseIntensity;

            // The form's own Manager takes over the title, definition text, image and touch screen
            // setting of the given manager; a null manager leaves the defaults.
            if (manager != null)
            {
                Manager.DefinitionImage = manager.DefinitionImage;
                Manager.DefinitionText = manager.DefinitionText;
                Manager.TitleIcon = manager.TitleIcon;
                Manager.TitleText = manager.TitleText;
                Manager.UseTouchScreenExtension = manager.UseTouchScreenExtension;

                // Only the media selector is registered for touch screen use; the track bars are
                // not.
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(oneToOneRelationIssuingMedia);
                }
            }

            // Localized texts are looked up only at run time; the three labels get a trailing
            // colon, the group box caption does not.
            if (!DesignMode)
            {
                labelIssuingMedia.Text = FindMessage(LocalizationEnum.IssuingMedia) + LocalizedText.Colon;
                labelPrintIntensity.Text = FindMessage(LocalizationEnum.PrintIntensity) + LocalizedText.Colon;
                labelEraseIntensity.Text = FindMessage(LocalizationEnum.EraseIntensity) + LocalizedText.Colon;
                groupBoxHeating.Text = FindMessage(LocalizationEnum.groupBoxHeating);
            }
        }

        /// <summary>
        /// Raises the <see cref="ActionForm.Closed"/> event.
        /// </summary>
        protected override void OnClosed(System.EventArgs e)
        {
            base.OnClosed(e);

            // Any other result discards the edits, because the handlers only ever changed the
            // copy.
            if (DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                _issuingMediaToUpdate.IssuingMedia = _localIssuingMedia.IssuingMedia;
                _issuingMediaToUpdate.PrintIntensity = _localIssuingMedia.PrintIntensity;
                _issuingMediaToUpdate.EraseIntensity = _localIssuingMedia.EraseIntensity;
            }
        }

        /// <summary>
        /// Keeps the copy in step with the slider and shows the value as a percentage, e.g. 80
        /// becomes "80 %".
        /// </summary>
        private void trackBarPrintIntensity_ValueChanged(object sender, System.EventArgs e)
        {
            _localIssuingMedia.PrintIntensity = trackBarPrintIntensity.Value;
            labelMaxPrint.Text = trackBarPrintIntensity.Value + " %";
        }

        private void trackBarEraseIntensity_ValueChanged(object sender, System.EventArgs e)
        {
            _localIssuingMedia.EraseIntensity = trackBarEraseIntensity.Value;
            labelMaxErase.Text = trackBarEraseIntensity.Value + " %";
        }

        /// <summary>
        /// A null selection is ignored, so the copy keeps the last non-null medium.
        /// </summary>
        private void oneToOneRelationIssuingMedia_SelectedObjectChanged(object sender, System.EventArgs e)
        {
            if (oneToOneRelationIssuingMedia.SelectedObject != null)
            {
                _localIssuingMedia.IssuingMedia = (OneToOneRelationStruct)oneToOneRelationIssuingMedia.SelectedObject;
            }
        }

        #region IDisposable Members

        /// <summary>
        /// The touch screen registration and the components container are released only on explicit
        /// disposal; the Manager reference is cleared after the base class has disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing) TouchScreenExtension.Remove(oneToOneRelationIssuingMedia);
            if (disposing && components != null) components.Dispose();
            base.Dispose(disposing);
            Manager = null;
        }
        #endregion //IDisposable Members
    }
}
