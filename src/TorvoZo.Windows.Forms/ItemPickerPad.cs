/*
 * Shows the items of an attached ComboBox, ListBox or ListView as large touch buttons and writes
 * each tap back into that control's selection. Setting ControlToBeFed picks the source and one of
 * two layouts. In popup mode the seven designer buttons are stacked and paged. In overlay mode the
 * buttons are rebuilt as a grid that fills the pad. In both, TopIndex maps items to buttons
 * through each button's Tag, which ItemClick reads to set SelectedIndex. When items outnumber the
 * buttons, a painted scroll strip and a floating navigator form (page up, page down, first-letter
 * shortcuts) appear beside the pad, and the parent form's events are hooked only while that
 * navigator is visible.
 */
#region using

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using TorvoZo.Drawing;
using TorvoZo.Resources;

#endregion

namespace TorvoZo.Windows.Forms
{
   public class ItemPickerPad : UserControl, ITouchScreenControl
   {
      #region fields

      /// <summary>
      /// Number of item buttons per page. It is also the scroll step, because UpdateNumberOfButtons
      /// stores it, signed, as the Tag of the two scroll buttons.
      /// </summary>
      int _numberOfButtons;

      static readonly SolidBrush BRUSH_INDICATOR = new SolidBrush(Colors.DarkGrey);

      /// <summary>
      /// Controls created for the shortcut drop-down and the overlay grid, kept in lists so Dispose
      /// can release them even after they have left the control tree.
      /// </summary>
      List<ActionPadGui> _actionPadGui = new List<ActionPadGui>();
      List<NoActivationActionButton> _noActivationActionbutton = new List<NoActivationActionButton>();
      List<NoActivationForm> _noActivationForm = new List<NoActivationForm>();
      List<HighlightActionButton> _highlightActionButton = new List<HighlightActionButton>();

      Form _formParent;

      /// <summary>
      /// Shared by every instance and created only by the first constructor that finds them null.
      /// The button font is a clone, so it stays usable after overlay mode disposes buttonItem1.
      /// </summary>
      static Font _fontButton;
      static Font _fontShortcut;

      /// <summary>
      /// Smallest usable width or height in unscaled pixels. Layout is skipped below it, it is the
      /// lower bound for measured button width, and, once scaled, it sets the row height.
      /// </summary>
      const int MIN_SIZE = 48;

      /// <summary>
      /// Geometry of the scroll strip painted by OnPaint; only meaningful while _displayIndicator
      /// is true.
      /// </summary>
      int _heightIndicator;
      bool _displayIndicator;
      Rectangle _rectangleIndicator;

      /// <summary>
      /// Set by the SelectedIndex setter; when true, ItemClick hides the parent form because the
      /// tap completed the pick.
      /// </summary>
      bool _mayHide;
      /// <summary>
      /// Cursor for the shortcut search, reset to the selected index each time the pad becomes
      /// visible.
      /// </summary>
      int _itemIndex;
      int _topIndex;
      /// <summary>
      /// Scroll button currently held down, repeated by ClickTick.
      /// </summary>
      ActionButton _buttonRepeat;

      /// <summary>
      /// At most one of these three is non-null, because ControlToBeFed assigns all three with 'as'
      /// from a single value.
      /// </summary>
      ComboBox _comboBox;
      ListBox _listBox;
      ListView _listView;
      /// <summary>
      /// The list view's own HideSelection, saved by ControlToBeFed and put back when the pad hides
      /// or the source changes.
      /// </summary>
      bool _hideSelection = true;

      /// <summary>
      /// Navigator control and the floating form that hosts it next to the pad; the form is shown
      /// only when paging is needed.
      /// </summary>
      ItemPickerPadNavigator _navigator = new ItemPickerPadNavigator();
      NoActivationForm _formNavigator = new NoActivationForm();

      ContentAlignment _contentAlign = ContentAlignment.MiddleLeft;

      #endregion

      #region construction and destruction

      public ItemPickerPad()
      {
         // The designer buttons must exist before ItemClick can be attached to them.
         InitializeComponent();
         AddRemoveEventHandlers(true);

         Font = Fonts.DefaultFont;

         if (_fontButton == null)
         {
            _fontButton = ((Font)buttonItem1.Font.Clone());
         }
         if (_fontShortcut == null)
         {
            _fontShortcut = new Font(Font.FontFamily, 14, FontStyle.Bold);
         }

         this.BackColor = Colors.Anthracite;

         // Both scroll buttons share the same handlers; the direction and size of a scroll come
         // only from their Tag.
         _navigator.buttonScrollDown.MouseDown += new MouseEventHandler(NavigateMouseDown);
         _navigator.buttonScrollDown.MouseUp += new MouseEventHandler(NavigateMouseUp);
         _navigator.buttonScrollDown.Click += new EventHandler(NavigateClick);

         _navigator.buttonScrollUp.MouseDown += new MouseEventHandler(NavigateMouseDown);
         _navigator.buttonScrollUp.MouseUp += new MouseEventHandler(NavigateMouseUp);
         _navigator.buttonScrollUp.Click += new EventHandler(NavigateClick);

         _navigator.timerClick.Tick += new EventHandler(ClickTick);

         _formNavigator.Controls.Add(_navigator);
         _formNavigator.ClientSize = _navigator.Size;

         // Keeps the host form sized to the navigator, and ties the parent form hooks to the
         // navigator's visibility.
         _formNavigator.SizeChanged += new EventHandler(FormNavigatorSizeChanged);
         _formNavigator.VisibleChanged += new EventHandler(FormNavigatorVisibleChanged);
      }

      /// <summary>
      /// Attaches or detaches ItemClick on the seven designer buttons; Dispose calls it with false.
      /// </summary>
      void AddRemoveEventHandlers(bool add)
      {
         if (add)
         {
            buttonItem1.Click += ItemClick;
            buttonItem2.Click += ItemClick;
            buttonItem3.Click += ItemClick;
            buttonItem4.Click += ItemClick;
            buttonItem5.Click += ItemClick;
            buttonItem6.Click += ItemClick;
            buttonItem7.Click += ItemClick;
         }
         else
         {
            buttonItem1.Click -= ItemClick;
            buttonItem2.Click -= ItemClick;
            buttonItem3.Click -= ItemClick;
            buttonItem4.Click -= ItemClick;
            buttonItem5.Click -= ItemClick;
            buttonItem6.Click -= ItemClick;
            buttonItem7.Click -= ItemClick;
         }
      }

