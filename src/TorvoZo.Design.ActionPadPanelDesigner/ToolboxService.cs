using System;
using System.Collections;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    /// <summary>
    /// The toolbox of the design surface, which the designers ask for the tool the user picked and
    /// tell when it has been placed. The designer's tools are the buttons of its tool bar, which
    /// place a control at once, so a tool stays selected only until it is used. The designers ask
    /// nothing else: the other members are not served.
    /// </summary>
    class ToolboxService : IToolboxService
    {
        private ToolboxItem _selected;

        public ToolboxItem GetSelectedToolboxItem()
        {
            return _selected;
        }

        public ToolboxItem GetSelectedToolboxItem(IDesignerHost host)
        {
            return _selected;
        }

        public void SetSelectedToolboxItem(ToolboxItem toolboxItem)
        {
            _selected = toolboxItem;
        }

        public void SelectedToolboxItemUsed()
        {
            _selected = null;
        }

        /// <summary>
        /// A tool being placed shows the cross; without one the designer keeps its own cursor.
        /// </summary>
        public bool SetCursor()
        {
            if (_selected == null) return false;
            Cursor.Current = Cursors.Cross;
            return true;
        }

        private static Exception NotServed()
        {
            return new NotSupportedException("The action pad designer's tools are the buttons of its tool bar.");
        }

        public CategoryNameCollection CategoryNames { get { throw NotServed(); } }
        public string SelectedCategory { get { throw NotServed(); } set { throw NotServed(); } }
        public void AddCreator(ToolboxItemCreatorCallback creator, string format) { throw NotServed(); }
        public void AddCreator(ToolboxItemCreatorCallback creator, string format, IDesignerHost host) { throw NotServed(); }
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, IDesignerHost host) { throw NotServed(); }
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, string category, IDesignerHost host) { throw NotServed(); }
        public void AddToolboxItem(ToolboxItem toolboxItem) { throw NotServed(); }
        public void AddToolboxItem(ToolboxItem toolboxItem, string category) { throw NotServed(); }
        public ToolboxItem DeserializeToolboxItem(object serializedObject) { throw NotServed(); }
        public ToolboxItem DeserializeToolboxItem(object serializedObject, IDesignerHost host) { throw NotServed(); }
        public ToolboxItemCollection GetToolboxItems() { throw NotServed(); }
        public ToolboxItemCollection GetToolboxItems(IDesignerHost host) { throw NotServed(); }
        public ToolboxItemCollection GetToolboxItems(string category) { throw NotServed(); }
        public ToolboxItemCollection GetToolboxItems(string category, IDesignerHost host) { throw NotServed(); }
        public bool IsSupported(object serializedObject, IDesignerHost host) { throw NotServed(); }
        public bool IsSupported(object serializedObject, ICollection filterAttributes) { throw NotServed(); }
        public bool IsToolboxItem(object serializedObject) { throw NotServed(); }
        public bool IsToolboxItem(object serializedObject, IDesignerHost host) { throw NotServed(); }
        public void Refresh() { throw NotServed(); }
        public void RemoveCreator(string format) { throw NotServed(); }
        public void RemoveCreator(string format, IDesignerHost host) { throw NotServed(); }
        public void RemoveToolboxItem(ToolboxItem toolboxItem) { throw NotServed(); }
        public void RemoveToolboxItem(ToolboxItem toolboxItem, string category) { throw NotServed(); }
        public object SerializeToolboxItem(ToolboxItem toolboxItem) { throw NotServed(); }
    }
}
