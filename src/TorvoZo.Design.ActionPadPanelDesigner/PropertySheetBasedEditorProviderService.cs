/*
 * Opens modal property-sheet dialogs for selected designer controls. Two registries drive it: one
 * maps a control type to a connector type, the other maps a connector type to a property-sheet
 * control type, with optional constructor arguments per sheet. To edit, a connector is created for
 * the control's exact type and attached to it, and a sheet is created for the connector's type.
 * Both are shown in a PropertySheetForm sized from the sheet. A multiple selection is filtered to
 * the first item's type and edited together through an array of connectors; the constructor
 * preloads the ActionButton and ActionPadPanel mappings.
 */
using System;
using System.Resources;
using System.Reflection;
using System.CodeDom;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using TorvoZo.Windows.Forms;


namespace TorvoZo.Design.ActionPadPanelDesigner
{
    public class PropertySheetBasedEditorProviderService : IPropertyEditorProviderService
    {
        #region Private members

        /// <summary>
        /// Maps a control type to its IControlConnector type. Lookup is by exact type, so a derived
        /// control type needs its own entry.
        /// </summary>
        private Dictionary<Type, Type> _controlConnectorTypeTable = new Dictionary<Type, Type>();
        /// <summary>
        /// Keyed by connector type, not control type; each value is a PropertySheetControl type.
        /// </summary>
        private Dictionary<Type, Type> _propertySheetCtrlTypeTable = new Dictionary<Type, Type>();
        /// <summary>
        /// Constructor arguments per connector type. With no entry, the sheet is built with its
        /// parameterless constructor.
        /// </summary>
        private Dictionary<Type, object[]> _creationParamsTable = new Dictionary<Type, object[]>();

        #endregion


        #region .ctor

        public PropertySheetBasedEditorProviderService()
        {
            RegisterControlConnector(typeof(ActionButton), typeof(ActionButtonConnector));
            RegisterControlConnector(typeof(ActionPadPanel), typeof(ActionPadPanelConnector));

            // Sheet registrations are keyed by the connector types registered just above, which
            // links the two tables.
            RegisterPropertySheetCtrlType(typeof(ActionButtonConnector), typeof(ActionButtonConnectorPropertySheetCtrl));
            RegisterPropertySheetCtrlType(typeof(ActionPadPanelConnector), typeof(ActionPadPanelPropertySheetCtrl));
        }

        #endregion


        #region Public methods

        /// <summary>
        /// Registering again replaces the previous mapping and drops any stored creation
        /// parameters, so the sheet will then be created without arguments.
        /// </summary>
        public void RegisterPropertySheetCtrlType(Type objectType, Type propertySheetCtrlType)
        {
            if (!typeof(PropertySheetControl).IsAssignableFrom(propertySheetCtrlType))
            {
                throw new ArgumentException("specified Property Sheet Ctrl type is not derived form 'ControlPropertySheet' class!");
            }

            if (this._propertySheetCtrlTypeTable.ContainsKey(objectType))
            {
                this._propertySheetCtrlTypeTable.Remove(objectType);
            }

            this._propertySheetCtrlTypeTable.Add(objectType, propertySheetCtrlType);

            if (this._creationParamsTable.ContainsKey(objectType))
            {
                this._creationParamsTable.Remove(objectType);
            }
        }


        /// <summary>
        /// Works like the two-argument overload but also stores arguments, which
        /// Activator.CreateInstance matches to a sheet constructor. Null and empty arrays are
        /// rejected before any table changes.
        /// </summary>
        public void RegisterPropertySheetCtrlType(Type objectType, Type propertySheetCtrlType, object[] creationParams)
        {
            if (!typeof(PropertySheetControl).IsAssignableFrom(propertySheetCtrlType))
            {
                throw new ArgumentException("specified Property Sheet Ctrl type is not derived form 'ControlPropertySheet' class!");
            }

            if (creationParams == null)
            {
                throw new ArgumentNullException("creationParams");
            }
            if (creationParams.Length == 0)
            {
                throw new ArgumentException("creationParams");
            }

            if (this._propertySheetCtrlTypeTable.ContainsKey(objectType))
            {
                this._propertySheetCtrlTypeTable.Remove(objectType);
            }
            
            this._propertySheetCtrlTypeTable.Add(objectType, propertySheetCtrlType);

            if (this._creationParamsTable.ContainsKey(objectType))
            {
                this._creationParamsTable.Remove(objectType);
            }
            this._creationParamsTable.Add(objectType, creationParams);
        }


