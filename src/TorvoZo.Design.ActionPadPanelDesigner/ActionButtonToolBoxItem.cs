/*
 * Lets an ActionButton be dropped from a designer toolbox. The item records the component type and
 * can be rebuilt from a property dictionary or from serialized state. When the designer host
 * creates the button, the item clears the button's name and applies a stored PredefinedSize.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Drawing.Design;
using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    [Serializable()]
    class ActionButtonToolboxItem : ToolboxItem
    {
        public ActionButtonToolboxItem()
            : base(typeof(ActionButton))
        { }

        /// <summary>
        /// Every dictionary entry is copied into Properties, so a PredefinedSize entry given here
        /// is what CreateComponentsCore later applies to the new button.
        /// </summary>
        public ActionButtonToolboxItem(IDictionary dict)
            : base(typeof(ActionButton))
        {
            foreach(DictionaryEntry de in dict)
                Properties[de.Key] = de.Value;
        }

        public ActionButtonToolboxItem(Type type)
            : base(type)
        { }

        private ActionButtonToolboxItem(SerializationInfo info, StreamingContext context)
        {
            Deserialize(info, context);
        }

        protected override IComponent[] CreateComponentsCore(IDesignerHost host, IDictionary defaultValues)
        {
            IComponent[] components = base.CreateComponentsCore(host, defaultValues);
            ActionButton ab = components[0] as ActionButton;
            if (ab != null)
            {
                //set the name of the control to refresh in rightToLeft mode the toolbarItems
                ab.Name = String.Empty;
                // The stored value must be an ActionButton.SizeType, or the cast throws.
                if (Properties.Contains("PredefinedSize"))
                    ab.PredefinedSize = (ActionButton.SizeType)Properties["PredefinedSize"];
            }
            return components;
        }
    }
}