      /// <summary>
      /// With 7 buttons the scroll-down Tag becomes 7 and the scroll-up Tag -7, so NavigateClick
      /// moves TopIndex by a whole page.
      /// </summary>
      void UpdateNumberOfButtons(int numberOfButtons)
      {
         _numberOfButtons = numberOfButtons;

         if (_navigator != null)
         {
            _navigator.buttonScrollDown.Tag = _numberOfButtons;
            _navigator.buttonScrollUp.Tag = -_numberOfButtons;
         }
      }

      /// <summary>
      /// Hooks the parent form when the navigator appears and unhooks it when the navigator hides.
      /// _formParent remembers the hooked form, so the same form is unhooked even if ParentForm has
      /// changed, and a second show does not hook it twice.
      /// </summary>
      void FormNavigatorVisibleChanged(object sender, EventArgs e)
      {
         if (_formNavigator.Visible && _formParent == null && ParentForm != null)
         {
            _formParent = ParentForm;
            _formParent.LocationChanged += ParentFormLocationChanged;
            _formParent.FormClosing += ParentFormClosing;
            _formParent.Deactivate += ParentFormDeactivate;
            _formParent.VisibleChanged += ParentFormVisibleChanged;
         }
         else if (!_formNavigator.Visible && _formParent != null)
         {
            _formParent.LocationChanged -= ParentFormLocationChanged;
            _formParent.FormClosing -= ParentFormClosing;
            _formParent.Deactivate -= ParentFormDeactivate;
            _formParent.VisibleChanged -= ParentFormVisibleChanged;

            _formParent = null;
         }
      }

      void FormNavigatorSizeChanged(object sender, EventArgs e)
      {
         _formNavigator.ClientSize = _navigator.Size;
      }

      /// <summary>
      /// Every resize rebuilds the overlay layout through UpdateOverlayGui.
      /// </summary>
      protected override void OnSizeChanged(EventArgs e)
      {
         base.OnSizeChanged(e);
         UpdateOverlayGui();
      }

      public ContentAlignment ContentAlign
      {
         get { return _contentAlign; }
         set
         {
            _contentAlign = value;
            // Walks buttonItem1, buttonItem2 and so on until a name is missing, so it covers both
            // the designer buttons and a generated grid. The condition only increments i.
            for (int i = 0; ++i > 0; )
            {
               string name = "buttonItem" + i;
               if (!Controls.ContainsKey(name))
               {
                  break;
               }
               ButtonBase button = (HighlightActionButton)Controls[name];
               button.ImageAlign = button.TextAlign = _contentAlign;
            }
         }
      }

      /// <summary>
      /// Rebuilds the item buttons as a grid that fills the pad. _displayIndicator is cleared
      /// first, so nothing stale is painted when the method returns early because the pad is
      /// smaller than MIN_SIZE or there are no items.
      /// </summary>
      private void UpdateOverlayModeGui()
      {
         UpdateNumberOfButtons(0);
         // Dispose removes a control from its parent's Controls, so the loop ends once every
         // child, the designer buttons included, is gone.
         while (Controls.Count > 0)
         {
            if(Controls[0] is HighlightActionButton)
            {
                ((HighlightActionButton)Controls[0]).Click -= ItemClick;
                if (_highlightActionButton.Contains((HighlightActionButton)Controls[0]))
                    _highlightActionButton.Remove((HighlightActionButton)Controls[0]);
            }
            Controls[0].Dispose();
         }
         _displayIndicator = false;

         int width = Width;
         if (width < MIN_SIZE)
         {
            return;
         }
         int height = Height;
         if (height < MIN_SIZE)
         {
            return;
         }
         int count = ItemCount;
         if (count == 0)
         {
            return;
         }

         SuspendLayout();
         int minHeight = (int)Math.Ceiling(MIN_SIZE * UniversalResourceAccessor.ScalingFactor.Height);

         // Rows come from the scaled minimum height. For example, a height of 400 at scale 1.25
         // gives minHeight 60 and 6 rows. A height below minHeight still gives 1 row.
         int rows = Math.Max(1, height / minHeight);

         int columns = 1;
         int widthButton = width;
         int heightButton = height / rows;

         string[] items = Items;

         int optimalWidth = OptimalButtonWidth();

         // More items than rows: find the fewest columns, within what the optimal width allows,
         // that hold every item. Example: 20 items, 6 rows, width 400 and optimal width 120 give 3
         // columns. columns2 then goes 1, 2, 3 with rows2 of 20, 10 and 7, all still above 6.
         if (count > rows)
         {
            columns = Math.Max(1, width / optimalWidth);

            int columns2 = 1;
            int rows2 = (int)Math.Ceiling(((double)count) / columns2);

            while (rows2 > rows && columns2 < columns)
            {
               rows2 = (int)Math.Ceiling(((double)count) / ++columns2);
            }

            // Even the widest grid cannot hold every item, so an 8-pixel strip is reserved for the
            // indicator and one page of rows × columns items is shown. In the example the width
            // becomes 392 and count becomes 18, so buttons are 130 × 66 and the pad scrolls by 18.
            if (rows2 > rows && columns2 == columns)
            {
               _heightIndicator = height - 2;
               _rectangleIndicator = new Rectangle(Width - 6, 0, 4, _heightIndicator + 1);
               _displayIndicator = true;

               width -= 8;
               if (width < MIN_SIZE)
               {
                  ResumeLayout(false);
                  return;
               }
               count = rows * columns;
            }
            else
            {
               // All items fit. Example: 10 items with 6 rows and 3 columns stop at columns2 2 and
               // rows2 5, which gives a 5 × 2 grid.
               rows = rows2;
               columns = columns2;
            }
         }
         else
         {
            // Few items: one column with one row per item.
            rows = count;
         }

         widthButton = width / columns;
         heightButton = height / rows;

         // Without paging, buttons larger than needed are split into more columns and into rows of
         // minimum height, and the extra cells become disabled blanks. Example: 3 items in 400 ×
         // 400 at scale 1.25 start as 3 rows of height 133. They then become 3 columns of width
         // 133 and 6 rows of height 66, which is 18 cells with 3 enabled.
         if (!_displayIndicator)
         {
            if (widthButton > optimalWidth || heightButton > minHeight)
            {
               columns = optimalWidth > width ? 1 : (int)Math.Floor(((float)width) / optimalWidth);
               widthButton = width / columns;
               if (heightButton > minHeight)
               {
                  rows = height / minHeight;
                  heightButton = height / rows;
               }
               count = ItemCount;
            }
         }

         // Buttons are named buttonItem1, buttonItem2 and so on in row-major order; TopIndex and
         // the other handlers find them by that name. Cells beyond count stay disabled and empty.
         int itemIndex = 0;
         for (int r = 0; r < rows; r++)
         {
            for (int c = 0; c < columns; c++)
            {
               HighlightActionButton button = new HighlightActionButton();
               _highlightActionButton.Add(button);
               button.Name = "buttonItem" + (++itemIndex);
               button.Width = widthButton;
               button.Height = heightButton;
               button.Location = new Point(c * widthButton, r * heightButton);
               if (itemIndex <= count)
               {
                  button.TextAlign = ContentAlign;
                  button.Font = _fontButton;
                  button.Click += ItemClick;
               }
               else
               {
                  button.Text = null;
                  button.Enabled = false;
               }
               Controls.Add(button);
            }
         }

         // Here count is the page size: every item when they fit, or one page when the indicator
         // is shown.
         UpdateNumberOfButtons(count);
         ResumeLayout(false);

         if (_displayIndicator)
         {
            ShowNavigator();
         }
         else
         {
            _formNavigator.Hide();
         }

         UpdateShortcutPanel();
      }

