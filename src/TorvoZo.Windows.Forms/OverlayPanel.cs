using System;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	internal class OverlayPanel : Panel
	{
		/// <summary>
		/// When true, hit tests answer HTTRANSPARENT, so mouse input goes to the window beneath.
		/// </summary>
		public bool RouteMouse;

		public OverlayPanel()
		{
			SetStyle(ControlStyles.Opaque, true);
			UpdateStyles();
		}

		/// <summary>
		/// CreateParameter handling hte extended window style for TransparentRegardless. 
		/// </summary>
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				// A panel 1 pixel wide or less is created without WS_EX_TRANSPARENT. CreateParams
				// is read when the handle is created, so later width changes have no effect until
				// the handle is recreated.
				if (Width > 1)
				{
					// We want to be transparent regardless as long as the size is not 1 pixel wide.
					cp.ExStyle |= (int)PInvoke.WS_EX.TRANSPARENT;
				}
				return cp;
			}
		}

		/// <summary>
		/// Used to route the WM_NCHITTEST to the parent to make the control transparent.
		/// </summary>
		/// <remarks>WS_EX_TRANSPARENT is also needed, but only sufficient if the control is declared AFTER the controls to "look-thru" to."</remarks>
		protected override void WndProc(ref Message m)
		{
			// Default processing runs first, and only its hit-test result is overwritten.
			base.WndProc(ref m);
			if (m.Msg == (int)PInvoke.WM.NCHITTEST && RouteMouse)
			{
				m.Result = new System.IntPtr((int)PInvoke.HtStates.TRANSPARENT);
			}
		}
	}
}
