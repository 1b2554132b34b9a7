/*
 * Reflection-backed PropertyDescriptor that wraps one PropertyInfo of an object, so a property
 * grid can show and edit it under the supplied category, display name and description attributes.
 * Values are read and written through the PropertyInfo. The type, read-only state, editor and
 * extra attributes are also derived from it. Subclasses use the protected constructor and assign
 * _theObject and _propertyInfo themselves before the descriptor is used.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.Collections;


namespace TorvoZo.Design.ActionPadPanelDesigner
{
    public class CustomPropertyDescriptor : PropertyDescriptor
    {
        protected Object _theObject;
        /// <summary>
        /// DisplayName, ComponentType, IsReadOnly, PropertyType, the value accessors, GetEditor and
        /// FillAttributes all dereference this, so it must be set before any of them runs.
        /// </summary>
        protected PropertyInfo _propertyInfo;

        #region .ctor

        /// <summary>
        /// Leaves both fields unassigned; derived constructors fill them in.
        /// </summary>
        protected CustomPropertyDescriptor(string name, Attribute[] attrs) : base(name, attrs)
		{

        }

        /// <summary>
        /// Puts the property in the default category.
        /// </summary>
        public CustomPropertyDescriptor(object component, PropertyInfo propInfo)
            :
            base(propInfo.Name, new Attribute[1] { CategoryAttribute.Default })
        {
            this._theObject = component;
            this._propertyInfo = propInfo;
        }


        public CustomPropertyDescriptor(object component, PropertyInfo propInfo, Attribute[] attrs)
            :
            base(propInfo.Name, attrs)
        {
            this._theObject = component;
            this._propertyInfo = propInfo;
        }

        #endregion


        #region PropertyDescriptor Member handling

        public override string Category
        {
            get
            {
                Attribute attr = Attributes[typeof(CategoryAttribute)];
                if (attr == null)
                {
                    return "General";
                }
                return ((CategoryAttribute)attr).Category;
            }
        }


        public override string DisplayName
        {
            get
            {
                Attribute attr = Attributes[typeof(DisplayNameAttribute)];
                if (attr == null)
                {
                    return _propertyInfo.Name;
                }
                return ((DisplayNameAttribute)attr).DisplayName;
            }
        }


        public override string Description
        {
            get
            {
                Attribute attr = Attributes[typeof(DescriptionAttribute)];
                if (attr == null)
                {
                    return string.Empty;
                }
                return ((DescriptionAttribute)attr).Description;
            }
        }


        public override Type ComponentType
        {
            get
            {
                return _propertyInfo.DeclaringType;
            }
        }


        public override bool IsReadOnly
        {
            get
            {
                // A property with no setter shows as read-only.
                return !_propertyInfo.CanWrite;
            }
        }
        

        public override Type PropertyType
        {
            get
            {
                return _propertyInfo.PropertyType;
            }
        }


        public override bool CanResetValue(object component)
        {
            // Always reports resettable, but ResetValue below performs no action, so a reset
            // leaves the value as it is.
            return true;
        }


        public override object GetValue(object component)
        {
            return _propertyInfo.GetValue(component, null);
        }


        public override void ResetValue(object component)
        {
        }


        public override void SetValue(object component, object value)
        {
            _propertyInfo.SetValue(component, value, null);
        }


        public override bool ShouldSerializeValue(object component)
        {
            // Returns false for every component, so the value is never reported as needing to be
            // persisted.
            return (false);
        }


        public override object GetEditor(Type editorBaseType)
        {
            foreach (Attribute attr in
                _propertyInfo.GetCustomAttributes(typeof(EditorAttribute), true))
            {
                EditorAttribute ea = (EditorAttribute)attr;
                // The requested base type is compared as an exact string against its
                // assembly-qualified name.
                if (ea.EditorBaseTypeName == editorBaseType.AssemblyQualifiedName)
                {
                    // The editor type is resolved from its name string and built with its
                    // parameterless constructor.
                    return Activator.CreateInstance(Type.GetType(ea.EditorTypeName));
                }
            }
            // With no matching attribute, the base class decides the editor from PropertyType.
            return base.GetEditor(editorBaseType);
        }


        protected override void FillAttributes(IList attList)
        {
            // The base call adds the attributes passed to the constructor. RefreshProperties and
            // TypeConverter attributes declared on the wrapped property, inherited ones included,
            // are then appended, so the grid refreshes and converts values as it would for the
            // wrapped property.
            base.FillAttributes(attList);

            foreach (Attribute attr in
                _propertyInfo.GetCustomAttributes(typeof(RefreshPropertiesAttribute), true))
            {
                attList.Add(attr);
            }

            foreach (Attribute attr in
                _propertyInfo.GetCustomAttributes(typeof(TypeConverterAttribute), true))
            {
                attList.Add(attr);
            }
        }

        #endregion

    }
}