      /// <summary>
      /// Builds the navigator's first-letter drop-down from the sorted, distinct first characters
      /// of the items; empty items add none. Any previous drop-down is detached, hidden and
      /// disposed, together with its panel and buttons, before the new one is attached.
      /// </summary>
      private void UpdateShortcutPanel()
      {
         List<char> shortcuts = new List<char>();
         foreach (string item in Items)
         {
            if (!string.IsNullOrEmpty(item) && !shortcuts.Contains(item[0]))
            {
               shortcuts.Add(item[0]);
            }
         }
         shortcuts.Sort();

         if (_navigator != null && _navigator.buttonShortcut.DropDownPanel != null)
         {
            NoActivationForm noActivationForm = (NoActivationForm)_navigator.buttonShortcut.DropDownPanel;
            _navigator.buttonShortcut.DropDownPanel.VisibleChanged -= ShortCutPanelVisibleChanged;
            _navigator.buttonShortcut.DropDownPanel.Hide();
            _navigator.buttonShortcut.DropDownPanel = null;

            // Only controls this pad created are disposed. They are collected first and disposed
            // after the loops, so the Controls collections being walked do not change during the
            // walk.
            if (noActivationForm != null && _noActivationForm.Contains(noActivationForm))
            {
                List<Control> controlList = new List<Control>();

                _noActivationForm.Remove(noActivationForm);
                controlList.Add(noActivationForm);

                if (noActivationForm.Controls.Count > 0)
                {
                    foreach (Control control in noActivationForm.Controls)
                    {
                        ActionPadGui actionPadGui = (ActionPadGui)control;
                        if (actionPadGui != null && _actionPadGui.Contains(actionPadGui))
                        {
                            _actionPadGui.Remove(actionPadGui);
                            controlList.Add(actionPadGui);

                            if (actionPadGui.Controls.Count > 0)
                            {
                                foreach (Control ctrl in actionPadGui.Controls)
                                {
                                    NoActivationActionButton actionButton = (NoActivationActionButton)ctrl;
                                    if (actionButton != null && _noActivationActionbutton.Contains(actionButton))
                                    {
                                        _noActivationActionbutton.Remove(actionButton);
                                        controlList.Add(actionButton);
                                    }
                                }
                            }
                        }
                    }
                }

                foreach (Control ctrl in controlList)
                {
                    ctrl.Dispose();
                }
            }
         }

         ActionPadGui panel = new ActionPadGui();
         panel.AllowActivation = false;
         _actionPadGui.Add(panel);

         Point maxPoint = Point.Empty;
         for (int i = 0; i < shortcuts.Count; i++)
         {
            NoActivationActionButton button = new NoActivationActionButton();
            _noActivationActionbutton.Add(button);
            button.Click += ShortcutClick;
            button.Font = _fontShortcut;
            button.Text = shortcuts[i].ToString();
            // Letters run down columns of seven: i / 7 picks the column and i % 7 the row, so the
            // tenth letter (i = 9) sits in column 1, row 2.
            button.Location = new Point(3 + i / 7 * button.Width, 3 + i % 7 * button.Height);
            panel.Controls.Add(button);

            maxPoint = new Point(Math.Max(maxPoint.X, button.Right), Math.Max(maxPoint.Y, button.Bottom));
         }
         // The panel size is the furthest button edge plus a 2-pixel margin. It is set before
         // Scale, so it scales together with the buttons.
         panel.Size = new Size(maxPoint.X + 2, maxPoint.Y + 2);
         panel.Scale(UniversalResourceAccessor.ScalingFactor);

         NoActivationForm form = new NoActivationForm();
         _noActivationForm.Add(form);
         form.Controls.Add(panel);
         form.ClientSize = panel.Size;

         if(_navigator != null)
            _navigator.buttonShortcut.DropDownPanel = form;

         // In popup mode the drop-down form is registered with TouchScreenExtension, as the
         // navigator form is in ShowNavigator.
         if(!IsInOverlayMode)
            TouchScreenExtension.AddFormToBeTracked(form);

         // Each time the drop-down is shown, ShortCutPanelVisibleChanged places it on screen.
         if(_navigator != null)
            _navigator.buttonShortcut.DropDownPanel.VisibleChanged += ShortCutPanelVisibleChanged;
      }

