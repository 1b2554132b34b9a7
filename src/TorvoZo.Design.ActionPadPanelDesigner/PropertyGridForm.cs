/*
 * Shows one component or a selection of components in a modal property grid that exposes only a
 * fixed subset of properties for each type. Each constructor builds the grid, sorts it
 * alphabetically, decides from the selection whether the grid's command area may show, and hands
 * the grid wrapper objects instead of the raw components. CreateObjectWrapper picks the wrapper
 * and its property list from the component's runtime type. The property lists live in the nested
 * Constants class, whose static constructor fills them once from TypeDescriptor before first use.
 * A selection is handed over as an array, which the grid merges as it does any multi-object
 * selection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    public partial class PropertyGridForm : Form
    {
        /// <summary>
        /// With nothing selected, this constructor shows an empty grid.
        /// </summary>
        public PropertyGridForm()
        {
            // propertyGrid stays null until InitializeComponent creates it, so every constructor
            // calls it before touching the grid.
            InitializeComponent();
            propertyGrid.PropertySort = PropertySort.Alphabetical;
        }

        /// <summary>
        /// On the single-component path, the command area is allowed only for a TableLayoutPanel,
        /// and the grid receives the wrapper built for the component, not the component itself.
        /// </summary>
        public PropertyGridForm(IComponent control)
        {
            InitializeComponent();
            propertyGrid.PropertySort = PropertySort.Alphabetical;

            //Design the CommandArea
            propertyGrid.CommandsVisibleIfAvailable = control is TableLayoutPanel;

            // Any IComponent is wrapped here, including one that is not a Control, which falls
            // through to the generic Control subset.
            propertyGrid.SelectedObject = CreateObjectWrapper(control);
        }
        /// <summary>
        /// On the collection path, a null collection throws ArgumentNullException from
        /// ShowCommandArea before any wrapper is built. Only the first item decides the command
        /// area, and items that are not Controls never reach the grid.
        /// </summary>
        public PropertyGridForm(ICollection componentCollection)
        {
            InitializeComponent();
            propertyGrid.PropertySort = PropertySort.Alphabetical;

            //Design the CommandArea
            propertyGrid.CommandsVisibleIfAvailable = ShowCommandArea(componentCollection);

            // An empty collection, or one holding no Control, yields an empty array and therefore
            // an empty grid.
            List<CustomTypeDescriptor> objects = CreateObjectWrappers(componentCollection);
            //PropertyGrid should show all the selected controls!
            propertyGrid.SelectedObjects = objects.ToArray();
        }

        //Determine the selected controls and crreate new objects with the own TypeDescriptor
        private List<CustomTypeDescriptor> CreateObjectWrappers(ICollection objectCollection)
        {
            List<CustomTypeDescriptor> objects = new List<CustomTypeDescriptor>();
            foreach (object obj in objectCollection)
            {
                // Items that are not Controls are skipped without error, unlike the
                // single-component constructor, which wraps any IComponent.
                if (obj is Control)
                    objects.Add(CreateObjectWrapper((Control)obj));
            }
            return objects;
        }

        /// <summary>
        /// Returns true only when the collection is non-empty and its first item is a
        /// TableLayoutPanel; later items are never checked, so {TableLayoutPanel, ActionButton}
        /// gives true while {ActionButton, TableLayoutPanel} gives false.
        /// </summary>
        private bool ShowCommandArea(ICollection componentCollection)
        {
            if (componentCollection == null)
                throw new ArgumentNullException("componentCollection");

            bool bCommandArea = false;

            // The Count check keeps Current from being read on an empty collection, where MoveNext
            // finds no item.
            if (componentCollection.Count > 0)
            {
                IEnumerator iEnum = componentCollection.GetEnumerator();
                // Reset places the enumerator before the first item, and the result of MoveNext is
                // not checked because Count > 0 is taken to mean there is a first item.
                iEnum.Reset();
                iEnum.MoveNext();
                bCommandArea = (iEnum.Current is TableLayoutPanel);
            }
            return bCommandArea;
        }


        /// <summary>
        /// Collects the Control items of a collection in enumeration order and drops everything
        /// else; an empty collection gives an empty list.
        /// </summary>
        private List<Control> CreateControlList(ICollection objectCollection)
        {
            List<Control> controls = new List<Control>();

            foreach (object obj in objectCollection)
            {
                if (obj is Control)
                    controls.Add((Control)obj);
            }
            return controls;
        }

        //Determine the right object and create an own TypeDescriptor for every One
        private CustomTypeDescriptor CreateObjectWrapper(IComponent control)
        {
            CustomTypeDescriptor customTypeDescriptor = null;
            // The checks run in this order and the first match wins, so a type that passes more
            // than one check gets the earlier wrapper. Anything that matches none falls back to
            // the plain Control property subset.
            if (control is ActionButton)
                customTypeDescriptor = CreateObjectWrapper((ActionButton)control);
            else if (control is TableLayoutPanel)
                customTypeDescriptor = CreateObjectWrapper((TableLayoutPanel)control);
            else if (control is ActionPadPanel)
                customTypeDescriptor = CreateObjectWrapper((ActionPadPanel)control);
            else
                customTypeDescriptor =  new CustomTypeDescriptor(control, Constants.ControlProperties);

            return customTypeDescriptor;
        }
        //Create Object-Wrapper-Service for the ActionButton 
        //in order to show only the selected properties in the propertygrid
        private CustomTypeDescriptor CreateObjectWrapper(ActionButton button)
        {
            // ActionButton is the only type that gets its own descriptor class, built over the
            // ActionButton subset, which includes PredefinedSize, RowSpan and ColumnSpan.
            return new ActionButtonTypeDescriptor(button, Constants.ActionButtonProperties);
        }
        //Create Object-Wrapper-Service for the TableLayout Panel
        //in order to show only the selected properties in the propertygrid
        private CustomTypeDescriptor CreateObjectWrapper(TableLayoutPanel panel)
        {
            // The generic wrapper is used with the layout subset, which includes RowCount,
            // ColumnCount and GrowStyle.
            return new CustomTypeDescriptor(panel, Constants.TableLayoutPanelProperties);
        }
        //Create Object-Wrapper-Service for the ActionPadPanel 
        //in order to show only the selected properties in the propertygrid
        private CustomTypeDescriptor CreateObjectWrapper(ActionPadPanel panel)
        {
            // Builds a Name descriptor bound to this particular panel and shown as "(Name)" in the
            // default category.
            NamePropertyDescriptor controlName = new NamePropertyDescriptor(panel, 
                new Attribute[] { CategoryAttribute.Default, 
                new DisplayNameAttribute("(Name)"), 
                new DescriptionAttribute("descr for the name") });

            // The shared static list is copied so that adding the panel-bound Name descriptor
            // leaves Constants.ActionPadPanelProperties unchanged; appending to it directly would
            // make the list grow by one entry on each call.
            List<PropertyDescriptor> propDescriptors = new List<PropertyDescriptor>(Constants.ActionPadPanelProperties);
            propDescriptors.Add(controlName);

            return new CustomTypeDescriptor(panel, propDescriptors);
        }
        //this member contains the property descriptors that are shown in the propertygrid for each control type.
        //To access them used this approach PropertyGridForm.Constants.<member name>!
        public static class Constants
        {
            #region ***Declaration Part***
            //ALL the Props of the Control-Class
            public static PropertyDescriptorCollection ControlAllProps = TypeDescriptor.GetProperties(typeof(Control));
            /// <summary>
            /// Static field initializers, including the AllProps lookups, run before the static
            /// constructor body, so these lists are filled by the time any code outside Constants
            /// reads them.
            /// </summary>
            public static List<PropertyDescriptor> ControlProperties = new List<PropertyDescriptor>();
            //ALL the Props of the ActionButton-Class
            public static PropertyDescriptorCollection ActionButtonAllProps = TypeDescriptor.GetProperties(typeof(ActionButton));
            /// <summary>
            /// This subset is used only through ActionButtonTypeDescriptor.
            /// </summary>
            public static List<PropertyDescriptor> ActionButtonProperties = new List<PropertyDescriptor>();
            //ALL the Props of the TableLayoutPanel-Class
            public static PropertyDescriptorCollection TableLayoutPanelAllProps = TypeDescriptor.GetProperties(typeof(TableLayoutPanel));
            public static List<PropertyDescriptor> TableLayoutPanelProperties = new List<PropertyDescriptor>();
            //ALL the Props of the ActionPadPanel-Class
            public static PropertyDescriptorCollection ActionPadPanelAllProps = TypeDescriptor.GetProperties(typeof(ActionPadPanel));
            /// <summary>
            /// The static constructor fills this list, and CreateObjectWrapper copies it before
            /// extending it.
            /// </summary>
            public static List<PropertyDescriptor> ActionPadPanelProperties = new List<PropertyDescriptor>();
            #endregion

            //Static Constructor to initialize the Member
            static Constants()
            {
                //Control
                ControlProperties.Add(ControlAllProps["Location"]);
                // The string indexer matches a property by name and returns null when the type has
                // no property with that name, so each name here must exist on Control.
                ControlProperties.Add(ControlAllProps["Size"]);
                ControlProperties.Add(ControlAllProps["Anchor"]);
                ControlProperties.Add(ControlAllProps["Dock"]);
                ControlProperties.Add(ControlAllProps["Text"]);
                ControlProperties.Add(ControlAllProps["ForeColor"]);
                ControlProperties.Add(ControlAllProps["BackColor"]);

                //ACTIONBUTTON
                ActionButtonProperties.Add(ActionButtonAllProps["Location"]);
                // Entries are kept in insertion order, but the grid re-sorts properties
                // alphabetically, so the order here does not set the display order.
                ActionButtonProperties.Add(ActionButtonAllProps["PredefinedSize"]);
                ActionButtonProperties.Add(ActionButtonAllProps["TextImageRelation"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Size"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Anchor"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Dock"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Text"]);
                ActionButtonProperties.Add(ActionButtonAllProps["TextAlign"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Font"]);
                ActionButtonProperties.Add(ActionButtonAllProps["ForeColor"]);
                ActionButtonProperties.Add(ActionButtonAllProps["BackColor"]);
                ActionButtonProperties.Add(ActionButtonAllProps["GroupBackColor"]);
                ActionButtonProperties.Add(ActionButtonAllProps["ToolTipText"]);
                ActionButtonProperties.Add(ActionButtonAllProps["ShortcutKey"]);
                ActionButtonProperties.Add(ActionButtonAllProps["DisplayShortcutKey"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Image"]);
                ActionButtonProperties.Add(ActionButtonAllProps["ImageAlign"]);
                ActionButtonProperties.Add(ActionButtonAllProps["UserTagTable"]);
                ActionButtonProperties.Add(ActionButtonAllProps["ActionId"]);
                ActionButtonProperties.Add(ActionButtonAllProps["TabStop"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Pressed"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Shade"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Blocked"]);
                ActionButtonProperties.Add(ActionButtonAllProps["UseBlocked"]);
                ActionButtonProperties.Add(ActionButtonAllProps["Margin"]);
                ActionButtonProperties.Add(ActionButtonAllProps["ImageResourceKey"]);
                ActionButtonProperties.Add(ActionButtonAllProps["CustomImageSize"]);
                //New Added for Table-Layout
                ActionButtonProperties.Add(ActionButtonAllProps["RowSpan"]);
                // RowSpan and ColumnSpan are looked up on the ActionButton type itself, so they
                // must be ordinary properties of that class.
                ActionButtonProperties.Add(ActionButtonAllProps["ColumnSpan"]);

                //TABLELAYOUTPANEL
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["Location"]);
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["Size"]);
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["Anchor"]);
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["Dock"]);
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["RowCount"]);
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["ColumnCount"]);
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["AutoSize"]);
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["AutoSizeMode"]);
                // GrowStyle decides how the table makes room when more controls are added than it
                // has cells.
                TableLayoutPanelProperties.Add(TableLayoutPanelAllProps["GrowStyle"]);

                //ACTIONPADPANEL
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["Name"]);
                // This subset already includes the type's own Name property, and
                // CreateObjectWrapper appends a second, panel-bound Name descriptor to a copy of
                // the list.
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["Size"]);
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["AutoSize"]);
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["AutoSizeMode"]);
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["Anchor"]);
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["Dock"]);
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["SmartResize"]);
                ActionPadPanelProperties.Add(ActionPadPanelAllProps["ShadeGroups"]);
            }
        }
    }
}