        /// <summary>
        /// Replaces any earlier connector for the same control type. Both types are validated
        /// before the table changes.
        /// </summary>
        public void RegisterControlConnector(Type objectType, Type connectorType)
        {
            if (!typeof(Control).IsAssignableFrom(objectType))
            {
                throw new ArgumentException("specified object type is not derived from 'Control' type!");
            }
            if (!typeof(IControlConnector).IsAssignableFrom(connectorType))
            {
                throw new ArgumentException("specified connector type does not implement 'IControlConnector' interface!");
            }

            if (this._controlConnectorTypeTable.ContainsKey(objectType))
            {
                this._controlConnectorTypeTable.Remove(objectType);
            }
            this._controlConnectorTypeTable.Add(objectType, connectorType);
        }

        #endregion


        #region Private methods

        /// <summary>
        /// A type is editable only when both links exist. For example, ActionButton maps to
        /// ActionButtonConnector, which maps to ActionButtonConnectorPropertySheetCtrl, giving
        /// true; a control registered with a connector but no sheet gives false.
        /// </summary>
        private bool IsEditableType(Type objectType)
        {
            bool retval = false;
            Type tableEntryType = null;

            if (this._controlConnectorTypeTable.TryGetValue(objectType, out tableEntryType))
            {
                Type propSheetCtrlType = null;
                if (this._propertySheetCtrlTypeTable.TryGetValue(tableEntryType, out propSheetCtrlType))
                {
                    retval = true;
                }
            }

            return retval;
        }


        private Type GetControlConnectorType(Type objectType)
        {
            Type retval = null;

            // Unregistered types give null, because TryGetValue leaves the out value at its
            // default.
            this._controlConnectorTypeTable.TryGetValue(objectType, out retval);

            return retval;
        }


        private IControlConnector CreateControlConnector(Type objectType)
        {
            IControlConnector retval = null;

            if (this._controlConnectorTypeTable.ContainsKey(objectType))
            {
                // Connector types need a public parameterless constructor.
                retval = Activator.CreateInstance(this._controlConnectorTypeTable[objectType]) as IControlConnector;
            }

            return retval;
        }


        private PropertySheetControl CreatePropertySheetCtrl(Type objectType)
        {
            PropertySheetControl retval = null;

            if (this._propertySheetCtrlTypeTable.ContainsKey(objectType))
            {
                // For example, after RegisterPropertySheetCtrlType(t, s, new object[]{ 42 }) the
                // sheet is created as new s(42).
                if (this._creationParamsTable.ContainsKey(objectType))
                {
                    object[] creationParams = this._creationParamsTable[objectType];
                    retval = Activator.CreateInstance(this._propertySheetCtrlTypeTable[objectType], creationParams) as PropertySheetControl;
                }
                else
                {
                    retval = Activator.CreateInstance(this._propertySheetCtrlTypeTable[objectType]) as PropertySheetControl;
                }
            }

            return retval;
        }
        #endregion


        #region IPropertyEditorService members