      /// <summary>
      /// Lays out the seven designer buttons as one column paged seven items at a time, then
      /// shrinks the pad to the visible buttons. Buttons up to the larger of ItemCount and
      /// SideBar.ButtonCount stay visible, but only those up to ItemCount are enabled. Texts,
      /// images and tags are cleared here and filled by the next TopIndex assignment.
      /// </summary>
      private void UpdatePopupGui()
      {
         if (_listView != null)
         {
            // Keeps the list view's selection drawn while the popup is in use; OnVisibleChanged
            // restores the saved value when the pad hides.
            _listView.HideSelection = false;
         }
         UpdateNumberOfButtons(7);
         _displayIndicator = ItemCount > _numberOfButtons;
         int widthButton = OptimalButtonWidth();
         int top = 0;
         Point maxPoint = Point.Empty;
         for (int i = 1; i <= _numberOfButtons; i++)
         {
            HighlightActionButton button = (HighlightActionButton)Controls["buttonItem" + i];
            if (button != null)
            {
               button.Visible = i <= Math.Max(ItemCount, SideBar.ButtonCount);
               button.Enabled = i <= ItemCount;
               button.Top = top;
               button.Tag = null;
               button.Width = widthButton;

               top = button.Bottom;

               if (button.Visible)
               {
                  maxPoint = new Point(button.Right, button.Bottom);
                  button.Text = null;
                  button.Image = null;
               }
            }
         }

         // The strip sits 2 pixels to the right of the buttons and spans from buttonItem1's top to
         // buttonItem7's bottom; the extra 8 pixels of width make room for it.
         if (_displayIndicator)
         {
            maxPoint.X += 8;
            _heightIndicator = buttonItem7.Bottom - buttonItem1.Top - 2;
            _rectangleIndicator = new Rectangle(buttonItem7.Right + 2, buttonItem1.Top, 4, _heightIndicator + 1);
            ShowNavigator();
         }
         else if (_formNavigator != null)
         {
            _formNavigator.Hide();
         }
         Size = new Size(maxPoint.X, maxPoint.Y);

         UpdateShortcutPanel();
      }

      #endregion

      #region public

      /// <summary>
      /// On show, rebuilds for the current mode and scrolls so the selection sits mid-page. With
      /// selection 20 and 7 buttons, TopIndex becomes 17, which puts item 20 on the fourth button.
      /// With no selection (-1) the value is -4, which TopIndex clamps to 0.
      /// </summary>
      protected override void OnVisibleChanged(EventArgs e)
      {
         base.OnVisibleChanged(e);
         if (Visible)
         {
            if (IsInOverlayMode)
            {
               UpdateOverlayModeGui();
            }
            else
            {
               UpdatePopupGui();
            }
            _itemIndex = SelectedIndex;
            TopIndex = _itemIndex - _numberOfButtons / 2;
         }
         else
         {
            // On hide, closes the drop-down and the navigator and stops any running scroll repeat.
            if (_navigator.buttonShortcut.DropDownPanel != null)
            {
               _navigator.buttonShortcut.DropDownPanel.Hide();
            }
            _formNavigator.Hide();
            _navigator.timerClick.Stop();

            if (_listView != null)
            {
               _listView.HideSelection = _hideSelection;
            }
         }
      }

      /// <summary>
      /// Places the navigator form just outside the pad's right edge, bottom-aligned with it, in
      /// screen coordinates. Nothing is shown while the parent form is missing or hidden.
      /// </summary>
      private void ShowNavigator()
      {
         if (ParentForm == null || !ParentForm.Visible)
         {
            return;
         }

         if(!IsInOverlayMode)
            TouchScreenExtension.AddFormToBeTracked(_formNavigator);

         _formNavigator.Location = PointToScreen(new Point(Width, Height - _formNavigator.Height));
         _formNavigator.Show();
         _formNavigator.BringToFront();
      }

      /// <summary>
      /// When the parent form hides, the navigator hides too. If the list box sits directly in an
      /// ObjectFilterDialog and takes focus, an Enter key is sent to it, and DoEvents processes the
      /// queued key before the method returns.
      /// </summary>
      private void ParentFormVisibleChanged(object sender, EventArgs e)
      {
         if (!((Control)sender).Visible)
         {
            _formNavigator.Hide();

            if (_listBox != null && _listBox.Parent is ObjectFilterDialog)
            {
               if (_listBox.Focus())
               {
                  SendKeys.Send("{ENTER}");
                  Application.DoEvents();
               }
            }
         }
      }

      /// <summary>
      /// Hides the navigator while the parent is inactive and adds a one-shot Activated handler,
      /// which removes itself and shows the navigator again.
      /// </summary>
      private void ParentFormDeactivate(object sender, EventArgs e)
      {
         ((Form)sender).Activated += ParentFormActivated;
         _formNavigator.Hide();
      }

      private void ParentFormActivated(object sender, EventArgs e)
      {
         ((Form)sender).Activated -= ParentFormActivated;
         ShowNavigator();
      }

      private void ParentFormClosing(object sender, FormClosingEventArgs e)
      {
         _formNavigator.Hide();
      }

      /// <summary>
      /// Keeps the navigator in the same place relative to the pad as the parent form moves.
      /// </summary>
      private void ParentFormLocationChanged(object sender, EventArgs e)
      {
         _formNavigator.Location = PointToScreen(new Point(Width, Height - _formNavigator.Height));
      }

      /// <summary>
      /// Takes the widest item text in _fontButton, at least MIN_SIZE. It adds the image width plus
      /// 1 when the first list view item has an image list, then scales the result and pads it by
      /// 8. Example: text 100, image 16, scale 1.25 gives 117 × 1.25 + 8 = 154.25, which rounds up
      /// to 155.
      /// </summary>
      private int OptimalButtonWidth()
      {
         string[] items = Items;
         int width = MIN_SIZE;
         using (Graphics graphics = CreateGraphics())
         {
            foreach (string item in items)
            {
               width = Math.Max(width, (int)Math.Ceiling(graphics.MeasureString(item, _fontButton).Width));
            }
         }

         if (_listView != null && _listView.Items.Count > 0 && _listView.Items[0].ImageList != null)
         {
            width += _listView.Items[0].ImageList.ImageSize.Width + 1;
         }
         return (int)Math.Ceiling(width * UniversalResourceAccessor.ScalingFactor.Width + 8);
      }

