/*
 * Shows a composite capture input: a check box for an "unknown" value at the top and, beneath it,
 * one child capture control per sub-manager of an IGenericControlManager, stacked in a one-column
 * table. The Manager setter subscribes to the manager's events and then replays an "AllProperties"
 * change. Manager_PropertyChanged therefore builds the children, binds the check box and copies
 * the value in one pass, and later named changes redo only their own part. When the check box's
 * manager reports a new value, the table is enabled only while that value is false. UpdateSizes
 * then pins the control's height to what the visible parts need. Every child ever created is kept
 * until disposal, even after a rebuild removes it from view.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public partial class ControlGenericCapture : ControlBaseCapture
    {
        #region variables
        
        /// <summary>
        /// Shared label width for the check box and all current children. It only grows while
        /// controls are built, and the SpecificTextWidth setter pushes it down to them.
        /// </summary>
        private int _textsWidth;
        private IGenericControlManager _manager;

        #endregion

        #region constructors

        public ControlGenericCapture()
            :this(null)
        {
        }

        /// <summary>
        /// Every child created across all rebuilds. These are owned here and released in Dispose;
        /// unlike the current list, this one is never cleared on a rebuild.
        /// </summary>
        private List<ControlBaseCapture> _createdControlBases = new List<ControlBaseCapture>();
        /// <summary>
        /// Children shown in the table right now, cleared and refilled on each ControlManagers
        /// change.
        /// </summary>
        private List<ControlBaseCapture> _currentControlBases = new List<ControlBaseCapture>();

        public ControlGenericCapture(IGenericControlManager manager)
        {
            // The settings below repeat InitializeComponent and partly override it. For example,
            // the check box's text width ends at 35 instead of 29, and the table and check box
            // margins become zero.
            InitializeComponent();

            panelCapture.SuspendLayout();
            SuspendLayout();

            #region >tableLayoutPanelControls

            tableLayoutPanelControls.AutoSize = true;
            tableLayoutPanelControls.ColumnCount = 1;
            tableLayoutPanelControls.ColumnStyles.Add(new ColumnStyle());
            tableLayoutPanelControls.Dock = DockStyle.Top;
            tableLayoutPanelControls.Location = new Point(0,18);
            tableLayoutPanelControls.Margin = new Padding(0);
            tableLayoutPanelControls.RowCount = 1;
            tableLayoutPanelControls.RowStyles.Add(new RowStyle());
            tableLayoutPanelControls.Size = new Size(156, 0);
            tableLayoutPanelControls.TabIndex = 2;
           
            #endregion

            #region >controlBoolean
		    
            controlBoolean.AutoSize = true;
            controlBoolean.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            controlBoolean.Dock = DockStyle.Top;
            controlBoolean.Location = new Point(0, 0);
            controlBoolean.Margin = new Padding(0);
            controlBoolean.Manager = null;
            controlBoolean.MaximumSize = new Size(0, 20);
            controlBoolean.MinimumSize = new Size(15, 18);
            controlBoolean.Size = new Size(156, 18);
            controlBoolean.SpecificTextWidth = 35;
            controlBoolean.TabIndex = 0;

            #endregion

            #region >panelCapture

            panelCapture.AutoSize = true;
            panelCapture.Dock = DockStyle.Fill;
            panelCapture.Location = new Point(0, 0);
            panelCapture.Margin = new Padding(0);
            panelCapture.Size = new Size(156, 24);
            panelCapture.TabIndex = 3;

            #endregion

            #region >ControlGenericCapture

            AutoSize = true;
            
            Padding = new Padding(0);
            Size = new Size(156, 24);

            #endregion

            // Hands the panel to the base class as its capture area and hides the base class's own
            // display text.
            SpecificCaptureControl = panelCapture;
            SpecificDisplayTextVisible = false;

            panelCapture.ResumeLayout(false);
            panelCapture.PerformLayout();
            ResumeLayout(false);
            PerformLayout();

            // Assigned last, so the first AllProperties refresh runs after layout has been
            // resumed.
            Manager = manager;
        }

        #endregion

        #region public properties


        /// <summary>
        /// Before the swap, handlers come off both the old manager and the check box's manager.
        /// With a non-null value, the AllProperties call re-binds everything, including the check
        /// box handler. Setting null leaves the check box bound to its old manager, but nothing
        /// listens to it any more.
        /// </summary>
        public IGenericControlManager Manager
        {
            get { return _manager;}
            set
            {
                if (Manager != null)
                {
                    Manager.ValueCheckedFailed -= Manager_ValueCheckedFailed;
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }

                if (controlBoolean.Manager != null)
                {
                    controlBoolean.Manager.ValueChanged -= UnknownManager_ValueChanged;
                }

                _manager = value;

                if (Manager != null)
                {
                    Manager.ValueCheckedFailed += Manager_ValueCheckedFailed;
                    Manager.PropertyChanged += Manager_PropertyChanged;

                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        /// <summary>
        /// Unlike the build path, setting this pushes the width to the check box and to every
        /// current child so their labels line up.
        /// </summary>
        public override int SpecificTextWidth
        {
            get { return _textsWidth; }
            set
            {
                _textsWidth = value;
                controlBoolean.SpecificTextWidth = SpecificTextWidth;
                
                if (_currentControlBases != null && _currentControlBases.Count>0)
                {
                    foreach (ControlBaseCapture createdControl in _currentControlBases)
                    {
                        createdControl.SpecificTextWidth = SpecificTextWidth;
                    }
                }
            }
        }

        #endregion

		#region events, eventhandling, overrides

        /// <summary>
        /// Each branch reacts to its own property name, and all of them run for the pseudo-name
        /// AllProperties. The height is recomputed after any change.
        /// </summary>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (Manager == null)
                return;

            var unknownManager = Manager.UnknownValueManager;

            if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
            {
                Enabled = Manager.AllowUpdate;
            }

            if (e.PropertyName=="ControlManagers" || e.PropertyName=="AllProperties")
            {
                var subManagerList = Manager.ControlManagers;
                // True when children were already shown; then the existing width is pushed onto
                // the new children afterwards. On a first build the width only grows to the widest
                // child (widths 0, 40 and 60 give 60) and is not pushed down.
                var updateSize = _currentControlBases != null && _currentControlBases.Count > 0;

                // A null or empty sub-manager list leaves the table empty after this.
                tableLayoutPanelControls.Controls.Clear();
                _currentControlBases.Clear();

                if (subManagerList!=null && subManagerList.Count>0)
                {
                    foreach (var subManager in Manager.ControlManagers)
                    {
                        var createdControlbase = PresentationLayerHelper.CreateControlBaseFromBaseControlManager(subManager);
                        if (createdControlbase != null)
                        {
                            if (!updateSize)
                            {
                                _textsWidth = Math.Max(_textsWidth, createdControlbase.SpecificTextWidth);
                            }

                            _currentControlBases.Add(createdControlbase);
                        }
                    }
                    
                    // Old children stay in this list after the table is cleared, so Dispose can
                    // still release them.
                    _createdControlBases.AddRange(_currentControlBases);

                    if (updateSize)
                    {
                        SpecificTextWidth = _textsWidth;
                    }

                    if (_currentControlBases != null && _currentControlBases.Count > 0)
                    {
                        var y = 0;
                        // Row 0 stays empty, and the children go into rows 1 to Count, with one
                        // auto-size row style per child.
                        tableLayoutPanelControls.RowCount = _currentControlBases.Count+1;
                        tableLayoutPanelControls.RowStyles.Clear();
                        foreach (var controlbase in _currentControlBases)
                        {
                            tableLayoutPanelControls.RowStyles.Add(new RowStyle(SizeType.AutoSize));
                            if (y == 0)
                            {
                                // The first child gets 3-pixel top and bottom spacing only if
                                // something sits next to it: the check box or another child. A
                                // lone child without a check box gets no margin.
                                if (unknownManager!=null || _currentControlBases.Count>1)
                                {
                                    controlbase.Margin = new Padding(0, 3, 0, 3);
                                }
                                else
                                {
                                    controlbase.Margin = new Padding(0);
                                }
                            }
                            else if (y > 0)
                            {
                                controlbase.Margin = new Padding(0, 3, 0, 3);
                            }

                            controlbase.Dock = DockStyle.Fill;
                            controlbase.TabStop = true;
                            // Tab order follows the stacking order.
                            controlbase.TabIndex = y;
                            tableLayoutPanelControls.SetColumn(controlbase, 0);
                            tableLayoutPanelControls.SetRow(controlbase, y + 1);
                            y++;
                        }

                        tableLayoutPanelControls.Controls.AddRange(_currentControlBases.ToArray());
                    }
                }
            }

            if (e.PropertyName == "UnknownValueManager" || e.PropertyName == "AllProperties")
            {
                if (controlBoolean.Manager != null)
                {
                    controlBoolean.Manager.ValueChanged -= UnknownManager_ValueChanged;
                }

                controlBoolean.Manager = unknownManager;
                // The check box is shown only when an unknown-value manager exists. The handler is
                // re-hooked on the new manager below so that its changes can toggle the table.
                controlBoolean.Visible = unknownManager != null;

                if (unknownManager!=null)
                {
                    //TextWidth von Unknownelement muss mit übergeben werden, damit im Checkboxelement schon korrekt gesetzt werden kann.
                    _textsWidth = Math.Max(_textsWidth, controlBoolean.SpecificTextWidth);
                }

                if (controlBoolean.Manager != null)
                {
                    controlBoolean.Manager.ValueChanged += UnknownManager_ValueChanged;
                }
            }

            if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
            {
                // Copies the manager's value into the check box. Null means unknown and checks it,
                // a bool is taken as is, and any other value (for example 5) unchecks it.
                if (unknownManager != null )
                {
                    var v = Manager.Value;
                    if (v == null)
                    {
                        unknownManager.Value = true;
                    }
                    else if (v is bool)
                    {
                        unknownManager.Value = (bool)v;
                    }
                    else
                    {
                        unknownManager.Value = false;
                    }
                }
            }

            UpdateSizes();
        }

        /// <summary>
        /// After a failed value check, focus goes to the check box when an unknown-value manager
        /// exists, and otherwise to the table of children.
        /// </summary>
        private void Manager_ValueCheckedFailed(object sender, ValueCheckedFailedEventArgs e)
        {
            if (Manager == null)
                return;

            if (Manager.UnknownValueManager!=null)
            {
                controlBoolean.Select();
                controlBoolean.Focus();
            }
            else
            {
                tableLayoutPanelControls.Select();
                tableLayoutPanelControls.Focus();
            }
        }

        /// <summary>
        /// The table is enabled while the check box value is false. If that value is not a bool,
        /// the manager's own bool value decides, and if neither is a bool the table stays enabled.
        /// Resizing happens only when the state actually flips.
        /// </summary>
        private void UnknownManager_ValueChanged(object sender, ValueChangedEventArgs e)
        {
            if (Manager == null)
                return;

            var enabled = true;

            if (
                Manager.UnknownValueManager != null && 
                Manager.UnknownValueManager.Value != null && 
                Manager.UnknownValueManager.Value is bool
                )
            {
                enabled = !(bool)Manager.UnknownValueManager.Value;
            }
            else if (
                Manager.Value != null &&
                Manager.Value is bool
                )
            {
                enabled = !(bool) Manager.Value;
            }

            if (tableLayoutPanelControls.Enabled != enabled)
            {
                tableLayoutPanelControls.Enabled = enabled;
                
                UpdateSizes();
            }
        }

        #endregion
        #region methods

        /// <summary>
        /// Height is the check box height plus its vertical margin when an unknown manager exists,
        /// plus the table height plus its margin when children exist. For example, an 18-pixel
        /// check box and a 50-pixel table with zero margins give 68; with neither, the height is 0.
        /// Both minimum and maximum height are pinned to it, and Size takes the minimum size, so
        /// the width also becomes the minimum width.
        /// </summary>
        private void UpdateSizes()
        {
            var height = (Manager != null && Manager.UnknownValueManager != null ? controlBoolean.Height + controlBoolean.Margin.Vertical : 0) +
                         (_currentControlBases.Count == 0 ? 0 : tableLayoutPanelControls.Height + tableLayoutPanelControls.Margin.Vertical);

            MaximumSize = new Size(MaximumSize.Width, height);
            MinimumSize = new Size(MinimumSize.Width, height);

            Size = MinimumSize;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Disposes every child created over the control's lifetime, including those no
                // longer shown.
                if (_createdControlBases != null && _createdControlBases.Count>0)
                {
                    foreach (var controlBase in _createdControlBases)
                    {
                        controlBase.Dispose();
                    }
                    _createdControlBases.Clear();
                }

                if (components != null) components.Dispose();
            }

            // Cleared before the base disposal, which clears the check box's manager; the
            // setter still finds it there and unhooks the unknown-value handler.
            Manager = null;

            base.Dispose(disposing);
        }

        #endregion
        #region InitializeComponent

        /// <summary>
        /// Places the table and the check box in panelCapture, with the check box at the top at y 0
        /// and the table beneath it at y 18.
        /// </summary>
        private void InitializeComponent()
        {
          this.tableLayoutPanelControls = new System.Windows.Forms.TableLayoutPanel();
          this.controlBoolean = new Torvozo.PresentationLayer.ControlBoolean();
          this.panelCapture = new System.Windows.Forms.Panel();
          this.panelCapture.SuspendLayout();
          this.SuspendLayout();
          // 
          // tableLayoutPanelControls
          // 
          this.tableLayoutPanelControls.AutoSize = true;
          this.tableLayoutPanelControls.ColumnCount = 1;
          this.tableLayoutPanelControls.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
          this.tableLayoutPanelControls.Dock = System.Windows.Forms.DockStyle.Top;
          this.tableLayoutPanelControls.Location = new System.Drawing.Point(0, 18);
          this.tableLayoutPanelControls.Name = "tableLayoutPanelControls";
          this.tableLayoutPanelControls.RowCount = 1;
          this.tableLayoutPanelControls.RowStyles.Add(new System.Windows.Forms.RowStyle());
          this.tableLayoutPanelControls.Size = new System.Drawing.Size(156, 0);
          this.tableLayoutPanelControls.TabIndex = 2;
          // 
          // controlBoolean
          // 
          this.controlBoolean.AutoSize = true;
          this.controlBoolean.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
          this.controlBoolean.Dock = System.Windows.Forms.DockStyle.Top;
          this.controlBoolean.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
          this.controlBoolean.Location = new System.Drawing.Point(0, 0);
          this.controlBoolean.Manager = null;
          this.controlBoolean.MaximumSize = new System.Drawing.Size(0, 20);
          this.controlBoolean.MinimumSize = new System.Drawing.Size(15, 18);
          this.controlBoolean.Name = "controlBoolean";
          this.controlBoolean.Size = new System.Drawing.Size(156, 18);
          this.controlBoolean.SpecificTextWidth = 29;
          this.controlBoolean.TabIndex = 0;
          // 
          // panelCapture
          // 
          this.panelCapture.AutoSize = true;
          this.panelCapture.Controls.Add(this.tableLayoutPanelControls);
          this.panelCapture.Controls.Add(this.controlBoolean);
          this.panelCapture.Dock = System.Windows.Forms.DockStyle.Fill;
          this.panelCapture.Location = new System.Drawing.Point(0, 0);
          this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
          this.panelCapture.Name = "panelCapture";
          this.panelCapture.Size = new System.Drawing.Size(156, 24);
          this.panelCapture.TabIndex = 3;
          // 
          // ControlGenericCapture
          // 
          this.AutoSize = true;
          this.Name = "ControlGenericCapture";
          this.Size = new System.Drawing.Size(156, 24);
          this.SpecificCaptureControl = this.panelCapture;
          this.SpecificDisplayTextVisible = false;
          this.panelCapture.ResumeLayout(false);
          this.panelCapture.PerformLayout();
          this.ResumeLayout(false);
          this.PerformLayout();

        }
        #endregion
    }
}
