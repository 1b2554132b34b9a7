/*
 * Binds a labeled OneToOneRelation selector to an IObjectPadDataControlManager and keeps the two
 * in step both ways. Manager changes arrive through PropertyChanged and are copied onto the label,
 * the null-item option, the touch-screen registration and the selected ListItem. While that
 * happens, the _managerRefreshing flag stops the resulting selection events from being sent back.
 * User selections go the other way into Manager.Value and Modified, and the browse button is
 * passed to Manager.SelectNewValue. The control also watches its parent form's Activated event to
 * show the touch-screen extension, and it focuses the selector on enter or on the first click
 * after leaving.
 */
using System;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
    public partial class ControlObjectPadData : UserControl
    {
        /// <summary>
        /// Form whose Activated event is subscribed. It is kept so the handler can be removed from
        /// that same form after the control leaves it or is disposed.
        /// </summary>
        Form _parentForm;

        IObjectPadDataControlManager _manager;
        /// <summary>
        /// True while manager values are being written into the child controls, so
        /// SelectedObjectChanged raised by those writes does not go back to the manager.
        /// </summary>
        bool _managerRefreshing;

        #region Constructors

        public ControlObjectPadData()
            : this(null)
        {
        }

        public ControlObjectPadData(IObjectPadDataControlManager manager)
        {
            InitializeComponent();

            if (!DesignMode)
            {
                //Standard pictures
                this.oneToOneRelation.ResetButtonBrowseImage();
                this.oneToOneRelation.ResetButtonEditImage();
                this.oneToOneRelation.ButtonBrowseVisible = true;
                this.oneToOneRelation.ButtonEditVisible = false;
            }

            Manager = manager;
        }
        #endregion

        /// <summary>
        /// Moves the PropertyChanged subscription from the old manager to the new one, then replays
        /// every property under the "AllProperties" name so the controls match the new manager at
        /// once. Assigning null, as disposal does, only detaches.
        /// </summary>
        public IObjectPadDataControlManager Manager
        {
            get { return _manager; }
            set
            {
                if (Manager != null)
                {
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }

                _manager = value;

                if (Manager != null)
                {
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        /// <summary>
        /// Each block runs when its own property name or "AllProperties" arrives, so a full replay
        /// refreshes every part in turn. The flag is set before any control is touched and cleared
        /// at the end.
        /// </summary>
        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (Manager == null) return;

            _managerRefreshing = true;

            if (e.PropertyName == "AllowNullItem" || e.PropertyName == "AllProperties")
            {
                this.oneToOneRelation.WithNullObject = Manager.AllowNullItem;
            }

            if (e.PropertyName == "Modified" || e.PropertyName == "AllProperties")
            {
                // A change of Modified is surfaced as this control's own Click event.
                OnClick(EventArgs.Empty);
            }

            if (e.PropertyName == "Name" || e.PropertyName == "AllProperties")
            {
                var name = Manager.Name;
                // A null or empty name hides the whole label row instead of showing a bare colon.
                if (!string.IsNullOrEmpty(name))
                {
                    this.labelName.Text = name + LocalizedText.Colon;
                    this.panelLabelName.Visible = true;
                }
                else
                {
                    this.panelLabelName.Visible = false;
                }

            }

            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(this.oneToOneRelation);
                }
                else
                {
                    TouchScreenExtension.Remove(this.oneToOneRelation);
                }
            }


            //------------------
            //Values
            //------------------
            if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
            {
                object mValue = Manager.Value;
                // Only null or a ListItem is shown; a value of any other type leaves the selector
                // as it is.
                if (mValue == null || mValue is ListItem)
                {
                    ListItem listItem = (ListItem)Manager.Value;

                    // Refreshes only when the selection differs: one side is null, or both are
                    // ListItems with different Id values. Example: if Id 5 is selected and the
                    // manager holds Id 7, the list is refilled with item 7 alone and it is
                    // selected. If both are Id 7, nothing is reloaded.
                    if ((this.oneToOneRelation.SelectedObject == null && listItem != null)
                        || (this.oneToOneRelation.SelectedObject != null && listItem == null)
                        || ((this.oneToOneRelation.SelectedObject != null && listItem != null)
                            && this.oneToOneRelation.SelectedObject is ListItem
                            && (this.oneToOneRelation.SelectedObject as ListItem).Id != listItem.Id)
                        )
                    {
                        if (listItem != null)
                        {
                            this.oneToOneRelation.FillValuesList(new Object[] { listItem });
                        }
                        else
                        {
                            this.oneToOneRelation.FillValuesList(null);
                        }

                        this.oneToOneRelation.SelectedObject = listItem;
                    }
                }
            }

            _managerRefreshing = false;
        }

        #region Form Level

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);

            if (ParentForm != null)
            {
                this._parentForm = ParentForm;

                // Subscribes only while both the control and its form are visible; otherwise the
                // handler is removed.
                if (Visible && _parentForm.Visible)
                {
                    _parentForm.Activated += new EventHandler(this.ParentForm_Activated);
                }
                else
                {
                    _parentForm.Activated -= new EventHandler(this.ParentForm_Activated);
                }
            }
            else if (_parentForm != null)
            {
                _parentForm.Activated -= new EventHandler(this.ParentForm_Activated);
                _parentForm = null;
            }
        }



        private void ParentForm_Activated(object sender, EventArgs e)
        {
            if (_parentForm != null)
            {
                if (Manager != null)
                {
                    if (Manager.UseTouchScreenExtension)
                    {
                        // The extension opens only when this control is the form's active control.
                        if (_parentForm.ActiveControl == this)
                        {
                            TouchScreenExtension.ShowTouchScreenExtension(this.oneToOneRelation);
                        }

                    }
                }
            }
        }

        #endregion

        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);

            SelectText();
        }

        #region Title/Value Label

        private void ControlValueClick(object sender, EventArgs e)
        {
            if (Manager == null)
                return;

            // SelectText clears _firstEnter, including the call made from OnEnter, and leaving the
            // selector sets it again. A click therefore refocuses the selector at most once per
            // visit.
            if (_firstEnter)
            {
                SelectText();
                _firstEnter = false;
            }
        }

        private void ControlValueLeave(object sender, EventArgs e)
        {
            _firstEnter = true;
        }


        #endregion

        private bool _firstEnter = true;

        private void SelectText()
        {
            if (Manager == null)
                return;

            // Focuses the inner selector rather than this container.
            this.oneToOneRelation.Select();
            this.oneToOneRelation.Focus();

            _firstEnter = false;
        }

        private void oneToOneRelation_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (Manager == null)
                return;

            // Skipped during a manager refresh, so only user selections reach the manager. The
            // cast needs the selection to be a ListItem or null.
            if (!_managerRefreshing)
            {
                //Value
                Manager.Value = (ListItem)this.oneToOneRelation.SelectedObject;
                // Marks the value as user-edited and raises Click, matching what the Modified
                // branch above does.
                Manager.Modified = true;

                OnClick(EventArgs.Empty);
            }
        }

        private void oneToOneRelation_BrowseButtonClicked(object sender, EventArgs e)
        {
            if (Manager == null)
                return;

            // The manager decides how a new value is chosen; the base implementation does nothing.
            if (!_managerRefreshing)
            {
                Manager.SelectNewValue();
            }
        }

    }
}
