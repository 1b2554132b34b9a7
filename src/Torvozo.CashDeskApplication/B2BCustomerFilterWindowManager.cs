/*
 * Edits the B2B customer and voucher attributes of a filter through the two drop-down lists of the
 * generic window. The constructor sets texts, images and touch-screen mode. It then asks
 * ShiftServiceManager for the filter's attribute types under the current login and shift and
 * passes them to UpdateControls, which rebuilds each list, preselects its default entry and
 * records which attribute types arrived. OnPropertyChanged sends each new selection back to the
 * service, and any attribute types returned go through UpdateControls again. Attributes reads the
 * current selections for the types recorded so far.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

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
    /// Window manager for the filter on B2B customers and vouchers.
    /// </summary>
    public class B2BCustomerFilterWindowManager : GenericWindowManager
    {
        #region Fields 
        /// <summary>
        /// Domain number used in every localized-text lookup of this class; the LocalizationEnum
        /// values are the message numbers inside this domain.
        /// </summary>
        private const int _cLocalizationDomain = 21;
        /// <summary>
        /// Attribute type ids matched against the service results and written into the
        /// AttributeView objects sent back, so they must equal the service's ids exactly.
        /// </summary>
        private const string _cB2BCustomerId = "B2BCustomer";
        private const string _cVoucherId = "Voucher";

        private Context _context;
        private FilterView _filter;

        /// <summary>
        /// Casts the enum value to int and uses it as the message number within the domain above.
        /// </summary>
        static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Filter icon and 32x32 bitmap, loaded when the instance is created, used as title icon
        /// and definition image, and released in Dispose.
        /// </summary>
        private Icon _defaultIcon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Filter");
        private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 32, 32);
        /// <summary>
        /// Last attribute type received per id. Keys are only added or overwritten, never removed,
        /// so once a type arrives its list stays visible and it stays in Attributes for the life of
        /// this instance.
        /// </summary>
        private Dictionary<string, AttributeTypeView> _attributeTypesDictionary = new Dictionary<string, AttributeTypeView>();
        /// <summary>
        /// Items of the B2B customer list; _attributeValues below holds the voucher items. Each
        /// list is cleared and refilled whenever its type appears in a service result.
        /// </summary>
        private List<OneToOneRelationStruct> _attributes = new List<OneToOneRelationStruct>();
        private List<OneToOneRelationStruct> _attributeValues = new List<OneToOneRelationStruct>();
        /// <summary>
        /// Cleared after the first UpdateControls run, so GetDefaultValueOfAttribute is applied to
        /// one array only.
        /// </summary>
        private bool _defaultValueUpdateIsNeeded = true;
        #endregion

        #region Methods
        /// <summary>
        /// Constructor of the class B2BCustomerFilterWindowManager.
        /// </summary>
        /// <param name="context">The actual context.</param>
        /// <param name="filter">The filter to edit.</param>
        public B2BCustomerFilterWindowManager(Context context, FilterView filter)
        {
            _context = context;
            _filter = filter;

            // Title, header and definition text are replaced only when the lookup yields a
            // non-empty string; otherwise the value already held stays.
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

            // The labels skip the empty check above, so an empty lookup gives an empty label.
            this.FirstOneToOneLabel = FindMessage(LocalizationEnum.B2BCustomer);
            this.SecondOneToOneLabel = FindMessage(LocalizationEnum.Voucher);

            ValidationView touchScreenEnabled = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // Touch-screen mode is on when the service returns no validation at all; only a
            // returned Value of false turns it off.
            UseTouchScreenExtension = (touchScreenEnabled == null || touchScreenEnabled.Value);

            // A null or empty result skips UpdateControls, leaving both lists unfilled and their
            // visibility as it was.
            AttributeTypeView[] array = ShiftServiceManager.MyInstance.GetShiftFilterAttributeTypes(_context.Login, _context.Shift, _filter);
            if (array != null && array.Length > 0)
            {
                UpdateControls(array);
            }

            // The dialog result starts as Cancel; this class sets no other value.
            DialogResult = DialogResult.Cancel;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Builds one AttributeView per attribute type recorded in _attributeTypesDictionary, B2B
        /// customer first, then voucher. Example: if only the voucher type was ever delivered, the
        /// result holds a single entry with the voucher id.
        /// </summary>
        public AttributeView[] Attributes
        {
            get
            {
                List<AttributeView> list = new List<AttributeView>();

                if (_attributeTypesDictionary.ContainsKey(_cB2BCustomerId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cB2BCustomerId;
                    // Takes the related object of the current selection, whether it was
                    // preselected by UpdateControls or picked by the user.
                    attribute.Value = this.FirstOneToOneSelectedObject.RelatedObject;
                    list.Add(attribute);
                }

                if (_attributeTypesDictionary.ContainsKey(_cVoucherId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cVoucherId;
                    attribute.Value = this.SecondOneToOneSelectedObject.RelatedObject;
                    list.Add(attribute);
                }

                // Works on its own copy of the list; that copy and the returned array are
                // different arrays holding the same AttributeView objects.
                HelperClass.SetDefaultValueOfAttribute(list.ToArray());

                return list.ToArray();
            }
        }
        #endregion

        #region Event handling
        /// <summary>
        /// Occurs when a property value changes.
        /// </summary>
        /// <param name="e">A <see cref="PropertyChangedEventArgs"/> instance that contains the event data.</param>
        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // Base handling runs first; the checks below compare the property name with the exact
            // names of the two selection properties.
            base.OnPropertyChanged(e);

            // A new B2B customer selection goes to the service as one AttributeView along with
            // login, shift and filter; a non-empty answer rebuilds the lists from the returned
            // attribute types.
            if (e.PropertyName == "FirstOneToOneSelectedObject")
            {
                AttributeView attributeChanged = new AttributeView();
                attributeChanged.AttributeTypeId = _cB2BCustomerId;
                attributeChanged.Value = FirstOneToOneSelectedObject.RelatedObject;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attributeChanged);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);
                }
            }

            // Same round trip for the voucher list; both checks are independent, so each name is
            // tested on every change.
            if (e.PropertyName == "SecondOneToOneSelectedObject")
            {
                AttributeView attributeChanged = new AttributeView();
                attributeChanged.AttributeTypeId = _cVoucherId;
                attributeChanged.Value = SecondOneToOneSelectedObject.RelatedObject;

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
                // The icon and image are released only when disposing is true, before the base
                // cleans up.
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
                // Defaults are applied only to the first array received, from the constructor or,
                // if that brought none, from the first selection change.
                if (_defaultValueUpdateIsNeeded)
                {
                    HelperClass.GetDefaultValueOfAttribute(array);
                    _defaultValueUpdateIsNeeded = false;
                }

                foreach (AttributeTypeView attribute in array)
                {
                    // Only list-typed attribute types with the B2B customer id are handled here;
                    // other entries in the array change nothing. The combo box's enable flag is
                    // cleared for NoUserChange and set otherwise, but only when the list is
                    // non-null.
                    if ((attribute is ListAttributeTypeView) && attribute.Id == _cB2BCustomerId)
                    {
                        _attributes.Clear();
                        // Empty placeholder; it keeps no related object unless a list item matches
                        // the default.
                        OneToOneRelationStruct defaultAttributeValue = new OneToOneRelationStruct();
                        FirstOneToOneObjects = null; // mandatory to destroy the 'old' data! 

                        ListAttributeTypeView listAttribute = (ListAttributeTypeView)attribute;
                        if (listAttribute.List != null)
                        {
                            foreach (ListItemView attributeValue in listAttribute.List)
                            {
                                OneToOneRelationStruct objectStruct = new OneToOneRelationStruct(attributeValue, attributeValue.StringRepresentation);
                                _attributes.Add(objectStruct);
                                // The first item whose related object equals the type's default by
                                // == becomes the preselection; the null check on
                                // defaultAttributeValue keeps later matches from replacing it.
                                // Example: items A, B, B with default B preselects the first B.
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
                        // With a null default or no matching item, this code assigns no selection.
                        if (defaultAttributeValue.RelatedObject != null)
                        {
                            FirstOneToOneSelectedObject = defaultAttributeValue;
                        }

                        _attributeTypesDictionary[attribute.Id] = attribute; // the value might have changed because of the service analysis
                    }

                    // Voucher block mirroring the one above, using the second list,
                    // _attributeValues and the second combo box flag.
                    if ((attribute is ListAttributeTypeView) && attribute.Id == _cVoucherId)
                    {
                        _attributeValues.Clear();
                        OneToOneRelationStruct defaultAttributeValue = new OneToOneRelationStruct();
                        SecondOneToOneObjects = null; // mandatory to destroy the 'old' data! 

                        ListAttributeTypeView listAttribute = (ListAttributeTypeView)attribute;
                        if (listAttribute.List != null)
                        {
                            foreach (ListItemView attributeValue in listAttribute.List)
                            {
                                OneToOneRelationStruct objectStruct = new OneToOneRelationStruct(attributeValue, attributeValue.StringRepresentation);
                                _attributeValues.Add(objectStruct);
                                // Same first-match rule as for the B2B customer list, with the
                                // conditions in a different order.
                                if ((defaultAttributeValue.RelatedObject == null) && (objectStruct.RelatedObject == attribute.DefaultValue) && (attribute.DefaultValue != null))
                                {
                                    defaultAttributeValue = objectStruct;
                                }
                            }

                            // for this list type we can disable the list (combo) box in the GenericWindow
                            EnabledControls = listAttribute.AttributeValueRestrictions == AttributeValueRestrictionsEnum.NoUserChange
                                        ? EnabledControls & ~Controls4GenericWindowEnum.SecondOneToOneListComboBox
                                        : EnabledControls | Controls4GenericWindowEnum.SecondOneToOneListComboBox;
                        }

                        // Fill and show the control!
                        SecondOneToOneObjects = _attributeValues.ToArray();
                        // As above, no selection is assigned when nothing matched the default.
                        if (defaultAttributeValue.RelatedObject != null)
                        {
                            SecondOneToOneSelectedObject = defaultAttributeValue;
                        }

                        _attributeTypesDictionary[attribute.Id] = attribute; // the value might have changed because of the service analysis
                    }
                }

                // Each list is shown once its type has been recorded and hidden before that; since
                // keys are never removed, a shown list is not hidden again.
                VisibleControls = _attributeTypesDictionary.ContainsKey(_cB2BCustomerId) ? VisibleControls | Controls4GenericWindowEnum.FirstOneToOneListComboBox : VisibleControls & ~Controls4GenericWindowEnum.FirstOneToOneListComboBox;
                VisibleControls = _attributeTypesDictionary.ContainsKey(_cVoucherId) ? VisibleControls | Controls4GenericWindowEnum.SecondOneToOneListComboBox : VisibleControls & ~Controls4GenericWindowEnum.SecondOneToOneListComboBox;
            }
        }
        #endregion

        /// <summary>
        /// Message numbers within the localization domain; FindMessage passes these numeric values
        /// on, so renumbering changes which texts are loaded.
        /// </summary>
        enum LocalizationEnum
        {
            TitleText = 0,
            PluralText = 1,
            DefinitionText = 2,
            B2BCustomer = 3,
            Voucher = 4,
        }

    }
}
