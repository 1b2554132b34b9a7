using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.ConfiguratorPresentationLayer
{
    /// <summary>
    /// The configurator's main window: the topic tree on the left, the selected topic's task pad
    /// or object pad on the right. A property sheet the manager asks for opens in its own window.
    /// A task pad link (a double click carrying the topic path "root/sub/topic") selects that topic.
    /// </summary>
    public class FormConfigurator : Form
    {
        private readonly ConfiguratorWindowManager _manager;
        private SplitContainer splitContainer;
        private TreeView treeViewTopics;
        private Control _shownPad;
        private bool _selectingFromManager;

        public FormConfigurator(ConfiguratorWindowManager manager)
        {
            _manager = manager;
            InitializeComponent();

            Text = _manager.ApplicationTitle;
            Icon = _manager.ApplicationIcon;
            treeViewTopics.ImageList = _manager.Images;
            foreach (TreeNode node in _manager.RootNodes)
            {
                treeViewTopics.Nodes.Add(node);
            }
            _manager.PropertyChanged += Manager_PropertyChanged;
            _manager.PropertySheetRequired += Manager_PropertySheetRequired;
        }

        private void InitializeComponent()
        {
            splitContainer = new SplitContainer();
            treeViewTopics = new TreeView();
            splitContainer.Panel1.SuspendLayout();
            splitContainer.SuspendLayout();
            SuspendLayout();

            treeViewTopics.Dock = DockStyle.Fill;
            treeViewTopics.HideSelection = false;
            treeViewTopics.Name = "treeViewTopics";
            treeViewTopics.AfterSelect += treeViewTopics_AfterSelect;

            splitContainer.Dock = DockStyle.Fill;
            splitContainer.Name = "splitContainer";
            splitContainer.Panel1.Controls.Add(treeViewTopics);

            ClientSize = new Size(1000, 700);
            Controls.Add(splitContainer);
            Name = "FormConfigurator";
            StartPosition = FormStartPosition.CenterScreen;
            splitContainer.Panel1.ResumeLayout(false);
            splitContainer.ResumeLayout(false);
            ResumeLayout(false);
            // The tree's width is set once the split container fills the window: set before, it is
            // kept in proportion to the container's first size.
            PerformLayout();
            splitContainer.SplitterDistance = 220;
        }

        private void treeViewTopics_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (_selectingFromManager || e.Node == null) return;
            Cursor = Cursors.WaitCursor;
            try
            {
                _manager.SelectedNode = e.Node;
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            switch (e.PropertyName)
            {
                case "TaskPad":
                    ShowPad(_manager.TaskPad);
                    break;
                case "ObjectPad":
                    ShowPad(_manager.ObjectPad);
                    break;
                case "SelectedNode":
                    if (treeViewTopics.SelectedNode != _manager.SelectedNode)
                    {
                        _selectingFromManager = true;
                        treeViewTopics.SelectedNode = _manager.SelectedNode;
                        _selectingFromManager = false;
                    }
                    break;
            }
        }

        private void ShowPad(Control pad)
        {
            if (_shownPad == pad) return;
            if (_shownPad != null)
            {
                _shownPad.DoubleClick -= TaskPad_DoubleClick;
                splitContainer.Panel2.Controls.Remove(_shownPad);
            }
            _shownPad = pad;
            if (pad == null) return;
            pad.Dock = DockStyle.Fill;
            if (pad is TaskPadControl)
            {
                pad.DoubleClick += TaskPad_DoubleClick;
            }
            splitContainer.Panel2.Controls.Add(pad);
        }

        private void TaskPad_DoubleClick(object sender, EventArgs e)
        {
            LayoutEventArgs link = e as LayoutEventArgs;
            if (link == null || string.IsNullOrEmpty(link.AffectedProperty)) return;
            TreeNode node = FindNode(treeViewTopics.Nodes, link.AffectedProperty.Split('/'), 0);
            if (node != null)
            {
                treeViewTopics.SelectedNode = node;
            }
        }

        private static TreeNode FindNode(TreeNodeCollection nodes, string[] path, int level)
        {
            foreach (TreeNode node in nodes)
            {
                if (node.Text != path[level]) continue;
                return level == path.Length - 1 ? node : FindNode(node.Nodes, path, level + 1);
            }
            return null;
        }

        private void Manager_PropertySheetRequired(object sender, PropertySheetEventArgs e)
        {
            using (PropertySheetForm form = new PropertySheetForm(e.StorableObjects))
            {
                form.UserControl = e.Control;
                form.ShowDialog(this);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _manager.PropertyChanged -= Manager_PropertyChanged;
                _manager.PropertySheetRequired -= Manager_PropertySheetRequired;
            }
            base.Dispose(disposing);
        }
    }
}
