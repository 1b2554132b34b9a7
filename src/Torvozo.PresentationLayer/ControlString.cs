using System;
using System.ComponentModel;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;


namespace Torvozo.PresentationLayer
{

	/// <summary>
	///
	/// This control allows the user in order to update a simple string. Since this control inherits from the
	/// <see cref="ControlBase" /> control, it also allows a modification of its title.
	///
	/// </summary>
	/// <remarks>
	///
	/// The usage of this control is really straightforward. All you have to do is instantiate the control, passing it the
	/// manager that will be associated to it. Then you will need to set the manager properties values. Each property is
	/// documented so you will be able to figure out what it should be set to. Do not forget to add the control to the form
	/// that it belongs to, and to specify the action to be invoked when the <see cref="ControlBase.ButtonImageClick" />
	/// event is raised.
	///
	/// </remarks>
	public class ControlString : ControlBaseCapture
	{

		/// <summary>
		///
		/// Contains the manager associated with this control. This manager is actually responsible of the value that might or
		/// might not be updated through this control, of all the manipulations concerning the title of the control, so on and
		/// so forth.
		///
		/// </summary>
		private IStringControlManager _manager;


		/// <summary>
		///
		/// Required designer variable.
		///
		/// </summary>
		private IContainer components;


		private MandatoryPanel panelMandatory;


		private Panel panelUsual;


		private Panel panelCapture;


		internal TextBox textBox;


		/// <summary>
		///
		/// Default constructor.
		///
		/// </summary>
		public ControlString() : this(null)
		{
		}


		/// <summary>
		///
		/// Contains the info about the first time this control gets the focus. This is used to know whether if it is necessary
		/// in order to select the content of the textbox or not.
		///
		/// </summary>
		private bool _firstEnter = true;


		/// <summary>
		///
		/// Constructor that is specifying the manager associated with this control.
		///
		/// </summary>
		/// <param name="manager">
		/// The manager that should be associated with this control.
		/// </param>
		public ControlString(IStringControlManager manager) : base(manager)
		{
			// The constructor repeats the layout values set by InitializeComponent with a width
			// two pixels smaller, so these values, not the designer ones, are the ones in effect
			// once the control is built.
			InitializeComponent();

			panelMandatory.SuspendLayout();
			panelCapture.SuspendLayout();
			SuspendLayout();

			panelMandatory.Dock = DockStyle.Top;
			panelMandatory.Location = new System.Drawing.Point(0, 0);
			panelMandatory.Margin = new System.Windows.Forms.Padding(0);
			panelMandatory.MaximumSize = new System.Drawing.Size(0, 25);
			panelMandatory.MinimumSize = new System.Drawing.Size(19, 25);
			panelMandatory.Padding = new System.Windows.Forms.Padding(2);
			panelMandatory.Size = new System.Drawing.Size(184, 25);
			panelMandatory.TabIndex = 1;
			panelMandatory.TabStop = true;

			textBox.Dock = DockStyle.Top;
			textBox.Location = new System.Drawing.Point(2, 2);
			textBox.Margin = new System.Windows.Forms.Padding(0);
			textBox.MinimumSize = new System.Drawing.Size(21, 21);
			textBox.Size = new System.Drawing.Size(180, 21);
			textBox.TabIndex = 0;

			panelUsual.Dock = DockStyle.Top;
			panelUsual.Location = new System.Drawing.Point(0, 25);
			panelUsual.Margin = new System.Windows.Forms.Padding(0);
			panelUsual.MaximumSize = new System.Drawing.Size(0, 21);
			panelUsual.MinimumSize = new System.Drawing.Size(15, 21);
			panelUsual.Size = new System.Drawing.Size(184, 21);
			panelUsual.TabIndex = 0;
			panelUsual.TabStop = true;

			panelCapture.AutoSize = true;
			panelCapture.Dock = DockStyle.Fill;
			panelCapture.Location = new System.Drawing.Point(0, 0);
			panelCapture.Margin = new System.Windows.Forms.Padding(0);
			panelCapture.MaximumSize = new System.Drawing.Size(0, 25);
			panelCapture.MinimumSize = new System.Drawing.Size(25, 25);
			panelCapture.Size = new System.Drawing.Size(184, 25);
			panelCapture.TabIndex = 2;

			BackColor = System.Drawing.SystemColors.Control;

			// The base class uses this panel as the capture area, so it must be set before the
			// manager is assigned and the first layout pass runs.
			SpecificCaptureControl = panelCapture;

			panelMandatory.ResumeLayout(false);
			panelMandatory.PerformLayout();
			panelCapture.ResumeLayout(false);
			ResumeLayout(false);
			PerformLayout();

			// Assigning the manager last means the full property refresh it triggers runs against
			// panels that are already configured.
			Manager = manager;
		}


