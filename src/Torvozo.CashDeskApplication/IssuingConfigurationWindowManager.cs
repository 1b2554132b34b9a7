/*
 * Backs the issuing configuration window: it loads an IssuingConfigurationView's printer,
 * intensity, feed-position and media settings into the inherited window properties and writes the
 * user's choices back. The constructor asks IssuingServiceManager for the printer types, chips,
 * feed positions and issuing media, wraps each list item in a OneToOneRelationStruct, and
 * preselects the entries that match the stored configuration. Whenever PrinterType changes,
 * OnPropertyChanged reloads the port list for the new type and picks a port.
 * IsIssuingConfigurationValid copies the window values into the view, has the service validate it
 * and rolls the view back on failure. The GetUpdated methods convert the current selections into
 * view objects for the caller.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using OneToOneRelationStruct = TorvoZo.Windows.Forms.OneToOneRelationStruct;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Class representing the <see cref="IssuingConfigurationWindow"/>.
    /// </summary>
    public class IssuingConfigurationWindowManager : Torvozo.CashDeskPresentationLayer.IssuingConfigurationWindowManager
    {
        #region constants

        /// <summary>
        /// Localization domain for this window's texts; FindMessage pairs it with a
        /// LocalizationEnum ordinal.
        /// </summary>
        private const int _cLocalizationDomain = 49;

        #endregion constants

        #region fields

        /// <summary>
        /// Loaded only when the main window layout is used; Dispose releases it together with the
        /// default icon and image.
        /// </summary>
        private Icon _applicationIcon;
        private Icon _defaultIcon;
        private Image _defaultImage;
        /// <summary>
        /// The view being edited: the constructor reads from it, and IsIssuingConfigurationValid
        /// and GetUpdatedIssuingConfigurationView write the window values back into this same
        /// instance. The parameterless constructor leaves it null.
        /// </summary>
        private readonly IssuingConfigurationView _issuingConfiguration;

        #endregion fields

        #region constructors

        /// <summary>
        /// Constructs a new instance of the <see cref="IssuingConfigurationWindowManager"/>.
        /// </summary>
        public IssuingConfigurationWindowManager()
            : this(null, false, null)
        {
        }

        /// <summary>
        /// Constructs a new instance of the <see cref="IssuingConfigurationWindowManager"/>.
        /// </summary>
        /// <param name="issuingConfiguration">The <see cref="IssuingConfigurationView"/> whose properties to edit.</param>
        /// <param name="setMainWindowLayout">If <c>true</c>, the corresponding window uses the main window layout.</param>
        /// <param name="additionalInfo">Some additional info displayed in the header of the corresponding window.</param>
        public IssuingConfigurationWindowManager(IssuingConfigurationView issuingConfiguration, bool setMainWindowLayout, string additionalInfo)
        {
            // Both resources are loaded in every case; the icon is shown only when the main window
            // layout is not used, while the image always serves as the definition image.
            _defaultIcon = ResourceAccessor.MyInstance.GetIcon(TorvoZo.Resources.CashDeskServices.Action.CodingUnitConfiguration);
            _defaultImage = ResourceAccessor.MyInstance.GetBitmap(TorvoZo.Resources.CashDeskServices.Action.CodingUnitConfiguration, 32, 32);

            ValidationView validation = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // When no touch-screen right is returned, the extension is enabled; otherwise the
            // right's Value decides.
            UseTouchScreenExtension = validation == null || validation.Value;

            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            DefinitionImage = _defaultImage;

            // With the main window layout, the title comes from the application and this window's
            // own title moves into the control header; otherwise the window keeps its own title
            // and the header starts empty.
            if (setMainWindowLayout)
            {
                _applicationIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();

                TitleIcon = _applicationIcon;
                TitleText = ApplicationServiceManager.MyInstance.GetApplicationTitle();
                ControlHeader = FindMessage(LocalizationEnum.TitleText);
            }
            else
            {
                TitleIcon = _defaultIcon;
                TitleText = FindMessage(LocalizationEnum.TitleText);
                ControlHeader = string.Empty;
            }

            _issuingConfiguration = issuingConfiguration;

            // Without a configuration to edit, none of the value properties or selection lists are
            // filled.
            if (_issuingConfiguration != null)
            {
                // The additional info joins the header: with the main layout it is appended to the
                // title text through the colon concatenation format; otherwise it replaces the
                // empty header.
                if (!String.IsNullOrEmpty(additionalInfo))
                {
                    if (setMainWindowLayout)
                    {
                        if (!String.IsNullOrEmpty(additionalInfo))
                        {
                            ControlHeader = String.Format(LocalizedText.StringConcatenationColon, ControlHeader, additionalInfo); ;
                        }
                    }
                    else
                    {
                        ControlHeader = additionalInfo;
                    }
                }

                UseLocalPrinter = _issuingConfiguration.UseLocalPrinter;
                PrinterServer = _issuingConfiguration.PrinterServer;
                KeycardPrintIntensity = _issuingConfiguration.KeycardPrintIntensity;
                KeycardEraseIntensity = _issuingConfiguration.KeycardEraseIntensity;
                BarcodePrintIntensity = _issuingConfiguration.BarcodePrintIntensity;
                TicketSoftEject = _issuingConfiguration.TicketSoftEject;
                ReadSerialNumberOnly = _issuingConfiguration.ReadSerialNumberOnly;
                EraseImprintBeforeIssuing = _issuingConfiguration.EraseImprintBeforeIssuing;
                BarcodeInfraredRead = _issuingConfiguration.BarcodeInfraredRead;
                BarcodeVerification = _issuingConfiguration.BarcodeVerification;
                // The two BatchPrintCutEnum types are distinct, so the value is cast across by its
                // underlying number; the reverse cast is made when the values are written back.
                BatchPrintCut = (Torvozo.CashDeskPresentationLayer.BatchPrintCutEnum)_issuingConfiguration.BatchPrintCut;

                ListItemView[] availablePrinterTypes = IssuingServiceManager.MyInstance.GetIssuingConfigurationPrinterTypes();

                if ((availablePrinterTypes != null) && (availablePrinterTypes.Length > 0))
                {
                    List<OneToOneRelationStruct> availablePrinterTypesRelation = new List<OneToOneRelationStruct>();
                    var selectedPrinterTypes = new OneToOneRelationStruct();

                    foreach (var item in availablePrinterTypes)
                    {
                        OneToOneRelationStruct availablePrinterType = new OneToOneRelationStruct(item);
                        availablePrinterTypesRelation.Add(availablePrinterType);

                        // The first item is selected while nothing is selected yet, and any later
                        // item whose Id equals the stored PrinterTypeId replaces it. For items a,
                        // b, c with a stored Id of b, a is picked first and b replaces it; with no
                        // match, a stays selected.
                        if (selectedPrinterTypes.RelatedObject == null || _issuingConfiguration.PrinterTypeId == item.Id)
                        {
                            selectedPrinterTypes = availablePrinterType;
                        }
                    }

                    AvailablePrinterTypes = availablePrinterTypesRelation.ToArray();
                    PrinterType = selectedPrinterTypes;
                }

                else
                {
                    // With no printer types, the list is cleared and the selection is reset to an
                    // empty relation.
                    AvailablePrinterTypes = null;
                    PrinterType = new OneToOneRelationStruct();
                }

                // The chip list depends on the configuration being edited; unlike the printer
                // types, no chip is preselected here.
                ListItemView[] availableChips = IssuingServiceManager.MyInstance.GetIssuingConfigurationChips(_issuingConfiguration);

                if (availableChips != null && availableChips.Length > 0)
                {
                    List<OneToOneRelationStruct> availableChipsRelation = new List<OneToOneRelationStruct>();

                    foreach (ListItemView item in availableChips)
                    {
                        OneToOneRelationStruct availableChipRelation = new OneToOneRelationStruct(item);
                        availableChipsRelation.Add(availableChipRelation);
                    }

                    AvailableChips = availableChipsRelation.ToArray();
                }

                else
                {
                    AvailableChips = null;
                }

                // Feed positions are fetched once here and reused below for the per-media tray
                // settings.
                ListItemView[] feedPositions = IssuingServiceManager.MyInstance.GetIssuingConfigurationFeedPositions(_issuingConfiguration);

                if (feedPositions != null && feedPositions.Length > 0)
                {
                    List<OneToOneRelationStruct> feedPositionsRelation = new List<OneToOneRelationStruct>(feedPositions.Length);
                    var selectedForKeycards = new OneToOneRelationStruct();
                    var selectedForBarcodes = new OneToOneRelationStruct();

                    foreach (ListItemView listItemView in feedPositions)
                    {
                        OneToOneRelationStruct feedPositionRelation = new OneToOneRelationStruct(listItemView);
                        feedPositionsRelation.Add(feedPositionRelation);

                        // The stored feed position is compared through its text form with each
                        // list item's Id; as with printer types, the first item is the fallback
                        // and a matching item replaces it. The keycard and barcode selections
                        // point at relation objects from this same list.
                        if (selectedForKeycards.RelatedObject == null || _issuingConfiguration.FeedPositionsForKeycards.ToString() == listItemView.Id)
                        {
                            selectedForKeycards = feedPositionRelation;
                        }

                        if (selectedForBarcodes.RelatedObject == null || _issuingConfiguration.FeedPositionsForBarcodes.ToString() == listItemView.Id)
                        {
                            selectedForBarcodes = feedPositionRelation;
                        }
                    }

                    AvailableFeedPositions = feedPositionsRelation.ToArray();
                    FeedPositionsForKeycards = selectedForKeycards;
                    FeedPositionsForBarcodes = selectedForBarcodes;
                }

                else
                {
                    AvailableFeedPositions = null;
                    FeedPositionsForKeycards = new OneToOneRelationStruct();
                    FeedPositionsForBarcodes = new OneToOneRelationStruct();
                }

                // Maps each issuing media Id to its relation object, so the tray and print
                // settings below point at the same instances that fill AvailableIssuingMedias. A
                // repeated Id keeps the last relation.
                var dict = new Dictionary<string, OneToOneRelationStruct>();
                
                ListItemView[] issuingMedias = IssuingServiceManager.MyInstance.GetAvailableIssuingMedias(_issuingConfiguration);
                
                if (issuingMedias != null && issuingMedias.Length > 0)
                {
                    List<OneToOneRelationStruct> mediaWayRelationList = new List<OneToOneRelationStruct>(issuingMedias.Length);

                    foreach (ListItemView listItemView in issuingMedias)
                    {
                        OneToOneRelationStruct mediaWayRelation = new OneToOneRelationStruct(listItemView);

                        dict[listItemView.Id] = mediaWayRelation;

                        mediaWayRelationList.Add(mediaWayRelation);
                    }

                    AvailableIssuingMedias = mediaWayRelationList.ToArray();
                }

                IssuingMediaConfigurationView[] issuingMediaConfigurations = _issuingConfiguration.IssuingMediaConfigurations;

                // Tray settings are built only when the configuration has media configurations and
                // both feed positions and issuing media are available; otherwise they are cleared.
                if (issuingMediaConfigurations != null && feedPositions != null && feedPositions.Length > 0 && issuingMedias != null && issuingMedias.Length > 0)
                {
                    var temp = new List<IssuingMediaConfiguration>(issuingMediaConfigurations.Length);

                    foreach (IssuingMediaConfigurationView mediaConfiguration in issuingMediaConfigurations)
                    {
                        // Each media configuration gets its own fresh relation objects for the
                        // feed positions, so its selection is not shared with the keycard and
                        // barcode selections or with other media.
                        var feedPositionsRelation = new List<OneToOneRelationStruct>(feedPositions.Length);
                        OneToOneRelationStruct selectedFeedPos = new OneToOneRelationStruct();

                        foreach (ListItemView listItemView in feedPositions)
                        {
                            OneToOneRelationStruct feedPositionRelation = new OneToOneRelationStruct(listItemView);
                            feedPositionsRelation.Add(feedPositionRelation);

                            // This follows the same rule as above: the first feed position is the
                            // fallback, and the one whose Id equals the media's stored feed
                            // positions text replaces it.
                            if ((selectedFeedPos.RelatedObject == null || mediaConfiguration.FeedPositions.ToString() == listItemView.Id))
                            {
                                selectedFeedPos = feedPositionRelation;
                            }
                        }

                        {
                            IssuingMediaConfiguration imTray = new IssuingMediaConfiguration();

                            // The media is taken from the Id map rather than rebuilt, so it is the
                            // same relation object offered in AvailableIssuingMedias.
                            imTray.IssuingMedia = dict[mediaConfiguration.Id];
                            imTray.FeedPositions = selectedFeedPos;

                            temp.Add(imTray);
                        }
                    }

                    // Holds one entry per stored media configuration, in the stored order.
                    IssuingMediaTrayConfigurations = temp.ToArray();
                }

                else
                {
                    IssuingMediaTrayConfigurations = null;
                }

                IssuingMediaPrintConfigurationView[] issuingPrintMedias = _issuingConfiguration.IssuingMediaPrintConfigurations;

                // Print settings need only the media list, not feed positions; each entry copies
                // the stored print and erase intensities and points at the shared media relation.
                if (issuingPrintMedias != null && issuingMedias != null && issuingMedias.Length > 0)
                {
                    var temp = new List<IssuingMediaPrintConfiguration>(issuingPrintMedias.Length);

                    foreach (IssuingMediaPrintConfigurationView printMedia in issuingPrintMedias)
                    {
                        var mediaPrint = new IssuingMediaPrintConfiguration
                        {
                            IssuingMedia = dict[printMedia.Id],
                            PrintIntensity = printMedia.PrintIntensity,
                            EraseIntensity = printMedia.EraseIntensity,
                        };

                        temp.Add(mediaPrint);
                    }

                    IssuingPrintMedias = temp.ToArray();
                }

                else
                {
                    IssuingPrintMedias = null;
                }
            }
        }
        #endregion constructors

        #region overrides
        /// <summary>
        /// Runs the base handling first; then, only for a PrinterType change, it rebuilds the port
        /// list and the printer type image.
        /// </summary>
        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            base.OnPropertyChanged(e);

            if (e.PropertyName == "PrinterType")
            {
                // A throwaway view carries the chosen printer type to the port lookup; with no
                // configuration, it uses the default settings level and is otherwise left as
                // constructed.
                var temp = new IssuingConfigurationView(_issuingConfiguration != null
                                                      ? _issuingConfiguration.Level
                                                      : default(SettingsLevelEnum));

                if (_issuingConfiguration != null)
                {
                    temp.KeycardPrintIntensity = _issuingConfiguration.KeycardPrintIntensity;
                    temp.KeycardEraseIntensity = _issuingConfiguration.KeycardEraseIntensity;
                    temp.BarcodePrintIntensity = _issuingConfiguration.BarcodePrintIntensity;
                    temp.TicketSoftEject = _issuingConfiguration.TicketSoftEject;
                    temp.ReadSerialNumberOnly = _issuingConfiguration.ReadSerialNumberOnly;
                    temp.BarcodeInfraredRead = _issuingConfiguration.BarcodeInfraredRead;
                    temp.BarcodeVerification = _issuingConfiguration.BarcodeVerification;
                    temp.BatchPrintCut = _issuingConfiguration.BatchPrintCut;
                    // Holds the newly selected printer type, not the stored one; an empty string
                    // is used when the selection is not a ListItemView.
                    temp.PrinterTypeId = PrinterType.RelatedObject is ListItemView ? ((ListItemView)PrinterType.RelatedObject).Id : string.Empty;
                }

                ListItemView[] availablePorts = IssuingServiceManager.MyInstance.GetIssuingConfigurationPrinterPorts(temp.PrinterTypeId);

                if (availablePorts != null && availablePorts.Length > 0)
                {
                    List<OneToOneRelationStruct> availablePrinterPortsRelation = new List<OneToOneRelationStruct>(availablePorts.Length);
                    var selectedPort = new OneToOneRelationStruct();

                    foreach (ListItemView listItemView in availablePorts)
                    {
                        // Port relations carry the item's StringRepresentation as their display
                        // text. A port whose Id equals the current selection's Id is remembered,
                        // so that choice is kept when it is also offered for the new printer type.
                        OneToOneRelationStruct availablePort = new OneToOneRelationStruct(listItemView, listItemView.StringRepresentation);
                        availablePrinterPortsRelation.Add(availablePort);

                        if (PrinterPort.RelatedObject is ListItemView && ((ListItemView)PrinterPort.RelatedObject).Id == listItemView.Id)
                        {
                            selectedPort = availablePort;
                        }
                    }

                    AvailablePrinterPorts = availablePrinterPortsRelation.ToArray();

                    // If the current port is also offered for the new type, it is kept. Otherwise,
                    // with no port selected, the first port is taken, and the loop goes on to
                    // replace it with the port whose Id equals the stored PrinterPortId, stopping
                    // there. With a port already selected, only that stored Id can replace it.
                    if (selectedPort.RelatedObject != null)
                    {
                        PrinterPort = selectedPort;
                    }

                    else if (AvailablePrinterPorts != null && AvailablePrinterPorts.Length > 0)
                    {
                        foreach (OneToOneRelationStruct availablePrinterPort in AvailablePrinterPorts)
                        {
                            if (PrinterPort.RelatedObject == null)
                            {
                                PrinterPort = availablePrinterPort;
                            }

                            else
                            {
                                if (availablePrinterPort.RelatedObject is ListItemView && ((ListItemView)availablePrinterPort.RelatedObject).Id == _issuingConfiguration.PrinterPortId)
                                {
                                    PrinterPort = availablePrinterPort;
                                    break;
                                }
                            }
                        }
                    }
                }

                else
                {
                    // When there are no ports for this printer type, both the list and the
                    // selection are cleared.
                    AvailablePrinterPorts = null;
                    PrinterPort = new OneToOneRelationStruct();
                }

                // The printer type image follows the selected type; it is cleared when the type
                // has no image or the selection is not a BaseView.
                if (PrinterType.RelatedObject is BaseView && ((BaseView)PrinterType.RelatedObject).Image != null)
                {
                    PrinterTypeImage = ((BaseView)PrinterType.RelatedObject).Image;
                }

                else
                {
                    PrinterTypeImage = null;
                }
            }
        }

        /// <summary>
        /// Only managed disposal releases the icons and the image; base.Dispose runs in every case.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_applicationIcon != null)
                {
                    _applicationIcon.Dispose();
                }
                
                if (_defaultIcon != null)
                {
                    _defaultIcon.Dispose();
                }

                if (_defaultImage != null)
                {
                    _defaultImage.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #endregion overrides

        #region methods

        /// <summary>
        /// Returns a localized string for the given <see cref="LocalizationEnum"/>.
        /// </summary>
        /// <param name="localizationNumber">The localization number whose string to return.</param>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // The enum ordinal is the message number, so DefinitionText reads message 1 of domain
            // 49.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Updates the <see cref="IssuingConfigurationView"/> with the given values and checks if the <see cref="IssuingConfigurationView"/> is valid.
        /// </summary>
        /// <returns><c>IssuingConfigurationValidityEnum.IsValid</c> whether or not the <see cref="IssuingConfigurationView"/> is valid.</returns>
        public override IssuingConfigurationValidityEnum IsIssuingConfigurationValid()
        {
            // The old cursor is saved so it can be restored on every return path, including around
            // the message box.
            Cursor oldCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // Snapshot of every public instance property of the view, taken before any window
            // values are written, so that a failed validation can put the view back as it was.
            var propValues = new Dictionary<PropertyInfo, object>();
            PropertyInfo[] propInfos = _issuingConfiguration.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public);

            if (propInfos != null && propInfos.Length > 0)
            {
                foreach (PropertyInfo propInfo in propInfos)
                {
                    propValues[propInfo] = propInfo.GetValue(_issuingConfiguration, null);
                }
            }


            // Window values are written into the edited view itself, because the service validates
            // that instance. Absent printer type or port selections become empty strings.
            _issuingConfiguration.UseLocalPrinter = UseLocalPrinter;

            if (PrinterType.RelatedObject is ListItemView)
            {
                _issuingConfiguration.PrinterTypeId = ((ListItemView)PrinterType.RelatedObject).Id;
            }

            else
            {
                _issuingConfiguration.PrinterTypeId = string.Empty;
            }

            if (PrinterPort.RelatedObject is ListItemView)
            {
                _issuingConfiguration.PrinterPortId = ((ListItemView)PrinterPort.RelatedObject).Id;
            }

            else
            {
                _issuingConfiguration.PrinterPortId = string.Empty;
            }

            _issuingConfiguration.PrinterServer = PrinterServer;
            _issuingConfiguration.KeycardPrintIntensity = KeycardPrintIntensity;
            _issuingConfiguration.KeycardEraseIntensity = KeycardEraseIntensity;
            _issuingConfiguration.BarcodePrintIntensity = BarcodePrintIntensity;
            _issuingConfiguration.TicketSoftEject = TicketSoftEject;
            _issuingConfiguration.ReadSerialNumberOnly = ReadSerialNumberOnly;
            _issuingConfiguration.EraseImprintBeforeIssuing = EraseImprintBeforeIssuing;
            _issuingConfiguration.BarcodeInfraredRead = BarcodeInfraredRead;
            _issuingConfiguration.BarcodeVerification = BarcodeVerification;
            _issuingConfiguration.BatchPrintCut = (Torvozo.CashDeskServices.BatchPrintCutEnum)BatchPrintCut;
            // GetFeedPositionFrom turns the selected list items back into flag values.
            _issuingConfiguration.FeedPositionsForBarcodes = GetFeedPositionFrom(FeedPositionsForBarcodes.RelatedObject);
            _issuingConfiguration.FeedPositionsForKeycards = GetFeedPositionFrom(FeedPositionsForKeycards.RelatedObject);


            // The service decides validity; this method only reacts to the returned value and
            // message.
            IssuingConfigurationValidationView validationView = IssuingServiceManager.MyInstance.ValidateIssuingConfiguration(_issuingConfiguration);

            // A null validation result is treated as valid and skips the rollback.
            if (validationView != null && validationView.Value != IssuingConfigurationValidationValueEnum.IsValid)
            {
                // Only writable properties are restored from the snapshot; read-only ones are left
                // unchanged.
                if (propInfos != null && propInfos.Length > 0)
                {
                    foreach (PropertyInfo propInfo in propInfos)
                    {
                        if (propInfo.CanWrite)
                        {
                            propInfo.SetValue(_issuingConfiguration, propValues[propInfo], null);
                        }
                    }
                }

                // After a failed validation, the window result is set to Cancel. A non-empty
                // service message is then shown as a stop box with an OK button.
                DialogResult = DialogResult.Cancel;

                if (!string.IsNullOrEmpty(validationView.Message))
                {
                    StandardMessageBoxEventArgs messageBoxEventArgs = HelperClass.GetStandardMessageBoxEventArgs(validationView.Message, string.Empty);
                    messageBoxEventArgs.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Stop;
                    messageBoxEventArgs.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.OK;

                    // The cursor is reset to the default while the message box is open and
                    // restored afterwards.
                    Cursor = Cursors.Default;
                    PresentationLayerHelper.ShowStandardMessageBox(this, messageBoxEventArgs);
                    Cursor = oldCursor;
                }

                Cursor = oldCursor;

                // Each failing validation value is translated into the window's own validity enum
                // member of the same name.
                switch (validationView.Value)
                {
                    case IssuingConfigurationValidationValueEnum.IsProvidedPortWrong:
                        return IssuingConfigurationValidityEnum.IsProvidedPortWrong;

                    case IssuingConfigurationValidationValueEnum.IsProvidedPrinterWrong:
                        return IssuingConfigurationValidityEnum.IsProvidedPrinterWrong;

                    case IssuingConfigurationValidationValueEnum.IsProvidedServerWrong:
                        return IssuingConfigurationValidityEnum.IsProvidedServerWrong;

                    case IssuingConfigurationValidationValueEnum.NoPortProvided:
                        return IssuingConfigurationValidityEnum.NoPortProvided;

                    case IssuingConfigurationValidationValueEnum.NoPrinterProvided:
                        return IssuingConfigurationValidityEnum.NoPrinterProvided;
                }
            }

            // Failure paths restore the cursor before the switch, so this restore covers the
            // valid path.
            Cursor = oldCursor;
            return IssuingConfigurationValidityEnum.IsValid;
        }

        /// <summary>
        /// Retrieves the current <see cref="IssuingConfigurationView"/>.
        /// </summary>
        public IssuingConfigurationView GetUpdatedIssuingConfigurationView()
        {
            // Writes the printer, intensity, option and feed-position values into the edited view
            // and returns it; with no view, null is returned. Missing type or port selections
            // become null here, whereas IsIssuingConfigurationValid writes empty strings.
            if (_issuingConfiguration != null)
            {
                _issuingConfiguration.PrinterTypeId = PrinterType.RelatedObject is ListItemView ? ((ListItemView)PrinterType.RelatedObject).Id : null;
                _issuingConfiguration.PrinterPortId = PrinterPort.RelatedObject is ListItemView ? ((ListItemView)PrinterPort.RelatedObject).Id : null;
                _issuingConfiguration.KeycardPrintIntensity = KeycardPrintIntensity;
                _issuingConfiguration.KeycardEraseIntensity = KeycardEraseIntensity;
                _issuingConfiguration.BarcodePrintIntensity = BarcodePrintIntensity;
                _issuingConfiguration.TicketSoftEject = TicketSoftEject;
                _issuingConfiguration.ReadSerialNumberOnly = ReadSerialNumberOnly;
                _issuingConfiguration.EraseImprintBeforeIssuing = EraseImprintBeforeIssuing;
                _issuingConfiguration.BarcodeInfraredRead = BarcodeInfraredRead;
                _issuingConfiguration.BarcodeVerification = BarcodeVerification;
                _issuingConfiguration.BatchPrintCut = (Torvozo.CashDeskServices.BatchPrintCutEnum)BatchPrintCut;
                _issuingConfiguration.FeedPositionsForKeycards = GetFeedPositionFrom(FeedPositionsForKeycards.RelatedObject);
                _issuingConfiguration.FeedPositionsForBarcodes = GetFeedPositionFrom(FeedPositionsForBarcodes.RelatedObject);
            }

            return _issuingConfiguration;
        }

        /// <summary>
        /// Converts every tray setting into an IssuingMediaConfigurationView, in the same order;
        /// returns null when no tray settings exist.
        /// </summary>
        public IssuingMediaConfigurationView[] GetUpdatedIssuingMediaConfigurations()
        {
            if (IssuingMediaTrayConfigurations == null)
            {
                return null;
            }

            var temp = new List<IssuingMediaConfigurationView>(IssuingMediaTrayConfigurations.Length);

            foreach (IssuingMediaConfiguration imConfiguration in IssuingMediaTrayConfigurations)
            {
                // An entry whose media is not a ListItemView is added as null, so the result keeps
                // the length of IssuingMediaTrayConfigurations.
                temp.Add(GetIssuingMediaViewFrom(imConfiguration));
            }

            return temp.ToArray();
        }

        /// <summary>
        /// Builds the view from the media item's Id and StringRepresentation and converts the
        /// selected feed position through GetFeedPositionFrom. Returns null for a missing entry or
        /// for a media that is not a ListItemView.
        /// </summary>
        private IssuingMediaConfigurationView GetIssuingMediaViewFrom(IssuingMediaConfiguration issuingMediaConfig)
        {
            if (issuingMediaConfig == null || !(issuingMediaConfig.IssuingMedia.RelatedObject is ListItemView))
            {
                return null;
            }

            var media = (ListItemView)issuingMediaConfig.IssuingMedia.RelatedObject;

            var result = new IssuingMediaConfigurationView(media.Id, media.StringRepresentation)
            {
                FeedPositions = GetFeedPositionFrom(issuingMediaConfig.FeedPositions.RelatedObject),
            };

            return result;
        }

        /// <summary>
        /// Turns a feed-position list item into a FeedPositionEnum value by splitting its Id at
        /// commas, parsing each part and combining the parts with a bitwise OR. An Id with two
        /// parsable names yields both flags together. A non-ListItemView, or any part that fails to
        /// parse, yields the default value.
        /// </summary>
        private FeedPositionEnum GetFeedPositionFrom(object obj)
        {
            if (!(obj is ListItemView))
            {
                return default(FeedPositionEnum);
            }

            var result = default(FeedPositionEnum);

            foreach (string s in ((ListItemView)obj).Id.Split(','))
            {
                FeedPositionEnum singlePosition;

                if (!EnumHelper.EnumTryParse(s, out singlePosition))
                {
                    return default(FeedPositionEnum);
                }

                result = result | singlePosition;
            }

            return result;
        }
        
        /// <summary>
        /// Converts each print setting into an IssuingMediaPrintConfigurationView, in the same
        /// order. Returns null when no print settings exist; entries without a ListItemView media
        /// become null.
        /// </summary>
        public IssuingMediaPrintConfigurationView[] GetUpdatedIssuingPrintMediaConfigurations()
        {
            if (IssuingPrintMedias == null)
            {
                return null;
            }

            var temp = new List<IssuingMediaPrintConfigurationView>(IssuingPrintMedias.Length);

            foreach (IssuingMediaPrintConfiguration imConfiguration in IssuingPrintMedias)
            {
                temp.Add(GetIssuingMediaPrintViewFrom(imConfiguration));
            }

            return temp.ToArray();
        }

        /// <summary>
        /// Copies the media's Id and StringRepresentation and the print and erase intensities into
        /// a new view.
        /// </summary>
        private IssuingMediaPrintConfigurationView GetIssuingMediaPrintViewFrom(IssuingMediaPrintConfiguration issuingMediaConfig)
        {
            if (issuingMediaConfig == null || !(issuingMediaConfig.IssuingMedia.RelatedObject is ListItemView))
            {
                return null;
            }

            var media = (ListItemView)issuingMediaConfig.IssuingMedia.RelatedObject;

            var result = new IssuingMediaPrintConfigurationView(media.Id, media.StringRepresentation)
            {
                PrintIntensity = issuingMediaConfig.PrintIntensity,
                EraseIntensity = issuingMediaConfig.EraseIntensity,
            };

            return result;
        }
        #endregion methods

        #region LocalizationEnum

        /// <summary>
        /// Member ordinals are the message numbers read by FindMessage, so reordering the members
        /// changes which texts are shown.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText,
            DefinitionText,
        }

        #endregion LocalizationEnum
    }
}
