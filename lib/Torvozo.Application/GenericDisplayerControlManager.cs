using System;
using System.Collections.Generic;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// Generic displayer of attributes: one value manager per attribute type, keyed by the
    /// attribute type's id (the managers' SourceId), its value starting at the type's default
    /// value. The values come back as attribute views.
    /// </summary>
    public class GenericDisplayerControlManager : Torvozo.PresentationLayer.GenericDisplayerControlManager
    {
        private readonly Dictionary<string, AttributeTypeView> _attributeTypes;

        public GenericDisplayerControlManager(IWindowManager windowManagerOwner, Dictionary<string, AttributeTypeView> attributeTypes)
            : this(windowManagerOwner, attributeTypes, null, null)
        {
        }

        public GenericDisplayerControlManager(IWindowManager windowManagerOwner, Dictionary<string, AttributeTypeView> attributeTypes, string name, string sourceId)
            : base(CreateControlManagers(attributeTypes), false, 0, name, sourceId, false, null, false)
        {
            _attributeTypes = attributeTypes;
        }

        /// <summary>
        /// False while an attribute that must be filled has no value.
        /// </summary>
        public virtual bool IsMandatoryDataFilled
        {
            get
            {
                if (ControlManagers != null)
                {
                    foreach (IBaseControlManager controlManager in ControlManagers)
                    {
                        AttributeTypeView attributeType = GetAttributeType(controlManager);
                        if (attributeType != null && IsMandatory(attributeType) && IsEmpty(controlManager.Value))
                        {
                            return false;
                        }
                    }
                }
                return true;
            }
        }

        /// <summary>
        /// The current values, one attribute view per attribute type, keyed by the type's id. A
        /// chosen list item becomes a list item view.
        /// </summary>
        public virtual Dictionary<string, AttributeView> GetAttributeViews()
        {
            Dictionary<string, AttributeView> result = new Dictionary<string, AttributeView>();
            if (ControlManagers != null)
            {
                foreach (IBaseControlManager controlManager in ControlManagers)
                {
                    AttributeTypeView attributeType = GetAttributeType(controlManager);
                    if (attributeType == null)
                    {
                        continue;
                    }
                    object value = controlManager.Value;
                    ListItem listItem = value as ListItem;
                    if (listItem != null)
                    {
                        value = new ListItemView(listItem.Id, listItem.Name);
                    }
                    AttributeView attribute = new AttributeView();
                    attribute.Id = Guid.NewGuid().ToString();
                    attribute.StringRepresentation = attributeType.StringRepresentation;
                    attribute.AttributeTypeId = attributeType.Id;
                    attribute.Value = value;
                    result[controlManager.SourceId] = attribute;
                }
            }
            return result;
        }

        /// <summary>
        /// The value manager of the attribute type with this id, or null.
        /// </summary>
        public virtual IBaseControlManager GetSpecificSubControlManager(string sourceId)
        {
            if (ControlManagers != null && !string.IsNullOrEmpty(sourceId))
            {
                foreach (IBaseControlManager controlManager in ControlManagers)
                {
                    if (controlManager.SourceId == sourceId)
                    {
                        return controlManager;
                    }
                }
            }
            return null;
        }

        private AttributeTypeView GetAttributeType(IBaseControlManager controlManager)
        {
            AttributeTypeView attributeType;
            if (_attributeTypes == null || controlManager.SourceId == null || !_attributeTypes.TryGetValue(controlManager.SourceId, out attributeType))
            {
                return null;
            }
            return attributeType;
        }

        private static bool IsMandatory(AttributeTypeView attributeType)
        {
            return (attributeType.AttributeValueRestrictions & (AttributeValueRestrictionsEnum.Mandatory | AttributeValueRestrictionsEnum.MustBeFilled)) != 0;
        }

        private static bool IsEmpty(object value)
        {
            return value == null || value == DBNull.Value || (value is string && ((string)value).Trim().Length == 0);
        }

        /// <summary>
        /// One value manager per attribute type, in the order of the dictionary; a read-only type
        /// gives a manager that allows no update. Types this displayer can't show are left out.
        /// </summary>
        private static List<IBaseControlManager> CreateControlManagers(Dictionary<string, AttributeTypeView> attributeTypes)
        {
            List<IBaseControlManager> controlManagers = new List<IBaseControlManager>();
            if (attributeTypes == null)
            {
                return controlManagers;
            }
            ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            bool useTouchScreen = touchScreenRight != null && touchScreenRight.Value;
            foreach (KeyValuePair<string, AttributeTypeView> pair in attributeTypes)
            {
                IBaseControlManager controlManager = CreateControlManager(pair.Key, pair.Value, useTouchScreen);
                if (controlManager != null)
                {
                    controlManagers.Add(controlManager);
                }
            }
            return controlManagers;
        }

        private static IBaseControlManager CreateControlManager(string sourceId, AttributeTypeView attributeType, bool useTouchScreen)
        {
            if (attributeType == null)
            {
                return null;
            }
            string text = attributeType.StringRepresentation;
            object value = attributeType.DefaultValue;
            bool mandatory = IsMandatory(attributeType);
            bool allowUpdate = (attributeType.AttributeValueRestrictions & (AttributeValueRestrictionsEnum.Readonly | AttributeValueRestrictionsEnum.VisibleReadOnly)) == 0;

            ListAttributeTypeView listType = attributeType as ListAttributeTypeView;
            if (listType != null)
            {
                List<ListItem> items = new List<ListItem>();
                ListItem selected = null;
                string defaultId = (value is BaseView) ? ((BaseView)value).Id : value as string;
                if (listType.List != null)
                {
                    foreach (ListItemView itemView in listType.List)
                    {
                        ListItem item = new ListItem(itemView.Id, itemView.StringRepresentation);
                        items.Add(item);
                        if (defaultId != null && itemView.Id == defaultId)
                        {
                            selected = item;
                        }
                    }
                }
                StringControlManager outsideManager = null;
                if (listType.ValueOutsideList != null || listType.ValueOutsideListAuthorized)
                {
                    StringAttributeTypeView outsideString = listType.ValueOutsideList as StringAttributeTypeView;
                    outsideManager = new StringControlManager(text, null, allowUpdate, useTouchScreen, sourceId, outsideString != null ? outsideString.Length : 0, mandatory);
                }
                // A default that is no item of the list is kept as a text outside the list.
                object listValue = selected != null ? selected : ((outsideManager != null && value is string) ? value : null);
                return new SimpleListControManager(text, listValue, allowUpdate, useTouchScreen, sourceId, items.ToArray(), !mandatory, outsideManager, mandatory);
            }
            DateAttributeTypeView dateType = attributeType as DateAttributeTypeView;
            if (dateType != null)
            {
                return new DateTimeSmallControlManager(text, value, allowUpdate, useTouchScreen, sourceId, dateType.MinValue, dateType.MaxValue, DateTypeEnum.Date, mandatory);
            }
            NumericAttributeTypeView numericType = attributeType as NumericAttributeTypeView;
            if (numericType != null)
            {
                bool decimalAllowed = numericType.NumericType == NumericAttributeTypeEnum.Decimal || numericType.NumericType == NumericAttributeTypeEnum.Float;
                return new NumericControlManager(text, value, allowUpdate, useTouchScreen, sourceId, numericType.MinValue, numericType.MaxValue, mandatory, decimalAllowed);
            }
            StringAttributeTypeView stringType = attributeType as StringAttributeTypeView;
            if (stringType != null)
            {
                if (stringType is EMailAttributeTypeView)
                {
                    return new EMailControlManager(text, value, allowUpdate, useTouchScreen, sourceId, stringType.Length, mandatory);
                }
                return new StringControlManager(text, value, allowUpdate, useTouchScreen, sourceId, stringType.Length, mandatory);
            }
            return null;
        }
    }
}
