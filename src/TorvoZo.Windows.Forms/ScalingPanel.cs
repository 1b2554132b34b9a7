using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// A panel whose background is drawn from <see cref="BackgroundImageScaling"/> stretched to the
	/// panel's size: the borders CutHorizontal pixels wide (left and right) and CutVertical pixels
	/// high (top and bottom) keep their size, only the middle is stretched.
	/// </summary>
	public class ScalingPanel : Panel
	{
		private Image _backgroundImageScaling;
		private int _cutHorizontal;
		private int _cutVertical;
		private int _margin;

		public ScalingPanel()
		{
			DoubleBuffered = true;
		}

		[DefaultValue(0)]
		public int CutHorizontal
		{
			get { return _cutHorizontal; }
			set { _cutHorizontal = value; UpdateBackground(); }
		}

		[DefaultValue(0)]
		public int CutVertical
		{
			get { return _cutVertical; }
			set { _cutVertical = value; UpdateBackground(); }
		}

		/// <summary>
		/// The space in pixels kept between the border and the contents.
		/// </summary>
		[DefaultValue(0)]
		public new int Margin
		{
			get { return _margin; }
			set { _margin = value; Padding = new Padding(value); }
		}

		/// <summary>
		/// The image the background is scaled from. Setting it gives the panel the image's size
		/// (callers put their own size back afterwards).
		/// </summary>
		[DefaultValue(null)]
		public Image BackgroundImageScaling
		{
			get { return _backgroundImageScaling; }
			set
			{
				_backgroundImageScaling = value;
				if (value != null)
				{
					Size = value.Size;
				}
				UpdateBackground();
			}
		}

		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);
			UpdateBackground();
		}

		private void UpdateBackground()
		{
			if (_backgroundImageScaling == null || Width <= 0 || Height <= 0)
			{
				return;
			}
			Image source = _backgroundImageScaling;
			int cx = Math.Max(0, Math.Min(_cutHorizontal, Math.Min(source.Width, Width) / 2));
			int cy = Math.Max(0, Math.Min(_cutVertical, Math.Min(source.Height, Height) / 2));
			int[] sx = { 0, cx, source.Width - cx, source.Width };
			int[] sy = { 0, cy, source.Height - cy, source.Height };
			int[] dx = { 0, cx, Width - cx, Width };
			int[] dy = { 0, cy, Height - cy, Height };
			Bitmap background = new Bitmap(Width, Height);
			using (Graphics graphics = Graphics.FromImage(background))
			{
				graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
				graphics.PixelOffsetMode = PixelOffsetMode.Half;
				for (int row = 0; row < 3; row++)
				{
					for (int column = 0; column < 3; column++)
					{
						Rectangle to = Rectangle.FromLTRB(dx[column], dy[row], dx[column + 1], dy[row + 1]);
						Rectangle from = Rectangle.FromLTRB(sx[column], sy[row], sx[column + 1], sy[row + 1]);
						if (to.Width > 0 && to.Height > 0 && from.Width > 0 && from.Height > 0)
						{
							graphics.DrawImage(source, to, from, GraphicsUnit.Pixel);
						}
					}
				}
			}
			Image old = BackgroundImage;
			BackgroundImageLayout = ImageLayout.None;
			BackgroundImage = background;
			if (old != null && old != _backgroundImageScaling)
			{
				old.Dispose();
			}
		}
	}

	/// <summary>
	/// Base frame of a "channel" (a band of the cash desk screen, such as the status band).
	/// </summary>
	public class ChannelBase : UserControl
	{
	}
}
