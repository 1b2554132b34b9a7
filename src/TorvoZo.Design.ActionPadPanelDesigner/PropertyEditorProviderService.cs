/*
 * Shows either a selection or a single component in a modal PropertyGridForm, throwing
 * ArgumentNullException on null input and disposing the form once the dialog closes.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Collections.Generic;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    public class PropertyEditorProviderService : IPropertyEditorProviderService
    {
        public void ShowProperties(ICollection components)
        {
            if (components == null)
                throw new ArgumentNullException("components");

            using (PropertyGridForm form = new PropertyGridForm(components))
                form.ShowDialog();
                // This runs after the using statement, not inside it, so pending window messages
                // are pumped only after the form has been disposed.
                System.Windows.Forms.Application.DoEvents();
        }

        public void ShowProperties(IComponent component)
        {
            if (component == null)
                throw new ArgumentNullException("component");

            using (PropertyGridForm form = new PropertyGridForm(component))
                form.ShowDialog();
                System.Windows.Forms.Application.DoEvents();
        }
    }
}