        /// <summary>
        /// Returns without action for non-controls and for types without the full mapping chain.
        /// </summary>
        public void ShowProperties(IComponent component)
        {
            if (!(component is Control))
            {
                return;
            }
            if (!IsEditableType(component.GetType()))
            {
                return;
            }

            IControlConnector connector = CreateControlConnector(component.GetType());
            if (connector != null)
            {
                // The connector is attached to the control and then handed to the dialog as the
                // single IStorableObject it edits. The cast requires every registered connector
                // type to implement IStorableObject.
                connector.ConnectTo(component as Control);

                PropertySheetControl propSheetCtrl = CreatePropertySheetCtrl(connector.GetType());
                if (propSheetCtrl != null)
                {
                    // The form is the sheet size plus a fixed margin; a 400 x 300 sheet gives a
                    // 410 x 425 form.
                    Size formSize = new Size(propSheetCtrl.Size.Width, propSheetCtrl.Size.Height);
                    formSize.Width += 10;
                    formSize.Height += 125;

                    using (PropertySheetForm dialog = new PropertySheetForm((IStorableObject)connector))
                    {
                        dialog.PropertySheetControl = propSheetCtrl;
                        dialog.Size = formSize;
                        dialog.ShowDialog();

                        // Runs pending window messages after the modal dialog closes and before
                        // the sheet is disposed.
                        Application.DoEvents();

                        dialog.Dispose();
                    }
                    
                    // The sheet control is created here and disposed here once the dialog is gone.
                    propSheetCtrl.Dispose();
                    propSheetCtrl = null;
                }
            }
        }


        /// <summary>
        /// A null collection throws and an empty one returns. Whether anything is edited is decided
        /// by the first item alone.
        /// </summary>
        public void ShowProperties(ICollection components)
        {
            if (components == null)
            {
                throw new ArgumentNullException("components");
            }
            if (components.Count == 0)
            {
                return;
            }

            IEnumerator componentsEnum = components.GetEnumerator();

            //get first item to check type to edit
            componentsEnum.Reset();
            // The first enumerated item is cast to IComponent, so the cast throws if that item is
            // not a component.
            componentsEnum.MoveNext();

            IComponent firstComponent = (IComponent)componentsEnum.Current;
            //check type of object
            if (!(firstComponent is Control))
            {
                return;
            }
            //check wheather type is editable or not
            if (!IsEditableType(firstComponent.GetType()))
            {
                return;
            }

            // A single item takes the one-object path above.
            if (components.Count == 1)
            {
                this.ShowProperties(firstComponent);
                return;
            }

            //merge all scpecified properties

            //filter objects by type of first object - we accept only objects of the
            // same type!!!
            Type componentType = firstComponent.GetType();
            List<Control> controls = new List<Control>();
            foreach (IComponent component in components)
            {
                // Items of the first item's type, or derived from it, are kept; all others are
                // left out without notice.
                if (componentType.IsAssignableFrom(component.GetType()))
                {
                    controls.Add(component as Control);
                }
            }

            //create tables of same type objects
            List<IStorableObject> connectors = new List<IStorableObject>();
            foreach (Control control in controls)
            {
                // Each connector is built for the first item's type, so derived items get the same
                // connector type. The result cannot be null here, because that type passed
                // IsEditableType.
                IControlConnector connector = CreateControlConnector(componentType);
                connector.ConnectTo(control);
                connectors.Add((IStorableObject)connector);
            }
            IStorableObject[] connectorsArray = new IStorableObject[connectors.Count];
            connectors.CopyTo(connectorsArray, 0);

            //create control
            PropertySheetControl propSheetCtrl = CreatePropertySheetCtrl(GetControlConnectorType(componentType));
            // Returns without showing a dialog if no sheet could be created, although the
            // connectors are already attached.
            if (propSheetCtrl != null)
            {
                Size formSize = new Size(propSheetCtrl.Size.Width, propSheetCtrl.Size.Height);
                formSize.Width += 10;
                formSize.Height += 125;

                // The dialog edits all the connectors together as one batch.
                using (PropertySheetForm dialog = new PropertySheetForm(connectorsArray))
                {
                    dialog.PropertySheetControl = propSheetCtrl;
                    dialog.Size = formSize;
                    dialog.ShowDialog();

                    Application.DoEvents();

                    dialog.Dispose();
                }

                propSheetCtrl.Dispose();
                propSheetCtrl = null;
            }
        }

        #endregion
    }

}
