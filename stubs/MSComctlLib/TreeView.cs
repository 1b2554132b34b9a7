// Stand-in for MSComctlLib (Microsoft Windows Common Controls 6.0, the TreeView part) and its
// AxMSComctlLib wrapper: a WinForms TreeView whose Nodes collection keeps the ActiveX rules
// (flat, 1-based, keyed, nodes added relative to another node).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace MSComctlLib
{
    public enum TreeRelationshipConstants
    {
        tvwFirst = 0,
        tvwLast = 1,
        tvwNext = 2,
        tvwPrevious = 3,
        tvwChild = 4
    }

    public class Node : TreeNode
    {
        private object image;
        internal Nodes Owner;

        public string Key
        {
            get { return Name; }
            set { Name = value; }
        }

        /// <summary>Key or index of the node's picture in the tree's image list.</summary>
        public object Image
        {
            get { return image; }
            set
            {
                image = value;
                if (value is string) ImageKey = SelectedImageKey = (string)value;
                else if (value != null) ImageIndex = SelectedImageIndex = Convert.ToInt32(value) - 1;
            }
        }

        public Node Child => (Node)FirstNode;

        public Node Next => (Node)NextNode;

        public new Node Parent => (Node)base.Parent;

        /// <summary>True when the node is the tree's selected one; set True to select it.</summary>
        public bool Selected
        {
            get { return TreeView != null && TreeView.SelectedNode == this; }
            set { if (value && TreeView != null) TreeView.SelectedNode = this; }
        }

        /// <summary>1-based position in the tree's Nodes collection.</summary>
        public new int Index => Owner.IndexOf(this) + 1;
    }

    public class Nodes : IEnumerable
    {
        private readonly TreeView tree;
        private readonly List<Node> list = new List<Node>();
        private readonly Dictionary<string, Node> keys = new Dictionary<string, Node>();

        public Nodes(TreeView tree)
        {
            this.tree = tree;
        }

        public int Count => list.Count;

        internal int IndexOf(Node node) => list.IndexOf(node);

        public Node this[object Index]
        {
            get { return Find(Index); }
        }

        private Node Find(object Index)
        {
            string key = Index as string;
            if (key != null)
            {
                Node node;
                if (!keys.TryGetValue(key, out node)) throw new ArgumentException("Element not found", nameof(Index));
                return node;
            }
            int i = Convert.ToInt32(Index);
            if (i < 1 || i > list.Count) throw new ArgumentOutOfRangeException(nameof(Index), "Index out of bounds");
            return list[i - 1];
        }

        public Node Add(object Relative = null, object Relationship = null, object Key = null, object Text = null,
            object Image = null, object SelectedImage = null)
        {
            string key = Key == null ? "" : Convert.ToString(Key);
            if (key.Length > 0 && keys.ContainsKey(key)) throw new ArgumentException("Key is not unique in collection", nameof(Key));
            var node = new Node { Owner = this, Key = key, Text = Text == null ? "" : Convert.ToString(Text) };
            if (Image != null) node.Image = Image;
            if (SelectedImage != null) node.SelectedImageKey = Convert.ToString(SelectedImage);

            Node relative = Relative == null || Relative is DBNull || (Relative as string) == "" ? null : Find(Relative);
            var relation = Relationship == null ? TreeRelationshipConstants.tvwNext : (TreeRelationshipConstants)Convert.ToInt32(Relationship);
            if (relative == null) tree.Nodes.Add(node);
            else
            {
                TreeNodeCollection siblings = relative.Parent == null ? tree.Nodes : relative.Parent.Nodes;
                switch (relation)
                {
                    case TreeRelationshipConstants.tvwChild: relative.Nodes.Add(node); break;
                    case TreeRelationshipConstants.tvwFirst: siblings.Insert(0, node); break;
                    case TreeRelationshipConstants.tvwLast: siblings.Add(node); break;
                    case TreeRelationshipConstants.tvwPrevious: siblings.Insert(((TreeNode)relative).Index, node); break;
                    default: siblings.Insert(((TreeNode)relative).Index + 1, node); break;
                }
            }
            list.Add(node);
            if (key.Length > 0) keys.Add(key, node);
            return node;
        }

        public void Clear()
        {
            tree.Nodes.Clear();
            list.Clear();
            keys.Clear();
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }
}

namespace AxMSComctlLib
{
    public class ITreeViewEvents_CollapseEvent
    {
        public MSComctlLib.Node node;
        public ITreeViewEvents_CollapseEvent(MSComctlLib.Node node) { this.node = node; }
    }

    public class ITreeViewEvents_ExpandEvent
    {
        public MSComctlLib.Node node;
        public ITreeViewEvents_ExpandEvent(MSComctlLib.Node node) { this.node = node; }
    }

    public class ITreeViewEvents_KeyUpEvent
    {
        public short keyCode;
        public short shift;
        public ITreeViewEvents_KeyUpEvent(short keyCode, short shift) { this.keyCode = keyCode; this.shift = shift; }
    }

    public delegate void ITreeViewEvents_CollapseEventHandler(object sender, ITreeViewEvents_CollapseEvent e);
    public delegate void ITreeViewEvents_ExpandEventHandler(object sender, ITreeViewEvents_ExpandEvent e);
    public delegate void ITreeViewEvents_KeyUpEventHandler(object sender, ITreeViewEvents_KeyUpEvent e);

    public class AxTreeView : TreeView, ISupportInitialize
    {
        private readonly MSComctlLib.Nodes nodes;

        public event EventHandler ClickEvent;
        public event ITreeViewEvents_CollapseEventHandler Collapse;
        public event ITreeViewEvents_ExpandEventHandler Expand;
        public event ITreeViewEvents_KeyUpEventHandler KeyUpEvent;

        public AxTreeView()
        {
            nodes = new MSComctlLib.Nodes(this);
            HideSelection = false;
        }

        /// <summary>Design-time state of the ActiveX control; the WinForms tree keeps its own.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        public new MSComctlLib.Nodes Nodes => nodes;

        public MSComctlLib.Node SelectedItem
        {
            get { return (MSComctlLib.Node)SelectedNode; }
            set { SelectedNode = value; }
        }

        /// <summary>The ActiveX tree names its image list in its OcxState; here it takes the form's one.</summary>
        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (ImageList == null && FindForm() != null) ImageList = FindImageList(FindForm())?.Images;
        }

        private static AxImageList FindImageList(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                AxImageList list = c as AxImageList ?? FindImageList(c);
                if (list != null) return list;
            }
            return null;
        }

        protected override void OnNodeMouseClick(TreeNodeMouseClickEventArgs e)
        {
            base.OnNodeMouseClick(e);
            if (((HitTest(e.Location).Location & (TreeViewHitTestLocations.Image | TreeViewHitTestLocations.Label)) != 0 || FullRowSelect) && SelectedNode != e.Node) SelectedNode = e.Node;
            ClickEvent?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnAfterCollapse(TreeViewEventArgs e)
        {
            base.OnAfterCollapse(e);
            Collapse?.Invoke(this, new ITreeViewEvents_CollapseEvent((MSComctlLib.Node)e.Node));
        }

        protected override void OnAfterExpand(TreeViewEventArgs e)
        {
            base.OnAfterExpand(e);
            Expand?.Invoke(this, new ITreeViewEvents_ExpandEvent((MSComctlLib.Node)e.Node));
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            KeyUpEvent?.Invoke(this, new ITreeViewEvents_KeyUpEvent((short)e.KeyCode, (short)((int)e.Modifiers >> 16)));
        }

        public void BeginInit() { }

        public void EndInit() { }
    }

    /// <summary>The ImageList ActiveX control: invisible at run time. Its pictures, kept by the ActiveX in
    /// its OcxState, are here the form's resources named "&lt;name&gt;.&lt;key&gt;".</summary>
    public class AxImageList : Control, ISupportInitialize
    {
        internal readonly ImageList Images = new ImageList();

        public AxImageList()
        {
            Visible = false;
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        public void BeginInit() { }

        public void EndInit()
        {
            if (FindForm() == null) return;
            var resources = new ComponentResourceManager(FindForm().GetType());
            foreach (DictionaryEntry entry in resources.GetResourceSet(CultureInfo.InvariantCulture, true, true))
                if (entry.Value is Image && ((string)entry.Key).StartsWith(Name + "."))
                    Images.Images.Add(((string)entry.Key).Substring(Name.Length + 1), (Image)entry.Value);
        }
    }
}
