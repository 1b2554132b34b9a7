using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Collections.Generic;
using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    /// <summary>
    /// Designer types registered here take precedence over the designer found from the component's
    /// metadata.
    /// </summary>
    public class DesignerCreationService: IDesignerCreationService
    {
        private Dictionary<Type, Type> _designerTypeTable = new Dictionary<Type, Type>();
        public DesignerCreationService()
        {
        }

        /// <summary>
        /// Registering a type again replaces its earlier designer. A null componentType throws from
        /// the dictionary.
        /// </summary>
        public void RegisterDesigner(Type componentType, Type designerType)
        {
            if (_designerTypeTable.ContainsKey(componentType))
                _designerTypeTable.Remove(componentType);

            _designerTypeTable.Add(componentType, designerType);
        }
        
        public IDesigner CreateDesigner(IComponent component)
        {
            if (component == null)
                throw new ArgumentNullException("component");

            //Initialize the return value with null to determine whether we can create our designer or not
            IDesigner designer = null;
            //Check whether there exists a designer type 
            Type type = null;
            // The lookup matches the exact runtime type, so subclasses of a registered type get
            // the default designer.
            if (_designerTypeTable.TryGetValue(component.GetType(), out type))
            {
                //We found one so create a designer instance with that type 
                designer = Activator.CreateInstance(type) as IDesigner;
            }

            //Try with default creation if okay
            if (designer == null)
            {
                // This may still return null when the component has no designer.
                designer = TypeDescriptor.CreateDesigner(component, typeof(IDesigner));
            }
            return designer;           
        }
        
        public IRootDesigner CreateRootDesigner(IComponent component)
        {
            if (component == null)
                throw new ArgumentNullException("component");

            //Initialize the return value with null to determine whether we can create our designer or not
            IRootDesigner designer = null;

            Type type = null;
            if (_designerTypeTable.TryGetValue(component.GetType(), out type))
            {
                designer = Activator.CreateInstance(type) as IRootDesigner;
            }

            if (designer == null)
            {
                // A null result from CreateDesigner passes through the cast, so callers can get
                // null.
                designer = (IRootDesigner)TypeDescriptor.CreateDesigner(component, typeof(IRootDesigner));
            }
            return designer;
        }
    }
}
