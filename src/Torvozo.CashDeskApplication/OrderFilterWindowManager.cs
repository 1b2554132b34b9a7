/*
 * Edits the order attribute of a filter through the first drop-down list of the generic window.
 * The constructor sets texts, images and touch-screen mode, then fetches the filter's attribute
 * types for the current login and shift and hands them to UpdateControls, which fills the list,
 * preselects the default entry and records the type. OnPropertyChanged sends each new selection to
 * the service and passes any returned types through UpdateControls again. Attributes gives the
 * current selection once the type has been recorded.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

using Torvozo.Services;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;

using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using FilterView = Torvozo.CashDeskServices.FilterView;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Window manager for the filter on orders.
    /// </summary>
    public class OrderFilterWindowManager : GenericWindowManager
    {
        #region Fields 
        /// <summary>
        /// Domain number for all localized-text lookups here; LocalizationEnum provides the message
        /// numbers inside it.
        /// </summary>
        private const int _cLocalizationDomain = 20;
        /// <summary>
        /// Id compared with the service's attribute types and written into the AttributeView sent
        /// back, so it must equal the service's id.
        /// </summary>
        private const string _cOrderId = "Order";

        private Context _context;
        private FilterView _filter;

        /// <summary>
        /// Casts the enum value to int and uses it as the message number in the domain above.
        /// </summary>
        static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Filter icon and 32x32 bitmap, loaded per instance, shown as title icon and definition
        /// image, and released in Dispose.
        /// </summary>
        private Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Filter");
        private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 32, 32);
        /// <summary>
        /// Last attribute type received per id; entries are only added or overwritten, so the order
        /// type stays recorded once it arrives.
        /// </summary>
        private Dictionary<string, AttributeTypeView> _attributeTypesDictionary = new Dictionary<string, AttributeTypeView>();
        /// <summary>
        /// Items of the list; cleared and refilled whenever the order type is in a service result.
        /// </summary>
        private List<OneToOneRelationStruct> _attributes = new List<OneToOneRelationStruct>();
        /// <summary>
        /// Cleared after the first UpdateControls run, so GetDefaultValueOfAttribute is applied to
        /// one array only.
        /// </summary>
        private bool _defaultValueUpdateIsNeeded = true;
        #endregion

        #region Methods
        /// <summary>
        /// Constructor of the class OrderFilterWindowManager.
        /// </summary>
        /// <param name="context">The actual context.</param>
        /// <param name="filter">The filter to edit.</param>
        public OrderFilterWindowManager(Context context, FilterView filter)
        {
            _context = context;
            _filter = filter;

            // Only a non-empty lookup replaces the text; otherwise the value already held stays.
            string localization = FindMessage(LocalizationEnum.TitleText);
            if (!string.IsNullOrEmpty(localization))
            {
                TitleText = localization;
            }
            TitleIcon = _defaultIcon;

            localization = FindMessage(LocalizationEnum.PluralText);
            if (!string.IsNullOrEmpty(localization))
            {
                ControlHeader = localization;
            }

            localization = FindMessage(LocalizationEnum.DefinitionText);
            if (!string.IsNullOrEmpty(localization))
            {
                DefinitionText = localization;
            }

            DefinitionImage = _defaultImage;

            // Set without the empty check, so an empty lookup gives an empty label.
            this.FirstOneToOneLabel = FindMessage(LocalizationEnum.Order);

            ValidationView touchScreenEnabled = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // No returned validation leaves touch-screen mode on; only a Value of false turns it
            // off.
            UseTouchScreenExtension = (touchScreenEnabled == null || touchScreenEnabled.Value);

            // A null or empty result skips UpdateControls, leaving the list unfilled and its
            // visibility unchanged.
            AttributeTypeView[] array = ShiftServiceManager.MyInstance.GetShiftFilterAttributeTypes(_context.Login, _context.Shift, _filter);
            if (array != null && array.Length > 0)
            {
                UpdateControls(array);
            }

            // The dialog result starts as Cancel; this class assigns no other value.
            DialogResult = DialogResult.Cancel;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Contains one AttributeView when the order type has been recorded, otherwise it is empty.
        /// </summary>
        public AttributeView[] Attributes
        {
            get
            {
                List<AttributeView> list = new List<AttributeView>();

                if (_attributeTypesDictionary.ContainsKey(_cOrderId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cOrderId;
                    // Reads the current selection, preselected by UpdateControls or chosen by the
                    // user.
                    attribute.Value = this.FirstOneToOneSelectedObject.RelatedObject;
                    list.Add(attribute);
                }
                
                // Runs on its own copy; the returned array is a different array with the same
                // AttributeView object.
                HelperClass.SetDefaultValueOfAttribute(list.ToArray());

                return list.ToArray();
            }
        }
        #endregion

        #region Event handling
        /// <summary>
        /// Occurs when a property value changes.
        /// </summary>
        /// <param name="e">A <see cref="System.ComponentModel.PropertyChangedEventArgs"/> instance that contains the event data.</param>
        protected override void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Base handling first; the name check below must match the selection property's name
            // exactly.
            base.OnPropertyChanged(e);

            // The new order selection is sent to the service as one AttributeView with login,
            // shift and filter; a non-empty answer rebuilds the list.
            if (e.PropertyName == "FirstOneToOneSelectedObject")
            {
                AttributeView attributeChanged = new AttributeView();
                attributeChanged.AttributeTypeId = _cOrderId;
                attributeChanged.Value = FirstOneToOneSelectedObject.RelatedObject;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attributeChanged);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if the managed resources should be disposed; otherwise false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The icon and image are released only when disposing is true, ahead of the base
                // cleanup.
                _defaultIcon.Dispose();
                _defaultImage.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Helper methods
        /// <summary>
        /// Method which updates the Graphical User Interface
        /// </summary>
        private void UpdateControls(AttributeTypeView[] array)
        {
            if (array != null)
            {
                // Defaults are applied only to the first array received, from the constructor or
                // else the first selection change.
                if (_defaultValueUpdateIsNeeded)
                {
                    HelperClass.GetDefaultValueOfAttribute(array);
                    _defaultValueUpdateIsNeeded = false;
                }

                foreach (AttributeTypeView attribute in array)
                {
                    // Only a list-typed attribute type with the order id is handled; others are
                    // skipped. Its enable flag is cleared for NoUserChange and set otherwise, only
                    // when the list is non-null.
                    if ((attribute is ListAttributeTypeView) && attribute.Id == _cOrderId)
                    {
                        _attributes.Clear();
                        // Placeholder that has no related object unless an item matches the
                        // default.
                        OneToOneRelationStruct defaultAttributeValue = new OneToOneRelationStruct();
                        FirstOneToOneObjects = null; // mandatory to destroy the 'old' data! 

                        ListAttributeTypeView listAttribute = (ListAttributeTypeView)attribute;
                        if (listAttribute.List != null)
                        {
                            foreach (ListItemView attributeValue in listAttribute.List)
                            {
                                OneToOneRelationStruct objectStruct = new OneToOneRelationStruct(attributeValue, attributeValue.StringRepresentation);
                                _attributes.Add(objectStruct);
                                // The first item equal to the default by == wins; the null check
                                // keeps later equal items from replacing it. Example: items P, Q,
                                // Q with default Q preselects the first Q.
                                if ((defaultAttributeValue.RelatedObject == null) && (attribute.DefaultValue != null) && (objectStruct.RelatedObject == attribute.DefaultValue))
                                {
                                    defaultAttributeValue = objectStruct;
                                }
                            }

                            // for this list type we can disable the list (combo) box in the GenericWindow
                            EnabledControls = listAttribute.AttributeValueRestrictions == AttributeValueRestrictionsEnum.NoUserChange
                                        ? EnabledControls & ~Controls4GenericWindowEnum.FirstOneToOneListComboBox
                                        : EnabledControls | Controls4GenericWindowEnum.FirstOneToOneListComboBox;
                        }

                        // Fill and show the control!
                        FirstOneToOneObjects = _attributes.ToArray();
                        // A null default or no match leaves the selection untouched by this code.
                        if (defaultAttributeValue.RelatedObject != null)
                        {
                            FirstOneToOneSelectedObject = defaultAttributeValue;
                        }

                        _attributeTypesDictionary[attribute.Id] = attribute; // the value might have changed because of the service analysis
                    }
                }

                // The list is shown once the order type is recorded and, since entries are never
                // removed, stays shown.
                VisibleControls = _attributeTypesDictionary.ContainsKey(_cOrderId) ? VisibleControls | Controls4GenericWindowEnum.FirstOneToOneListComboBox : VisibleControls & ~Controls4GenericWindowEnum.FirstOneToOneListComboBox;
            }
        }
        #endregion

        /// <summary>
        /// Message numbers within the localization domain; their values decide which texts
        /// FindMessage loads.
        /// </summary>
        enum LocalizationEnum
        {
            TitleText = 0,
            PluralText = 1,
            DefinitionText = 2,
            Order = 3
        }

    }
}
