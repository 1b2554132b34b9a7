/*
 * Draws, when Highlight is set, a translucent green rounded rectangle inset 2 pixels over the
 * button's normal face, after the base paint.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using System.Drawing;
using System.Diagnostics.CodeAnalysis;
using Microsoft.Win32;
using Collections=System.Collections.Generic;

namespace TorvoZo.Windows.Forms
{
	class HighlightActionButton : NoActivationActionButton
	{
		bool _hightLight;
		public bool Highlight
		{
			get
			{
				return _hightLight;
			}
			set
			{
				// Invalidate repaints at once, so the overlay appears or disappears with the
				// change.
				_hightLight = value;
				Invalidate();
			}
		}
		static SolidBrush BRUSH = new SolidBrush(Color.FromArgb(64, Color.ForestGreen));
		static int MARGIN = 2;
		static int RADIUS = 6;

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (Highlight)
			{
				IntPtr region = Gdi32.CreateRoundRectRgn(MARGIN, MARGIN, Width - MARGIN, Height - MARGIN, RADIUS, RADIUS);
				Region clipRegion = Region.FromHrgn(region);
				Gdi32.DeleteObject(region);
				e.Graphics.FillRegion(BRUSH, clipRegion);
				clipRegion.Dispose();
			}
		}
	}
}