		/// <summary>
		///
		/// Gets or sets the manager, accordingly to the parameter specified below.
		///
		/// </summary>
		/// <value>
		///
		/// Reference to the manager associated with this control.
		///
		/// </value>
		/// <remarks>
		///
		/// Getting this property returns the manager reference from the <see cref="_manager" /> variable. Setting this property
		/// with a manager that is not null will automatically hook up the event that needs to be raised in case the parameter
		/// cannot be validated.
		///
		/// </remarks>
		public IStringControlManager Manager
		{
			get
			{
				return _manager;
			}
			set
			{
				// Unhooking from the previous manager first keeps an old manager from still
				// driving this control after it has been replaced.
				if (Manager != null)
				{
					Manager.ValueCheckedFailed -= Manager_ValueCheckedFailed;
					Manager.PropertyChanged -= Manager_PropertyChanged;
				}

				_manager = value;
				base.Manager = _manager;

				if (Manager != null)
				{
					Manager.ValueCheckedFailed += Manager_ValueCheckedFailed;
					Manager.PropertyChanged += Manager_PropertyChanged;

					// The synthetic "AllProperties" name makes every branch of the handler run
					// once, so the control picks up all current manager values on assignment.
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}


		/// <summary>
		///
		/// Gets triggered when the associated manager notifies that a property has been changed.
		///
		/// </summary>
		/// <param name="sender">
		/// The manager that triggered the change.
		/// </param>
		/// <param name="e">
		/// Contains the name of the property that was modified, or which modifications occurred.
		/// </param>
		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (Manager == null)
			{
				return;
			}

			// Read once up front because two separate branches below both depend on it.
			bool displayAsMandatory = Manager.DisplayAsMandatory;



			if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
			{
				// Enable or disable the control based on the AllowUpdate property.
				Enabled = Manager.AllowUpdate;
			}


			if (e.PropertyName == "DisplayAsMandatory" || e.PropertyName == "AllProperties")
			{
				if (displayAsMandatory)
				{
					// The mandatory panel has a padding of 2, so the text box sits at (2, 2) there
					// and at (0, 0) in the usual panel.
					textBox.Location = new System.Drawing.Point(2, 2);
					// Checking membership before removing or adding keeps the text box in exactly
					// one of the two panels, even when this branch runs several times.
					if (panelUsual.Contains(textBox))
					{
						panelUsual.Controls.Remove(textBox);
					}
					if (!panelMandatory.Contains(textBox))
					{
						panelMandatory.Controls.Add(textBox);
					}
				}
				else
				{
					textBox.Location = new System.Drawing.Point(0, 0);
					if (panelMandatory.Contains(textBox))
					{
						panelMandatory.Controls.Remove(textBox);
					}
					if (!panelUsual.Contains(textBox))
					{
						panelUsual.Controls.Add(textBox);
					}
				}
				panelMandatory.Visible = displayAsMandatory;
				panelUsual.Visible = !displayAsMandatory;
			}


			if (e.PropertyName == "MaxLength" || e.PropertyName == "AllProperties")
			{
				int value = Manager.MaxLength;

				// A negative length is ignored and the text box keeps its previous limit.
				if (value >= 0)
				{
					textBox.MaxLength = value;
				}
			}


			if (e.PropertyName == "Text" || e.PropertyName == "AllProperties")
			{
				string text = Manager.Text;

				if (!string.IsNullOrEmpty(text))
				{
					// A non-empty title gets the localized colon appended, while an empty or null
					// title clears the label completely with no colon left behind.
					baseLabelText.Text = text + LocalizedText.Colon;
				}
				else
				{
					baseLabelText.Text = string.Empty;
				}
			}


			if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
			{
				object objValue = Manager.Value;

				// A null value is shown as an empty text box; any value that is not a string
				// throws an invalid cast here.
				if (objValue == null)
				{
					objValue = string.Empty;
				}

				textBox.Text = ((string)objValue);
			}


			if (e.PropertyName == "AllProperties" || e.PropertyName == "DisplayAsMandatory")
			{
				if (displayAsMandatory)
				{
					// The capture panel takes its height limits from whichever inner panel is
					// visible, which is 25 pixels when mandatory and 21 otherwise.
					panelCapture.MaximumSize = panelMandatory.MaximumSize;
					panelCapture.MinimumSize = panelMandatory.MinimumSize;
				}
				else
				{
					panelCapture.MaximumSize = panelUsual.MaximumSize;
					panelCapture.MinimumSize = panelUsual.MinimumSize;
				}

				// Auto adjust size, otherwise Layout/PerformLayout (run by AutoSize) can mess minimum sizes.
				panelCapture.Size = panelCapture.MinimumSize;

				// Only the height follows the capture panel; the current widths are kept as they
				// are.
				MaximumSize = new System.Drawing.Size(MaximumSize.Width, panelCapture.Height);
				MinimumSize = new System.Drawing.Size(MinimumSize.Width, panelCapture.Height);
				Size = new System.Drawing.Size(Size.Width, panelCapture.Height);
			}
		}


		/// <summary>
		///
		/// Gets triggered when the manager notifies that the value of its associated property is not valid.
		///
		/// </summary>
		/// <param name="sender">
		/// The manager that cannot validate the parameter.
		/// </param>
		/// <param name="e">
		/// Not used in this case.
		/// </param>
		private void Manager_ValueCheckedFailed(object sender, ValueCheckedFailedEventArgs e)
		{
			if (Manager == null)
			{
				return;
			}

			textBox.Select();
			textBox.Focus();
		}


		/// <summary>
		///
		/// Gets triggered when the focus is moved to this control.
		///
		/// </summary>
		/// <param name="e">
		/// Not used in this case.
		/// </param>
		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter(e);
			SelectText();
			_firstEnter = true;
		}


