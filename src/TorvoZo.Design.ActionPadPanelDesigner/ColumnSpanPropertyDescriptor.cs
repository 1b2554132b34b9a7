/*
 * Exposes a control's column span inside its TableLayoutPanel parent as an editable property.
 * Values are read and written through the panel's GetColumnSpan and SetColumnSpan rather than
 * through reflection.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Reflection;
using System.Drawing.Design;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    public class ColumnSpanPropertyDescriptor : CustomPropertyDescriptor
    {
        /// <summary>
        /// Set only when the control's parent is a TableLayoutPanel at construction, and otherwise
        /// left null, so GetValue and SetValue depend on that parent.
        /// </summary>
        TableLayoutPanel _panel;

        public ColumnSpanPropertyDescriptor(object component, Attribute[] attrs)
            : base("ColumnSpan", attrs)
        {
            if (component == null)
            {
                throw new ArgumentNullException("component");
            }
            if (!(component is Control))
            {
                throw new ArgumentException("component must be of type 'Control'");
            }

            Control ctrl = component as Control;
            this._theObject = component;
            // The base class takes PropertyType, IsReadOnly and ComponentType from this int
            // TabIndex property, while the value itself goes through the panel.
            this._propertyInfo = component.GetType().GetProperty("TabIndex");

            if (ctrl.Parent is TableLayoutPanel)
            {
                this._panel = ctrl.Parent as TableLayoutPanel;
            }
        }


        #region PropertyDescriptor members

        public override void SetValue(object component, object value)
        {
            if (!(value is int))
            {
                throw new ArgumentException("value must be of type 'int'!");
            }
            // Applies the span to the control captured at construction, not to the component
            // argument.
            this._panel.SetColumnSpan(this._theObject as Control, (int)value);
        }


        public override object GetValue(object component)
        {
            // Reads the span of the control passed in by the grid, which is the owner reported by
            // the wrapping type descriptor.
            return this._panel.GetColumnSpan(component as Control);
        }
        #endregion
    }
}
