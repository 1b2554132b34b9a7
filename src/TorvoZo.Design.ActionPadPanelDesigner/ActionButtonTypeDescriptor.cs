/*
 * Builds the property set shown for an ActionButton. It takes a prepared list of property
 * descriptors and, when the button sits in a TableLayoutPanel, adds column-span and row-span
 * descriptors that read and write the panel's span settings. The resulting list is served through
 * the inherited CustomTypeDescriptor members.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Collections.Generic;
using TorvoZo.Windows.Forms;


namespace TorvoZo.Design.ActionPadPanelDesigner
{
    class ActionButtonTypeDescriptor : CustomTypeDescriptor
    {
        internal ActionButtonTypeDescriptor(ActionButton button, List<PropertyDescriptor> propDescriptors)
        {
            // The span descriptors need a TableLayoutPanel parent, because they call its
            // GetColumnSpan/SetColumnSpan and GetRowSpan/SetRowSpan.
            if (button.Parent is TableLayoutPanel)
            {
                // Copying the list keeps the caller's list free of the two span entries.
                List<PropertyDescriptor> props = new List<PropertyDescriptor>(propDescriptors);

                props.Add(new ColumnSpanPropertyDescriptor(button, new Attribute[3]{CategoryAttribute.Default,
                                                                                    new DisplayNameAttribute("ColumnSpan"),
                                                                                    new DescriptionAttribute("descr for the column span")}));
                props.Add(new RowSpanPropertyDescriptor(button, new Attribute[3]{CategoryAttribute.Default,
                                                                                new DisplayNameAttribute("RowSpan"),
                                                                                new DescriptionAttribute("descr for the row span")}));

                this._theObject = button;
                this._propertyDescriptors = props;
            }
            else
            {
                this._theObject = button;
                // Any other parent gets the caller's list itself, with no span entries.
                this._propertyDescriptors = propDescriptors;
            }
        }
    }
}
