/*
 * Runs a shift filter dialog whose single combo box lists either permission numbers or start
 * validity dates, whichever list attribute type the shift filter service offers first. The
 * constructor loads localized texts and asks ShiftServiceManager for the filter's attribute types.
 * SetDefault then stores the driving Id in _defaultId, and UpdateControls fills the combo. Each
 * new selection is sent back through SetShiftFilterAttribute under that Id, and any non-empty
 * reply refills the combo. Attributes returns the current selection for the final filter.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

using System.Drawing;
using FilterView = Torvozo.CashDeskServices.FilterView;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Summary description for PermissionFilterWindowManager.
    /// </summary>

    public class PermissionFilterWindowManager : GenericWindowManager
    {
        /// <summary>
        /// Icon and image are created with the instance and released in Dispose.
        /// </summary>
        Icon _defaultIcon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Filter");
        Image _defaultImage = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Filter", 32, 32);
        private Context _context;
        private Dictionary<string, AttributeTypeView> _attributeTypesDictionary = new Dictionary<string, AttributeTypeView>();
        private FilterView _filter;
        /// <summary>
        /// Id of the attribute type that drives the combo. It is set only by SetDefault in the
        /// constructor and decides the label, the outgoing attribute's type and the combo's
        /// visibility.
        /// </summary>
        private string _defaultId = string.Empty;
        /// <summary>
        /// Localization domain passed with each LocalizationEnum number to LocalizedText.
        /// </summary>
        private const int _cLocalizationDomain = 25;
        private const string _cPermissionNumberId = "PermissionNumber";
        private const string _cStartValidityDateId = "StartValidityDate";
        private List<OneToOneRelationStruct> _permissions = new List<OneToOneRelationStruct>();
        private bool _defaultValueUpdateIsNeeded = true;

        #region --- LocalizationEnum --

        /// <summary>
        /// Message numbers within localization domain 25; each value is cast to int for the lookup.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText = 0,
            PluralText = 1,
            DefinitionText = 2,
            PermissionNumber = 3,
            StartValidityDate = 4
        }

        #endregion

        public PermissionFilterWindowManager(Context context, FilterView filter)
        {
            _context = context;

            _filter = filter;

            // Title, header and definition are replaced only when a non-empty text is found,
            // otherwise the base values stay.
            string titleText = FindMessage(LocalizationEnum.TitleText);
            if (!String.IsNullOrEmpty(titleText))
            {
                this.TitleText = titleText;
            }

            this.TitleIcon = _defaultIcon;

            string pluralText = FindMessage(LocalizationEnum.PluralText);
            if (!String.IsNullOrEmpty(pluralText))
            {
                this.ControlHeader = pluralText;
            }

            string definitionText = FindMessage(LocalizationEnum.DefinitionText);
            if (!String.IsNullOrEmpty(definitionText))
            {
                this.DefinitionText = definitionText;
            }

            this.DefinitionImage = _defaultImage;

            // Starts with the permission number label, which is switched to the start validity
            // date label once SetDefault has chosen that Id.
            this.FirstOneToOneLabel = FindMessage(LocalizationEnum.PermissionNumber);

            ValidationView validationView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();

            this.UseTouchScreenExtension = validationView == null || validationView.Value;

            AttributeTypeView[] array = ShiftServiceManager.MyInstance.GetShiftFilterAttributeTypes(_context.Login, _context.Shift, _filter);
            if (array != null && array.Length > 0)
            {
                // SetDefault must run before UpdateControls, which handles only the type whose Id
                // equals _defaultId.
                SetDefault(array);
                UpdateControls(array);
            }

            if (_defaultId == _cStartValidityDateId)
            {
                this.FirstOneToOneLabel = FindMessage(LocalizationEnum.StartValidityDate);
            }

            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        #region --- public properties ---

        /// <summary>
        /// Both IDs read the same combo selection. UpdateControls registers only the type whose Id
        /// is _defaultId, so at most one entry is produced.
        /// </summary>
        public AttributeView[] Attributes
        {
            get
            {
                List<AttributeView> attributeViewList = new List<AttributeView>();

                if (_attributeTypesDictionary.ContainsKey(_cPermissionNumberId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cPermissionNumberId;
                    attribute.Value = this.FirstOneToOneSelectedObject.RelatedObject;
                    attributeViewList.Add(attribute);
                }

                if (_attributeTypesDictionary.ContainsKey(_cStartValidityDateId))
                {
                    AttributeView attribute = new AttributeView();
                    attribute.AttributeTypeId = _cStartValidityDateId;
                    attribute.Value = this.FirstOneToOneSelectedObject.RelatedObject;
                    attributeViewList.Add(attribute);
                }

                HelperClass.SetDefaultValueOfAttribute(attributeViewList.ToArray());

                return attributeViewList.ToArray();
            }
        }

        #endregion

        #region --- event handling method ---

        protected override void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs e) 
        {
            base.OnPropertyChanged(e);

            // The selection is sent under _defaultId, so the service sees whichever attribute type
            // drives the combo.
            if (e.PropertyName == "FirstOneToOneSelectedObject")
            {
                AttributeView attribute = new AttributeView();
                attribute.AttributeTypeId = _defaultId;
                attribute.Value = this.FirstOneToOneSelectedObject.RelatedObject;

                AttributeTypeView[] array = ShiftServiceManager.MyInstance.SetShiftFilterAttribute(_context.Login, _context.Shift, _filter, attribute);
                if (array != null && array.Length > 0)
                {
                    UpdateControls(array);             
                }
            }
        }

        /// <summary>
        /// Releases the icon and image loaded with the instance, only when disposing is true.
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

        #endregion

        #region --- private methods ---

        /// <summary>
        /// finds messages in localization database
        /// </summary>
        /// <param name="localizationNumber">number of localization in DB</param>
        private static string FindMessage(PermissionFilterWindowManager.LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Scans in array order and stops at the first list type with either ID, so if both are
        /// present the earlier one wins. With no match, _defaultId keeps its initial value and the
        /// combo is never filled.
        /// </summary>
        private void SetDefault(AttributeTypeView[] array)
        {
            if (array != null)
            {
                foreach (AttributeTypeView attributeType in array)
                {
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _cPermissionNumberId)
                    {
                        _defaultId = _cPermissionNumberId;
                        return;
                    }
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _cStartValidityDateId)
                    {
                        _defaultId = _cStartValidityDateId;
                        return;
                    }
                }
            }

            return;
        }

        /// <summary>
        /// Refills the combo from the type whose Id is _defaultId and selects the first item whose
        /// RelatedObject equals DefaultValue by ==. The enabled bit follows the Unchangeable
        /// restriction only when List is not null.
        /// </summary>
        private void UpdateControls(AttributeTypeView[] array)
        {
            if (array != null)
            {
                // Default values are read only from the first array handled, which is the
                // constructor's.
                if (_defaultValueUpdateIsNeeded)
                {
                    HelperClass.GetDefaultValueOfAttribute(array);
                    _defaultValueUpdateIsNeeded = false;
                }

                foreach (AttributeTypeView attributeType in array)
                {
                    if (attributeType is ListAttributeTypeView && attributeType.Id == _defaultId)
                    {
                        this._permissions.Clear();
                        OneToOneRelationStruct defaultPermission = new OneToOneRelationStruct();
                        this.FirstOneToOneObjects = null;

                        ListAttributeTypeView listAttributeType = (ListAttributeTypeView)attributeType;
                        if (listAttributeType.List != null)
                        {
                            foreach (ListItemView item in listAttributeType.List)
                            {
                                OneToOneRelationStruct oneToOneRelationStruct = new OneToOneRelationStruct(item, item.StringRepresentation);
                                this._permissions.Add(oneToOneRelationStruct);

                                if (defaultPermission.RelatedObject == null && attributeType.DefaultValue != null && oneToOneRelationStruct.RelatedObject == attributeType.DefaultValue)
                                {
                                    defaultPermission = oneToOneRelationStruct;
                                }
                            }

                            this.EnabledControls = listAttributeType.AttributeValueRestrictions != AttributeValueRestrictionsEnum.Unchangeable ?
                                this.EnabledControls | Controls4GenericWindowEnum.One2OneCombo :
                                this.EnabledControls & ~Controls4GenericWindowEnum.One2OneCombo;
                        }

                        this.FirstOneToOneObjects = this._permissions.ToArray();

                        if (defaultPermission.RelatedObject != null)
                        {
                            this.FirstOneToOneSelectedObject = defaultPermission;
                        }

                        _attributeTypesDictionary[attributeType.Id] = attributeType;
                    }
                }

                // The combo is shown once its attribute type has been registered, in this reply or
                // an earlier one, and hidden until then.
                this.VisibleControls = this._attributeTypesDictionary.ContainsKey(_defaultId) ?
                            this.VisibleControls | Controls4GenericWindowEnum.One2OneCombo :
                            this.VisibleControls & ~Controls4GenericWindowEnum.One2OneCombo;
            }
        }

        #endregion
    }
}
