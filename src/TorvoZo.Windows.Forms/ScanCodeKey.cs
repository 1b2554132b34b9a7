/*
 * Draws a keyboard key as a non-focusable button that shows characters from a 50-slot buffer. In
 * dynamic mode it centers the single character at DisplayIndex. Otherwise it draws slot 1
 * top-left, slot 0 bottom-left when it differs from slot 1's lowercase form, and slot 4
 * bottom-right in a smaller font. Setting either property repaints the key, and a font change
 * rebuilds the two smaller fonts.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using TorvoZo.Windows.Forms.Extensions;

namespace TorvoZo.Windows.Forms
{
	internal class ScanCodeKey : ActionButton
	{
		/// <summary>
		/// All 50 slots start as spaces. Callers write into the array that Chars returns, and such
		/// writes do not repaint until Invalidate runs, for example by setting DisplayIndex.
		/// </summary>
		private char[] _chars = new string( ' ', 50 ).ToCharArray();
		private int _displayIndex;
        private bool _dynamicDisplay;
        /// <summary>
        /// These fonts are static, so every instance shares them and the last font change on any
        /// key replaces them for all keys.
        /// </summary>
        private static Font _fontSmall;
        private static Font _fontSmaller;

		public ScanCodeKey()
		{
            // Not selectable, so the key does not take keyboard focus.
            SetStyle( ControlStyles.Selectable, false );
            UpdateStyles();
		}

        protected override void OnFontChanged( EventArgs e )
        {
            base.OnFontChanged( e );

            if ( _fontSmall != null )
            {
                _fontSmall.Dispose();
            }

            // Each font is two points smaller than the one before: a 12-point font gives 10 and 8
            // points.
            _fontSmall = new Font( Font.FontFamily, Font.Size - 2.0F );

            if ( _fontSmaller != null )
            {
                _fontSmaller.Dispose();
            }

            _fontSmaller = new Font( _fontSmall.FontFamily, _fontSmall.Size - 2.0F );
        }

        protected override void WndProc( ref Message m )
        {
            const int protection = 3; // MA_NOACTIVATE
            
            if ( m.Msg == 0x0021 ) // WM_MOUSEACTIVATE
            {
                m.Result = new IntPtr( protection ); // to avoid problems with child control focus when clicked
            }
            else
            {
			    base.WndProc( ref m );
            }
		}

		public char[] Chars
		{
			get { return _chars; }
		}

		public int DisplayIndex
		{
			get { return _displayIndex; }
			set
			{
				_displayIndex = value;
				Invalidate();
			}
		}

        public bool DynamicDisplay
        {
            get { return _dynamicDisplay; }
            set
            {
                _dynamicDisplay = value;
                Invalidate();
            }
        }

        protected override void OnPaint( PaintEventArgs e )
        {
            using ( StringFormat stringFormat = new StringFormat( StringFormat.GenericDefault ) )
            {
                if ( DynamicDisplay )
                {
                    stringFormat.Alignment = StringAlignment.Center;
				    stringFormat.LineAlignment = StringAlignment.Center;
                    
                    // DisplayIndex must lie between 0 and 49, or the array index throws.
                    e.Graphics.DrawString( Chars[DisplayIndex].ToString(), Font, Brushes.Black, ClientRectangle, stringFormat );
                }
                else
                {
                    Rectangle rectangle = ClientRectangle;

                    rectangle.Inflate( -1, -1 );

                    stringFormat.Alignment = StringAlignment.Near;
                    stringFormat.LineAlignment = StringAlignment.Near;

                    e.Graphics.DrawString( Chars[1].ToString(), _fontSmall, Brushes.Black, rectangle, stringFormat );

                    // Slot 0 is drawn only when its uppercase form in the current culture differs
                    // from slot 1. For example, 'a' under 'A' is hidden, while '1' under '!' is
                    // drawn.
                    if ( new string( Chars[0], 1 ).ToUpper( System.Windows.Forms.Application.CurrentCulture )[0] != Chars[1] )
                    {
                        stringFormat.LineAlignment = StringAlignment.Far;

                        e.Graphics.DrawString( Chars[0].ToString(), _fontSmall, Brushes.Black, rectangle, stringFormat );
                    }

                    stringFormat.Alignment = StringAlignment.Far;
                    stringFormat.LineAlignment = StringAlignment.Far;

                    e.Graphics.DrawString( Chars[4].ToString(), _fontSmaller, Brushes.Black, rectangle, stringFormat );
                }
            }
        }
    }
}
