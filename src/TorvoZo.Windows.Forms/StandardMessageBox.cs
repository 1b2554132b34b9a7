using System;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Buttons of a standard message box; as answer, the one button pressed.
	/// </summary>
	[Flags]
	public enum StandardMessageBoxButtons
	{
		None = 0,
		OK = 1,
		Ok = OK,
		Cancel = 2,
		Yes = 4,
		StandardYes = Yes,
		No = 8,
		StandardNo = No,
		Retry = 16,
		Abort = 32,
		Ignore = 64,
		OKCancel = OK | Cancel,
		YesNo = Yes | No,
		YesNoCancel = Yes | No | Cancel,
		RetryCancel = Retry | Cancel,
		AbortRetryIgnore = Abort | Retry | Ignore
	}

	public enum StandardMessageBoxIcon
	{
		None,
		Information,
		Question,
		Warning,
		Exclamation,
		ExclamationMark,
		Error,
		Stop
	}

	public class StandardMessageBoxParameter
	{
		public StandardMessageBoxParameter()
		{
			Caption = string.Empty;
			Text = string.Empty;
			Details = string.Empty;
			StandardMessageBoxButtons = StandardMessageBoxButtons.OK;
		}

		public IWin32Window Owner { get; set; }
		public string Text { get; set; }
		public string Caption { get; set; }
		public string Details { get; set; }
		public StandardMessageBoxButtons StandardMessageBoxButtons { get; set; }
		public StandardMessageBoxIcon StandardMessageBoxIcon { get; set; }
		public StandardMessageBoxButtons StandardDefaultButton { get; set; }
		/// <summary>
		/// Names where the message comes from (e.g. the device); shown above the text.
		/// </summary>
		public string HeaderMessage { get; set; }
	}

	public delegate void StandardMessageBoxEventHandler(object sender, StandardMessageBoxEventArgs e);

	/// <summary>
	/// A manager's request to show a message box; the window that shows it sets Result and Handled.
	/// </summary>
	public class StandardMessageBoxEventArgs : EventArgs
	{
		public StandardMessageBoxEventArgs()
			: this(new StandardMessageBoxParameter())
		{
		}

		public StandardMessageBoxEventArgs(StandardMessageBoxParameter parameters)
		{
			Parameters = parameters;
		}

		public StandardMessageBoxEventArgs(string text, string caption)
			: this(text, caption, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.None)
		{
		}

		public StandardMessageBoxEventArgs(string text, string caption, StandardMessageBoxButtons buttons, StandardMessageBoxIcon icon)
			: this(text, caption, buttons, icon, string.Empty)
		{
		}

		public StandardMessageBoxEventArgs(string text, string caption, StandardMessageBoxButtons buttons, StandardMessageBoxIcon icon, string details)
		{
			Parameters = new StandardMessageBoxParameter();
			Parameters.Text = text;
			Parameters.Caption = caption;
			Parameters.StandardMessageBoxButtons = buttons;
			Parameters.StandardMessageBoxIcon = icon;
			Parameters.Details = details;
		}

		public StandardMessageBoxParameter Parameters { get; private set; }
		public StandardMessageBoxButtons Result { get; set; }
		public bool Handled { get; set; }
	}

	public delegate void StandardMessageBoxCustomEventHandler(object sender, StandardMessageBoxCustomEventArgs e);

	public class StandardMessageBoxCustomEventArgs : StandardMessageBoxEventArgs
	{
		public StandardMessageBoxCustomEventArgs(StandardMessageBoxParameter parameters)
			: base(parameters)
		{
		}
	}

	/// <summary>
	/// The suite's message box: shows text, caption, details, icon and buttons modally and returns
	/// the button pressed.
	/// </summary>
	public static class StandardMessageBox
	{
		public static StandardMessageBoxButtons Show(StandardMessageBoxParameter parameters)
		{
			MessageBoxButtons buttons = ToMessageBoxButtons(parameters.StandardMessageBoxButtons);
			string text = parameters.Text ?? string.Empty;
			if (!string.IsNullOrEmpty(parameters.HeaderMessage))
			{
				text = parameters.HeaderMessage + Environment.NewLine + Environment.NewLine + text;
			}
			if (!string.IsNullOrEmpty(parameters.Details))
			{
				text += Environment.NewLine + Environment.NewLine + parameters.Details;
			}
			DialogResult result = MessageBox.Show(parameters.Owner, text, parameters.Caption ?? string.Empty, buttons,
				ToMessageBoxIcon(parameters.StandardMessageBoxIcon), DefaultButtonOf(buttons, parameters.StandardDefaultButton));
			return FromDialogResult(result);
		}

		public static StandardMessageBoxButtons Show(string text, string caption)
		{
			return Show(null, text, caption, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.None, string.Empty);
		}

		public static StandardMessageBoxButtons Show(string text, string caption, StandardMessageBoxButtons buttons, StandardMessageBoxIcon icon)
		{
			return Show(null, text, caption, buttons, icon, string.Empty);
		}

		public static StandardMessageBoxButtons Show(string text, string caption, StandardMessageBoxButtons buttons, StandardMessageBoxIcon icon, string details)
		{
			return Show(null, text, caption, buttons, icon, details);
		}

		public static StandardMessageBoxButtons Show(string text, string caption, MessageBoxButtons buttons)
		{
			return Show(null, text, caption, buttons, MessageBoxIcon.None, string.Empty);
		}

		public static StandardMessageBoxButtons Show(IWin32Window owner, string text, string caption)
		{
			return Show(owner, text, caption, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.None, string.Empty);
		}

		public static StandardMessageBoxButtons Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
		{
			return Show(owner, text, caption, buttons, icon, string.Empty);
		}

		public static StandardMessageBoxButtons Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, string details)
		{
			return Show(owner, text, caption, FromMessageBoxButtons(buttons), FromMessageBoxIcon(icon), details);
		}

		public static StandardMessageBoxButtons Show(IWin32Window owner, string text, string caption, StandardMessageBoxButtons buttons, StandardMessageBoxIcon icon, string details)
		{
			StandardMessageBoxParameter parameters = new StandardMessageBoxParameter();
			parameters.Owner = owner;
			parameters.Text = text;
			parameters.Caption = caption;
			parameters.StandardMessageBoxButtons = buttons;
			parameters.StandardMessageBoxIcon = icon;
			parameters.Details = details;
			return Show(parameters);
		}

		private static MessageBoxButtons ToMessageBoxButtons(StandardMessageBoxButtons buttons)
		{
			switch (buttons)
			{
				case StandardMessageBoxButtons.OKCancel: return MessageBoxButtons.OKCancel;
				case StandardMessageBoxButtons.YesNo: return MessageBoxButtons.YesNo;
				case StandardMessageBoxButtons.YesNoCancel: return MessageBoxButtons.YesNoCancel;
				case StandardMessageBoxButtons.RetryCancel: return MessageBoxButtons.RetryCancel;
				case StandardMessageBoxButtons.AbortRetryIgnore: return MessageBoxButtons.AbortRetryIgnore;
				default: return MessageBoxButtons.OK;
			}
		}

		private static StandardMessageBoxButtons FromMessageBoxButtons(MessageBoxButtons buttons)
		{
			switch (buttons)
			{
				case MessageBoxButtons.OKCancel: return StandardMessageBoxButtons.OKCancel;
				case MessageBoxButtons.YesNo: return StandardMessageBoxButtons.YesNo;
				case MessageBoxButtons.YesNoCancel: return StandardMessageBoxButtons.YesNoCancel;
				case MessageBoxButtons.RetryCancel: return StandardMessageBoxButtons.RetryCancel;
				case MessageBoxButtons.AbortRetryIgnore: return StandardMessageBoxButtons.AbortRetryIgnore;
				default: return StandardMessageBoxButtons.OK;
			}
		}

		private static MessageBoxIcon ToMessageBoxIcon(StandardMessageBoxIcon icon)
		{
			switch (icon)
			{
				case StandardMessageBoxIcon.Information: return MessageBoxIcon.Information;
				case StandardMessageBoxIcon.Question: return MessageBoxIcon.Question;
				case StandardMessageBoxIcon.Warning:
				case StandardMessageBoxIcon.Exclamation:
				case StandardMessageBoxIcon.ExclamationMark: return MessageBoxIcon.Warning;
				case StandardMessageBoxIcon.Error:
				case StandardMessageBoxIcon.Stop: return MessageBoxIcon.Error;
				default: return MessageBoxIcon.None;
			}
		}

		private static StandardMessageBoxIcon FromMessageBoxIcon(MessageBoxIcon icon)
		{
			switch (icon)
			{
				case MessageBoxIcon.Information: return StandardMessageBoxIcon.Information;
				case MessageBoxIcon.Question: return StandardMessageBoxIcon.Question;
				case MessageBoxIcon.Warning: return StandardMessageBoxIcon.Warning;
				case MessageBoxIcon.Error: return StandardMessageBoxIcon.Error;
				default: return StandardMessageBoxIcon.None;
			}
		}

		/// <summary>
		/// The default button is the requested one when the box shows it, else the first.
		/// </summary>
		private static MessageBoxDefaultButton DefaultButtonOf(MessageBoxButtons buttons, StandardMessageBoxButtons wanted)
		{
			StandardMessageBoxButtons[] order;
			switch (buttons)
			{
				case MessageBoxButtons.OKCancel: order = new[] { StandardMessageBoxButtons.OK, StandardMessageBoxButtons.Cancel }; break;
				case MessageBoxButtons.YesNo: order = new[] { StandardMessageBoxButtons.Yes, StandardMessageBoxButtons.No }; break;
				case MessageBoxButtons.YesNoCancel: order = new[] { StandardMessageBoxButtons.Yes, StandardMessageBoxButtons.No, StandardMessageBoxButtons.Cancel }; break;
				case MessageBoxButtons.RetryCancel: order = new[] { StandardMessageBoxButtons.Retry, StandardMessageBoxButtons.Cancel }; break;
				case MessageBoxButtons.AbortRetryIgnore: order = new[] { StandardMessageBoxButtons.Abort, StandardMessageBoxButtons.Retry, StandardMessageBoxButtons.Ignore }; break;
				default: order = new[] { StandardMessageBoxButtons.OK }; break;
			}
			int index = Array.IndexOf(order, wanted);
			return index == 1 ? MessageBoxDefaultButton.Button2 : index == 2 ? MessageBoxDefaultButton.Button3 : MessageBoxDefaultButton.Button1;
		}

		private static StandardMessageBoxButtons FromDialogResult(DialogResult result)
		{
			switch (result)
			{
				case DialogResult.OK: return StandardMessageBoxButtons.OK;
				case DialogResult.Cancel: return StandardMessageBoxButtons.Cancel;
				case DialogResult.Yes: return StandardMessageBoxButtons.Yes;
				case DialogResult.No: return StandardMessageBoxButtons.No;
				case DialogResult.Retry: return StandardMessageBoxButtons.Retry;
				case DialogResult.Abort: return StandardMessageBoxButtons.Abort;
				case DialogResult.Ignore: return StandardMessageBoxButtons.Ignore;
				default: return StandardMessageBoxButtons.None;
			}
		}
	}
}
