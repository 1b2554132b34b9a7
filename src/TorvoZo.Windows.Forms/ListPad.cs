/*
 * Extends the scroll pad with a selection-mode button for multi-select ListBox and ListView
 * controls. UpdateButtonStates queries the fed control's vertical and horizontal scroll bars
 * through User32 to show and enable the scroll buttons. It adds the selection-mode button only
 * when the list allows several selected items, then sets the pad's height from the running offset.
 * Clicking that button cycles CurrentKey through none, Ctrl and Shift. While a key is chosen, a
 * synthesized key-down is sent whenever the pointer is over the fed control and a key-up when it
 * leaves, so plain clicks in the list act as Ctrl- or Shift-clicks.
 */
using System;
using System.Windows.Forms;
using System.Windows;
using System.Reflection;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace TorvoZo.Windows.Forms
{
    public class ListPad : ScrollPad
    {
        /// <summary>
        /// Passed to UseCurrentKey to choose between sending a key-down and a key-up event.
        /// </summary>
        private enum KeyStatus
        {
            Up,
            Down
        }

		/// <summary>
		/// The three mode images are static, loaded by the first constructor and shared by every
		/// instance. Move stands for no key, Toggle for ControlKey and Range for ShiftKey, as the
		/// switch in CurrentKey assigns them.
		/// </summary>
		private static System.Drawing.Image _imageMove;
		private static System.Drawing.Image _imageRange;
        private static System.Drawing.Image _imageToggle;

		/// <summary>
		/// The modifier currently applied: None, ControlKey or ShiftKey. Change it only through
		/// CurrentKey, so that each key-down gets its key-up and each hooked handler is removed.
		/// </summary>
		private Keys _currentKey;
        /// <summary>
        /// The form and control whose events were hooked when a key was chosen. They are kept so
        /// the same instances are unhooked later, even if ParentForm or ControlToBeFed has changed
        /// since.
        /// </summary>
        private Form _parentForm;
		private Control _controlToBeTracked;

        private System.ComponentModel.IContainer components = null;
        private NoActivationActionButton buttonSelectionMode;

        public ListPad()
        {
            InitializeComponent();

			AddRemoveEventHandlers( true );

            CurrentKey = Keys.None;

            // Only _imageMove is tested, because all three images are loaded together.
            if ( _imageMove == null )
            {
                _imageMove = Resources.UniversalResourceAccessor.GetBitmap( Assembly.GetExecutingAssembly(), "Move.png" );
                _imageRange = Resources.UniversalResourceAccessor.GetBitmap( Assembly.GetExecutingAssembly(), "Range.png" );
                _imageToggle = Resources.UniversalResourceAccessor.GetBitmap( Assembly.GetExecutingAssembly(), "Toggle.png" );
            }

            // On first construction, setting CurrentKey above runs its switch before the images
            // are loaded. The Move image is therefore assigned again here.
            buttonSelectionMode.Image = _imageMove;
        }

        private void AddRemoveEventHandlers( Boolean add )
        {
            if ( add )
            {
				buttonSelectionMode.Click += SelectionModeClick;
            }
            else
            {
				buttonSelectionMode.Click -= SelectionModeClick;
            }
        }

        protected override void UpdateButtonStates()
        {
            // Without a live control there is no handle to query, so the buttons are left as they
            // are.
            if ( ControlToBeFed == null || ControlToBeFed.IsDisposed )
            {
                return;
            }

			Int32 sizeOffsetScaled = 0;

            Int32 visibleButtons = 0;

			// GetScrollBarInfo expects cbSize to hold the structure size. The same struct is
			// reused for both bars, so it is set before each call.
			_scrollBarInfo.cbSize = (UInt32) Marshal.SizeOf( _scrollBarInfo );

			User32.GetScrollBarInfo( ControlToBeFed.Handle, ObjectId.VerticalScrollBar, ref _scrollBarInfo );

            // rgState[0] describes the scroll bar as a whole. The bar counts as visible unless its
            // Invisible flag is set.
            Boolean scrollVisible = ( _scrollBarInfo.rgState[0] & ScrollBarState.Invisible ) != ScrollBarState.Invisible;

            buttonScrollUp.Visible = buttonScrollDown.Visible = scrollVisible;

            if ( scrollVisible )
            {
				// Each PlaceButton call receives the offset left by the previous call, so the call
				// order decides which button gets which offset. The final offset becomes Height.
				visibleButtons += PlaceButton( buttonScrollUp, ref sizeOffsetScaled );
				visibleButtons += PlaceButton( buttonScrollDown, ref sizeOffsetScaled );
            }

			_scrollInfo.cbSize = (UInt32) Marshal.SizeOf( _scrollInfo );
			_scrollInfo.fMask = ScrollInfoMask.All;

			User32.GetScrollInfo( ControlToBeFed.Handle, ScrollBarType.Vertical, ref _scrollInfo );

            buttonScrollUp.Enabled = scrollVisible && _scrollInfo.nPos > _scrollInfo.nMin;
            // Down stays enabled while the end of the page has not passed nMax. With nMin 0, nMax
            // 99 and nPage 10, nPos 89 gives 99 <= 99 and is enabled, while nPos 90 gives 100 and
            // is disabled.
            buttonScrollDown.Enabled = scrollVisible && _scrollInfo.nPos + _scrollInfo.nPage <= _scrollInfo.nMax;

			_scrollBarInfo.cbSize = (UInt32) Marshal.SizeOf( _scrollBarInfo );

			User32.GetScrollBarInfo( ControlToBeFed.Handle, ObjectId.HorizontalScrollBar, ref _scrollBarInfo );

            Boolean hScrollVisible = ( _scrollBarInfo.rgState[0] & ScrollBarState.Invisible ) != ScrollBarState.Invisible;

            buttonScrollLeft.Visible = buttonScrollRight.Visible = hScrollVisible;

            if ( hScrollVisible )
            {
				visibleButtons += PlaceButton( buttonScrollRight, ref sizeOffsetScaled );
				visibleButtons += PlaceButton( buttonScrollLeft, ref sizeOffsetScaled );
            }

			_scrollInfo.cbSize = (UInt32) Marshal.SizeOf( _scrollInfo );
			_scrollInfo.fMask = ScrollInfoMask.All;

			User32.GetScrollInfo( ControlToBeFed.Handle, ScrollBarType.Horizontal, ref _scrollInfo );

            buttonScrollLeft.Enabled = hScrollVisible && _scrollInfo.nPos > _scrollInfo.nMin;
            // Same test as the vertical pair, applied to the horizontal bar's position and page.
            buttonScrollRight.Enabled = hScrollVisible && _scrollInfo.nPos + _scrollInfo.nPage <= _scrollInfo.nMax;

			if ( ControlToBeFed is ListBox )
			{
				ListBox lb = (ListBox) ControlToBeFed;

				// The button is shown only when the list allows several selected items:
				// MultiExtended for a ListBox, MultiSelect for a ListView. For any other control
				// its visibility is left unchanged.
				buttonSelectionMode.Visible = lb.SelectionMode == SelectionMode.MultiExtended;

				if ( lb.SelectionMode == SelectionMode.MultiExtended )
				{
					visibleButtons += PlaceButton( buttonSelectionMode, ref sizeOffsetScaled );
				}
			}
			else if ( ControlToBeFed is ListView )
			{
				ListView lv = (ListView) ControlToBeFed;

				buttonSelectionMode.Visible = lv.MultiSelect;

				if ( lv.MultiSelect )
				{
					visibleButtons += PlaceButton( buttonSelectionMode, ref sizeOffsetScaled );
				}
			}

			// UpdateFiller receives the number of placed buttons and the offset by reference, so
			// it can move the offset further before it is applied as Height.
			UpdateFiller( visibleButtons, this, ref sizeOffsetScaled );

			Height = sizeOffsetScaled;
		}

        /// <summary>
        /// Cycles None, then ControlKey, then ShiftKey, then back to None.
        /// </summary>
        private void SelectionModeClick( object sender, EventArgs e )
        {
            if ( CurrentKey == Keys.None )
            {
                CurrentKey = Keys.ControlKey;
            }
            else if ( CurrentKey == Keys.ControlKey )
            {
                CurrentKey = Keys.ShiftKey;
            }
            else
            {
                CurrentKey = Keys.None;
            }
        }

		private void UseCurrentKey( KeyStatus status )
		{
			if ( CurrentKey != Keys.None )
			{
				// The Keys value is cast to the virtual-key byte; Keys.ControlKey and
				// Keys.ShiftKey carry the virtual-key codes. Flag 2 sends a key release and 0 a
				// key press.
				User32.keybd_event( (Byte) _currentKey, 0, ( status == KeyStatus.Up ) ? 2u : 0u, IntPtr.Zero );
			}
		}

		/// <summary>
		/// Setting a value first releases the previous key and unhooks its form and control, so
		/// switching from Ctrl to Shift never leaves both held. Only then is the new key applied
		/// and its handlers hooked.
		/// </summary>
		private Keys CurrentKey
		{
			get
			{
				return _currentKey;
			}

			set
			{
				if ( _currentKey != Keys.None )
				{
					UseCurrentKey( KeyStatus.Up );

					if ( _parentForm != null )
					{
						_parentForm.FormClosing -= ParentFormClosing;

                        _parentForm = null;
                    }

					if ( _controlToBeTracked != null )
					{
						_controlToBeTracked.MouseEnter -= ControlToBeFed_MouseEnter;
						_controlToBeTracked.MouseLeave -= ControlToBeFed_MouseLeave;

                        _controlToBeTracked = null;
                    }
				}

				_currentKey = value;

				if ( _currentKey != Keys.None )
				{
					// If the pointer is already inside the control, MouseEnter will not fire until
					// it leaves and comes back, so the key is pressed at once.
					if ( ControlToBeFed.RectangleToScreen( ControlToBeFed.ClientRectangle ).Contains( Control.MousePosition ) )
					{
						UseCurrentKey( KeyStatus.Down );
					}

                    _parentForm = ParentForm;

                    _parentForm.FormClosing += ParentFormClosing;

					_controlToBeTracked = ControlToBeFed;

                    _controlToBeTracked.MouseEnter += ControlToBeFed_MouseEnter;
                    _controlToBeTracked.MouseLeave += ControlToBeFed_MouseLeave;
                }

                // The button shows as pressed while any key is active. Other Keys values leave the
                // button unchanged.
                switch ( _currentKey )
                {
					case Keys.None:
						buttonSelectionMode.Image = _imageMove;
						buttonSelectionMode.Pressed = false;
						break;

					case Keys.ControlKey:
						buttonSelectionMode.Image = _imageToggle;
						buttonSelectionMode.Pressed = true;
						break;

					case Keys.ShiftKey:
						buttonSelectionMode.Image = _imageRange;
						buttonSelectionMode.Pressed = true;
						break;

                    default:
                        break;
                }
            }
        }

		/// <summary>
		/// Together with MouseLeave, this keeps the synthesized key down only while the pointer is
		/// over the list.
		/// </summary>
		private void ControlToBeFed_MouseEnter( Object sender, EventArgs e )
		{
			UseCurrentKey( KeyStatus.Down );
		}

		private void ControlToBeFed_MouseLeave( Object sender, EventArgs e )
		{
			UseCurrentKey( KeyStatus.Up );
		}

        /// <summary>
        /// Resetting to None sends the key-up and unhooks this handler before the form goes away.
        /// </summary>
        private void ParentFormClosing( Object sender, FormClosingEventArgs e )
        {
			CurrentKey = Keys.None;
        }

        protected override void Dispose( Boolean disposing )
        {
            if ( disposing )
            {
                // Reset first, so any held key gets its key-up and the tracked form and control
                // lose their handlers.
                CurrentKey = Keys.None;

                AddRemoveEventHandlers( false );

                if ( ControlToBeFed != null )
                {
                    ControlToBeFed = null;
                }

                if ( components != null )
                {
                    components.Dispose();
                }
            }

            base.Dispose( disposing );
        }

        /// <summary>
        /// Each SetChildIndex(…, 0) moves that control to index 0. The selection-mode button, set
        /// last, therefore ends up first in the collection.
        /// </summary>
        private void InitializeComponent()
        {
            this.buttonSelectionMode = new NoActivationActionButton();
            this.SuspendLayout();
            // 
            // buttonSelectionMode
            // 
            this.buttonSelectionMode.AutoCloseDropDown = true;
            this.buttonSelectionMode.BackColor = System.Drawing.Color.FromArgb( 96, 106, 116 );
            this.buttonSelectionMode.Location = new System.Drawing.Point( 0, 192 );
            this.buttonSelectionMode.MinimumSize = new System.Drawing.Size( 48, 48 );
            this.buttonSelectionMode.Name = "buttonSelectionMode";
            this.buttonSelectionMode.Size = new System.Drawing.Size( 48, 48 );
            this.buttonSelectionMode.TabIndex = 98;
            this.buttonSelectionMode.UseVisualStyleBackColor = true;
            // 
            // ListPad
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 96F, 96F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add( this.buttonSelectionMode );
            this.Name = "ListPad";
            this.Size = new System.Drawing.Size( 48, 240 );
            this.Controls.SetChildIndex( this.buttonScrollUp, 0 );
            this.Controls.SetChildIndex( this.buttonScrollDown, 0 );
            this.Controls.SetChildIndex( this.buttonScrollRight, 0 );
            this.Controls.SetChildIndex( this.buttonScrollLeft, 0 );
            this.Controls.SetChildIndex( this.buttonSelectionMode, 0 );
            this.ResumeLayout( false );
        }
    }
}
