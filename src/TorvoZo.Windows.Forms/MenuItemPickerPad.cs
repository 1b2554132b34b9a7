/*
 * Shows the child items of a ToolStripDropDownItem as a column of large buttons. An item with
 * children of its own opens a nested pad, hosted in a non-activating form, beside its button.
 * Assigning ToolStripDropDownItem runs CreateButtons, which unhooks and disposes the previous
 * buttons and then builds new ones recursively through CreateButton. A dictionary links each menu
 * item to its button, so changes to the item's Enabled, Text, Visible and Checked state are copied
 * to the button. Lists of the created pads, forms and buttons let DisposeAllControls and Dispose
 * unhook and release only what this pad made.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

using TorvoZo.Windows.Forms.Extensions;

namespace TorvoZo.Windows.Forms
{
    public class MenuItemPickerPad : UserControl
	{
        /// <summary>
        /// Shared bold font for every generated button, built once from the default family at 9.75
        /// points.
        /// </summary>
        private static Font _fontButton = new Font( Drawing.Fonts.DefaultFont.FontFamily, 9.75F, FontStyle.Bold ); 

        private ToolStripDropDownItem _toolStripDropDownItem;

        /// <summary>
        /// These lists hold the objects created here. Only objects found in them have handlers
        /// removed or are disposed by the teardown code.
        /// </summary>
        private List<ActionPadGui> _actionPadGui = new List<ActionPadGui>();
        private List<NoActivationForm> _noActivationForm = new List<NoActivationForm>();
		private List<NoActivationActionButton> _noActivationActionButton = new List<NoActivationActionButton>();

        /// <summary>
        /// Maps each mirrored menu item to its button. An entry exists exactly while that item's
        /// change handlers are hooked.
        /// </summary>
        private Dictionary<ToolStripDropDownItem, ActionButton> _dictionaryItemButton = new Dictionary<ToolStripDropDownItem, ActionButton>();

        public MenuItemPickerPad()
        {
            InitializeComponent();

            Font = Drawing.Fonts.DefaultFont;
            BackColor = Drawing.Colors.Anthracite;
        }

        /// <summary>
        /// Tears down parent's children depth-first. The first pass recurses into nested controls,
        /// detaches each button's drop-down form and clears it recursively, and unhooks click and
        /// visibility handlers. The second loop then disposes Controls[0] until the collection is
        /// empty; this ends because disposing a control removes it from its parent's collection.
        /// </summary>
        private void DisposeAllControls( Control parent )
        {
			foreach ( Control control in parent.Controls )
			{
				if ( control.HasChildren )
				{
					DisposeAllControls( control );
				}

				if ( control is ActionButton && ( (ActionButton) control ).DropDownPanel != null )
				{
					( (ActionButton) control ).DropDownPanel.VisibleChanged -= DropDownPanelVisibleChanged;

                    Control dropDownPanel = ( (ActionButton) control ).DropDownPanel;

                    ( (ActionButton) control ).DropDownPanel = null;

					DisposeAllControls( dropDownPanel );
				}

                if ( control is NoActivationActionButton && _noActivationActionButton.Contains( (NoActivationActionButton) control ) )
                {
                    ( control as NoActivationActionButton ).Click -= ActionButtonClick;
                }

				if ( control is NoActivationForm )
				{
					( control as NoActivationForm ).VisibleChanged -= DropDownPanelVisibleChanged;
					( control as NoActivationForm ).Close();
				}
            }

			// After the first pass of this loop, the checks on parent find nothing left to detach.
			// The lasting work of each pass is removing Controls[0] from the tracking lists and
			// disposing it.
			while ( parent.Controls.Count > 0 )
			{
				if ( parent is ActionButton && ( (ActionButton) parent ).DropDownPanel != null )
				{
					( (ActionButton) parent ).DropDownPanel.VisibleChanged -= DropDownPanelVisibleChanged;

                    Control dropDownPanel = ( (ActionButton) parent ).DropDownPanel;

                    ( (ActionButton) parent ).DropDownPanel = null;

					DisposeAllControls( dropDownPanel );
				}

                if ( parent is NoActivationActionButton && _noActivationActionButton.Contains( (NoActivationActionButton) parent ) )
                {
                    ( parent as NoActivationActionButton ).Click -= ActionButtonClick;
                }

				if ( parent is NoActivationForm )
				{
					( parent as NoActivationForm ).VisibleChanged -= DropDownPanelVisibleChanged;
                }

                if ( parent.Controls[0] is ActionPadGui && _actionPadGui.Contains( (ActionPadGui) parent.Controls[0] ) )
                {
                    _actionPadGui.Remove( (ActionPadGui) parent.Controls[0] );
                }

                if ( parent.Controls[0] is NoActivationActionButton && _noActivationActionButton.Contains( (NoActivationActionButton) parent.Controls[0] ) )
                {
                    _noActivationActionButton.Remove( (NoActivationActionButton) parent.Controls[0] );
                }

				parent.Controls[0].Dispose();
			}

			// Only forms this pad created are disposed here. Any other parent, this pad included,
			// stays alive.
			if ( parent is NoActivationForm && _noActivationForm.Contains( (NoActivationForm) parent ) )
			{
				_noActivationForm.Remove( (NoActivationForm) parent );
				parent.Dispose();
			}
		}

		/// <summary>
		/// Hooks or unhooks the item's four change handlers. The dictionary entry guards both
		/// directions: an item already present is not hooked twice, and an absent item is not
		/// unhooked. A null item or button does nothing.
		/// </summary>
		private void AddRemoveEventsHandlerOnDictionaryDropDownItem( ToolStripDropDownItem dropDownItem, NoActivationActionButton actionButton, Boolean addEvents )
		{
			if ( dropDownItem == null || actionButton == null )
			{
				return;
			}

			if ( addEvents )
			{
				if ( !_dictionaryItemButton.ContainsKey( dropDownItem ) )
				{
					dropDownItem.EnabledChanged += DropDownItemEnabledChanged;
					dropDownItem.TextChanged += DropDownItemTextChanged;
					dropDownItem.VisibleChanged += DropDownItemVisibleChanged;

					if ( dropDownItem is ToolStripMenuItem )
					{
						( dropDownItem as ToolStripMenuItem ).CheckedChanged += DropDownItemCheckedChanged;
					}

                    _dictionaryItemButton.Add( dropDownItem, actionButton );
                }
			}
            else
            {
				if ( _dictionaryItemButton.ContainsKey( dropDownItem ) )
				{
					dropDownItem.EnabledChanged -= DropDownItemEnabledChanged;
					dropDownItem.TextChanged -= DropDownItemTextChanged;
					dropDownItem.VisibleChanged -= DropDownItemVisibleChanged;

					if ( dropDownItem is ToolStripMenuItem )
					{
						( dropDownItem as ToolStripMenuItem ).CheckedChanged -= DropDownItemCheckedChanged;
					}

					_dictionaryItemButton.Remove( dropDownItem );
				}
			}
		}

        private void CreateButtons( Control parent, ToolStripDropDownItem dropDownItem )
        {
			// Only a top-level rebuild clears the item links. A copy is enumerated because the
			// helper removes entries, and changing a Dictionary while enumerating it throws.
			if ( parent == this && _dictionaryItemButton.Count > 0 )
			{
				Dictionary<ToolStripDropDownItem, ActionButton> keys = new Dictionary<ToolStripDropDownItem, ActionButton>( _dictionaryItemButton );

				foreach ( ToolStripDropDownItem key in keys.Keys )
				{
					AddRemoveEventsHandlerOnDictionaryDropDownItem( key, (NoActivationActionButton) keys[key], false );
				}

				keys = null;
			}

			DisposeAllControls( parent );

            // Buttons inside a nested pad start at (2, 2); on this pad they start at the origin.
            Point location = parent is ActionPadGui ? new Point( 2, 2 ) : Point.Empty;
    
            // Minimum button width, raised by UpdateMaxButtonWidth to the widest measured text
            // plus image.
            Int32 maxWidthButtons = 48;

			if ( dropDownItem != null )
			{
				foreach ( ToolStripItem item in dropDownItem.DropDownItems )
				{
					ToolStripDropDownItem ddi = item as ToolStripDropDownItem;

					// Items that are not drop-down items, such as separators, get no button, and
					// neither do items that are not Available.
					if ( ddi != null && ddi.Available )
					{
						ActionButton button = CreateButton( ddi, ref location );

						parent.Controls.Add( button );

						UpdateMaxButtonWidth( button, ref maxWidthButtons );

						// An item with children becomes an opener. Its sub-items are built into a
						// new pad by recursion, the pad is hosted in a NoActivationForm sized to
						// it, and that form becomes the button's drop-down panel.
						if ( ddi.HasDropDownItems )
						{
							ActionPadGui actionPadGui = new ActionPadGui();

							_actionPadGui.Add( actionPadGui );

							actionPadGui.AllowActivation = false;

							CreateButtons( actionPadGui, ddi );

							button.AutoCloseDropDown = false;

							NoActivationForm form = new NoActivationForm();

							form.Controls.Add( actionPadGui );
							form.ClientSize = actionPadGui.Size;

							button.DropDownPanel = form;

							form.AddFormToBeTracked();

							button.DropDownPanel.VisibleChanged += DropDownPanelVisibleChanged;

                            _noActivationForm.Add( form );

							// The form's Tag points back to its button, so
							// DropDownPanelVisibleChanged can place the form beside that button.
							button.DropDownPanel.Tag = button;
						}
					}
				}

				if ( parent == this )
				{
					Int32 irrelevant = location.Y;

					// UpdateFiller takes an Int32 by reference, so the Y coordinate passes through
					// a local and is copied back. The count passed includes items that were
					// skipped above.
					ScrollPad.UpdateFiller( dropDownItem.DropDownItems.Count, this, ref irrelevant );

					location.Y = irrelevant;
				}
			}

			// Fallback size when parent ends up with no buttons, for example when the item is
			// null.
			Size clientSize = new Size( 96, 24 );

			// Every button gets the common width. The size is taken from the last control in
			// collection order.
			foreach ( ActionButton button in parent.Controls )
			{
				button.Width = maxWidthButtons;
				clientSize = new Size( button.Right, button.Bottom );
			}

			// With a widest width of 105 and a last bottom of 146, a nested pad gets a client size
			// of 106 by 147, while this pad would get 105 by 146.
			parent.ClientSize = parent is ActionPadGui ? new Size( clientSize.Width + 1, clientSize.Height + 1 ) : clientSize;
			// The sizes above are computed in unscaled units and then multiplied by the scaling
			// factor.
			parent.Scale( Resources.UniversalResourceAccessor.ScalingFactor );
		}

        /// <summary>
        /// Builds one button for an item and places it at location. location then moves down by the
        /// button's height, read before PredefinedSize is applied.
        /// </summary>
        private ActionButton CreateButton( ToolStripDropDownItem dropDownItem, ref Point location )
        {
            ActionButton actionButton = new NoActivationActionButton();

            actionButton.Location = location;

            location.Y += actionButton.Height;

			actionButton.PredefinedSize = ActionButton.SizeType.Normal;
            actionButton.Font = _fontButton;

            _noActivationActionButton.Add( (NoActivationActionButton) actionButton );

			if ( !String.IsNullOrEmpty( dropDownItem.Text ) )
			{
				actionButton.Text = dropDownItem.Text;

                actionButton.TextAlign = ContentAlignment.MiddleLeft;
			}

			if ( dropDownItem.Image != null )
			{
				actionButton.CustomImageSize = new Size( 32, 32 );
				actionButton.Image = dropDownItem.Image;

				// With no text the image is centered; with text it sits to the left of the text.
				if ( String.IsNullOrEmpty( actionButton.Text ) )
				{
					actionButton.ImageAlign = ContentAlignment.MiddleCenter;
				}
				else
				{
					actionButton.ImageAlign = ContentAlignment.MiddleLeft;
					actionButton.TextImageRelation = TextImageRelation.ImageBeforeText;
				}
			}

			if ( dropDownItem is ToolStripMenuItem )
			{
				ToolStripMenuItem toolStripMenuItem = (ToolStripMenuItem) dropDownItem;

				// The checked state is mirrored only when the item's owner lies on a ToolStrip
				// whose parent is not an ObjectPadControl.
				if ( toolStripMenuItem.OwnerItem != null && toolStripMenuItem.OwnerItem.Owner != null && !( toolStripMenuItem.OwnerItem.Owner.Parent is ObjectPadControl ) )
                {
                    actionButton.Pressed = toolStripMenuItem.Checked;
                }
			}

			AddRemoveEventsHandlerOnDictionaryDropDownItem( dropDownItem, (NoActivationActionButton) actionButton, true );

			// Items with children open their drop-down panel instead of raising a click on the
			// menu item.
			if ( !dropDownItem.HasDropDownItems )
			{
				actionButton.Click += ActionButtonClick;
			}

			// ActionButtonClick reads the menu item back from Tag.
			actionButton.Tag = dropDownItem;

            return actionButton;
        }

        /// <summary>
        /// Like the other change handlers below, this updates the linked button and also copies the
        /// item's current image onto it. Items without an entry are ignored.
        /// </summary>
        private void DropDownItemCheckedChanged( Object sender, EventArgs e )
        {
            ToolStripMenuItem toolStripMenuItem = (ToolStripMenuItem) sender;

            if ( _dictionaryItemButton.ContainsKey( toolStripMenuItem ) )
            {
				_dictionaryItemButton[toolStripMenuItem].Pressed = toolStripMenuItem.Checked;
				_dictionaryItemButton[toolStripMenuItem].Image = toolStripMenuItem.Image;
            }
        }

		private void DropDownItemVisibleChanged( Object sender, EventArgs e )
		{
			ToolStripDropDownItem dropDownItem = (ToolStripDropDownItem) sender;

            if ( _dictionaryItemButton.ContainsKey( dropDownItem ) )
            {
				_dictionaryItemButton[dropDownItem].Visible = dropDownItem.Visible;
				_dictionaryItemButton[dropDownItem].Image = dropDownItem.Image;
            }
		}

		private void DropDownItemTextChanged( Object sender, EventArgs e )
		{
			ToolStripDropDownItem dropDownItem = sender as ToolStripDropDownItem;

			if ( _dictionaryItemButton.ContainsKey( dropDownItem ) )
			{
                _dictionaryItemButton[dropDownItem].Text = dropDownItem.Text;
                _dictionaryItemButton[dropDownItem].Image = dropDownItem.Image;
            }
		}

		private void DropDownItemEnabledChanged( Object sender, EventArgs e )
		{
			ToolStripDropDownItem dropDownItem = (ToolStripDropDownItem) sender;

            if ( _dictionaryItemButton.ContainsKey( dropDownItem ) )
            {
				_dictionaryItemButton[dropDownItem].Enabled = dropDownItem.Enabled;
				_dictionaryItemButton[dropDownItem].Image = dropDownItem.Image;
            }
		}

        /// <summary>
        /// Width is the measured text rounded up, plus the image width and one pixel when there is
        /// an image. Text measuring 71.3 with a 32-pixel image gives 72 + 33 = 105, and the running
        /// maximum keeps the larger of that and the earlier value.
        /// </summary>
        private void UpdateMaxButtonWidth( ActionButton actionButton, ref Int32 maxWidthButtons )
        {
			using ( Graphics graphics = actionButton.CreateGraphics() )
			{
				Int32 buttonWidth = (Int32) Math.Ceiling( graphics.MeasureString( actionButton.Text, actionButton.Font ).Width );

				if ( actionButton.Image != null )
				{
					buttonWidth += actionButton.CustomImageSize.Width + 1;
				}

				maxWidthButtons = Math.Max( maxWidthButtons, buttonWidth );
			}
		}

        /// <summary>
        /// Forwards the click to the menu item, then hides the hosting form. The form stays open
        /// when the item belongs to a ToolStripSplitButton or there is no parent form.
        /// </summary>
        private void ActionButtonClick( Object sender, EventArgs e )
        {
            ToolStripDropDownItem dropDownItem = (ToolStripDropDownItem) ( (ActionButton) sender ).Tag;

            dropDownItem.PerformClick();

            if ( !( dropDownItem.OwnerItem is ToolStripSplitButton ) && ParentForm != null )
            {
                ParentForm.Hide();
            }
        }

		/// <summary>
		/// When a nested form appears, it is placed at its button's top-right corner in screen
		/// coordinates. Any sibling button's open form is hidden, so only one nested form per pad
		/// level stays open this way.
		/// </summary>
		private void DropDownPanelVisibleChanged( Object sender, EventArgs e )
		{
			Form form = (Form) sender;

			if ( form.Visible )
			{
				ActionButton actionButton = (ActionButton) form.Tag;

				form.Location = actionButton.PointToScreen( new Point( actionButton.Width, 0 ) );

				foreach ( ActionButton button in actionButton.Parent.Controls )
				{
					if ( button != actionButton && button.DropDownPanel != null && button.DropDownPanel.Visible )
					{
						button.DropDownPanel.Hide();
					}
				}
			}
		}

		public ToolStripDropDownItem ToolStripDropDownItem
        {
            get
            {
                return _toolStripDropDownItem;
            }

            // Every assignment rebuilds all buttons, even when the same item or null is assigned.
            set
            {
				_toolStripDropDownItem = value;
				CreateButtons( this, _toolStripDropDownItem );
            }
        }

        /// <summary>
        /// Unhooks and disposes the tracked buttons, then drops every item link using a copy of the
        /// dictionary. It then clears the remaining child controls and disposes any pads and forms
        /// still listed.
        /// </summary>
        protected override void Dispose( Boolean disposing )
        {
            if ( disposing )
            {
				if ( _noActivationActionButton.Count > 0 )
				{
					foreach ( NoActivationActionButton button in _noActivationActionButton )
					{
						button.Click -= ActionButtonClick;

						if ( button.DropDownPanel != null )
						{
							button.DropDownPanel.VisibleChanged -= DropDownPanelVisibleChanged;
							button.DropDownPanel = null;
						}

						button.Dispose();
					}

					_noActivationActionButton.Clear();
                }

				if ( _dictionaryItemButton.Count > 0 )
				{
					Dictionary<ToolStripDropDownItem, ActionButton> keys = new Dictionary<ToolStripDropDownItem, ActionButton>( _dictionaryItemButton );

					foreach ( ToolStripDropDownItem key in keys.Keys )
					{
						AddRemoveEventsHandlerOnDictionaryDropDownItem( key, (NoActivationActionButton) keys[key], false );
					}

					keys = null;
				}

                DisposeAllControls( this );

				if ( _actionPadGui.Count > 0 )
				{
					foreach ( ActionPadGui actionPadGui in _actionPadGui )
					{
						actionPadGui.Dispose();
					}

					_actionPadGui.Clear();
				}

                if ( _noActivationForm.Count > 0 )
                {
					foreach ( NoActivationForm noActivationForm in _noActivationForm )
					{
						noActivationForm.Dispose();
					}

					_noActivationForm.Clear();
				}
            }

            base.Dispose( disposing );
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // MenuItemPickerPad
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 96F, 96F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Name = "MenuItemPickerPad";
            this.ResumeLayout( false );
        }
	}
}