		/// <summary>
		///
		/// Gets triggered when the content of the edit control is clicked.
		///
		/// </summary>
		/// <param name="sender">
		/// Not used.
		/// </param>
		/// <param name="e">
		/// Not used.
		/// </param>
		private void ControlValueClick(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}

			// Only the first click after focus arrives selects all, so later clicks can place the
			// caret normally.
			if (_firstEnter)
			{
				SelectText();
				_firstEnter = false;
			}
		}


		/// <summary>
		///
		/// Gets triggered when the editor control loses the focus.
		///
		/// </summary>
		/// <param name="sender">
		/// Not used.
		/// </param>
		/// <param name="e">
		/// Not used.
		/// </param>
		private void ControlValueLeave(object sender, EventArgs e)
		{
			// Reset on leave so the next click after returning to the field selects all again.
			_firstEnter = true;
		}


		/// <summary>
		///
		/// Selects the content of the edit control.
		///
		/// </summary>
		private void SelectText()
		{
			if (Manager == null)
			{
				return;
			}

			textBox.SelectAll();
			_firstEnter = false;
		}


		/// <summary>
		///
		/// Gets triggered when the content of the edit control is modified.
		///
		/// </summary>
		/// <param name="sender">
		/// Not used.
		/// </param>
		/// <param name="e">
		/// Not used.
		/// </param>
		/// <remarks>
		///
		/// This event gets triggered with every character entered, because we want the naming associated with this control to
		/// be updated every time a character is added or removed. The possibility of having this naming updated every time
		/// something is modified made this control really easy to use for the programmers.
		///
		/// </remarks>
		private void ControlValueTextChanged(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}

