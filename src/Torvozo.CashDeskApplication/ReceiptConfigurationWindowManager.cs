/*
 * Edits how a cash desk prints receipts: a comment, a list of receipts printed automatically, a
 * list printed on demand, and a default model for new entries. The service holds each receipt as a
 * ReceiptView whose printer, template, context and capture modes are ListItemView objects. The
 * window instead works with ReceiptItemConfiguration entries that point at OneToOneRelationStruct
 * items of five choice lists. GetStructInList maps service to window by matching ids, and
 * GetReceiptViewFrom maps back by reading each item's RelatedObject. IsReceiptConfigurationValid
 * writes the converted lists into the shared view, validates it through the receipt service and
 * restores the view's earlier property values on rejection.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    public class ReceiptConfigurationWindowManager : CashDeskPresentationLayer.ReceiptConfigurationWindowManager
    {
        #region Constructors

        public ReceiptConfigurationWindowManager()
            : this(null, null)
        {
        }

        public ReceiptConfigurationWindowManager(ReceiptConfigurationView receiptConfigurationView, string additionalInfo)
        {
            // As in the other cash-desk windows here, a null touch-screen right enables the touch
            // extension.
            var validationView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();

            UseTouchScreenExtension = validationView == null || validationView.Value;
            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            ControlHeader = string.Empty;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            DefinitionImage = _defaultImage;

            _receiptConfiguration = receiptConfigurationView;
            if (_receiptConfiguration != null)
            {
                if (!string.IsNullOrEmpty(additionalInfo))
                {
                    ControlHeader = additionalInfo;
                }

                // The five choice lists must be loaded before any receipt is converted below,
                // because GetStructInList looks entries up in them; converting earlier would turn
                // every choice into the empty placeholder.
                AvailablePrinters = HelperClass.ConvertToOneToOneRelationStructs(ReceiptConfigurationServiceManager.MyInstance.GetAvailablePrinters());
                AvailableContexts = HelperClass.ConvertToOneToOneRelationStructs(ReceiptConfigurationServiceManager.MyInstance.GetAvailableContexts());
                AvailableTemplates = HelperClass.ConvertToOneToOneRelationStructs(ReceiptConfigurationServiceManager.MyInstance.GetAvailableTemplates());
                AvailableAddresseeCaptureModes = HelperClass.ConvertToOneToOneRelationStructs(ReceiptConfigurationServiceManager.MyInstance.GetAvailableAddresseeCaptureModes());
                AvailableCommentCaptureModes = HelperClass.ConvertToOneToOneRelationStructs(ReceiptConfigurationServiceManager.MyInstance.GetAvailableCommentCaptureModes());

                Comment = _receiptConfiguration.Comment;

                // Each receipt list is replaced only when the view has at least one receipt; for a
                // null or empty array the window's list stays at whatever the base class holds.
                var cashDeskAutomaticReceipts = _receiptConfiguration.AutomaticReceipts;
                if (cashDeskAutomaticReceipts != null && cashDeskAutomaticReceipts.Length > 0)
                {
                    List<ReceiptItemConfiguration> configs = new List<ReceiptItemConfiguration>();
                    foreach (var cashDeskAutomaticReceipt in cashDeskAutomaticReceipts)
                    {
                        configs.Add(GetReceiptItemConfigurationFrom(cashDeskAutomaticReceipt));
                    }
                    AutomaticConfigurations = configs.ToArray();
                }

                var cashDeskOnDemandReceipts = _receiptConfiguration.OnDemandReceipts;
                if (cashDeskOnDemandReceipts != null && cashDeskOnDemandReceipts.Length > 0)
                {
                    List<ReceiptItemConfiguration> configs = new List<ReceiptItemConfiguration>();
                    foreach (var cashDeskOnDemandReceipt in cashDeskOnDemandReceipts)
                    {
                        configs.Add(GetReceiptItemConfigurationFrom(cashDeskOnDemandReceipt));
                    }
                    OnDemandConfigurations = configs.ToArray();
                }

                // The service's default receipt, not one from the view, seeds ConfigurationModel.
                // Its choices are matched against the lists just loaded, and no model is set when
                // the service returns null.
                var defaultReceipt = ReceiptConfigurationServiceManager.MyInstance.GetDefaultReceipt();
                if (defaultReceipt != null)
                {
                    ReceiptItemConfiguration receiptItemConfiguration = new ReceiptItemConfiguration
                    {
                        ShowPreview = defaultReceipt.ShowPreview,
                        NumberOfCopies = defaultReceipt.NumberOfCopies,
                        Printer = GetStructInList(defaultReceipt.Printer, AvailablePrinters),
                        Template = GetStructInList(defaultReceipt.Template, AvailableTemplates),
                        Context = GetStructInList(defaultReceipt.Context, AvailableContexts),
                        AddresseeCaptureMode =
                            GetStructInList(defaultReceipt.AddresseeCaptureMode, AvailableAddresseeCaptureModes),
                        CommentCaptureMode = GetStructInList(defaultReceipt.CommentCaptureMode, AvailableCommentCaptureModes)
                    };
                    ConfigurationModel = receiptItemConfiguration;
                }
            }

            DialogResult = DialogResult.Cancel;
        }

        #endregion

        #region Protected Methods

        /// <summary>
        /// Entry numbers in localization domain 57 start at 0 for this window.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText = 0,
            DefinitionText = 1
        }

        private readonly Icon _defaultIcon = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.Transaction-Configuration");
        private readonly Image _defaultImage = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.Transaction-Configuration", 32, 32);
        private readonly ReceiptConfigurationView _receiptConfiguration;
        private const int _cLocalizationDomain = 57;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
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

        /// <summary>
        /// Converts the window's on-demand entries back to ReceiptView objects. Like
        /// GetAutomaticConfigurations, it returns null when the list is null and builds new objects
        /// on each call.
        /// </summary>
        internal ReceiptView[] GetOnDemandConfigurations()
        {
            return ConvertToReceiptViews(OnDemandConfigurations);
        }

        public ReceiptView[] GetAutomaticConfigurations()
        {
            return ConvertToReceiptViews(AutomaticConfigurations);
        }

        /// <summary>
        /// Expects a view given at construction. Every public instance property of the view is
        /// saved to _oldValues before the three assignments below, which is what lets the failure
        /// branch undo them.
        /// </summary>
        public override ReceiptConfigurationValidityEnum IsReceiptConfigurationValid()
        {
            var cursor = Cursor;
            Cursor = Cursors.WaitCursor;

            Dictionary<System.Reflection.PropertyInfo, object> _oldValues = new Dictionary<System.Reflection.PropertyInfo, object>();

            var properties = _receiptConfiguration.GetType().GetProperties(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public);
            if (properties!=null && properties.Length > 0)
            {
                foreach (var property in properties)
                {
                    _oldValues[property] = property.GetValue(_receiptConfiguration, null); // retrieves the value
                }
            }

            _receiptConfiguration.AutomaticReceipts = GetAutomaticConfigurations();
            _receiptConfiguration.OnDemandReceipts = GetOnDemandConfigurations();
            _receiptConfiguration.Comment = Comment;

            // A null result from the service counts as success, and the new values stay in the
            // view.
            var validation = ReceiptConfigurationServiceManager.MyInstance.ValidateReceiptConfiguration(_receiptConfiguration);
            if (validation != null && validation.Value != ReceiptConfigurationValidationValueEnum.Valid)
            {
                // Restores each writable property to its captured value. The captured arrays are
                // the ones held before the assignments, so the old receipt lists come back, not
                // the converted ones.
                if (properties != null && properties.Length > 0)
                {
                    foreach (var property in properties)
                    {
                        if (property.CanWrite)
                        {
                            property.SetValue(_receiptConfiguration, _oldValues[property], null);
                        }
                    }
                }

                DialogResult = DialogResult.Cancel;
                // The message is raised for every rejection, whether or not the service supplied
                // text, using the window title as caption.
                OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(validation.Message, TitleText, StandardMessageBoxButtons.OK,StandardMessageBoxIcon.ExclamationMark));

                Cursor = cursor;

                // Failure values without a case here fall through and Valid is returned.
                switch (validation.Value)
                {
                    case ReceiptConfigurationValidationValueEnum.InvalidValues:
                        return ReceiptConfigurationValidityEnum.InvalidValues;
                    case ReceiptConfigurationValidationValueEnum.ConfigurationModificationRefused:
                        return ReceiptConfigurationValidityEnum.ConfigurationModificationRefused;
                    case ReceiptConfigurationValidationValueEnum.ShiftManagingModificationRefused:
                        return ReceiptConfigurationValidityEnum.ShiftManagingModificationRefused;
                }
            }

            Cursor = cursor;
            return ReceiptConfigurationValidityEnum.Valid;
        }

        /// <summary>
        /// Returns the first list entry whose RelatedObject is a ListItemView with the same Id as
        /// item. Example: a printer list with entries for ids 4 and 7 and an item with id 7 yields
        /// the second entry. A null list, a null item or no match yields a new placeholder with a
        /// null related object and empty text, never null. Every RelatedObject must be a
        /// ListItemView or null, since any other type makes the cast throw.
        /// </summary>
        private OneToOneRelationStruct GetStructInList(ListItemView item, OneToOneRelationStruct[] list)
        {
            if (list != null && item != null)
            {
                foreach (var oneToOneRelationStruct in list)
                {
                    var listItemView = (ListItemView) oneToOneRelationStruct.RelatedObject;
                    if (listItemView != null && listItemView.Id == item.Id)
                    {
                        return oneToOneRelationStruct;
                    }
                }
            }
            return new OneToOneRelationStruct(null, string.Empty);
        }

        /// <summary>
        /// Maps each entry with GetReceiptViewFrom, keeping order and count; null entries become
        /// null elements, and a null array gives null rather than an empty one.
        /// </summary>
        private ReceiptView[] ConvertToReceiptViews(ReceiptItemConfiguration[] configs)
        {
            if (configs == null)
            {
                return null;
            }

            List<ReceiptView> receiptViews = new List<ReceiptView>();
            foreach (var autConfig in configs)
            {
                receiptViews.Add(GetReceiptViewFrom(autConfig));
            }
            return receiptViews.ToArray();
        }

        /// <summary>
        /// Reads the ListItemView back out of each selected item. A placeholder from
        /// GetStructInList turns into a null field here, so a choice that matched nothing is stored
        /// as null. A null config gives null.
        /// </summary>
        private ReceiptView GetReceiptViewFrom(ReceiptItemConfiguration config)
        {
            ReceiptView receiptView = null;
            if (config != null)
            {
                receiptView = new ReceiptView
                              {
                                  Context = (ListItemView) config.Context.RelatedObject, 
                                  Printer=(ListItemView) config.Printer.RelatedObject,
                                  Template = (ListItemView)config.Template.RelatedObject,
                                  AddresseeCaptureMode = (ListItemView) config.AddresseeCaptureMode.RelatedObject,
                                  CommentCaptureMode = (ListItemView) config.CommentCaptureMode.RelatedObject,
                                  ShowPreview = config.ShowPreview,
                                  NumberOfCopies = config.NumberOfCopies
                              };
            }
            return receiptView;
        }

        /// <summary>
        /// Inverse of GetReceiptViewFrom: each ListItemView is matched to an entry of the
        /// corresponding Available list, so a choice the service no longer offers becomes the empty
        /// placeholder. A null receipt gives null.
        /// </summary>
        private ReceiptItemConfiguration GetReceiptItemConfigurationFrom(ReceiptView config)
        {
            ReceiptItemConfiguration receiptItemConfig = null;
            if (config != null)
            {
                receiptItemConfig = new ReceiptItemConfiguration();
                receiptItemConfig.Context = GetStructInList(config.Context, AvailableContexts);
                receiptItemConfig.Template=GetStructInList(config.Template,AvailableTemplates);
                receiptItemConfig.Printer=GetStructInList(config.Printer,AvailablePrinters);
                receiptItemConfig.AddresseeCaptureMode=GetStructInList(config.AddresseeCaptureMode,AvailableAddresseeCaptureModes);
                receiptItemConfig.CommentCaptureMode=GetStructInList(config.CommentCaptureMode,AvailableCommentCaptureModes);
                receiptItemConfig.NumberOfCopies = config.NumberOfCopies;
                receiptItemConfig.ShowPreview = config.ShowPreview;
            }
            return receiptItemConfig;
        }

        #endregion Protected Methods
    }
}
