using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.ConfiguratorPresentationLayer
{
    public delegate void PropertySheetEventHandler(object sender, PropertySheetEventArgs e);

    /// <summary>
    /// Asks the configurator window to show a property sheet control editing the objects.
    /// </summary>
    public class PropertySheetEventArgs : EventArgs
    {
        public PropertySheetEventArgs(ConfiguratorWindowManager manager, PropertySheetControl control, IStorableObject[] storableObjects)
        {
            Manager = manager;
            Control = control;
            StorableObjects = storableObjects;
        }

        public ConfiguratorWindowManager Manager { get; private set; }
        public PropertySheetControl Control { get; private set; }
        public IStorableObject[] StorableObjects { get; private set; }
    }

    /// <summary>
    /// What the configurator window shows: the application's title, logo and icon, the topic
    /// tree, and the task pad or object pad of the selected topic. An application derives it and
    /// announces each change through PropertyChanged (by property name).
    /// </summary>
    public abstract class ConfiguratorWindowManager : INotifyPropertyChanged
    {
        public abstract String ApplicationTitle { get; }
        public abstract Image ApplicationLogo { get; }
        public abstract Icon ApplicationIcon { get; }
        public abstract BindingList<TreeNode> RootNodes { get; }
        public abstract TreeNode SelectedNode { get; set; }
        public abstract ImageList Images { get; }
        public abstract TaskPadControl TaskPad { get; set; }
        public abstract ObjectPadControl ObjectPad { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
        public event PropertySheetEventHandler PropertySheetRequired;

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, e);
        }

        protected virtual void OnPropertySheetRequired(PropertySheetEventArgs e)
        {
            if (PropertySheetRequired != null)
                PropertySheetRequired(this, e);
        }
    }
}