      /// <summary>
      /// Draws the strip, then a gradient thumb whose span is the visible items' share of the
      /// strip. Example: strip height 398, 40 items, _topIndex 10 and 18 buttons give 9.95 pixels
      /// per item, so top is 99, bottom is 279 and the thumb is 181 pixels tall.
      /// </summary>
      protected override void OnPaint(PaintEventArgs e)
      {
         base.OnPaint(e);
         if (_displayIndicator)
         {
            e.Graphics.FillRectangle(BRUSH_INDICATOR, _rectangleIndicator);
            double percent = _heightIndicator / (double)ItemCount;
            int top = (int)Math.Floor(_topIndex * percent);
            int bottom = (int)Math.Ceiling((_topIndex + _numberOfButtons) * percent);
            Rectangle indicator = new Rectangle(_rectangleIndicator.Left, _rectangleIndicator.Top + top, _rectangleIndicator.Width, bottom - top + 1);
            using (LinearGradientBrush linearGradientBrush = new LinearGradientBrush(indicator, Colors.MelonYellow, Colors.SilverGrey, LinearGradientMode.Vertical))
            {
               linearGradientBrush.SetBlendTriangularShape(0.5f, 0.75f);
               e.Graphics.FillRectangle(linearGradientBrush, indicator);
            }
         }
      }

      #endregion

      #region private

      /// <summary>
      /// Overlay mode means the pad sits in an ordinary form. With no parent form, or with a
      /// NoActivationForm parent, the pad works in popup mode.
      /// </summary>
      private bool IsInOverlayMode
      {
         get
         {
            return ParentForm != null && !(ParentForm is NoActivationForm);
         }
      }

      /// <summary>
      /// Item texts of the attached control: ToString for combo box and list box items, Text for
      /// list view items. The array is empty when nothing is attached or the control has no items.
      /// </summary>
      string[] Items
      {
         get
         {
            if (_comboBox != null && _comboBox.Items.Count > 0)
            {
               string[] items = new string[_comboBox.Items.Count];
               for (int i = 0; i < _comboBox.Items.Count; i++)
               {
                  items[i] = _comboBox.Items[i].ToString();
               }
               return items;
            }
            if (_listBox != null && _listBox.Items.Count > 0)
            {
               string[] items = new string[_listBox.Items.Count];
               for (int i = 0; i < _listBox.Items.Count; i++)
               {
                  items[i] = _listBox.Items[i].ToString();
               }
               return items;
            }
            if (_listView != null && _listView.Items.Count > 0)
            {
               string[] items = new string[_listView.Items.Count];
               for (int i = 0; i < _listView.Items.Count; i++)
               {
                  items[i] = _listView.Items[i].Text;
               }
               return items;
            }
            return new string[0];
         }
      }

      bool IsSelected(int indexItem)
      {
         if (_comboBox != null)
         {
            return _comboBox.SelectedIndex == indexItem;
         }
         if (_listBox != null)
         {
            return _listBox.SelectedIndices.Contains(indexItem);
         }
         if (_listView != null)
         {
            return _listView.SelectedIndices.Contains(indexItem);
         }
         return false;
      }

      /// <summary>
      /// First selected index, or -1 when there is no source or nothing is selected.
      /// </summary>
      int SelectedIndex
      {
         get
         {
            if (_comboBox != null)
            {
               return _comboBox.SelectedIndex;
            }
            if (_listBox != null && _listBox.SelectedIndices.Count > 0)
            {
               return _listBox.SelectedIndices[0];
            }
            if (_listView != null && _listView.SelectedIndices.Count > 0)
            {
               return _listView.SelectedIndices[0];
            }
            return -1;
         }
         // Applies a tap to the source and decides, through _mayHide, whether the tap ends the
         // pick. Combo boxes and single-selection list boxes select the item. Multi-selection list
         // boxes and list views toggle it, because the selected argument becomes the inverse of
         // the current state. A list box with SelectionMode None is not changed. In overlay mode
         // the parent form is never hidden.
         set
         {
            if (_comboBox != null)
            {
               _mayHide = true;
               _comboBox.SelectedIndex = value;
            }
            else if (_listBox != null && _listBox.SelectionMode != SelectionMode.None)
            {
               _mayHide = _listBox.SelectionMode == SelectionMode.One;
               _listBox.SetSelected(value, _mayHide || !_listBox.SelectedIndices.Contains(value));
            }
            else if (_listView != null)
            {
               _mayHide = !_listView.MultiSelect;
               if (_mayHide)
               {
                  _listView.SelectedIndices.Clear();
               }
               _listView.Items[value].Selected = _listView.MultiSelect ? !_listView.Items[value].Selected : true;
               _listView.Items[value].EnsureVisible();
               _listView.Items[value].Focused = true;
            }

            if (IsInOverlayMode)
            {
               _mayHide = false;
            }
         }
      }

      /// <summary>
      /// Counts the attached control's items directly; with no source the count is 0.
      /// </summary>
      int ItemCount
      {
         get
         {
            if (_comboBox != null)
            {
               return _comboBox.Items.Count;
            }
            if (_listBox != null)
            {
               return _listBox.Items.Count;
            }
            if (_listView != null)
            {
               return _listView.Items.Count;
            }
            return 0;
         }
      }

      /// <summary>
      /// Clears highlights left by an earlier shortcut search, then places the drop-down. Positions
      /// are tried in this order: right of the navigator and bottom-aligned, left of the pad, below
      /// the navigator, above the navigator, and finally below the shortcut button. Each fallback
      /// is used only when the previous position leaves the screen's working area.
      /// </summary>
      void ShortCutPanelVisibleChanged(object sender, EventArgs e)
      {
         //Reset highlight visibilities
         for (int i = 1; i <= _numberOfButtons; i++)
         {
            ((HighlightActionButton)Controls["buttonItem" + i]).Highlight = false;
         }

         Control dropDownPanel = (Control)sender;
         Rectangle workingArea = Screen.FromControl(_formNavigator).WorkingArea;

         Point point = _formNavigator.PointToScreen(new Point(_formNavigator.Width, _formNavigator.Height - dropDownPanel.Height));
         if (point.X + dropDownPanel.Width > workingArea.Right)
         {
            point = PointToScreen(new Point(-dropDownPanel.Width, Height - dropDownPanel.Height));
            if (point.X < workingArea.Left)
            {
               point = _formNavigator.PointToScreen(new Point(_formNavigator.Width - dropDownPanel.Width, _formNavigator.Height));
               if (point.Y + dropDownPanel.Height > workingArea.Bottom)
               {
                  point = _formNavigator.PointToScreen(new Point(_formNavigator.Width - dropDownPanel.Width, -dropDownPanel.Height));
                  if (point.Y < workingArea.Top)
                  {
                     point = _navigator.buttonShortcut.PointToScreen(new Point(_navigator.buttonShortcut.Width - dropDownPanel.Width, _navigator.buttonShortcut.Height));
                  }
               }
            }
         }

         // Whatever position wins, the panel is pushed up so its bottom stays inside the working
         // area; a bottom 30 pixels past the edge moves up by 30.
         int diff = point.Y + dropDownPanel.Height - workingArea.Bottom;
         if (diff > 0)
         {
            point.Y -= diff;
         }

         dropDownPanel.Location = point;
      }

