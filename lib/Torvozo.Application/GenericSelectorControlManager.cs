using System;
using System.Collections.Generic;
using System.ComponentModel;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// Manager of a generic selector: a list of generic displayers that the user can extend and
    /// shorten. A derived manager creates and deletes the displayers; a value changed in any of
    /// them is raised as OneValueChanged.
    /// </summary>
    public abstract class GenericSelectorControlManager : IGenericSelectorControlManager, INotifyPropertyChanged, IDisposable
    {
        private List<IGenericDisplayerControlManager> _controlManagers;
        private bool _allowManagement;
        private string _customAddWithSearchToolTipText;
        private string _customAddFastToolTipText;
        private string _customDeleteToolTipText;

        protected GenericSelectorControlManager(IWindowManager windowManagerOwner, List<IGenericDisplayerControlManager> controlManagers, string name)
        {
            Name = name;
            ControlManagers = controlManagers;
        }

        public string Name { get; private set; }

        /// <summary>
        /// Assigning another list moves the OneValueChanged subscription to its displayers.
        /// </summary>
        public virtual List<IGenericDisplayerControlManager> ControlManagers
        {
            get { return _controlManagers; }
            protected set
            {
                if (_controlManagers != value)
                {
                    SubscribeDisplayers(_controlManagers, false);
                    _controlManagers = value;
                    SubscribeDisplayers(_controlManagers, true);
                    OnPropertyChanged(new PropertyChangedEventArgs("ControlManagers"));
                }
            }
        }

        public virtual bool AllowManagement
        {
            get { return _allowManagement; }
            protected set
            {
                if (_allowManagement != value)
                {
                    _allowManagement = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("AllowManagement"));
                }
            }
        }

        public virtual string CustomAddWithSearchToolTipText
        {
            get { return _customAddWithSearchToolTipText; }
            protected set
            {
                if (_customAddWithSearchToolTipText != value)
                {
                    _customAddWithSearchToolTipText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CustomAddWithSearchToolTipText"));
                }
            }
        }

        public virtual string CustomAddFastToolTipText
        {
            get { return _customAddFastToolTipText; }
            protected set
            {
                if (_customAddFastToolTipText != value)
                {
                    _customAddFastToolTipText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CustomAddFastToolTipText"));
                }
            }
        }

        public virtual string CustomDeleteToolTipText
        {
            get { return _customDeleteToolTipText; }
            protected set
            {
                if (_customDeleteToolTipText != value)
                {
                    _customDeleteToolTipText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CustomDeleteToolTipText"));
                }
            }
        }

        /// <summary>
        /// False while one of the displayers built from attributes misses a value that must be
        /// filled.
        /// </summary>
        public virtual bool IsMandatoryDataFilled
        {
            get
            {
                if (ControlManagers != null)
                {
                    foreach (IGenericDisplayerControlManager controlManager in ControlManagers)
                    {
                        GenericDisplayerControlManager attributesDisplayer = controlManager as GenericDisplayerControlManager;
                        if (attributesDisplayer != null && !attributesDisplayer.IsMandatoryDataFilled)
                        {
                            return false;
                        }
                    }
                }
                return true;
            }
        }

        /// <summary>
        /// The displayer whose source is the given id, or null.
        /// </summary>
        public virtual IGenericDisplayerControlManager GetSpecificSubControlManager(string sourceId)
        {
            if (ControlManagers != null && !string.IsNullOrEmpty(sourceId))
            {
                foreach (IGenericDisplayerControlManager controlManager in ControlManagers)
                {
                    if (controlManager != null && controlManager.SourceId == sourceId)
                    {
                        return controlManager;
                    }
                }
            }
            return null;
        }

        public abstract void AddNewControlManagers(bool withSearch);

        public abstract void DeleteControlManager(IGenericDisplayerControlManager controlManager);

        /// <summary>
        /// Valid when every displayer is valid; validation stops at the first failure.
        /// </summary>
        public virtual bool ValidateValues()
        {
            if (ControlManagers != null)
            {
                foreach (IGenericDisplayerControlManager controlManager in ControlManagers)
                {
                    if (!controlManager.ValidateValues())
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        public event ValueChangedEventHandler OneValueChanged;

        protected virtual void OnOneValueChanged(ValueChangedEventArgs e)
        {
            if (OneValueChanged != null)
            {
                OneValueChanged(this, e);
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }

        private void SubscribeDisplayers(List<IGenericDisplayerControlManager> controlManagers, bool subscribe)
        {
            if (controlManagers == null)
            {
                return;
            }
            foreach (IGenericDisplayerControlManager controlManager in controlManagers)
            {
                Torvozo.PresentationLayer.GenericDisplayerControlManager displayer = controlManager as Torvozo.PresentationLayer.GenericDisplayerControlManager;
                if (displayer != null)
                {
                    if (subscribe)
                    {
                        displayer.OneValueChanged += Displayer_OneValueChanged;
                    }
                    else
                    {
                        displayer.OneValueChanged -= Displayer_OneValueChanged;
                    }
                }
            }
        }

        private void Displayer_OneValueChanged(object sender, ValueChangedEventArgs e)
        {
            OnOneValueChanged(e);
        }

        protected bool Disposed { get; private set; }

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Unhooks the displayers; they belong to the derived manager that created them.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    SubscribeDisplayers(_controlManagers, false);
                    _controlManagers = null;
                }
                Disposed = true;
            }
        }
    }
}
