using System;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// The visual style of the suite's controls, shared by all windows; a change is announced
	/// through StyleChanged.
	/// </summary>
	public static class ControlsHelper
	{
		public enum StyleType
		{
			Standard = 0,
		}

		private static StyleType _style = StyleType.Standard;

		public static StyleType Style
		{
			get { return _style; }
			set
			{
				if (_style != value)
				{
					_style = value;
					if (StyleChanged != null)
					{
						StyleChanged(null, EventArgs.Empty);
					}
				}
			}
		}

		public static event EventHandler StyleChanged;

		/// <summary>
		/// The pen the suite's framed controls draw their border with.
		/// </summary>
		public static readonly System.Drawing.Pen BorderPen = new System.Drawing.Pen(System.Drawing.SystemColors.ControlDark);
	}
}
