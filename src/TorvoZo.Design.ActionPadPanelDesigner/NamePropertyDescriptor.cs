/*
 * Property descriptor for a component's string Name property. It strips spaces from new values and
 * keeps the component's designer site name in step with the property.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Reflection;
using System.Drawing.Design;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    public class NamePropertyDescriptor : CustomPropertyDescriptor
    {
        public NamePropertyDescriptor(object component, Attribute[] attrs)
            : base("Name", attrs)
        {
            if (component == null)
            {
                throw new ArgumentNullException("component");
            }

            // The lookup requires a return type of string, so a Name of any other type fails the
            // check below.
            PropertyInfo info = component.GetType().GetProperty("Name", typeof(string));
            if (info == null)
            {
                throw new ArgumentException("Specified component does not have a property 'Name' of type 'string'!");
            }

            this._theObject = component;
            this._propertyInfo = info;
        }


        #region PropertyDescriptor members

        public override void SetValue(object component, object value)
        {
            if (!(value is string))
            {
                throw new ArgumentException("Value must be of type 'string'!");
            }

            // Only the space character is removed. For example, "action Button 1" becomes
            // "actionButton1".
            if ((value as string).Contains(" "))
            {
                value = (value as string).Replace(" ", "");
            }

            // The property is written first, and then the site name is updated to the same cleaned
            // value.
            base.SetValue(component, value);

            IComponent comp = component as IComponent;
            if (comp != null)
            {
                // Components that are not sited in a designer get only the property change.
                if (comp.Site != null)
                {
                    comp.Site.Name = value as string;
                }
            }
        }

        #endregion
    }
}