      /// <summary>
      /// Searches forward from the item after _itemIndex, wrapping at the end, for the next item
      /// that starts with the tapped letter. If no other item matches, the search stops back at the
      /// starting item. Example: with Apple, Banana, Avocado and Cherry, and _itemIndex 0, tapping
      /// A stops at 2; tapping A again wraps round to 0. The match is scrolled to the top of the
      /// page and its button highlighted by comparing Tags.
      /// </summary>
      void ShortcutClick(object sender, EventArgs e)
      {
         char shortcut = ((NoActivationActionButton)sender).Text[0];
         int itemIndex = _itemIndex;
         char first;
         do
         {
            _itemIndex = (_itemIndex + 1) % ItemCount;
            string item = Items[_itemIndex];
            first = String.IsNullOrEmpty(item) ? '\0' : item[0];
         }
         while (first != shortcut && _itemIndex != itemIndex);
         TopIndex = _itemIndex;
         for (int i = 1; i <= _numberOfButtons; i++)
         {
            HighlightActionButton button = (HighlightActionButton)Controls["buttonItem" + i];
            button.Highlight = _itemIndex == (int)button.Tag;
         }
      }

      /// <summary>
      /// Clamps the first visible item so the page never runs past the end or below 0. With 40
      /// items and 18 buttons, 35 becomes 22; with 5 items and 7 buttons, any value becomes 0. Each
      /// scroll button is enabled only while there is more to see in its direction. Every button
      /// then receives its item text, pressed state, item index in Tag and, for list view items,
      /// the image found by index or else by key.
      /// </summary>
      int TopIndex
      {
         get
         {
            return _topIndex;
         }
         set
         {
            _topIndex = value;
            if (_topIndex + _numberOfButtons > ItemCount)
            {
               _topIndex = ItemCount - _numberOfButtons;
            }
            if (_topIndex < 0)
            {
               _topIndex = 0;
            }

            _navigator.buttonScrollUp.Enabled = 0 < _topIndex;
            _navigator.buttonScrollDown.Enabled = _topIndex + _numberOfButtons < ItemCount;
            for (int i = 1; i <= Math.Min(_numberOfButtons, ItemCount); i++)
            {
               HighlightActionButton button = (HighlightActionButton)Controls["buttonItem" + i];
               int itemIndex = _topIndex + i - 1;
               button.Text = Items[itemIndex];
               button.Pressed = IsSelected(itemIndex);
               button.Tag = itemIndex;
               if (_listView != null && _listView.Items[itemIndex].ImageList != null)
               {
                  Image image = null;
                  if (_listView.Items[itemIndex].ImageIndex >= 0)
                  {
                     image = _listView.Items[itemIndex].ImageList.Images[_listView.Items[itemIndex].ImageIndex];
                  }
                  else if (!String.IsNullOrEmpty(_listView.Items[itemIndex].ImageKey))
                  {
                     image = _listView.Items[itemIndex].ImageList.Images[_listView.Items[itemIndex].ImageKey];
                  }

                  if (image != null && image.Width > 0 && image.Height > 0)
                  {
                     button.ImageAlign = ContentAlign;
                     button.TextImageRelation = TextImageRelation.ImageBeforeText;
                     if (image.Width > 32 || image.Height > 32)
                     {
                        button.CustomImageSize = new Size(32, 32);
                     }
                     button.Image = image;
                  }
               }
               else
               {
                  button.Image = null;
               }
            }
            // Repaints the pad so the scroll thumb follows the new position; child controls are
            // not invalidated.
            Invalidate(false);
         }
      }

      void ItemClick(object sender, EventArgs e)
      {
         // The Tag holds the item index that TopIndex wrote.
         SelectedIndex = (int)((Control)sender).Tag;
         if (_mayHide && ParentForm != null)
         {
            ParentForm.Hide();
         }
      }

      void NavigateMouseDown(object sender, MouseEventArgs e)
      {
         // Holding a scroll button starts auto-repeat after 300 ms.
         _navigator.timerClick.Interval = 300;
         _navigator.timerClick.Start();
         _buttonRepeat = sender as ActionButton;
      }
      void NavigateClick(object sender, EventArgs e)
      {
         TopIndex += (int)((ActionButton)sender).Tag;
      }
      void NavigateMouseUp(object sender, MouseEventArgs e)
      {
         _navigator.timerClick.Stop();
      }
      /// <summary>
      /// Each tick scrolls one page and shortens the interval by 50 ms, down to a floor of 50 ms:
      /// 300, 250, 200, 150, 100, 50, then 50 from there on. Repeating ends at mouse up or once the
      /// held button is disabled at either end of the list.
      /// </summary>
      void ClickTick(object sender, EventArgs e)
      {
         NavigateClick(_buttonRepeat, EventArgs.Empty);
         _navigator.timerClick.Interval = (_navigator.timerClick.Interval > 50 ? _navigator.timerClick.Interval - 50 : 50);
         if (!_buttonRepeat.Enabled)
         {
            _navigator.timerClick.Stop();
         }
      }

      #endregion

      #region ITouchScreenControl implementation

      /// <summary>
      /// While the pad is visible with a list box or list view source, the grid is rebuilt in
      /// overlay mode and the current TopIndex is reapplied, so the page does not jump. In every
      /// other case, a combo box source or a hidden pad, only the navigator is hidden.
      /// </summary>
      public void UpdateOverlayGui()
      {
         if (_listBox != null || _listView != null)
         {
            if (Visible)
            {
               int topIndex = TopIndex;
               if (IsInOverlayMode)
               {
                  UpdateOverlayModeGui();
               }
               TopIndex = topIndex;
               return;
            }
         }
         if (_formNavigator != null)
         {
            _formNavigator.Hide();
         }
      }
      /// <summary>
      /// Keeps each button's pressed state in step with selection changes in the source. Buttons
      /// that cannot take focus, such as hidden or disabled ones, and buttons with no item index in
      /// Tag are skipped.
      /// </summary>
      void SelectedIndexChanged(object sender, EventArgs e)
      {
         foreach (Control control in this.Controls)
         {
            if (!control.CanFocus || control.Tag == null)
                continue;
             
             if (control is HighlightActionButton)
                 ((HighlightActionButton)control).Pressed = IsSelected((int)control.Tag);
         }
      }

