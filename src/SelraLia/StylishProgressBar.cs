/*
 * Draws a progress bar whose frame and fill are PNG images embedded in the assembly, each
 * stretched onto its rectangle by DrawSourceImageToRectangle so that fixed-size corners keep their
 * pixels. The value setters clamp, compute a whole-number percent and call OnResize, which sizes
 * _progressRectangle in proportion to the value. OnPaintBackground then draws the frame across the
 * whole control, and OnPaint draws the fill into that rectangle with the percent text on top. When
 * ProgressMinimum equals ProgressMaximum the bar becomes a marquee: the timer shifts
 * _offsetFromTimer on each tick and OnPaint draws moving diagonal stripes over a full-width fill.
 * Images and brushes are created on first paint and released in Dispose.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.IO;
using System.Windows.Forms;

namespace SelraLia
{
	/// <summary>
	/// ProgressBar with an image background and candy foreground.
	/// To adapt borders to your system color scheme(especially in Vista) you can
	/// substitute ProgressBarBackground.png.
	/// </summary>
	[ToolboxBitmap(typeof(System.Windows.Forms.ProgressBar))]
	public class StylishProgressBar : UserControl
	{
		/// <summary>
		/// Pixels the marquee stripes move per timer tick; timer_Tick wraps the offset at twice the
		/// control height, which is one stripe period.
		/// </summary>
		const int _cStep = 2;

		#region Members

		/// <summary>
		/// Loaded from the embedded resources on first paint and kept until Dispose.
		/// </summary>
		Bitmap _backgroundImage;
		Bitmap _foregroundImage;
		/// <summary>
		/// Created in InitializeComponent inside the components container, so disposing that
		/// container stops and frees it; the code starts it only in marquee mode.
		/// </summary>
		Timer timer;

		/// <summary>
		/// Stripe and percent-text brushes, created on demand in OnPaint and UpdatePercent and
		/// released in Dispose.
		/// </summary>
		SolidBrush _brushCandy;
		SolidBrush _brushPercent;
		/// <summary>
		/// Area the fill is drawn into; OnResize recomputes it from the current value and client
		/// size, and OnPaint draws nothing while it is empty.
		/// </summary>
		Rectangle _progressRectangle = Rectangle.Empty;

		System.ComponentModel.IContainer components = null;

		// For animation
		int _offsetFromTimer = 0;

		// Internal percent representation.
		int _progressPercent = 0;

		// Public value representation.
		int _progressValue = 0;
		/// <summary>
		/// Both bounds start at 0, so a new bar is in marquee mode until a maximum above the
		/// minimum is set.
		/// </summary>
		int _progressMinimum = 0;
		int _progressMaximum = 0;

		#endregion

		#region .ctor

		/// <summary>
		/// User painting with double buffering keeps the frequent marquee repaints from flickering,
		/// and ResizeRedraw repaints the whole control whenever its size changes.
		/// </summary>
		public StylishProgressBar()
		{
			SetStyle(ControlStyles.Opaque, false);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			UpdateStyles();

			InitializeComponent();

			// Until a value or range is set, the fill covers the whole client area, which is also
			// what OnResize gives in marquee mode.
			_progressRectangle = ClientRectangle;
		}

		#endregion

		#region Properties

		/// <summary>
		/// The default matches the font InitializeComponent assigns, so the designer writes the
		/// property out only when it has been changed.
		/// </summary>
		[DefaultValue(typeof(Font), "Tahoma; 8,25pt")]
		public override Font Font
		{
			get
			{
				return base.Font;
			}

			set
			{
				base.Font = value;
			}
		}

		/// <summary>
		/// Matches the AppStarting cursor set in InitializeComponent.
		/// </summary>
		[DefaultValue(typeof(Cursors), "AppStarting")]
		public override Cursor Cursor
		{
			get
			{
				return base.Cursor;
			}

			set
			{
				base.Cursor = value;
			}
		}

		[DefaultValue(0)]
		public int ProgressValue
		{
			get
			{
				return _progressValue;
			}

			set
			{
				// The comparison uses the unclamped value, so an out-of-range value is clamped and
				// stored even when it clamps to the current one.
				if (ProgressValue != value)
				{
					if (value > ProgressMaximum)
						value = ProgressMaximum;
					else
						if (value < ProgressMinimum)
						value = ProgressMinimum;

					_progressValue = value;
					// The percent is truncated, not rounded: with minimum 0, maximum 3 and value 2
					// it is (2/3)*100 = 66.67, stored as 66. A range whose maximum is not above
					// its minimum gives 0.
					_progressPercent = _progressMaximum > _progressMinimum
						? (int)(((double)(_progressValue - _progressMinimum) / (double)(_progressMaximum - _progressMinimum)) * 100.0)
						: 0;

					// OnResize is called here to resize the fill rectangle to the new value, not
					// because the control changed size.
					OnResize(EventArgs.Empty);
					Invalidate();
				}
			}
		}

		[DefaultValue(0)]
		public int ProgressMinimum
		{
			get
			{
				return _progressMinimum;
			}

			set
			{
				if (ProgressMinimum == value)
					return;

				_progressMinimum = value;

				// Raising the minimum above the maximum goes through the ProgressMaximum setter,
				// which also recomputes the percent and sets the timer for the now-equal bounds.
				if (ProgressMaximum < ProgressMinimum)
					ProgressMaximum = ProgressMinimum;

				OnResize(EventArgs.Empty);

				// Equal bounds mean marquee mode: the animation timer runs only then, and only
				// while the bar is visible.
				if (ProgressMinimum != ProgressMaximum)
					timer.Stop();
				else
				{
					if (Visible)
						timer.Start();
				}

				Invalidate();
			}
		}

		[DefaultValue(0)]
		public int ProgressMaximum
		{
			get
			{
				return _progressMaximum;
			}

			set
			{
				if (ProgressMaximum != value)
				{
					_progressMaximum = value;

					// Lowering the maximum below the minimum pulls the minimum down through its
					// own setter, so the two bounds never cross.
					if (ProgressMinimum > ProgressMaximum)
						ProgressMinimum = ProgressMaximum;

					_progressPercent = _progressMaximum > _progressMinimum
						? (int)(((double)(_progressValue - _progressMinimum) / (double)(_progressMaximum - _progressMinimum)) * 100.0)
						: 0;

					OnResize(EventArgs.Empty);

					if (ProgressMinimum != ProgressMaximum)
						timer.Stop();
					else
					{
						if (Visible)
							timer.Start();
					}

					Invalidate();
				}
			}
		}

		#endregion

		#region Event handlers

		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);

			// The timer runs only at run time, while visible and in marquee mode; any other
			// combination stops it, so a hidden bar stops repainting itself.
			if (!DesignMode && Visible && ProgressMinimum == ProgressMaximum)
				timer.Start();
			else
				timer.Stop();
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);

			_progressRectangle = ClientRectangle;

			// The fill width is proportional to the value, with the multiplication done before the
			// division to keep integer precision: a 150-pixel client with range 0..100 and value
			// 40 gets 150*40/100 = 60 pixels. In marquee mode, or when the maximum is not above
			// the minimum, the fill keeps the full client rectangle.
			if (ProgressMaximum > ProgressMinimum)
				_progressRectangle = new Rectangle(ClientRectangle.X, ClientRectangle.Y,
					(ClientRectangle.Width * (ProgressValue - ProgressMinimum)) / (ProgressMaximum - ProgressMinimum),
					ClientRectangle.Height);
		}

		protected override void OnPaintBackground(PaintEventArgs e)
		{
			// Enable best images quality.
			e.Graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.GammaCorrected;
			e.Graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
			e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
			e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
			e.Graphics.TextContrast = 0;

			base.OnPaintBackground(e);

			// Nothing is drawn in the designer or on a zero-sized control; the base call above has
			// already painted BackColor.
			if (Disposing || IsDisposed || !Visible || DesignMode || Width == 0 || Height == 0)
				return;

			// The frame is skipped in marquee mode and at the maximum, where the full-width fill
			// covers it.
			if (ProgressMinimum == ProgressMaximum || ProgressValue == ProgressMaximum)
				return;

			if (_backgroundImage == null)
				_backgroundImage = GetEmbeddedBitmap("ProgressBarBackground.png");

			e.Graphics.Clear(BackColor);

			// The frame is stretched with a 2-by-3-pixel corner, the same corner size OnPaint uses
			// for the fill.
			DrawSourceImageToRectangle(e.Graphics, _backgroundImage,
				new Size(2, 3), ClientRectangle);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			// Enable best images quality.
			e.Graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.GammaCorrected;
			e.Graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
			e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
			e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
			e.Graphics.TextContrast = 0;

			base.OnPaint(e);

			if (Disposing || IsDisposed || !Visible || DesignMode || Width == 0 || Height == 0)
				return;

			// Nothing is drawn for an empty rectangle or, outside marquee mode, for a value at the
			// minimum, whose fill has zero width.
			if (_progressRectangle == Rectangle.Empty
				|| ProgressMinimum != ProgressMaximum && ProgressValue == ProgressMinimum)
				return;

			if (_foregroundImage == null)
				_foregroundImage = GetEmbeddedBitmap("ProgressBarForeground.png");

			// Draw foreground part with candy effect.
			DrawSourceImageToRectangle(e.Graphics, _foregroundImage,
				new Size(2, 3), _progressRectangle);

			// Update/draw percent if needed
			if (_progressPercent != 0)
				UpdatePercent(e.Graphics);

			// Change pattern animation for MarqueeStyle
			if (ProgressMinimum != ProgressMaximum)
				timer.Stop();
			else
			{
				// Marquee mode: _progressPercent is 0 here, so no text was drawn above. The stripe
				// brush is made once and reused on later paints.
				if (_brushCandy == null)
					_brushCandy = new SolidBrush(System.Drawing.Color.FromArgb(178, 149, 34));

				// Restarts the animation if something stopped it while the bar is still shown.
				if (!timer.Enabled && Visible)
					timer.Start();

				// The current clip is saved and replaced by the fill rectangle inset by one pixel,
				// so the stripes stay inside the fill image's edge.
				Region clipRegion = e.Graphics.Clip;
				using (Region diagonalBrushRegion = new Region(new Rectangle(_progressRectangle.X + 1,
					_progressRectangle.Y + 1, _progressRectangle.Width - 2, _progressRectangle.Height - 2)))
				{
					e.Graphics.Clip = diagonalBrushRegion;
					// Stripes repeat every 2*Height pixels, each a parallelogram Height wide whose
					// top edge sits Height/2 right of its bottom. A 150x20 fill gives 150/20/2 =
					// 3, so i runs from -1 to 3 and draws five stripes; the one at i = -1 starts
					// left of the fill, keeping the left edge covered as _offsetFromTimer moves
					// the pattern right.
					for (int i = -1; i < _progressRectangle.Width / _progressRectangle.Height / 2 + 1; i++)
					{
						int shift = i * 2 * _progressRectangle.Height + _offsetFromTimer;
						Point[] points = new Point[] {
							new Point(_progressRectangle.X + _progressRectangle.Height / 2 + shift,
								_progressRectangle.Y),
							new Point(3 * _progressRectangle.Height / 2 + shift,
								_progressRectangle.Y),
							new Point(_progressRectangle.Height + shift,
								_progressRectangle.Y + _progressRectangle.Height),
							new Point(shift, _progressRectangle.Y + _progressRectangle.Height)
						};
						e.Graphics.FillPolygon(_brushCandy, points);
					}
					e.Graphics.Clip = clipRegion;
					// The region read from Graphics.Clip is a copy, so it is disposed once it has
					// been assigned back.
					clipRegion.Dispose();
				}
			}
		}

		private void timer_Tick(object sender, EventArgs e)
		{
			if (Disposing || IsDisposed || !Visible)
				return;

			// With a 20-pixel height the offset cycles 0, 2, ..., 38 and back to 0, so after 20
			// ticks the pattern matches its start and the motion looks continuous. The tick rate
			// is the Timer's default interval, as InitializeComponent sets none.
			_offsetFromTimer = (_offsetFromTimer + _cStep) % (2 * Height);
			Invalidate();
		}

		#endregion

		#region Internal routines

		/// <summary>
		/// Draws the stored percent centred on the whole control rather than on the fill rectangle.
		/// </summary>
		private void UpdatePercent(Graphics graphics)
		{
			if (graphics == null)
				return;

			// Enable best images quality.
			graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.GammaCorrected;
			graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
			graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
			graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
			graphics.TextContrast = 0;

			double percent = _progressPercent / 100.0;
			// P0 formats the fraction as a whole percent in the current culture, so 66 becomes
			// 0.66 and then text such as 66%.
			String text = percent.ToString("P0");

			// Draw on light or dark background 
			if (percent > 0.5)
			{
				// Above one half the fill reaches past the centre, so text over the fill image
				// gets this dark brush, while text over the frame is drawn white.
				if (_brushPercent == null)
					_brushPercent = new SolidBrush(Color.FromArgb(56, 60, 62));

				graphics.DrawString(text, Font, _brushPercent,
					new PointF(Width / 2 - graphics.MeasureString(text, Font).Width / 2,
					Height / 2 - graphics.MeasureString(text, Font).Height / 2));
			}
			else
			{
				graphics.DrawString(text, Font, Brushes.White,
					new PointF(Width / 2 - graphics.MeasureString(text, Font).Width / 2,
					Height / 2 - graphics.MeasureString(text, Font).Height / 2));
			}
		}

		/// <summary>
		/// Get Embedded Bitmap resource.
		/// </summary>
		/// <param name="name"></param>
		private static Bitmap GetEmbeddedBitmap(String name)
		{
			// The manifest name is the declaring type's namespace, then Resources., then the file
			// name, so ProgressBarBackground.png is looked up as
			// SelraLia.Resources.ProgressBarBackground.png.
			name = "Resources." + name;
			using (Stream stream = Assembly.GetExecutingAssembly()
				.GetManifestResourceStream(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Namespace + "." + name))
				return new Bitmap(stream);
		}

		/// <summary>
		/// Draw SourceImage to Rectangle dividing it to 15 smaller patches
		/// (five rows of left, middle and right parts).
		/// </summary>
		/// <param name="graphics">Graphics device context</param>
		/// <param name="sourceImage">SourceImage</param>
		/// <param name="topLeftCornerSize">Size of left top corner</param>
		/// <param name="destinationRectangle">DestinationRectangle</param>
		public static void DrawSourceImageToRectangle(Graphics graphics, Image sourceImage, Size topLeftCornerSize,
			Rectangle destinationRectangle)
		{
			// Enable best images quality.
			graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.GammaCorrected;
			graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
			graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
			graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
			graphics.TextContrast = 0;

			// Corners and edge strips keep the size given by topLeftCornerSize (w by h) while the
			// other patches stretch. Columns are w, the width minus 2w, and the rest. Rows are h,
			// a band m = (height - 4h)/2, a centre band 2h tall, a second band m plus height % 2,
			// then h. With h = 3 and a 21-pixel destination, m = (21 - 12)/2 = 4 and the rows are
			// 3, 4, 6, 5, 3, adding back to 21; the source image is cut the same way from its own
			// height.
			int srcX = 0, srcY = 0;
			int srcHalfWidth = topLeftCornerSize.Width,
				srcHalfHeight = topLeftCornerSize.Height;
			int destX = destinationRectangle.X,
				destY = destinationRectangle.Y;
			int destHalfWidth = srcHalfWidth,
				destHalfHeight = srcHalfHeight;

			//====================================================================
			// Top left corner
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destX, destY, destHalfWidth, destHalfHeight),
				new Rectangle(srcX, srcY, srcHalfWidth, srcHalfHeight),
				GraphicsUnit.Pixel);
			//----------------------------------------------------------
			// Top middle corner
			int srcXTM = srcX + srcHalfWidth,
				srcYTM = srcY,
				srcWidthTM = sourceImage.Width - 2 * srcHalfWidth,
				srcHeightTM = srcHalfHeight;
			int destXTM = destX + destHalfWidth,
				destYTM = destY,
				destWidthTM = destinationRectangle.Width - 2 * destHalfWidth,
				destHeightTM = destHalfHeight;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXTM, destYTM, destWidthTM, destHeightTM),
				new Rectangle(srcXTM, srcYTM, srcWidthTM, srcHeightTM),
				GraphicsUnit.Pixel);
			//----------------------------------------------------------
			// Top right corner
			int srcXTR = srcXTM + srcWidthTM,
				srcYTR = srcYTM,
				srcWidthTR = sourceImage.Width - srcXTR,
				srcHeightTR = srcHalfHeight;
			// The right column's width is the destination width minus the absolute X where it
			// starts; for a rectangle at X = 0 that is 150 wide with w = 2, that is 150 - 148 = 2,
			// the corner width. On the source side the right column ends at the image edge.
			int destXTR = destXTM + destWidthTM,
				destYTR = destYTM,
				destWidthTR = destinationRectangle.Width - destXTR,
				destHeightTR = destHalfHeight;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXTR, destYTR, destWidthTR, destHeightTR),
				new Rectangle(srcXTR, srcYTR, srcWidthTR, srcHeightTR),
				GraphicsUnit.Pixel);

			//====================================================================
			// Middle left corner
			int srcXML = srcX,
				srcYML = srcY + srcHalfHeight,
				srcWidthML = srcHalfWidth,
				srcHeightML = (sourceImage.Height - 4 * srcHalfHeight) / 2;
			// Each row below starts where the one above ends, so the Y values chain downwards and
			// each later patch reuses the column widths of the top row.
			int destXML = destX,
				destYML = destY + destHalfHeight,
				destWidthML = destHalfWidth,
				destHeightML = (destinationRectangle.Height - 4 * destHalfHeight) / 2;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXML, destYML, destWidthML, destHeightML),
				new Rectangle(srcXML, srcYML, srcWidthML, srcHeightML),
				GraphicsUnit.Pixel);
			//---------------------------------------------------------
			// Middle middle corner
			int srcXMM = srcXML + srcWidthML,
				srcYMM = srcYML,
				srcWidthMM = srcWidthTM,
				srcHeightMM = srcHeightML;
			int destXMM = destXML + destWidthML,
				destYMM = destYML,
				destWidthMM = destWidthTM,
				destHeightMM = destHeightML;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXMM, destYMM, destWidthMM, destHeightMM),
				new Rectangle(srcXMM, srcYMM, srcWidthMM, srcHeightMM),
				GraphicsUnit.Pixel);
			//---------------------------------------------------------
			// Middle right corner
			int srcXMR = srcXMM + srcWidthMM,
				srcYMR = srcYMM,
				srcWidthMR = srcWidthTR,
				srcHeightMR = srcHeightMM;
			int destXMR = destXMM + destWidthMM,
				destYMR = destYMM,
				destWidthMR = destWidthTR,
				destHeightMR = destHeightMM;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXMR, destYMR, destWidthMR, destHeightMR),
				new Rectangle(srcXMR, srcYMR, srcWidthMR, srcHeightMR),
				GraphicsUnit.Pixel);

			//====================================================================
			// Center left part
			int srcXBL = srcX,
				srcYBL = srcYML + srcHeightML,
				srcWidthBL = srcHalfWidth,
				srcHeightBL = 2 * srcHalfHeight;
			// The centre band keeps a fixed height of twice the corner height, so its pixels are
			// never stretched vertically; only the two middle bands grow.
			int destXBL = destX,
				destYBL = destYML + destHeightML,
				destWidthBL = destHalfWidth,
				destHeightBL = 2 * destHalfHeight;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXBL, destYBL, destWidthBL, destHeightBL),
				new Rectangle(srcXBL, srcYBL, srcWidthBL, srcHeightBL),
				GraphicsUnit.Pixel);
			//------------------------------------------------------------
			// Center middle part
			int srcXBM = srcXBL + srcWidthBL,
				srcYBM = srcYBL,
				srcWidthBM = srcWidthMM,
				srcHeightBM = srcHeightBL;
			int destXBM = destXBL + destWidthBL,
				destYBM = destYBL,
				destWidthBM = destWidthMM,
				destHeightBM = destHeightBL;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXBM, destYBM, destWidthBM, destHeightBM),
				new Rectangle(srcXBM, srcYBM, srcWidthBM, srcHeightBM),
				GraphicsUnit.Pixel);
			//------------------------------------------------------------
			// Center right part
			int srcXBR = srcXBM + srcWidthBM,
				srcYBR = srcYBM,
				srcWidthBR = srcWidthMR,
				srcHeightBR = srcHeightBM;
			int destXBR = destXBM + destWidthBM,
				destYBR = destYBM,
				destWidthBR = destWidthMR,
				destHeightBR = destHeightBM;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXBR, destYBR, destWidthBR, destHeightBR),
				new Rectangle(srcXBR, srcYBR, srcWidthBR, srcHeightBR),
				GraphicsUnit.Pixel);

			//====================================================================
			// Lower middle left part
			int srcXML2 = srcXBL,
				srcYML2 = srcYBL + srcHeightBL,
				srcWidthML2 = srcWidthBL,
				srcHeightML2 = srcHeightML + sourceImage.Height % 2;
			// The odd pixel left by halving (height - 4h) goes to this band, so the five rows
			// always add up to the full height.
			int destXML2 = destXBL,
				destYML2 = destYBL + destHeightBL,
				destWidthML2 = destWidthBL,
				destHeightML2 = destHeightML + destinationRectangle.Height % 2;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXML2, destYML2, destWidthML2, destHeightML2),
				new Rectangle(srcXML2, srcYML2, srcWidthML2, srcHeightML2),
				GraphicsUnit.Pixel);
			//------------------------------------------------------------
			// Lower middle middle part
			int srcXMM2 = srcXML2 + srcWidthML2,
				srcYMM2 = srcYML2,
				srcWidthMM2 = srcWidthBM,
				srcHeightMM2 = srcHeightML2;
			int destXMM2 = destXML2 + destWidthML2,
				destYMM2 = destYML2,
				destWidthMM2 = destWidthBM,
				destHeightMM2 = destHeightML2;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXMM2, destYMM2, destWidthMM2, destHeightMM2),
				new Rectangle(srcXMM2, srcYMM2, srcWidthMM2, srcHeightMM2),
				GraphicsUnit.Pixel);
			//------------------------------------------------------------
			// Lower middle right part
			int srcXMR2 = srcXMM2 + srcWidthMM2,
				srcYMR2 = srcYMM2,
				srcWidthMR2 = srcWidthBR,
				srcHeightMR2 = srcHeightMM2;
			int destXMR2 = destXMM2 + destWidthMM2,
				destYMR2 = destYMM2,
				destWidthMR2 = destWidthBR,
				destHeightMR2 = destHeightMM2;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXMR2, destYMR2, destWidthMR2, destHeightMR2),
				new Rectangle(srcXMR2, srcYMR2, srcWidthMR2, srcHeightMR2),
				GraphicsUnit.Pixel);

			//====================================================================
			// Bottom left corner
			int srcXBotL = srcXML2,
				srcYBotL = srcYML2 + srcHeightML2,
				srcWidthBotL = srcWidthML2,
				srcHeightBotL = srcHalfHeight;
			int destXBotL = destXML2,
				destYBotL = destYML2 + destHeightML2,
				destWidthBotL = destWidthML2,
				destHeightBotL = destHalfHeight;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXBotL, destYBotL, destWidthBotL, destHeightBotL),
				new Rectangle(srcXBotL, srcYBotL, srcWidthBotL, srcHeightBotL),
				GraphicsUnit.Pixel);
			//------------------------------------------------------------
			// Bottom middle corner
			int srcXBotM = srcXBotL + srcWidthBotL,
				srcYBotM = srcYBotL,
				srcWidthBotM = srcWidthMM2,
				srcHeightBotM = srcHeightBotL;
			int destXBotM = destXBotL + destWidthBotL,
				destYBotM = destYBotL,
				destWidthBotM = destWidthMM2,
				destHeightBotM = destHeightBotL;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXBotM, destYBotM, destWidthBotM, destHeightBotM),
				new Rectangle(srcXBotM, srcYBotM, srcWidthBotM, srcHeightBotM),
				GraphicsUnit.Pixel);
			//------------------------------------------------------------
			// Bottom right corner
			int srcXBotR = srcXBotM + srcWidthBotM,
				srcYBotR = srcYBotM,
				srcWidthBotR = srcWidthMR2,
				srcHeightBotR = srcHeightBotL;
			int destXBotR = destXBotM + destWidthBotM,
				destYBotR = destYBotM,
				destWidthBotR = destWidthMR2,
				destHeightBotR = destHeightBotM;
			graphics.DrawImage(
				sourceImage,
				new Rectangle(destXBotR, destYBotR, destWidthBotR, destHeightBotR),
				new Rectangle(srcXBotR, srcYBotR, srcWidthBotR, srcHeightBotR),
				GraphicsUnit.Pixel);
		}

		#endregion

		#region Dispose

		/// <summary>
		/// base.Dispose runs first, and components takes the timer with it; the lazily created
		/// images and brushes are then freed and nulled, so a second call finds nothing left to
		/// dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
				components.Dispose();

			base.Dispose(disposing);

			if (disposing)
			{
				if (_backgroundImage != null)
				{
					_backgroundImage.Dispose();
					_backgroundImage = null;
				}

				if (_foregroundImage != null)
				{
					_foregroundImage.Dispose();
					_foregroundImage = null;
				}

				if (_brushCandy != null)
				{
					_brushCandy.Dispose();
					_brushCandy = null;
				}

				if (_brushPercent != null)
				{
					_brushPercent.Dispose();
					_brushPercent = null;
				}
			}
		}

		#endregion

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.timer = new System.Windows.Forms.Timer(this.components);
			this.SuspendLayout();

			this.timer.Tick += new System.EventHandler(this.timer_Tick);
			this.Cursor = System.Windows.Forms.Cursors.AppStarting;
			this.Font = new System.Drawing.Font("Tahoma", 8.25F,
				System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.Name = "StylishProgressBar";
			this.Size = new System.Drawing.Size(150, 20);

			this.ResumeLayout(false);
		}

		#endregion
	}
}
