/*
 * A read-only WinForms panel that builds one display control per child manager of an
 * IGenericDisplayerControlManager and arranges them in side-by-side columns. A new column starts
 * when the next control would exceed the available height. The first load, or a later
 * ControlManagers change, runs Initialization, which calls GetTableLayoutPanelColumns to create
 * the controls and column panels and then places those panels in the outer table. Every created
 * control, column panel and hooked manager is recorded in lists, so ClearColumns and Dispose can
 * unhook and dispose them. While selection is allowed and enabled, the search button or Return in
 * any display control calls Manager.Select, and the parent form's KeyPreview and AcceptButton are
 * set aside.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Torvozo.PresentationLayer;
using System.ComponentModel;
using TorvoZo.Windows.Forms;
using TorvoZo.Resources;

namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// Represent a readonly display that display a group of value from different source.
	/// </summary>
	public class ControlGenericDisplayer : UserControl
	{
		#region Private and protected members



		/// <summary>
		/// Return a localized text.
		/// </summary>
		/// <param name="localizedText"></param>
		/// <returns></returns>
		private static string GetLocalizedText(LocalizedTextEnum localizedText)
		{
			// Falls back to an empty string when no localized text is found.
			return GetLocalizedText(localizedText, string.Empty);
		}

		/// <summary>
		/// Return a localized text. If not exist return the defaultValue.
		/// </summary>
		/// <param name="localizedText"></param>
		/// <param name="defaultValue"></param>
		/// <returns></returns>
		private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
		{
			// The key is the class name, an underscore and the enum name, for example
			// "ControlGenericDisplayer_Search".
			string key = _localizationPrefix + localizedText.ToString();

			try
			{
				return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, key, defaultValue: defaultValue);
			}
			catch (ObjectDisposedException)
			{
				// If the localization store is already disposed, the caller gets the default value
				// instead of an exception.
				return defaultValue;
			}
		}

		#endregion

		#region Constructor ...

		/// <summary>
		/// Creates the displayer with no manager; one can be assigned later through Manager.
		/// </summary>
		public ControlGenericDisplayer()
			: this(manager: null)
		{
		}

		/// <summary>
		/// Lets OnLoad build the columns once; until then ControlManagers changes are ignored,
		/// because OnLoad builds from the current list.
		/// </summary>
		bool _isFirstLoading = true;
		/// <summary>
		/// The hooked managers, the created display controls and the column panels are tracked here
		/// so ClearColumns and Dispose can unhook and dispose them.
		/// </summary>
		List<IBaseControlManager> _createdBaseControlManagerEvents = new List<IBaseControlManager>();
		List<ControlBaseCapture> _createdControlBaseCapture = new List<ControlBaseCapture>();
		List<TableLayoutPanel> _createdTableLayoutPanel = new List<TableLayoutPanel>();


		/// <summary>
		/// Create an instance of a ControlGenericDisplayer
		/// </summary>
		/// <param name="manager"></param>
		public ControlGenericDisplayer(Torvozo.PresentationLayer.IGenericDisplayerControlManager manager)
		{
			InitializeComponent();

			if (!DesignMode)
			{
				_searchImage = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.View", 32, 32);
				buttonSelectWithSearch.Image = _searchImage;
			}
			// Assigned after InitializeComponent so the setter's sync call can reach the button
			// panel and search button.
			Manager = manager;
		}

		#endregion

		#region ControlManager

		IGenericDisplayerControlManager _manager;
		public IGenericDisplayerControlManager Manager
		{
			get
			{
				return _manager;
			}
			set
			{
				// Unhooks the previous manager so it no longer drives this control.
				if (Manager != null)
				{
					Manager.PropertyChanged -= Manager_PropertyChanged;
				}

				_manager = value;

				if (Manager != null)
				{
					Manager.PropertyChanged += Manager_PropertyChanged;
					// The name "AllProperties" makes the handler apply every setting at once; the
					// column rebuild inside it still waits for the first load.
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}

		#endregion ControlManager

		#region Load and Parent

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);

			// Columns are built only on the first load; later rebuilds come from ControlManagers
			// change notifications.
			if (!_isFirstLoading)
			{
				return;
			}
			_isFirstLoading = false;

			if (Manager != null)
			{
				List<IBaseControlManager> controlsManagers = Manager.ControlManagers;
				if (controlsManagers != null && controlsManagers.Count > 0)
				{
					Initialization(controlsManagers);
				}
			}
		}

		/// <summary>
		/// The form this control last joined, with the KeyPreview and AcceptButton it had before
		/// this control changed them, so they can be restored.
		/// </summary>
		Form _parentForm;
		bool _parentFormKeyPreview;
		IButtonControl _parentFormAcceptButton;

		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);

			// On leaving a form, gives back that form's original KeyPreview and AcceptButton.
			if (_parentForm != null &&
				_parentForm != ParentForm)
			{
				_parentForm.KeyPreview = _parentFormKeyPreview;
				_parentForm.AcceptButton = _parentFormAcceptButton;
			}

			// On joining a new form, stores its current settings before the handler may override
			// them.
			if (ParentForm != null &&
				_parentForm != ParentForm)
			{
				_parentForm = ParentForm;
				_parentFormKeyPreview = _parentForm.KeyPreview;
				_parentFormAcceptButton = _parentForm.AcceptButton;
			}

			// An empty property name matches none of the per-property branches, so this call only
			// reapplies the KeyPreview and AcceptButton rule to the current form.
			Manager_PropertyChanged(this, new PropertyChangedEventArgs(string.Empty));
		}
		#endregion Load and Parent

		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// While selection is allowed and enabled, KeyPreview is turned off and AcceptButton is
			// cleared. Return then reaches the display controls' KeyDown handlers, which start
			// selection, instead of pressing the form's default button. Otherwise the saved form
			// values are put back.
			if (ParentForm != null)
			{
				if (Manager != null &&
					Manager.AllowSelection &&
					Manager.EnabledSelection)
				{
					ParentForm.KeyPreview = false;
					ParentForm.AcceptButton = null;
				}
				else
				{
					ParentForm.KeyPreview = _parentFormKeyPreview;
					ParentForm.AcceptButton = _parentFormAcceptButton;
				}
			}

			if (Manager == null)
			{
				return;
			}

			if (e.PropertyName == "ControlManagers" || e.PropertyName == "AllProperties")
			{
				// Before the first load, OnLoad builds the columns itself, so only later list
				// changes clear and rebuild them.
				if (!_isFirstLoading)
				{
					ClearColumns();
					Initialization(Manager.ControlManagers);
				}
			}

			if (e.PropertyName == "AllowSelection" || e.PropertyName == "AllProperties")
			{
				panelButton.Visible = Manager.AllowSelection;
			}

			if (e.PropertyName == "EnabledSelection" || e.PropertyName == "AllProperties")
			{
				buttonSelectWithSearch.Enabled = Manager.EnabledSelection;
			}

			if (e.PropertyName == "CustomSelectionToolTipText" || e.PropertyName == "AllProperties")
			{
				string selectionToolTipText = Manager.CustomSelectionToolTipText;
				// A null or empty custom tooltip falls back to the localized search text.
				buttonSelectWithSearch.ToolTipText = !string.IsNullOrEmpty(selectionToolTipText) ? selectionToolTipText : GetLocalizedText(LocalizedTextEnum.Search);
			}
		}

		#region Initialization ....

		/// <summary>
		/// Removes and disposes the columns and display controls built earlier, and unhooks their handlers.
		/// </summary>
		private void ClearColumns()
		{
			// Detaches the column panels from the outer table before they are disposed below.
			tableLayoutPanel.Controls.Clear();

			foreach (ControlBaseCapture controlBaseCapture in _createdControlBaseCapture)
			{
				// Handlers are removed from the whole child tree, which is how
				// GetControlBaseCapture added them.
				AddRemoveKeyDownEventHandlers(controlBaseCapture, remove: true);
				controlBaseCapture.Dispose();
			}
			_createdControlBaseCapture.Clear();

			foreach (IBaseControlManager baseControlManager in _createdBaseControlManagerEvents)
			{
				baseControlManager.SecondaryWindowRequired -= BaseControlManager_SecondaryWindowRequired;
			}
			_createdBaseControlManagerEvents.Clear();

			foreach (TableLayoutPanel createdTableLayoutPanel in _createdTableLayoutPanel)
			{
				createdTableLayoutPanel.Dispose();
			}
			_createdTableLayoutPanel.Clear();
		}

		private void Initialization(List<IBaseControlManager> controlManagers)
		{
			if (controlManagers == null ||
				controlManagers.Count == 0)
			{
				return;
			}

			List<TableLayoutPanel> tableLayoutPanelColumns = GetTableLayoutPanelColumns(controlManagers);

			if (tableLayoutPanelColumns != null && tableLayoutPanelColumns.Count > 0)
			{
				// Layout is suspended while rows, columns and children change, and it is resumed
				// without forcing an immediate layout pass.
				tableLayoutPanel.SuspendLayout();

				List<Control> addControls = new List<Control>();

				// A single auto-sized row holds all column panels side by side.
				tableLayoutPanel.RowCount = 1;
				tableLayoutPanel.RowStyles.Clear();
				tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.AutoSize));

				tableLayoutPanel.ColumnCount = tableLayoutPanelColumns.Count;
				tableLayoutPanel.ColumnStyles.Clear();

				for (int i = 0; i < tableLayoutPanelColumns.Count; i++)
				{
					// Each column gets an equal integer share; with 3 columns, 100 / 3 gives 33
					// percent each.
					tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100 / tableLayoutPanelColumns.Count));

					TableLayoutPanel columnTableLayoutPanel = tableLayoutPanelColumns[i];
					if (columnTableLayoutPanel != null)
					{
						columnTableLayoutPanel.Dock = DockStyle.Fill;
						columnTableLayoutPanel.TabStop = true;
						// Tab order follows column order from left to right.
						columnTableLayoutPanel.TabIndex = i;

						tableLayoutPanel.SetColumn(columnTableLayoutPanel, i);
						tableLayoutPanel.SetRow(columnTableLayoutPanel, 0);
						addControls.Add(columnTableLayoutPanel);
					}
				}

				tableLayoutPanel.Controls.AddRange(addControls.ToArray());

				tableLayoutPanel.ResumeLayout(false);
			}
		}


		/// <summary>
		/// Creates the display controls, groups them into column panels by height, and sets this
		/// control's MaximumSize from the tallest column.
		/// </summary>
		private List<TableLayoutPanel> GetTableLayoutPanelColumns(List<IBaseControlManager> controlManagers)
		{
			if (controlManagers == null || controlManagers.Count == 0)
			{
				return null;
			}

			List<TableLayoutPanel> tableLayoutPanelColumns = new List<TableLayoutPanel>();

			// The parent's height minus the parent's and this control's vertical margins, lowered
			// to Manager.MaximumHeight when that value is positive and smaller.
			int availableHeight = (Parent.Height - Parent.Margin.Vertical) - Margin.Vertical;

			if (Manager.MaximumHeight > 0 && Manager.MaximumHeight < availableHeight)
			{
				availableHeight = Manager.MaximumHeight;
			}

			int columnMaximumHeight = 0;
			int columnHeight = 0;
			float columnMaximumLabelWidth = 0;

			List<ControlBaseCapture> columnControls = new List<ControlBaseCapture>();

			ControlPicture columnControlPicture = null;

			foreach (IBaseControlManager baseControlManager in controlManagers)
			{
				ControlBaseCapture controlBaseNew = GetControlBaseCapture(baseControlManager);

				// Picture managers get the side-picture layout only when the manager allows fast
				// pictures; otherwise they are stacked like any other control.
				bool isControlPicture = baseControlManager is PictureControlManager && Manager.AllowFastPicture;

				// The first picture of a column loses its label text and takes the size of its
				// inner capture control. It is then held aside for the panel's right-hand column,
				// and its height counts toward the tallest column.
				if (isControlPicture && columnControlPicture == null)
				{
					// Verstecken des Textes ...
					controlBaseNew.Manager.Text = string.Empty;
					controlBaseNew.SpecificDisplayTextVisible = false;

					if (controlBaseNew.SpecificCaptureControl != null)
					{
						controlBaseNew.MinimumSize = controlBaseNew.SpecificCaptureControl.MinimumSize;
						controlBaseNew.MaximumSize = controlBaseNew.SpecificCaptureControl.MaximumSize;
						controlBaseNew.Size = controlBaseNew.SpecificCaptureControl.Size;
					}

					columnControlPicture = (ControlPicture)controlBaseNew;

					columnMaximumHeight = Math.Max(columnMaximumHeight, columnControlPicture.Height + columnControlPicture.Margin.Vertical);
				}


				if (!isControlPicture)
				{
					// A column is closed only when it already has a control, so a single control
					// taller than the available height still gets a column of its own.
					if (columnControls.Count > 0 && controlBaseNew != null)
					{
						// Umbruch
						if (availableHeight <
							columnHeight + controlBaseNew.Height + controlBaseNew.Margin.Vertical)
						{
							// Example: with 100 available, a column at 70, and a next control of
							// 30 plus a 6 margin, the total 106 exceeds 100, so the current
							// controls become a column and the new control starts the next one.
							TableLayoutPanel tableLayoutPanel = GetTableLayoutPanel(columnControls, columnControlPicture, columnMaximumLabelWidth);
							if (tableLayoutPanel != null)
							{
								tableLayoutPanelColumns.Add(tableLayoutPanel);
								// The panel's own margin counts toward the column height before it
								// is compared with the tallest column so far.
								columnHeight += tableLayoutPanel.Margin.Vertical;
							}

							columnMaximumHeight = Math.Max(columnMaximumHeight, columnHeight);

							columnHeight = 0;
							columnControls.Clear();
							columnMaximumLabelWidth = 0;
							// The picture belongs to the closed column, and the next column starts
							// without one.
							columnControlPicture = null;
						}
					}

					if (controlBaseNew != null)
					{
						// Tracks the widest label in the column so that all its labels can be
						// given one width.
						columnMaximumLabelWidth = Math.Max(columnMaximumLabelWidth, controlBaseNew.SpecificTextWidth);
					}

					if (controlBaseNew != null)
					{
						columnHeight += controlBaseNew.Height + controlBaseNew.Margin.Vertical;
					}

					// A null control is still added to the list; GetTableLayoutPanel skips it when
					// placing controls.
					columnControls.Add(controlBaseNew);
				}
			}

			// Turns the last, unfinished column into a panel.
			if (columnControls.Count > 0)
			{
				TableLayoutPanel tableLayoutPanel = GetTableLayoutPanel(columnControls, columnControlPicture, columnMaximumLabelWidth);
				if (tableLayoutPanel != null)
				{
					tableLayoutPanelColumns.Add(tableLayoutPanel);
					columnHeight += tableLayoutPanel.Margin.Vertical;
				}

				columnMaximumHeight = Math.Max(columnMaximumHeight, columnHeight);
			}

			if (columnMaximumHeight > 0)
			{
				// A zero width leaves the width unlimited, and the height is capped at the tallest
				// column plus this control's margins.
				MaximumSize = new Size(0, columnMaximumHeight + Margin.Vertical);
			}
			
			return tableLayoutPanelColumns;
		}

		/// <summary>
		/// Builds one column panel, with the controls stacked in the left column and, if present,
		/// the picture in a fixed-width right column beside the first rows.
		/// </summary>
		private TableLayoutPanel GetTableLayoutPanel(List<ControlBaseCapture> controls, ControlPicture controlPicture, float maxLabelWidth)
		{
			if (controls == null)
			{
				return null;
			}

			TableLayoutPanel tableLayoutPanel = new TableLayoutPanel();
			List<Control> addControls = new List<Control>();

			// With a picture, the left column takes the remaining width and the right column
			// exactly fits the picture and its margins.
			if (controlPicture == null)
			{
				tableLayoutPanel.ColumnCount = 1;
				tableLayoutPanel.ColumnStyles.Clear();
				tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 100f));
			}
			else
			{
				tableLayoutPanel.ColumnCount = 2;
				tableLayoutPanel.ColumnStyles.Clear();
				tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
				tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, controlPicture.Width + controlPicture.Margin.Horizontal));
			}

			int tabIndex = 0;

			tableLayoutPanel.RowCount = (controlPicture == null ? controls.Count : controls.Count - 1);

			tableLayoutPanel.RowStyles.Clear();

			int controlHeight = 0;

			int controlSpanRow = 0;

			for (int i = 0; i < controls.Count; i++)
			{
				// A row style is added for every entry, null ones included, so row index i matches
				// list index i.
				tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.AutoSize));

				ControlBaseCapture controlBase = controls[i];

				if (controlBase != null)
				{
					// Labels take the column's widest label width capped at 200; if the widest
					// measures 240, every label in the panel gets 200.
					controlBase.SpecificTextWidth = (int)Math.Min(200f, maxLabelWidth);
					
					controlBase.Dock = DockStyle.Fill;
					controlBase.TabStop = true;
					controlBase.TabIndex = tabIndex++;

					tableLayoutPanel.SetColumn(controlBase, 0);
					tableLayoutPanel.SetRow(controlBase, i);

					// Rows that start once the stacked height reaches the picture's height span
					// both columns. Earlier rows stay left of the picture, and controlSpanRow
					// records the last of them. Example with no margins, a picture 80 high and
					// controls 30 high: rows 0 to 2 start at 0, 30 and 60 and stay narrow, row 3
					// starts at 90 and spans both, so the picture spans rows 0 to 2.
					if (controlPicture != null &&
						controlHeight >= controlPicture.Height + controlPicture.Margin.Vertical)
					{
						tableLayoutPanel.SetColumnSpan(controlBase, 2);
					}
					else
					{
						tableLayoutPanel.SetColumnSpan(controlBase, 1);
						controlSpanRow = i;
					}
					controlHeight += controlBase.Height + controlBase.Margin.Vertical;
					addControls.Add(controlBase);
				}
			}

			if (controlPicture != null)
			{
				// The picture shows no label, so its label width is zero, and it comes last in tab
				// order.
				controlPicture.SpecificTextWidth = 0;

				controlPicture.Dock = DockStyle.Fill;
				controlPicture.TabStop = true;
				controlPicture.TabIndex = tabIndex++;

				tableLayoutPanel.SetColumn(controlPicture, 1);
				tableLayoutPanel.SetRow(controlPicture, 0);
				tableLayoutPanel.SetRowSpan(controlPicture, controlSpanRow + 1);

				addControls.Add(controlPicture);
			}

			tableLayoutPanel.Controls.AddRange(addControls.ToArray());

			// Recorded so that ClearColumns and Dispose can dispose the panel later.
			_createdTableLayoutPanel.Add(tableLayoutPanel);

			return tableLayoutPanel;
		}

		private ControlBaseCapture GetControlBaseCapture(IBaseControlManager baseControlManager)
		{
			if (baseControlManager == null)
			{
				return null;
			}

			// Only a successfully created control is tracked and hooked; a null result is returned
			// unchanged.
			ControlBaseCapture controlBaseNew = PresentationLayerHelper.CreateControlBaseFromBaseControlManager(baseControlManager);
			if (controlBaseNew != null)
			{
				_createdControlBaseCapture.Add(controlBaseNew);

				// KeyDown is hooked on the control and every nested child, so Return anywhere
				// inside it can start selection.
				AddRemoveKeyDownEventHandlers(controlBaseNew);

				baseControlManager.SecondaryWindowRequired += BaseControlManager_SecondaryWindowRequired;
				_createdBaseControlManagerEvents.Add(baseControlManager);
			}

			return controlBaseNew;
		}

		void BaseControlManager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
		{
			// Secondary windows are opened for the form that contains this control.
			PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), e);
		}

		/// <summary>
		/// Calls Manager.Select only when a manager exists and selection is both allowed and
		/// enabled; the result tells whether it ran.
		/// </summary>
		private bool DoManagerSelect()
		{
			if (Manager == null ||
				!Manager.AllowSelection ||
				!Manager.EnabledSelection)
			{
				return false;
			}

			Manager.Select();
			return true;
		}

		private void AddRemoveKeyDownEventHandlers(Control control, bool remove = false)
		{
			if (control == null)
			{
				return;
			}

			if (!remove)
			{
				control.KeyDown += ControlKeyDown;
			}
			else
			{
				control.KeyDown -= ControlKeyDown;
			}

			// Recurses into the children present now; the same walk with remove set undoes it.
			if (control.Controls != null && control.Controls.Count > 0)
			{
				foreach (Control child in control.Controls)
				{
					AddRemoveKeyDownEventHandlers(child, remove);
				}
			}
		}

		private void ControlKeyDown(object sender, KeyEventArgs e)
		{
			if ((!e.Handled) &&
				e.KeyCode == Keys.Return)
			{
				// Return is marked handled only when selection actually ran; otherwise other
				// handlers still see it.
				e.Handled = DoManagerSelect();
			}
		}

		#endregion Initialization ....

		#region Control Event Handling ....

		private void buttonSelectWithSearch_Click(object sender, EventArgs e)
		{
			DoManagerSelect();
		}

		#endregion Control Event Handling ....

		#region Construction & Destruction
		/// <summary>
		/// Prefix for localization keys: the class name followed by an underscore.
		/// </summary>
		static string _localizationPrefix = typeof(ControlGenericDisplayer).Name + "_";

		private enum LocalizedTextEnum
		{
			Search,
		}

		/// <summary>
		/// Search icon loaded at 32 by 32 in the constructor outside design mode, and disposed with
		/// the control.
		/// </summary>
		private Image _searchImage;

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The same cleanup as ClearColumns, except that the outer table's children are
				// left to base.Dispose.
				if (_createdControlBaseCapture != null && _createdControlBaseCapture.Count > 0)
				{
					foreach (ControlBaseCapture controlBaseCapture in _createdControlBaseCapture)
					{
						AddRemoveKeyDownEventHandlers(controlBaseCapture, remove: true);
						controlBaseCapture.Dispose();
					}
					_createdControlBaseCapture.Clear();
				}

				if (_createdBaseControlManagerEvents != null && _createdBaseControlManagerEvents.Count > 0)
				{
					foreach (IBaseControlManager baseControlManager in _createdBaseControlManagerEvents)
					{
						baseControlManager.SecondaryWindowRequired -= BaseControlManager_SecondaryWindowRequired;
					}
					_createdBaseControlManagerEvents.Clear();
				}

				if (_createdTableLayoutPanel != null && _createdTableLayoutPanel.Count > 0)
				{
					foreach (TableLayoutPanel tableLayoutPanel in _createdTableLayoutPanel)
					{
						tableLayoutPanel.Dispose();
					}
					_createdTableLayoutPanel.Clear();
				}

				if (_searchImage != null)
				{
					_searchImage.Dispose();
					_searchImage = null;
				}

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);

			// Runs after base disposal. Setting null unhooks the manager's PropertyChanged and,
			// because the new value is null, calls no handler.
			Manager = null;
		}
		#endregion Construction & Destruction

		#region Component Designer generated code

		private IContainer components;
		private TableLayoutPanel tableLayoutPanel;
		private Panel panelButton;
		private ToolStrip toolStrip;
		private ToolStripButton buttonSelectWithSearch;

		/// <summary>
		/// Builds the fixed layout: the outer table fills the area left of a right-docked panel.
		/// That panel holds a toolstrip with the search button, whose Click goes to
		/// buttonSelectWithSearch_Click.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(ControlGenericDisplayer));
			this.tableLayoutPanel = new TableLayoutPanel();
			this.panelButton = new Panel();
			this.toolStrip = new ToolStrip();
			this.buttonSelectWithSearch = new ToolStripButton();
			this.panelButton.SuspendLayout();
			this.toolStrip.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanel
			// 
			this.tableLayoutPanel.ColumnCount = 1;
			this.tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 47.38956F));
			this.tableLayoutPanel.Dock = DockStyle.Fill;
			this.tableLayoutPanel.Location = new Point(0, 0);
			this.tableLayoutPanel.Name = "tableLayoutPanel";
			this.tableLayoutPanel.RowCount = 1;
			this.tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
			this.tableLayoutPanel.Size = new Size(40, 39);
			this.tableLayoutPanel.TabIndex = 0;
			this.tableLayoutPanel.TabStop = true;
			// 
			// panelButton
			// 
			this.panelButton.Controls.Add(this.toolStrip);
			this.panelButton.Dock = DockStyle.Right;
			this.panelButton.Location = new Point(40, 0);
			this.panelButton.Name = "panelButton";
			this.panelButton.Size = new Size(44, 39);
			this.panelButton.TabIndex = 185;
			// 
			// toolStrip
			// 
			this.toolStrip.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.toolStrip.AutoSize = false;
			this.toolStrip.BackColor = Color.Transparent;
			this.toolStrip.Dock = DockStyle.None;
			this.toolStrip.GripStyle = ToolStripGripStyle.Hidden;
			this.toolStrip.Items.AddRange(new ToolStripItem[] { this.buttonSelectWithSearch });
			this.toolStrip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
			this.toolStrip.Location = new Point(1, 0);
			this.toolStrip.Name = "toolStrip";
			this.toolStrip.RenderMode = ToolStripRenderMode.System;
			this.toolStrip.RightToLeft = RightToLeft.Yes;
			this.toolStrip.Size = new Size(44, 44);
			this.toolStrip.Stretch = true;
			this.toolStrip.TabIndex = 0;
			// 
			// buttonSelectWithSearch
			// 
			this.buttonSelectWithSearch.DisplayStyle = ToolStripItemDisplayStyle.Image;
			this.buttonSelectWithSearch.Image = (Image)resources.GetObject("buttonSelectWithSearch.Image");
			this.buttonSelectWithSearch.ImageScaling = ToolStripItemImageScaling.None;
			this.buttonSelectWithSearch.ImageTransparentColor = Color.Magenta;
			this.buttonSelectWithSearch.Name = "buttonSelectWithSearch";
			this.buttonSelectWithSearch.Size = new Size(36, 36);
			this.buttonSelectWithSearch.Click += new EventHandler(this.buttonSelectWithSearch_Click);
			// 
			// ControlGenericDisplayer
			// 
			this.AutoScaleMode = AutoScaleMode.Inherit;
			this.AutoSize = true;
			this.Controls.Add(this.tableLayoutPanel);
			this.Controls.Add(this.panelButton);
			this.Name = "ControlGenericDisplayer";
			this.Size = new Size(84, 39);
			this.panelButton.ResumeLayout(false);
			this.toolStrip.ResumeLayout(false);
			this.toolStrip.PerformLayout();
			this.ResumeLayout(false);
		}

		#endregion Component Designer generated code
	}
}
