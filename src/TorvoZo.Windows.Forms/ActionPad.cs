using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// One panel of an action pad, as loaded from its MyXaml file: holds the action buttons.
	/// SmartResize scales the buttons with the panel; ShadeGroups paints each button's group
	/// colour behind it (see ActivateBackgroundImage); Locked keeps the designer from moving them.
	/// </summary>
	public class ActionPadPanel : Panel
	{
		private bool _smartResize;
		private bool _shadeGroups;
		private Size _lastSize;

		/// <summary>
		/// Raised by the ActionPadEventDispatcher when one of the panel's buttons is clicked; the
		/// sender is the button.
		/// </summary>
		public event EventHandler ButtonClicked;

		[DefaultValue(false)]
		public bool Locked { get; set; }

		[DefaultValue(false)]
		public bool SmartResize
		{
			get { return _smartResize; }
			set { _smartResize = value; _lastSize = Size; }
		}

		[DefaultValue(false)]
		public bool ShadeGroups
		{
			get { return _shadeGroups; }
			set { _shadeGroups = value; }
		}

		/// <summary>
		/// Paints the background once: the panel colour and, with ShadeGroups, the group colour of
		/// each button under it.
		/// </summary>
		public void ActivateBackgroundImage()
		{
			if (Width <= 0 || Height <= 0) return;
			Bitmap background = new Bitmap(Width, Height);
			using (Graphics graphics = Graphics.FromImage(background))
			{
				graphics.Clear(BackColor);
				if (_shadeGroups)
				{
					foreach (Control control in ActionPadUtils.GatherAllChildControls(this))
					{
						ActionButton button = control as ActionButton;
						if (button == null || button.GroupBackColor.IsEmpty) continue;
						Rectangle bounds = RectangleToClient(button.RectangleToScreen(button.ClientRectangle));
						bounds.Inflate(button.Margin.Horizontal / 2, button.Margin.Vertical / 2);
						using (SolidBrush brush = new SolidBrush(button.GroupBackColor))
						{
							graphics.FillRectangle(brush, bounds);
						}
					}
				}
			}
			Image old = BackgroundImage;
			BackgroundImage = background;
			if (old != null) old.Dispose();
		}

		internal void OnButtonClicked(object button, EventArgs e)
		{
			if (ButtonClicked != null) ButtonClicked(button, e);
		}

		protected override void OnSizeChanged(EventArgs e)
		{
			if (_smartResize && !_lastSize.IsEmpty && _lastSize.Width > 0 && _lastSize.Height > 0 && Size != _lastSize)
			{
				float x = (float)Width / _lastSize.Width;
				float y = (float)Height / _lastSize.Height;
				foreach (Control control in Controls)
				{
					if (control.Dock != DockStyle.None) continue;
					control.SetBounds((int)(control.Left * x), (int)(control.Top * y), (int)(control.Width * x), (int)(control.Height * y));
				}
			}
			_lastSize = Size;
			base.OnSizeChanged(e);
		}
	}

	/// <summary>
	/// The table of contents of an action pad file: its version, its panels by name and the panel
	/// shown first.
	/// </summary>
	public class ActionPadContents
	{
		private readonly List<string> _panels = new List<string>();

		public string Version { get; set; }

		public List<string> Panels
		{
			get { return _panels; }
		}

		public string StartPanel { get; set; }
	}

	/// <summary>
	/// Receives the Click of the buttons of a loaded panel (bound in the file as
	/// "{ActionPadEventDispatcher.Button_Clicked}") and passes it to the button's panel.
	/// </summary>
	public class ActionPadEventDispatcher
	{
		public void Button_Clicked(object sender, EventArgs e)
		{
			for (Control parent = (sender as Control) == null ? null : ((Control)sender).Parent; parent != null; parent = parent.Parent)
			{
				ActionPadPanel panel = parent as ActionPadPanel;
				if (panel != null)
				{
					panel.OnButtonClicked(sender, e);
					return;
				}
			}
		}
	}

	/// <summary>
	/// Loads action pad files through the MyXaml parser and walks the loaded controls.
	/// </summary>
	public static class ActionPadUtils
	{
		private const string ContentsName = "theContents";

		public static ActionPadContents LoadActionPadContents(MyXaml.Parser parser, string fileName)
		{
			return parser.Instantiate(fileName, ContentsName) as ActionPadContents;
		}

		/// <summary>
		/// The panel of that name in the file; null when there is none.
		/// </summary>
		public static Control LoadActionPadPanel(MyXaml.Parser parser, string fileName, string panelName)
		{
			parser.Instantiate(fileName, panelName);
			object panel;
			return parser.References.TryGetValue(panelName ?? string.Empty, out panel) ? panel as ActionPadPanel : null;
		}

		/// <summary>
		/// The control and all controls inside it, each parent before its children.
		/// </summary>
		public static List<Control> GatherAllChildControls(Control control)
		{
			List<Control> controls = new List<Control>();
			controls.Add(control);
			foreach (Control child in control.Controls)
			{
				controls.AddRange(GatherAllChildControls(child));
			}
			return controls;
		}
	}
}