			// Every keystroke pushes the text to the manager, which in turn raises a "Value"
			// change that writes the same text back into the box.
			Manager.Value = textBox.Text;
		}


		private void ControlMandatory_Layout(object sender, LayoutEventArgs e)
		{
			PresentationLayerHelper.UpdateMandatoryPanelOnResize(((Control)sender));
		}


		private void ControlMandatory_Resize(object sender, EventArgs e)
		{
			PresentationLayerHelper.UpdateMandatoryPanelOnResize(((Control)sender));
		}


		private void ControlString_EnabledChanged(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}

			// Re-running the mandatory layout after the enabled state changes lets the panels and
			// sizes be rebuilt for the new state.
			Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("DisplayAsMandatory"));
		}


		private void ControlString_Load(object sender, EventArgs e)
		{
			if (Manager == null)
			{
				return;
			}

			if (Manager.UseTouchScreenExtension)
			{
				// The keyboard is attached at load rather than on construction, so the manager
				// must already be assigned when the control loads for this to take effect.
				TouchScreenExtension.Add(textBox, PresentationLayerHelper.PadKeyboard);
			}
			else
			{
				TouchScreenExtension.Remove(textBox);
			}
		}


		/// <summary>
		///
		/// Automatically called by the .NET framework when the control has to be destroyed due to exiting the program.
		///
		/// </summary>
		/// <param name="disposing">
		/// Equal to true in case it is a call from the Dispose() method, false if it is called from a finalizer.
		/// </param>
		/// <remarks>
		///
		/// This event is not a true .NET event. Indeed, it is a modified behavior of a current event in order to suit our need to
		/// release the controls.
		///
		/// </remarks>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The keyboard hook is removed even when it was never added.
				TouchScreenExtension.Remove(textBox);
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);

			// Clearing the manager after disposal unhooks both manager events, so a manager that
			// outlives the control no longer calls into it.
			Manager = null;
		}


		/// <summary>
		///
		/// Required method for Designer support - do not modify the contents of this method with the code editor.
		///
		/// </summary>
		private void InitializeComponent()
		{
			panelMandatory = new MandatoryPanel();
			textBox = new System.Windows.Forms.TextBox();
			panelUsual = new System.Windows.Forms.Panel();
			panelCapture = new System.Windows.Forms.Panel();
			panelMandatory.SuspendLayout();
			panelCapture.SuspendLayout();
			SuspendLayout();

			panelMandatory.Controls.Add(textBox);
			panelMandatory.Dock = DockStyle.Top;
			panelMandatory.Location = new System.Drawing.Point(0, 0);
			panelMandatory.Margin = new System.Windows.Forms.Padding(0);
			panelMandatory.MaximumSize = new System.Drawing.Size(0, 25);
			panelMandatory.MinimumSize = new System.Drawing.Size(19, 25);
			panelMandatory.Name = "panelMandatory";
			panelMandatory.Padding = new System.Windows.Forms.Padding(2);
			panelMandatory.Size = new System.Drawing.Size(185, 25);
			panelMandatory.TabIndex = 1;
			panelMandatory.TabStop = true;
			panelMandatory.Layout += ControlMandatory_Layout;
			panelMandatory.Resize += ControlMandatory_Resize;

			textBox.Dock = DockStyle.Top;
			textBox.Location = new System.Drawing.Point(2, 2);
			textBox.Margin = new System.Windows.Forms.Padding(0);
			textBox.MinimumSize = new System.Drawing.Size(21, 21);
			textBox.Name = "textBox";
			textBox.Size = new System.Drawing.Size(181, 21);
			textBox.TabIndex = 0;
			textBox.Click += ControlValueClick;
			textBox.TextChanged += ControlValueTextChanged;
			textBox.Leave += ControlValueLeave;

			panelUsual.Dock = DockStyle.Top;
			panelUsual.Location = new System.Drawing.Point(0, 25);
			panelUsual.Margin = new System.Windows.Forms.Padding(0);
			panelUsual.MaximumSize = new System.Drawing.Size(0, 21);
			panelUsual.MinimumSize = new System.Drawing.Size(15, 21);
			panelUsual.Name = "panelUsual";
			panelUsual.Size = new System.Drawing.Size(185, 21);
			panelUsual.TabIndex = 0;
			panelUsual.TabStop = true;

			panelCapture.AutoSize = true;
			panelCapture.Controls.Add(panelUsual);
			panelCapture.Controls.Add(panelMandatory);
			panelCapture.Dock = DockStyle.Fill;
			panelCapture.Location = new System.Drawing.Point(0, 0);
			panelCapture.Margin = new System.Windows.Forms.Padding(0);
			panelCapture.MaximumSize = new System.Drawing.Size(0, 25);
			panelCapture.MinimumSize = new System.Drawing.Size(25, 25);
			panelCapture.Name = "panelCapture";
			panelCapture.Size = new System.Drawing.Size(185, 25);
			panelCapture.TabIndex = 2;

			BackColor = System.Drawing.SystemColors.Control;
			Name = "ControlString";
			Size = new System.Drawing.Size(219, 25);

			SpecificCaptureControl = panelCapture;

			Load += ControlString_Load;
			EnabledChanged += ControlString_EnabledChanged;

			panelMandatory.ResumeLayout(false);
			panelMandatory.PerformLayout();
			panelCapture.ResumeLayout(false);
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
