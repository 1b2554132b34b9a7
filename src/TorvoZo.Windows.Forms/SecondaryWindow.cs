using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	public delegate void SecondaryWindowEventHandler(object sender, SecondaryWindowEventArgs e);

	/// <summary>
	/// Asks the owner of a window to show a secondary window for <see cref="Manager"/>, optionally
	/// hosting <see cref="Control"/>.
	/// </summary>
	public class SecondaryWindowEventArgs : EventArgs
	{
		public SecondaryWindowEventArgs(ISecondaryWindowManager manager)
			: this(manager, null)
		{
		}

		public SecondaryWindowEventArgs(ISecondaryWindowManager manager, Control control)
		{
			Manager = manager;
			Control = control;
		}

		public ISecondaryWindowManager Manager { get; private set; }

		public Control Control { get; private set; }
	}

	/// <summary>
	/// What a window needs from its manager: cursor, size, result and the requests it raises.
	/// </summary>
	public interface IWindowManager : INotifyPropertyChanged, IDisposable
	{
		bool UseTouchScreenExtension { get; set; }
		Icon TitleIcon { get; set; }
		string TitleText { get; set; }
		Cursor Cursor { get; set; }
		Size Size { get; set; }
		DialogResult DialogResult { get; set; }

		event EventHandler CloseWindowRequired;
		event StandardMessageBoxEventHandler StandardMessageBoxRequired;
		event StandardMessageBoxCustomEventHandler StandardMessageBoxCustomRequired;
		event SecondaryWindowEventHandler SecondaryWindowRequired;

		void ProcessKeyPress(KeyPressEventArgs e);
	}

	/// <summary>
	/// What a <see cref="SecondaryWindowForm"/> shows of its manager: title, header, definition,
	/// validation buttons and the actions available.
	/// </summary>
	public interface ISecondaryWindowManager : IWindowManager
	{
		string ControlHeader { get; set; }
		Image DefinitionImage { get; set; }
		string DefinitionText { get; set; }
		SecondaryWindowForm.ValidationLayoutEnum ValidationLayout { get; set; }
		SecondaryWindowForm.EnabledActionsEnum AvailableActions { get; set; }
		void ProcessKeyDown(KeyEventArgs e);
		void ProcessKeyUp(KeyEventArgs e);
	}

	/// <summary>
	/// Holds the state of a secondary window. Every setter throws ObjectDisposedException once
	/// disposed and raises PropertyChanged with the property's name.
	/// </summary>
	public class SecondaryWindowManager : WindowManager, ISecondaryWindowManager
	{
		private string _controlHeader = string.Empty;
		private Image _definitionImage;
		private string _definitionText = string.Empty;
		private SecondaryWindowForm.ValidationLayoutEnum _validationLayout = SecondaryWindowForm.ValidationLayoutEnum.SaveCancel;
		private SecondaryWindowForm.EnabledActionsEnum _availableActions = SecondaryWindowForm.EnabledActionsEnum.All;

		public SecondaryWindowManager()
		{
		}

		public SecondaryWindowManager(Icon titleIcon, string titleText, string controlHeader, Image definitionImage, string definitionText)
			: base(titleIcon, titleText)
		{
			_controlHeader = controlHeader;
			_definitionImage = definitionImage;
			_definitionText = definitionText;
		}

		public virtual string ControlHeader
		{
			get { return _controlHeader; }
			set { CheckDisposed(); _controlHeader = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual Image DefinitionImage
		{
			get { return _definitionImage; }
			set { CheckDisposed(); _definitionImage = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual string DefinitionText
		{
			get { return _definitionText; }
			set { CheckDisposed(); _definitionText = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual SecondaryWindowForm.ValidationLayoutEnum ValidationLayout
		{
			get { return _validationLayout; }
			set { CheckDisposed(); _validationLayout = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual SecondaryWindowForm.EnabledActionsEnum AvailableActions
		{
			get { return _availableActions; }
			set { CheckDisposed(); _availableActions = value; OnPropertyChanged(MethodBase.GetCurrentMethod()); }
		}

		public virtual void ProcessKeyDown(KeyEventArgs e)
		{
			CheckDisposed();
			e.Handled = false;
		}

		public virtual void ProcessKeyUp(KeyEventArgs e)
		{
			CheckDisposed();
			e.Handled = false;
		}
	}

	/// <summary>
	/// Dialog frame of the suite: a header naming the hosted control, the control itself, the
	/// object's image and definition, and the validation buttons chosen by the manager.
	/// </summary>
	public class SecondaryWindowForm : Form
	{
		public enum ValidationLayoutEnum
		{
			Standard,
			None,
			SaveCancel,
			OkCancel,
			ButtonOKButtonCancel,
			Button1OK1ApplyButton1Cancel,
			ButtonClose,
			Button3ApplyButton3Cancel,
			ButtonApplyButtonOKButtonCancel,
			Button2OK2ApplyButton2Cancel,
			Button3OK3ApplyButton3Cancel,
			Button4OK4ApplyButton4Cancel,
			ValidationSectionVisible,
			NoScanner,
			ButtonsRightAligned,
			TaskLayout,
			vle1Button3Boxes,
			MultipleSelection,
			// Where the validation buttons stand; the sides combine, and the buttons stay OK and Cancel.
			Left = 0x20,
			Right = 0x40,
			Top = 0x80,
			Bottom = 0x100,
			RightDown = 0x200,
			TypeListFirst = 0x400,
			DisplayIconAndReportErrors,
			RequiredControlsCloseWindow,
			DetailView,
			ListValidation,
			SelectionYesNo,
			LaunchByValidationKey,
			// Only the red button, which closes the window.
			OnlyRedButton,
		}

		[Flags]
		public enum ValidationButtonsEnum
		{
			None = 0,
			Ok = 1,
			Cancel = 2,
			Apply = 4,
			Help = 8,
			Close = 16,
			ButtonClose = Close,
			ButtonCloseButtonHelp = Close | Help,
			ButtonOKButtonCancelButtonApply = Ok | Cancel | Apply
		}

		[Flags]
		public enum EnabledActionsEnum
		{
			None = 0,
			OK = 1,
			ActionOK = OK,
			ActionOKEnabled = OK,
			BtnOk = OK,
			Cancel = 2,
			BtnCancel = Cancel,
			Apply = 4,
			SaveAllowed = 8,
			All = OK | Cancel | Apply | SaveAllowed
		}

		private ISecondaryWindowManager _manager;
		private UserControl _userControl;
		private ValidationButtonsEnum _validationButtons = ValidationButtonsEnum.Ok | ValidationButtonsEnum.Cancel;
		private bool _showUserControlHeader = true;
		private bool _closing;
		private int _glossaryDefinitionWidth;
		private bool _fittingGlossaryDefinition;

		protected Panel panelHeader;
		protected Label labelHeader;
		protected Panel panelMain;
		protected Panel panelUserControl;
		protected Panel panelValidation;
		protected PictureBox pictureBoxObjectImage;
		protected Label labelGlossaryDefinition;
		protected Button buttonOK;
		protected Button buttonCancel;
		protected Button buttonApply;
		protected Button buttonHelp;
		protected Button buttonClose;

		/// <summary>
		/// A window opened without a manager (a property sheet that a list opens) keeps its title,
		/// buttons and actions in one of its own, where the windows built on this one read them.
		/// </summary>
		public SecondaryWindowForm()
			: this(new SecondaryWindowManager())
		{
		}

		public SecondaryWindowForm(ISecondaryWindowManager manager)
		{
			InitializeComponent();
			Manager = manager;
		}

		private void InitializeComponent()
		{
			this.panelHeader = new Panel();
			this.labelHeader = new Label();
			this.panelMain = new Panel();
			this.panelUserControl = new Panel();
			this.panelValidation = new Panel();
			this.pictureBoxObjectImage = new PictureBox();
			this.labelGlossaryDefinition = new Label();
			this.buttonOK = new Button();
			this.buttonCancel = new Button();
			this.buttonApply = new Button();
			this.buttonHelp = new Button();
			this.buttonClose = new Button();
			((ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.SuspendLayout();

			this.labelHeader.Dock = DockStyle.Fill;
			this.labelHeader.TextAlign = ContentAlignment.MiddleLeft;
			this.labelHeader.Name = "labelHeader";
			this.panelHeader.Controls.Add(this.labelHeader);
			this.panelHeader.Dock = DockStyle.Top;
			this.panelHeader.Height = 26;
			this.panelHeader.Name = "panelHeader";

			this.panelUserControl.Dock = DockStyle.Fill;
			this.panelUserControl.Name = "panelUserControl";
			this.panelMain.Controls.Add(this.panelUserControl);
			this.panelMain.Dock = DockStyle.Fill;
			this.panelMain.Name = "panelMain";

			// The object's image and definition stand on the form, at the left of the validation
			// buttons: the windows built on this one place and order them among the form's controls.
			// The definition keeps the width they give it, narrowed where it would reach a validation
			// button (FitGlossaryDefinition).
			this.pictureBoxObjectImage.Location = new Point(8, 346);
			this.pictureBoxObjectImage.Size = new Size(32, 32);
			this.pictureBoxObjectImage.SizeMode = PictureBoxSizeMode.Zoom;
			this.pictureBoxObjectImage.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this.pictureBoxObjectImage.Name = "pictureBoxObjectImage";
			this.labelGlossaryDefinition.Location = new Point(46, 344);
			this.labelGlossaryDefinition.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this.labelGlossaryDefinition.Size = new Size(260, 52);
			this.labelGlossaryDefinition.Name = "labelGlossaryDefinition";
			this.labelGlossaryDefinition.SizeChanged += LabelGlossaryDefinition_SizeChanged;
			_glossaryDefinitionWidth = this.labelGlossaryDefinition.Width;

			this.buttonOK.Name = "buttonOK";
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += ButtonOK_Click;
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.Click += ButtonCancel_Click;
			this.buttonApply.Name = "buttonApply";
			this.buttonApply.Text = "Apply";
			this.buttonApply.Click += ButtonApply_Click;
			this.buttonHelp.Name = "buttonHelp";
			this.buttonHelp.Text = "Help";
			this.buttonHelp.Click += ButtonHelp_Click;
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Text = "Close";
			this.buttonClose.Click += ButtonCancel_Click;
			foreach (Button button in new Button[] { buttonHelp, buttonApply, buttonCancel, buttonClose, buttonOK })
			{
				button.Size = new Size(80, 28);
				button.Anchor = AnchorStyles.Right | AnchorStyles.Bottom;
				this.panelValidation.Controls.Add(button);
			}
			this.panelValidation.Dock = DockStyle.Bottom;
			this.panelValidation.Height = 60;
			this.panelValidation.Name = "panelValidation";

			this.Controls.Add(this.pictureBoxObjectImage);
			this.Controls.Add(this.labelGlossaryDefinition);
			this.Controls.Add(this.panelMain);
			this.Controls.Add(this.panelValidation);
			this.Controls.Add(this.panelHeader);
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.KeyPreview = true;
			this.StartPosition = FormStartPosition.CenterParent;
			this.ShowInTaskbar = false;
			this.ClientSize = new Size(600, 400);
			((ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.ResumeLayout(false);
			UpdateValidationButtons();
		}

		/// <summary>
		/// The manager whose title, definition, buttons and actions this window shows; changes it
		/// reports are shown at once.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ISecondaryWindowManager Manager
		{
			get { return _manager; }
			set
			{
				if (_manager != null)
				{
					_manager.PropertyChanged -= SecondaryWindowManager_PropertyChanged;
					_manager.StandardMessageBoxRequired -= SecondaryWindowManager_StandardMessageBoxRequired;
				}
				_manager = value;
				if (_manager != null)
				{
					_manager.PropertyChanged += SecondaryWindowManager_PropertyChanged;
					_manager.StandardMessageBoxRequired += SecondaryWindowManager_StandardMessageBoxRequired;
					if (!_manager.Size.IsEmpty)
					{
						this.Size = _manager.Size;
					}
					ApplyManager();
				}
			}
		}

		/// <summary>
		/// A message the manager asks for is shown over this window.
		/// </summary>
		private void SecondaryWindowManager_StandardMessageBoxRequired(object sender, StandardMessageBoxEventArgs e)
		{
			if (e.Parameters.Owner == null)
			{
				e.Parameters.Owner = this;
			}
			e.Result = StandardMessageBox.Show(e.Parameters);
			e.Handled = true;
		}

		/// <summary>
		/// The control shown in the middle of the window, docked to fill it.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual UserControl UserControl
		{
			get { return _userControl; }
			set
			{
				if (_userControl != null && panelUserControl.Controls.Contains(_userControl))
				{
					panelUserControl.Controls.Remove(_userControl);
				}
				_userControl = value;
				if (_userControl != null)
				{
					_userControl.Dock = DockStyle.Fill;
					if (!panelUserControl.Controls.Contains(_userControl))
					{
						panelUserControl.Controls.Add(_userControl);
					}
				}
			}
		}

		[DefaultValue(true)]
		public bool ShowUserControlHeader
		{
			get { return _showUserControlHeader; }
			set
			{
				_showUserControlHeader = value;
				panelHeader.Visible = value;
			}
		}

		/// <summary>
		/// The buttons shown at the bottom; set from the manager's ValidationLayout, or directly,
		/// which gives the manager the layout of these buttons (a property sheet reads it back when
		/// it closes: OK saves only under a layout with Apply).
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ValidationButtonsEnum ValidationButtons
		{
			get { return _validationButtons; }
			set
			{
				if (_manager != null && ButtonsOf(_manager.ValidationLayout) != ButtonsOf(LayoutOf(value))) _manager.ValidationLayout = LayoutOf(value);
				_validationButtons = value;
				UpdateValidationButtons();
			}
		}

		/// <summary>
		/// Text of the header above the hosted control.
		/// </summary>
		public string UserControlHeader
		{
			get { return labelHeader.Text; }
			set { labelHeader.Text = value; }
		}

		public event EventHandler ApplyButtonClick;

		protected virtual void OnApplyButtonClick(EventArgs e)
		{
			if (ApplyButtonClick != null)
			{
				ApplyButtonClick(this, e);
			}
		}

		public event EventHandler HelpButtonClick;

		protected virtual void OnHelpButtonClick(EventArgs e)
		{
			if (HelpButtonClick != null)
			{
				HelpButtonClick(this, e);
			}
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (!e.Handled && _manager != null) _manager.ProcessKeyDown(e);
		}

		protected override void OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp(e);
			if (!e.Handled && _manager != null) _manager.ProcessKeyUp(e);
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			if (!e.Handled && _manager != null) _manager.ProcessKeyPress(e);
		}

		/// <summary>
		/// From the window's closing (its own and that of the windows built on it, which a login's
		/// check cancels) to its form closing, the window is closing (SecondaryWindowManager_PropertyChanged).
		/// </summary>
		protected override void OnClosing(CancelEventArgs e)
		{
			_closing = true;
			base.OnClosing(e);
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			try
			{
				base.OnFormClosing(e);
			}
			finally
			{
				_closing = false;
			}
		}

		protected override void OnLayout(LayoutEventArgs levent)
		{
			base.OnLayout(levent);
			FitGlossaryDefinition();
		}

		private void LabelGlossaryDefinition_SizeChanged(object sender, EventArgs e)
		{
			if (!_fittingGlossaryDefinition) _glossaryDefinitionWidth = labelGlossaryDefinition.Width;
		}

		/// <summary>
		/// Narrows the definition so that it ends before the validation buttons it would reach (on
		/// a small window such as the login it would lie over them); it gets its width back where
		/// there is room.
		/// </summary>
		private void FitGlossaryDefinition()
		{
			if (labelGlossaryDefinition.Parent != this) return;
			Rectangle wanted = new Rectangle(labelGlossaryDefinition.Left, labelGlossaryDefinition.Top, _glossaryDefinitionWidth, labelGlossaryDefinition.Height);
			int width = _glossaryDefinitionWidth;
			Button[] order = { buttonHelp, buttonApply, buttonClose, buttonCancel, buttonOK };
			ValidationButtonsEnum[] flags = { ValidationButtonsEnum.Help, ValidationButtonsEnum.Apply, ValidationButtonsEnum.Close, ValidationButtonsEnum.Cancel, ValidationButtonsEnum.Ok };
			for (int i = 0; i < order.Length; i++)
			{
				if ((_validationButtons & flags[i]) == 0) continue;
				Rectangle button = new Rectangle(panelValidation.Left + order[i].Left, panelValidation.Top + order[i].Top, order[i].Width, order[i].Height);
				if (wanted.IntersectsWith(button)) width = Math.Min(width, Math.Max(0, button.Left - 6 - wanted.Left));
			}
			if (labelGlossaryDefinition.Width == width) return;
			_fittingGlossaryDefinition = true;
			try
			{
				labelGlossaryDefinition.Width = width;
			}
			finally
			{
				_fittingGlossaryDefinition = false;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && _manager != null)
			{
				_manager.PropertyChanged -= SecondaryWindowManager_PropertyChanged;
			}
			base.Dispose(disposing);
		}

		private void SecondaryWindowManager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (IsDisposed) return;
			if (InvokeRequired)
			{
				BeginInvoke(new PropertyChangedEventHandler(SecondaryWindowManager_PropertyChanged), sender, e);
				return;
			}
			// A manager that sets its dialog result asks to close the window with it (FormCashDesk
			// does the same). One that sets it while the window is closing (a login manager refusing
			// the login) only keeps its own result: the window's closing decides whether it closes.
			if (e.PropertyName == "DialogResult" && !_closing && _manager.DialogResult != this.DialogResult)
			{
				this.DialogResult = _manager.DialogResult;
				if (!this.Modal && _manager.DialogResult != DialogResult.None) this.Close();
			}
			ApplyManager(e.PropertyName);
		}

		/// <summary>
		/// Shows the manager's state; a change shows only what it changed in the title, so a window
		/// that titles itself (a property sheet names its object) keeps its title.
		/// </summary>
		private void ApplyManager(string changedProperty = null)
		{
			ISecondaryWindowManager manager = _manager;
			if (manager == null) return;

			if (string.IsNullOrEmpty(changedProperty) || changedProperty == "TitleText" || changedProperty == "AllProperties") this.Text = manager.TitleText;
			if (manager.TitleIcon != null)
			{
				this.Icon = manager.TitleIcon;
			}
			if (!string.IsNullOrEmpty(manager.ControlHeader)) labelHeader.Text = manager.ControlHeader;
			pictureBoxObjectImage.Image = manager.DefinitionImage;
			labelGlossaryDefinition.Text = manager.DefinitionText;
			this.Cursor = manager.Cursor ?? Cursors.Default;

			// Buttons set directly that stand for the manager's layout stay (Help has no layout).
			if (ButtonsOf(manager.ValidationLayout) != ButtonsOf(LayoutOf(_validationButtons))) ValidationButtons = ButtonsOf(manager.ValidationLayout);

			EnabledActionsEnum actions = manager.AvailableActions;
			buttonOK.Enabled = (actions & EnabledActionsEnum.OK) != 0;
			buttonCancel.Enabled = (actions & EnabledActionsEnum.Cancel) != 0;
			buttonApply.Enabled = (actions & EnabledActionsEnum.Apply) != 0 && (actions & EnabledActionsEnum.SaveAllowed) != 0;
		}

		private static ValidationButtonsEnum ButtonsOf(ValidationLayoutEnum layout)
		{
			switch (layout)
			{
				case ValidationLayoutEnum.None:
					return ValidationButtonsEnum.None;
				case ValidationLayoutEnum.ButtonClose:
				case ValidationLayoutEnum.Button3ApplyButton3Cancel:
				case ValidationLayoutEnum.TaskLayout:
				case ValidationLayoutEnum.vle1Button3Boxes:
				case ValidationLayoutEnum.OnlyRedButton:
					return ValidationButtonsEnum.ButtonClose;
				case ValidationLayoutEnum.ButtonApplyButtonOKButtonCancel:
				case ValidationLayoutEnum.Button2OK2ApplyButton2Cancel:
				case ValidationLayoutEnum.Button3OK3ApplyButton3Cancel:
				case ValidationLayoutEnum.Button4OK4ApplyButton4Cancel:
					return ValidationButtonsEnum.ButtonOKButtonCancelButtonApply;
				default:
					return ValidationButtonsEnum.Ok | ValidationButtonsEnum.Cancel;
			}
		}

		private static ValidationLayoutEnum LayoutOf(ValidationButtonsEnum buttons)
		{
			return (buttons & ValidationButtonsEnum.Apply) != 0 ? ValidationLayoutEnum.ButtonApplyButtonOKButtonCancel
				: (buttons & ValidationButtonsEnum.Close) != 0 ? ValidationLayoutEnum.ButtonClose
				: buttons == ValidationButtonsEnum.None ? ValidationLayoutEnum.None : ValidationLayoutEnum.ButtonOKButtonCancel;
		}

		/// <summary>
		/// Shows the chosen buttons right-aligned at the bottom, in the order OK, Cancel/Close,
		/// Apply, Help.
		/// </summary>
		private void UpdateValidationButtons()
		{
			int x = panelValidation.ClientSize.Width - 8;
			Button[] order = { buttonHelp, buttonApply, buttonClose, buttonCancel, buttonOK };
			ValidationButtonsEnum[] flags = { ValidationButtonsEnum.Help, ValidationButtonsEnum.Apply, ValidationButtonsEnum.Close, ValidationButtonsEnum.Cancel, ValidationButtonsEnum.Ok };
			for (int i = 0; i < order.Length; i++)
			{
				bool visible = (_validationButtons & flags[i]) != 0;
				order[i].Visible = visible;
				if (visible)
				{
					x -= order[i].Width;
					order[i].Location = new Point(x, (panelValidation.Height - order[i].Height) / 2);
					x -= 6;
				}
			}
			this.AcceptButton = (_validationButtons & ValidationButtonsEnum.Ok) != 0 ? buttonOK : null;
			this.CancelButton = (_validationButtons & ValidationButtonsEnum.Cancel) != 0 ? buttonCancel
				: (_validationButtons & ValidationButtonsEnum.Close) != 0 ? buttonClose : null;
			FitGlossaryDefinition();
		}

		private void ButtonOK_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
			if (!this.Modal) this.Close();
		}

		private void ButtonCancel_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
			if (!this.Modal) this.Close();
		}

		private void ButtonApply_Click(object sender, EventArgs e)
		{
			OnApplyButtonClick(EventArgs.Empty);
		}

		private void ButtonHelp_Click(object sender, EventArgs e)
		{
			OnHelpButtonClick(EventArgs.Empty);
		}
	}
}
