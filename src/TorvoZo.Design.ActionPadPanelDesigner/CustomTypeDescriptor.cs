/*
 * Implements ICustomTypeDescriptor as a wrapper around one object, so that a PropertyGrid shows
 * only a chosen list of property descriptors. Attributes, class name, component name, converter,
 * events and default members are taken from the wrapped object itself. When an instance is a
 * grid's SelectedObject, the grid gets its properties here, and GetPropertyOwner routes every edit
 * to _theObject.
 */
using System;
using System.ComponentModel;
using System.Resources;
using System.Reflection;
using System.CodeDom;
using System.Collections.Generic;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    class CustomTypeDescriptor : ICustomTypeDescriptor
    {
        protected Object _theObject;
        /// <summary>
        /// Starts as an empty list, so a subclass that assigns nothing yields an empty property
        /// set.
        /// </summary>
        protected List<PropertyDescriptor> _propertyDescriptors = new List<PropertyDescriptor>();

        protected CustomTypeDescriptor() { }


        /// <summary>
        /// Keeps the caller's list itself, so later changes to that list appear in the next
        /// GetProperties call.
        /// </summary>
        internal CustomTypeDescriptor(object obj, List<PropertyDescriptor> propDescriptors)
        {
            this._theObject = obj;
            this._propertyDescriptors = propDescriptors;
        }

        public List<PropertyDescriptor> PropertyDescriptors
        {
            get
            {
                return this._propertyDescriptors;
            }
        }


        #region ICustomTypeDescriptor Members

        /// <summary>
        /// The attribute filter is ignored and the full list is returned.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            return GetProperties();
        }


        public PropertyDescriptorCollection GetProperties()
        {
            // The second argument makes the returned collection read-only.
            return new PropertyDescriptorCollection(this._propertyDescriptors.ToArray(), true);
        }


        public AttributeCollection GetAttributes()
        {
            // Passing true bypasses any custom type descriptor, so the wrapped object's own
            // metadata is reported.
            return TypeDescriptor.GetAttributes(_theObject, true);
        }


        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(_theObject, true);
        }


        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(_theObject, true);
        }


        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(_theObject, true);
        }


        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(_theObject, true);
        }


        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(_theObject, true);
        }


        public object GetEditor(Type editorBaseType)
        {
            // Unlike the other members, this asks about the wrapper instance rather than
            // _theObject.
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }


        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(_theObject, attributes, true);
        }


        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(_theObject, true);
        }


        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // Every descriptor's owner is the wrapped object, so the grid passes it as the
            // component to GetValue and SetValue.
            return _theObject;
        }

        #endregion
    }
}