      public Control ControlToBeFed
      {
         get
         {
            if (_comboBox != null)
            {
               return _comboBox;
            }
            if (_listBox != null)
            {
               return _listBox;
            }
            return _listView;
         }
         // Detaches the previous list box or list view handler and restores the list view's saved
         // HideSelection before taking the new source. A new list view has its HideSelection saved
         // and turned off so its selection stays visible. Assigning null only detaches; any other
         // value rebuilds the layout for the current mode.
         set
         {
            if (_listBox != null)
            {
               _listBox.SelectedIndexChanged -= SelectedIndexChanged;
            }
            else if (_listView != null)
            {
               _listView.SelectedIndexChanged -= SelectedIndexChanged;
               _listView.HideSelection = _hideSelection;
            }

            _comboBox = value as ComboBox;

            _listBox = value as ListBox;
            if (_listBox != null)
            {
               _listBox.SelectedIndexChanged += SelectedIndexChanged;
            }

            _listView = value as ListView;
            if (_listView != null)
            {
               _listView.SelectedIndexChanged += SelectedIndexChanged;
               _hideSelection = _listView.HideSelection;
               _listView.HideSelection = false;
            }

            if (value != null)
            {
               if (IsInOverlayMode)
               {
                  UpdateOverlayGui();
               }
               else
               {
                  UpdatePopupGui();
               }
            }
         }
      }

      /// <summary>
      /// Fixed ITouchScreenControl answers: overlay is always allowed, CustomLocation always reads
      /// false and ignores writes, and ApplyCustomLocation does nothing.
      /// </summary>
      public bool MayOverlay
      {
         get { return true; }
      }

      public bool CustomLocation
      {
         get
         {
            return false;
         }
         set
         {
         }
      }

      public void ApplyCustomLocation()
      {
      }

      #endregion
      #region Disposing...

      /// <summary>
      /// Releases resources in this order: the designer button handlers, the navigator and its host
      /// form, then the tracked generated controls, and finally ControlToBeFed = null, which
      /// detaches from the source and restores its HideSelection.
      /// </summary>
      protected override void Dispose(bool disposing)
      {
         if (disposing)
         {
            AddRemoveEventHandlers(false);

            if (_navigator != null)
            {
               _navigator.buttonScrollDown.MouseDown -= NavigateMouseDown;
               _navigator.buttonScrollDown.MouseUp -= NavigateMouseUp;
               _navigator.buttonScrollDown.Click -= NavigateClick;
               _navigator.buttonScrollUp.MouseDown -= NavigateMouseDown;
               _navigator.buttonScrollUp.MouseUp -= NavigateMouseUp;
               _navigator.buttonScrollUp.Click -= NavigateClick;

               // The drop-down form itself is disposed further down, through _noActivationForm.
               if (_navigator.buttonShortcut.DropDownPanel != null)
               {
                   _navigator.buttonShortcut.DropDownPanel.VisibleChanged -= ShortCutPanelVisibleChanged;
                   _navigator.buttonShortcut.DropDownPanel = null;
               }

               _navigator.timerClick.Tick -= ClickTick;
               _navigator.Dispose();
               _navigator = null;
            }

            if (_formNavigator != null)
            {
               _formNavigator.SizeChanged -= FormNavigatorSizeChanged;
               _formNavigator.VisibleChanged -= FormNavigatorVisibleChanged;

               _formNavigator.Dispose();
               _formNavigator = null;
            }

            if (_noActivationActionbutton.Count > 0)
            {
               foreach (NoActivationActionButton noActivationActionButton in _noActivationActionbutton)
               {
                  noActivationActionButton.Click -= ShortcutClick;
                  noActivationActionButton.VisibleChanged -= ShortCutPanelVisibleChanged;
                  noActivationActionButton.Dispose();
               }
               _noActivationActionbutton.Clear();
            }

            if (_highlightActionButton.Count > 0)
            {
                foreach (HighlightActionButton highlightActionButton in _highlightActionButton)
                {
                    highlightActionButton.Click -= ItemClick;
                    highlightActionButton.Dispose();
                }
                _highlightActionButton.Clear();
            }

            if (_actionPadGui.Count > 0)
            {
                foreach (ActionPadGui actionPadGui in _actionPadGui)
                {
                    actionPadGui.Dispose();
                }
                _actionPadGui.Clear();
            }

            if (_noActivationForm.Count > 0)
            {
                foreach (NoActivationForm noActivationForm in _noActivationForm)
                {
                    noActivationForm.Dispose();
                }
                _noActivationForm.Clear();
            }

            if (ControlToBeFed != null)
            {
               ControlToBeFed = null;
            }

            if (components != null)
            {
               components.Dispose();
            }
         }
         base.Dispose(disposing);
      }

      #endregion

      #region Component Designer generated code

      private IContainer components = null;

      /// <summary>
      /// The seven designer buttons used directly in popup mode; overlay mode disposes them and
      /// creates its own grid.
      /// </summary>
      private HighlightActionButton buttonItem1;
      private HighlightActionButton buttonItem2;
      private HighlightActionButton buttonItem3;
      private HighlightActionButton buttonItem4;
      private HighlightActionButton buttonItem5;
      private HighlightActionButton buttonItem6;
      private HighlightActionButton buttonItem7;

