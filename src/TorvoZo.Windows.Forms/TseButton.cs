/*
 * Draws a small draggable 48 by 48 button over the control it is attached to, adding itself to
 * that control's top-level control near the attached control's bottom-right corner. The
 * AttachedControl setter wires the attached control's size, location, visibility, parent and
 * dispose events, which recompute placement, follow visibility or detach.
 * SetLocationAndBoundingRectangle sets both the position and the rectangle that dragging is
 * clamped to. Mouse events switch among three bitmaps shared by all instances.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using TorvoZo.Resources;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// The control to show on top-level to invoke the touchscreen extension
	/// </summary>
	public class TseButton : UserControl
	{
		#region Constructors

		/// <summary>
		/// Private default constructor to hide
		/// </summary>
		private TseButton()
		{
			SetStyle(ControlStyles.Opaque, true);
			SetStyle(ControlStyles.Selectable, false);
			UpdateStyles();
			
			InitializeComponent();

			// The bitmaps are static, so only the first instance to find them unset loads them
			// from the executing assembly's resources.
			if (_imageNormal == null)
			{
				Assembly ass = Assembly.GetExecutingAssembly();
				_imageNormal = UniversalResourceAccessor.GetBitmap(ass, "TseButtonNormal.png");
				_imageMouseOver = UniversalResourceAccessor.GetBitmap(ass, "TseButtonMouseOver.png");
				_imageClick = UniversalResourceAccessor.GetBitmap(ass, "TseButtonClick.png");
			}
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="controlAttached"></param>
		public TseButton(Control controlAttached)
			: this()
		{
			this.AttachedControl = controlAttached;
		}

		#endregion

		#region Fields

		private static Image _imageNormal;
		private static Image _imageMouseOver;
		private static Image _imageClick;

		private Control _controlAttached;
		/// <summary>
		/// Area the button may be dragged within, in the client coordinates of the control hosting
		/// the button; Empty when nothing is attached.
		/// </summary>
		private System.Drawing.Rectangle _rectangleBounding;

		private bool _dragging;
		/// <summary>
		/// Cursor offset from the button's top-left corner at mouse down, in screen pixels, so
		/// dragging does not make the button jump.
		/// </summary>
		private Point _deltaLocation;

		private TseButtonStates _state;

		#endregion

		#region States

		private enum TseButtonStates
		{
			Normal = 0,
			MouseOver = 1,
			Click = 2
		}

		#endregion

		#region Properties

		/// <summary>
		/// Get/Set attached control representing tje TSE
		/// </summary>
		public Control AttachedControl
		{
			get
			{
				return _controlAttached;
			}
			set
			{
				// Leave the previous control's top-level container and drop every handler so the
				// old control no longer moves or hides this button.
				if (_controlAttached != null)
				{
					if (_controlAttached.TopLevelControl != null)
					{
						_controlAttached.TopLevelControl.Controls.Remove(this);
					}
					_controlAttached.SizeChanged -= _controlAttached_SizeChanged;
                    _controlAttached.LocationChanged -= _controlAttached_LocationChanged;
					_controlAttached.VisibleChanged -= _controlAttached_VisibleChanged;
					_controlAttached.Disposed -= _controlAttached_Disposed;
                    _controlAttached.ParentChanged -= _controlAttached_ParentChanged;
				}
				_controlAttached = value;
				if (_controlAttached != null)
				{
					// If the control is not yet inside a top-level container, the button is not
					// added anywhere, though the handlers are still wired.
					if (_controlAttached.TopLevelControl != null)
					{
						_controlAttached.TopLevelControl.Controls.Add(this);
						BringToFront();
					}
					_controlAttached.SizeChanged += _controlAttached_SizeChanged;
                    _controlAttached.LocationChanged += _controlAttached_LocationChanged;
					_controlAttached.VisibleChanged += _controlAttached_VisibleChanged;
					_controlAttached.Disposed += _controlAttached_Disposed;
                    _controlAttached.ParentChanged += _controlAttached_ParentChanged;
                }
				SetLocationAndBoundingRectangle();
			}
		}

        private void _controlAttached_ParentChanged(object sender, EventArgs e)
        {
            // When removed from its container the button detaches completely; when only moved to
            // another container it stays attached, and in both cases it is hidden.
            if (_controlAttached.Parent == null)
            {
                AttachedControl = null;
            }
            Hide();
        }

		/// <summary>
		/// Get/Set the visual state; setting it repaints the button
		/// </summary>
		private TseButtonStates State
		{
			get
			{
				return _state;
			}
			set
			{
				_state = value;
				Invalidate();
			}
		}

		#endregion

		#region Event Handlers
		void _controlAttached_Disposed(object sender, EventArgs e)
		{
			AttachedControl = null;
            Hide();
		}

		void _controlAttached_VisibleChanged(object sender, EventArgs e)
		{
            Visible = AttachedControl.Visible;
			SetLocationAndBoundingRectangle();
		}

		void _controlAttached_LocationChanged(object sender, EventArgs e)
		{
            SetLocationAndBoundingRectangle();
		}

		void _controlAttached_SizeChanged(object sender, EventArgs e)
		{
            SetLocationAndBoundingRectangle();
		}
		#endregion

		#region Location Logic

		private void SetLocationAndBoundingRectangle()
		{
			if (AttachedControl == null)
			{
				_rectangleBounding = System.Drawing.Rectangle.Empty;
				return;
			}
            // Target is 3 pixels in from the attached control's bottom-right corner: a 100 by 30
            // control and this 48 by 48 button give (49,-21) in its client space, mapped to the
            // screen and then into the host.
            Point oldLocation = AttachedControl.PointToScreen(new Point(AttachedControl.Width-this.Width-3, AttachedControl.Height-this.Height-3));
			Control parent = AttachedControl.Parent;
			if (parent != null)
			{
                // The host is the container this button already lives in; before the button is
                // added anywhere, the attached control's parent is used.
                Control host = Parent ?? parent;
                Location = host.PointToClient(oldLocation);

				// calculate bounding rectangle.
				System.Drawing.Rectangle rectScreenClient = AttachedControl.RectangleToScreen(AttachedControl.ClientRectangle);
				// The attached control's client area is grown by one button width on each side and
				// one button height above and below; a 100 by 30 client at screen (10,10) becomes
				// (-38,-38) sized 196 by 126.
				rectScreenClient.X -= this.Width;
				rectScreenClient.Width += 2*this.Width;
				rectScreenClient.Y -= this.Height;
				rectScreenClient.Height += 2*this.Height;
				Rectangle rectParentClient = parent.RectangleToClient(rectScreenClient);
				// Clip with bounds
				int delta = rectParentClient.Right - parent.ClientSize.Width;
				// Clip the grown rectangle to the parent's client area: a right edge of 250 in a
				// 200-wide parent trims the width by 50, and an X of -20 adds -20 to the width and
				// moves X to 0; bottom and top work the same way.
				if (delta > 0)
				{
					rectParentClient.Width -= delta;
				}
				if (rectParentClient.X < 0)
				{
					rectParentClient.Width += rectParentClient.X;
					rectParentClient.X = 0;
				}
				delta = rectParentClient.Bottom - parent.ClientSize.Height;
				if (delta > 0)
				{
					rectParentClient.Height -= delta;
				}
				if (rectParentClient.Y < 0)
				{
					rectParentClient.Height += rectParentClient.Y;
					rectParentClient.Y = 0;
				}
				_rectangleBounding = host.RectangleToClient(parent.RectangleToScreen(rectParentClient));
			}
			if (TopLevelControl != null)
			{
				// The button is transparent and opaque-styled, so the top-level control and its
				// children are repainted to redraw what lies beneath.
				TopLevelControl.Invalidate(true);
			}
		}

		#endregion

		#region Overrides

		/// <summary>
		/// Handle MouseDown
		/// </summary>
		/// <param name="mevent"></param>
		protected override void OnMouseDown(MouseEventArgs mevent)
		{
			base.OnMouseDown(mevent);
			// Example: cursor at (510,310) with the button's origin at (500,300) stores an offset
			// of (10,10).
			_dragging = true;
			Point pointLocation = this.PointToScreen(System.Drawing.Point.Empty);
			_deltaLocation.X = Cursor.Position.X - pointLocation.X;
			_deltaLocation.Y = Cursor.Position.Y - pointLocation.Y;
			State = TseButtonStates.Click;
		}

		/// <summary>
		/// Handle MouseUp
		/// </summary>
		/// <param name="mevent"></param>
		protected override void OnMouseUp(MouseEventArgs mevent)
		{
			base.OnMouseUp(mevent);
			_dragging = false;
			State = TseButtonStates.MouseOver;
		}

		/// <summary>
		/// Handle MouseMoveEnter
		/// </summary>
		/// <param name="mevent"></param>
		protected override void OnMouseMove(MouseEventArgs mevent)
		{
            base.OnMouseMove(mevent);
			if (_dragging)
			{
                // The new top-left is the cursor minus the grab offset, mapped into the parent's
                // client space and clamped so the whole button stays in _rectangleBounding; e.g.
                // with a right bound of 300 and width 48, a target X of 270 is pulled back by 18
                // to 252. The left and top edges are checked only when the far edge did not
                // overflow.
                Point pointTargetLocationInParentSpace = Parent.PointToClient(new Point(Cursor.Position.X - _deltaLocation.X, Cursor.Position.Y - _deltaLocation.Y));
				// Clip against bounding rectangle.
				int delta = pointTargetLocationInParentSpace.X + Width - _rectangleBounding.Right;
				if (delta > 0)
				{
					pointTargetLocationInParentSpace.X -= delta;
				}
				else if (pointTargetLocationInParentSpace.X < _rectangleBounding.Left)
				{
					pointTargetLocationInParentSpace.X = _rectangleBounding.Left;
				}
				delta = pointTargetLocationInParentSpace.Y + Height - _rectangleBounding.Bottom;
				if (delta > 0)
				{
					pointTargetLocationInParentSpace.Y -= delta;
				}
				else if (pointTargetLocationInParentSpace.Y < _rectangleBounding.Top)
				{
					pointTargetLocationInParentSpace.Y = _rectangleBounding.Top;
				}
                Location = pointTargetLocationInParentSpace;
			}
		}

		/// <summary>
		/// Handle Paint
		/// </summary>
		/// <param name="pe"></param>
        protected override void OnPaint(PaintEventArgs pe)
        {
			base.OnPaint(pe);
			// Any state other than MouseOver or Click falls back to the normal bitmap, drawn
			// unscaled at the control's origin.
			Image image = _imageNormal;
			if (State == TseButtonStates.MouseOver)
			{
				image = _imageMouseOver;
			}
			else if (State == TseButtonStates.Click)
			{
                image = _imageClick;
            }
            pe.Graphics.DrawImageUnscaled(image, Point.Empty);
        }

		/// <summary>
		/// Handle mouse enter event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseEnter(EventArgs e)
		{
			base.OnMouseEnter(e);
			State = TseButtonStates.MouseOver;
		}

		/// <summary>
		/// Handle mouse leave event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			State = TseButtonStates.Normal;
			// Repaints what lies beneath once the hover image is gone.
			if (TopLevelControl != null)
			{
				TopLevelControl.Invalidate(true);
			}
		}
		#endregion

		#region Styles

		/// <summary>
		/// CreateParameter handling hte extended window style for TransparentRegardless. 
		/// </summary>
		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				// We want to be transparent regardless
				cp.ExStyle |= (int)PInvoke.WS_EX.TRANSPARENT;
				return cp;
			}
		}

		/// <summary>
		/// Answers WM_MOUSEACTIVATE with MA_NOACTIVATE so a click does not activate the button.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			if (m.Msg == 0x21)
			{
				m.Result = (IntPtr)3;
			}
			else
			{
				base.WndProc(ref m);
			}
		}
	
		/// <summary>
		/// Disposes the control and all its children
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Designer

		/// <summary>
		/// Used by windows forms designer.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private void InitializeComponent()
		{
			this.SuspendLayout();
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Name = "TseButton";
			this.Size = new System.Drawing.Size(48, 48);
			this.ResumeLayout(false);
		}

        #endregion

    }
}
