/*
 * Tool-window form hosting a PropertyGrid that shows a single editable "(Name)" entry for a given
 * control. The control is wrapped in a CustomTypeDescriptor whose only descriptor is a
 * NamePropertyDescriptor. Renaming in the grid therefore goes through that descriptor, which
 * strips spaces and updates the designer site name.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Collections.Generic;


namespace TorvoZo.Design.ActionPadPanelDesigner {
    public class NameEditOnlyPropertyGridForm : Form {
        private System.Windows.Forms.PropertyGrid propertyGrid;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// With this constructor no object is selected, so the grid stays empty.
        /// </summary>
        public NameEditOnlyPropertyGridForm() {
            this.InitializeComponent();
            this.propertyGrid.PropertySort = PropertySort.Alphabetical;
        }

        public NameEditOnlyPropertyGridForm(Control control) {
            this.InitializeComponent();

            this.propertyGrid.PropertySort = PropertySort.Alphabetical;

            bool isTableLayoutPanel = control is TableLayoutPanel;
            // The command pane, which shows designer verbs, is enabled only for TableLayoutPanel
            // targets.
            this.propertyGrid.CommandsVisibleIfAvailable = isTableLayoutPanel;
            this.propertyGrid.SelectedObject = CreateObjectWrapper(control);
        }


        /// <summary>
        /// Builds a wrapper holding exactly one descriptor, so no other property of the control is
        /// visible.
        /// </summary>
        private CustomTypeDescriptor CreateObjectWrapper(Control panel) {
            NamePropertyDescriptor desc = new NamePropertyDescriptor(panel, new Attribute[3]{CategoryAttribute.Default,
                                                                                                  new DisplayNameAttribute("(Name)"),
                                                                                                  new DescriptionAttribute("descr for the name")});
            List<PropertyDescriptor> desclst = new List<PropertyDescriptor>();
            desclst.Add(desc);
            // The same control is both the wrapped object and the component the name descriptor
            // writes to.
            return new CustomTypeDescriptor(panel, desclst);
        }


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            // The components container is disposed only on explicit disposal.
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NameEditOnlyPropertyGridForm));
            this.propertyGrid = new System.Windows.Forms.PropertyGrid();
            this.SuspendLayout();
            // 
            // propertyGrid
            // 
            resources.ApplyResources(this.propertyGrid, "propertyGrid");
            this.propertyGrid.Name = "propertyGrid";
            // 
            // NameEditOnlyPropertyGridForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.propertyGrid);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.Name = "NameEditOnlyPropertyGridForm";
            this.ResumeLayout(false);

        }

        #endregion
    }
}