      /// <summary>
      /// Designer layout: seven 144 × 48 buttons stacked from y 0 to 288 in a 144 × 336 pad, scaled
      /// by DPI.
      /// </summary>
      private void InitializeComponent()
      {
         this.buttonItem1 = new HighlightActionButton();
         this.buttonItem2 = new HighlightActionButton();
         this.buttonItem3 = new HighlightActionButton();
         this.buttonItem4 = new HighlightActionButton();
         this.buttonItem5 = new HighlightActionButton();
         this.buttonItem6 = new HighlightActionButton();
         this.buttonItem7 = new HighlightActionButton();
         this.SuspendLayout();
         // 
         // buttonItem1
         // 
         this.buttonItem1.AutoCloseDropDown = true;
         this.buttonItem1.BackColor = Color.FromArgb(96, 106, 116);
         this.buttonItem1.Font = new Font("Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
         this.buttonItem1.ForeColor = Color.Black;
         this.buttonItem1.Highlight = false;
         this.buttonItem1.Location = new Point(0, 0);
         this.buttonItem1.MinimumSize = new Size(48, 48);
         this.buttonItem1.Name = "buttonItem1";
         this.buttonItem1.Size = new Size(144, 48);
         this.buttonItem1.TabIndex = 0;
         this.buttonItem1.Text = "Item 1";
         this.buttonItem1.TextAlign = ContentAlignment.MiddleLeft;
         this.buttonItem1.UseVisualStyleBackColor = true;
         // 
         // buttonItem2
         // 
         this.buttonItem2.AutoCloseDropDown = true;
         this.buttonItem2.BackColor = Color.FromArgb(96, 106, 116);
         this.buttonItem2.Font = new Font("Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
         this.buttonItem2.ForeColor = Color.Black;
         this.buttonItem2.Highlight = false;
         this.buttonItem2.Location = new Point(0, 48);
         this.buttonItem2.MinimumSize = new Size(48, 48);
         this.buttonItem2.Name = "buttonItem2";
         this.buttonItem2.Size = new Size(144, 48);
         this.buttonItem2.TabIndex = 1;
         this.buttonItem2.Text = "Item 2";
         this.buttonItem2.TextAlign = ContentAlignment.MiddleLeft;
         this.buttonItem2.UseVisualStyleBackColor = true;
         // 
         // buttonItem3
         // 
         this.buttonItem3.AutoCloseDropDown = true;
         this.buttonItem3.BackColor = Color.FromArgb(96, 106, 116);
         this.buttonItem3.Font = new Font("Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
         this.buttonItem3.ForeColor = Color.Black;
         this.buttonItem3.Highlight = false;
         this.buttonItem3.Location = new Point(0, 96);
         this.buttonItem3.MinimumSize = new Size(48, 48);
         this.buttonItem3.Name = "buttonItem3";
         this.buttonItem3.Size = new Size(144, 48);
         this.buttonItem3.TabIndex = 2;
         this.buttonItem3.Text = "Item 3";
         this.buttonItem3.TextAlign = ContentAlignment.MiddleLeft;
         this.buttonItem3.UseVisualStyleBackColor = true;
         // 
         // buttonItem4
         // 
         this.buttonItem4.AutoCloseDropDown = true;
         this.buttonItem4.BackColor = Color.FromArgb(96, 106, 116);
         this.buttonItem4.Font = new Font("Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
         this.buttonItem4.ForeColor = Color.Black;
         this.buttonItem4.Highlight = false;
         this.buttonItem4.Location = new Point(0, 144);
         this.buttonItem4.MinimumSize = new Size(48, 48);
         this.buttonItem4.Name = "buttonItem4";
         this.buttonItem4.Size = new Size(144, 48);
         this.buttonItem4.TabIndex = 3;
         this.buttonItem4.Text = "Item 4";
         this.buttonItem4.TextAlign = ContentAlignment.MiddleLeft;
         this.buttonItem4.UseVisualStyleBackColor = true;
         // 
         // buttonItem5
         // 
         this.buttonItem5.AutoCloseDropDown = true;
         this.buttonItem5.BackColor = Color.FromArgb(96, 106, 116);
         this.buttonItem5.Font = new Font("Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
         this.buttonItem5.ForeColor = Color.Black;
         this.buttonItem5.Highlight = false;
         this.buttonItem5.Location = new Point(0, 192);
         this.buttonItem5.MinimumSize = new Size(48, 48);
         this.buttonItem5.Name = "buttonItem5";
         this.buttonItem5.Size = new Size(144, 48);
         this.buttonItem5.TabIndex = 4;
         this.buttonItem5.Text = "Item 5";
         this.buttonItem5.TextAlign = ContentAlignment.MiddleLeft;
         this.buttonItem5.UseVisualStyleBackColor = true;
         // 
         // buttonItem6
         // 
         this.buttonItem6.AutoCloseDropDown = true;
         this.buttonItem6.BackColor = Color.FromArgb(96, 106, 116);
         this.buttonItem6.Font = new Font("Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
         this.buttonItem6.ForeColor = Color.Black;
         this.buttonItem6.Highlight = false;
         this.buttonItem6.Location = new Point(0, 240);
         this.buttonItem6.MinimumSize = new Size(48, 48);
         this.buttonItem6.Name = "buttonItem6";
         this.buttonItem6.Size = new Size(144, 48);
         this.buttonItem6.TabIndex = 5;
         this.buttonItem6.Text = "Item 6";
         this.buttonItem6.TextAlign = ContentAlignment.MiddleLeft;
         this.buttonItem6.UseVisualStyleBackColor = true;
         // 
         // buttonItem7
         // 
         this.buttonItem7.AutoCloseDropDown = true;
         this.buttonItem7.BackColor = Color.FromArgb(96, 106, 116);
         this.buttonItem7.Font = new Font("Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
         this.buttonItem7.ForeColor = Color.Black;
         this.buttonItem7.Highlight = false;
         this.buttonItem7.Location = new Point(0, 288);
         this.buttonItem7.MinimumSize = new Size(48, 48);
         this.buttonItem7.Name = "buttonItem7";
         this.buttonItem7.Size = new Size(144, 48);
         this.buttonItem7.TabIndex = 6;
         this.buttonItem7.Text = "Item 7";
         this.buttonItem7.TextAlign = ContentAlignment.MiddleLeft;
         this.buttonItem7.UseVisualStyleBackColor = true;
         // 
         // ItemPickerPad
         // 
         this.AutoScaleDimensions = new SizeF(96F, 96F);
         this.AutoScaleMode = AutoScaleMode.Dpi;
         this.Controls.Add(this.buttonItem7);
         this.Controls.Add(this.buttonItem6);
         this.Controls.Add(this.buttonItem5);
         this.Controls.Add(this.buttonItem4);
         this.Controls.Add(this.buttonItem3);
         this.Controls.Add(this.buttonItem2);
         this.Controls.Add(this.buttonItem1);
         this.Name = "ItemPickerPad";
         this.Size = new Size(144, 336);
         this.ResumeLayout(false);
      }

      #endregion
   }
}
