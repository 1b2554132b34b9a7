using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Torvozo.Internationalization;
using TorvoZo.Resources;


namespace Torvozo.PresentationLayer
{

	/// <summary>
	///
	/// This control allows the user in order to update a string associated with a zip code. Since this control inherits from
	/// the <see cref="ControlBase" /> control, it also allows a modification of its title.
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
	public class ControlZipCode : ControlBaseCapture
	{

		/// <summary>
		///
		/// Contains the manager associated with this control. This manager is actually responsible of the value that might or
		/// might not be updated through this control, of all the manipulations concerning the title of the control, so on and
		/// so forth.
		///
		/// </summary>
		private IZipCodeControlManager _manager;


		/// <summary>
		///
		/// Required designer variable.
		///
		/// </summary>
		private IContainer components;


		private Button buttonSearch;


		private ControlString controlString;


		private Panel panelCapture;


		/// <summary>
		///
		/// Default constructor.
		///
		/// </summary>
		public ControlZipCode() : this(null)
		{
		}


		/// <summary>
		///
		/// Default image used by the button.
		///
		/// </summary>
		private Image _defaultImage = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Internet", 16, 16);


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
		public ControlZipCode(IZipCodeControlManager manager) : base(manager)
		{
			// The constructor re-applies the layout values after the designer runs; these values
			// override the designer ones, for instance the button sits at x = 28 instead of 45.
			InitializeComponent();
			panelCapture.SuspendLayout();
			SuspendLayout();

			buttonSearch.AutoSize = true;
			buttonSearch.Dock = DockStyle.Right;
			buttonSearch.Location = new System.Drawing.Point(28, 0);
			buttonSearch.Margin = new System.Windows.Forms.Padding(0);
			buttonSearch.MaximumSize = new System.Drawing.Size(25, 25);
			buttonSearch.MinimumSize = new System.Drawing.Size(25, 25);
			buttonSearch.Size = new System.Drawing.Size(25, 25);
			buttonSearch.TabIndex = 1;
			buttonSearch.UseVisualStyleBackColor = true;
			
			controlString.AutoSize = true;
			controlString.Dock = DockStyle.Top;
			controlString.Location = new System.Drawing.Point(0, 0);
			// The inner string control starts without a manager and is only given one when this
			// control's manager is assigned.
			controlString.Manager = null;
			controlString.Margin = new System.Windows.Forms.Padding(0);
			controlString.MaximumSize = new System.Drawing.Size(0, 25);
			controlString.MinimumSize = new System.Drawing.Size(19, 25);
			controlString.Padding = new System.Windows.Forms.Padding(0, 0, 3, 0);
			controlString.Size = new System.Drawing.Size(28, 25);
			controlString.SpecificDisplayTextVisible = false;
			controlString.TabIndex = 0;

			panelCapture.AutoSize = true;
			panelCapture.Dock = DockStyle.Fill;
			panelCapture.Location = new System.Drawing.Point(0, 0);
			panelCapture.Margin = new System.Windows.Forms.Padding(0);
			panelCapture.MaximumSize = new System.Drawing.Size(0, 25);
			panelCapture.MinimumSize = new System.Drawing.Size(69, 25);
			panelCapture.Size = new System.Drawing.Size(69, 25);
			panelCapture.TabIndex = 2;

			MaximumSize = new System.Drawing.Size(0, 25);
			MinimumSize = new System.Drawing.Size(67, 25);
			Size = new System.Drawing.Size(104, 25);

			SpecificCaptureControl = panelCapture;

			panelCapture.ResumeLayout(false);
			panelCapture.PerformLayout();
			ResumeLayout(false);
			PerformLayout();

			// In the designer the button keeps its text; at run time it shows only the icon.
			if (!DesignMode)
			{
				buttonSearch.Text = string.Empty;
				buttonSearch.Image = _defaultImage;
			}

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
		public IZipCodeControlManager Manager
		{
			get
			{
				return _manager;
			}
			set
			{
				if (Manager != null)
				{
					Manager.ValueCheckedFailed -= Manager_ValueCheckedFailed;
					Manager.PropertyChanged -= Manager_PropertyChanged;
				}

				// The inner control is detached before the new manager is stored, so it never
				// keeps a reference to the outgoing manager.
				if (controlString.Manager != null)
				{
					controlString.Manager = null;
				}

				_manager = value;
				base.Manager = _manager;

				if (Manager != null)
				{
					// The inner string control shares this same manager, so it reacts to the same
					// change events directly as well as through the forwarding below.
					controlString.Manager = Manager;
					Manager.ValueCheckedFailed += Manager_ValueCheckedFailed;
					Manager.PropertyChanged += Manager_PropertyChanged;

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

			bool allowSearch = Manager.AllowSearch;



			if (e.PropertyName == "AllowSearch" || e.PropertyName == "AllProperties")
			{
				buttonSearch.Visible = allowSearch;

				if (allowSearch)
				{
					// The 3-pixel right padding leaves a gap before the search button and is
					// dropped when the button is hidden.
					controlString.Padding = new System.Windows.Forms.Padding(0, 0, 3, 0);
				}
				else
				{
					controlString.Padding = new System.Windows.Forms.Padding(0);
				}
			}


			if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
			{
				// Enable or disable the control based on the AllowUpdate property.
				controlString.Enabled = Manager.AllowUpdate;
			}


			if (e.PropertyName == "DisplayAsMandatory" || e.PropertyName == "AllProperties")
			{
				// These forwarded assignments reach the same manager that they were read from, so
				// they change nothing and raise no further notification.
				controlString.Manager.DisplayAsMandatory = Manager.DisplayAsMandatory;
			}


			if (e.PropertyName == "MaxLength" || e.PropertyName == "AllProperties")
			{
				controlString.Manager.MaxLength = Manager.MaxLength;
			}


			if (e.PropertyName == "Text" || e.PropertyName == "AllProperties")
			{
				string text = Manager.Text;

				if (!string.IsNullOrEmpty(text))
				{
					baseLabelText.Text = text + LocalizedText.Colon;
				}
				else
				{
					baseLabelText.Text = string.Empty;
				}
			}


			if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
			{
				controlString.Manager.Value = Manager.Value;

				object objValue = controlString.Manager.Value;

				// Search is enabled only for a non-empty string value; a value that is not a
				// string throws an invalid cast.
				buttonSearch.Enabled = (objValue != null) && !string.IsNullOrEmpty((string)objValue);
			}


			if (e.PropertyName == "AllProperties" || e.PropertyName == "DisplayAsMandatory" || e.PropertyName == "AllowSearch")
			{
				if (allowSearch)
				{
					// With search shown, the height is the larger of the text field and the button
					// including their margins, which is 25 when both are 25 with zero margins.
					SpecificCaptureControl.MaximumSize = new System.Drawing.Size(0, Math.Max(controlString.MaximumSize.Height + controlString.Margin.Vertical, buttonSearch.MaximumSize.Height + buttonSearch.Margin.Vertical));
					SpecificCaptureControl.MinimumSize = new System.Drawing.Size(0, Math.Max(controlString.MinimumSize.Height + controlString.Margin.Vertical, buttonSearch.MinimumSize.Height + buttonSearch.Margin.Vertical));
				}
				else
				{
					SpecificCaptureControl.MaximumSize = new System.Drawing.Size(0, controlString.MaximumSize.Height + controlString.Margin.Vertical);
					SpecificCaptureControl.MinimumSize = new System.Drawing.Size(0, controlString.MinimumSize.Height + controlString.Margin.Vertical);
				}

				// Auto adjust size, otherwise Layout/PerformLayout (run by AutoSize) can mess minimum sizes.
				SpecificCaptureControl.Size = SpecificCaptureControl.MinimumSize;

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

			controlString.Select();
			controlString.Focus();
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

			controlString.Select();
			controlString.Focus();
			_firstEnter = false;
		}


		/// <summary>
		///
		/// Gets triggered when the user clicks on the **Search** button.
		///
		/// </summary>
		/// <param name="sender">
		/// Not used.
		/// </param>
		/// <param name="e">
		/// Not used.
		/// </param>
		private void buttonSearch_Click(object sender, EventArgs e)
		{
			// The button is also checked against AllowSearch here, because it may still receive a
			// click while hidden or when called directly.
			if (Manager == null || !Manager.AllowSearch)
			{
				return;
			}

			Manager.Search();
			// After the search the text is reselected once so the user can type over the result.
			ControlValueClick(sender, e);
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
				// The image is owned by this control, so it is released here and the field is
				// cleared so it is never used after disposal.
				if (_defaultImage != null)
				{
					_defaultImage.Dispose();
					_defaultImage = null;
				}

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);

			Manager = null;
		}


		/// <summary>
		///
		/// Required method for Designer support - do not modify the contents of this method with the code editor.
		///
		/// </summary>
		private void InitializeComponent()
		{
			buttonSearch = new Button();
			controlString = new ControlString();
			panelCapture = new Panel();
			panelCapture.SuspendLayout();
			SuspendLayout();

			buttonSearch.AutoSize = true;
			buttonSearch.Dock = DockStyle.Right;
			buttonSearch.Location = new System.Drawing.Point(45, 0);
			buttonSearch.Margin = new Padding(0);
			buttonSearch.MaximumSize = new Size(25, 25);
			buttonSearch.MinimumSize = new Size(25, 25);
			buttonSearch.Name = "buttonSearch";
			buttonSearch.Size = new Size(25, 25);
			buttonSearch.TabIndex = 1;
			buttonSearch.UseVisualStyleBackColor = true;
			buttonSearch.Click += buttonSearch_Click;

			controlString.AutoSize = true;
			controlString.BackColor = SystemColors.Control;
			controlString.Dock = DockStyle.Top;
			controlString.Font = new Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			controlString.Location = new System.Drawing.Point(0, 0);
			controlString.Manager = null;
			controlString.Margin = new Padding(0);
			controlString.MaximumSize = new Size(0, 25);
			controlString.MinimumSize = new Size(19, 25);
			controlString.Name = "controlString";
			controlString.Padding = new Padding(0, 0, 3, 0);
			controlString.Size = new Size(45, 25);
			controlString.SpecificDisplayTextVisible = false;
			controlString.SpecificTextWidth = 35;
			controlString.TabIndex = 0;
			controlString.Click += ControlValueClick;
			controlString.Leave += ControlValueLeave;

			panelCapture.AutoSize = true;
			panelCapture.Controls.Add(controlString);
			panelCapture.Controls.Add(buttonSearch);
			panelCapture.Dock = DockStyle.Fill;
			panelCapture.Location = new System.Drawing.Point(0, 0);
			panelCapture.Margin = new Padding(0);
			panelCapture.MaximumSize = new Size(0, 25);
			panelCapture.MinimumSize = new Size(69, 25);
			panelCapture.Name = "panelCapture";
			panelCapture.Size = new Size(70, 25);
			panelCapture.TabIndex = 2;

			MinimumSize = new Size(67, 25);
			Name = "ControlZipCode";
			Size = new Size(104, 25);

			SpecificCaptureControl = panelCapture;

			panelCapture.ResumeLayout(false);
			panelCapture.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
