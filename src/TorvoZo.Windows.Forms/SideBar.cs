/*
 * Lays out four non-activating buttons (close, previous, next and an optional escape) beside an
 * optional hosted touchscreen control and resizes itself to fit them. Setting TouchscreenControl
 * or ShowEscape, or a size change of the hosted control, runs ArrangeButtons. ArrangeButtons
 * places a first button and chains the rest through ArrangeButton, either in a column or in a row.
 * Each ArrangeButton call overwrites _newSize, and ArrangeButtons applies the last value. Clicks
 * hide the parent form, send an Escape keystroke, or move selection through TouchScreenExtension.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace TorvoZo.Windows.Forms
{
    public class SideBar : ActionPadGui
    {
        private Control _controlTouchscreen;
        /// <summary>
        /// Written by each ArrangeButton call, so it holds the extent of the last button placed.
        /// </summary>
        private Size _newSize;
        /// <summary>
        /// Static, so it is shared by all instances; ArrangeButtons sets it to 4 with the escape
        /// button shown and 3 otherwise.
        /// </summary>
        internal static int ButtonCount = 3;
        private bool _buttonEscapeVisible = false;
        
        public SideBar()
        {            
            InitializeComponent();

            AllowActivation = false;
        }

        public Control TouchscreenControl
        {
            get 
            {
                return _controlTouchscreen;
            }
            set
            {
                // The SizeChanged handler is detached only while the old control is still a child,
                // so that a control removed elsewhere is left alone.
                if (_controlTouchscreen != null)
                {
                    if (this.Controls.Contains(_controlTouchscreen))
                    {                        
                        _controlTouchscreen.SizeChanged -= new EventHandler(TouchscreenControlSizeChanged);
                        this.Controls.Remove(_controlTouchscreen);
                    }
                }

                _controlTouchscreen = value;

                if (_controlTouchscreen != null)
                {
                    _controlTouchscreen.Location = new Point(2, 2);
                    this.Controls.Add(_controlTouchscreen);
                    // Runs the layout once at once, because SizeChanged only fires on later size
                    // changes.
                    TouchscreenControlSizeChanged(_controlTouchscreen, EventArgs.Empty);

                    _controlTouchscreen.SizeChanged += new EventHandler(TouchscreenControlSizeChanged);
                }
                else
                {
                    ArrangeButtons();
                }
            }
        }

        private void ArrangeButtons()
        {
            // Example: a hosted control at (2,2) sized 100x40 gives p=(103,2); 40 is not greater
            // than 47+1, so the buttons form a row: previous at x=103, next at 151, close at 199,
            // and the size becomes 248x51.
            Point p = _controlTouchscreen == null ? new Point(2, 2) : new Point(_controlTouchscreen.Right + 1, _controlTouchscreen.Top);
            // A column is used with no hosted control, or when the hosted control is taller than a
            // button plus one pixel; otherwise the buttons form a row.
            bool normal = _controlTouchscreen == null || (_controlTouchscreen != null && _controlTouchscreen.Height > buttonClose.Height + 1);

            buttonEscape.Visible = ShowEscape;

            if (normal)
            {                
                buttonClose.Location = p;
                ArrangeButton(buttonClose, buttonPrevious, normal);
                ArrangeButton(buttonPrevious, buttonNext, normal);
                
                if (ShowEscape)
                {
                    ArrangeButton(buttonNext, buttonEscape, normal);
                }
            }
            else
            {
                // In a row, escape, when shown, comes first and close comes last.
                if (ShowEscape)
                {
                    buttonEscape.Location = p;
                    ArrangeButton(buttonEscape, buttonPrevious, normal);
                }
                else
                {
                    buttonPrevious.Location = p;
                }
                                
                ArrangeButton(buttonPrevious, buttonNext, normal);
                ArrangeButton(buttonNext, buttonClose, normal);
            }

            ButtonCount = ShowEscape ? 4 : 3;

            this.Size = _newSize;
        }

        private void ArrangeButton(Control previousControl, Control currentControl, bool normal)
        {
            // Each button sits one pixel below, or one pixel to the right of, the one before it.
            currentControl.Location = normal ? new Point(previousControl.Left, previousControl.Bottom + 1) : new Point(previousControl.Right + 1, previousControl.Top);
            // Width comes from the current button only, and height is at least the hosted
            // control's bottom, with a 2-pixel margin in both cases.
            _newSize = new Size(currentControl.Right + 2, _controlTouchscreen == null ? currentControl.Bottom + 2 : Math.Max(_controlTouchscreen.Bottom + 2, currentControl.Bottom + 2));
        }
        
        public bool ShowEscape
        {
            get { return _buttonEscapeVisible; }
            // Reruns the layout even when the value does not change.
            set
            {
                _buttonEscapeVisible = value;
                ArrangeButtons();
            }
        }

        private void TouchscreenControlSizeChanged(object sender, EventArgs e)
        {
            ArrangeButtons();
        }

        private void CloseClick(object sender, EventArgs e)
        {
            // Hides the form rather than closing it, so it can be shown again.
            if (ParentForm != null)
            {
                ParentForm.Hide();
            }
        }

        private void EscapeClick(object sender, EventArgs e)
        {
            SendKeys.Send("{ESC}");
        }

        private void PreviousClick(object sender, EventArgs e)
        {
            TouchScreenExtension.SelectNext(false);
        }

        private void NextClick(object sender, EventArgs e)
        {
            TouchScreenExtension.SelectNext(true);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Clearing the property detaches the size handler and removes the hosted control
                // before base disposal.
                if (TouchscreenControl != null)
                {
                    TouchscreenControl = null;
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SideBar));
            this.buttonNext = new TorvoZo.Windows.Forms.NoActivationButton();
            this.buttonPrevious = new TorvoZo.Windows.Forms.NoActivationButton();
            this.buttonClose = new TorvoZo.Windows.Forms.NoActivationButton();            
            this.buttonEscape = new TorvoZo.Windows.Forms.NoActivationButton();
            this.SuspendLayout();
            // 
            // ButtonNext
            // 
            this.buttonNext.BackColor = System.Drawing.Color.Transparent;
            this.buttonNext.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonNext.BackgroundImage")));
            this.buttonNext.BackgroundImageClick = ((System.Drawing.Image)(resources.GetObject("buttonNext.BackgroundImageClick")));
            this.buttonNext.BackgroundImageDisabled = ((System.Drawing.Image)(resources.GetObject("buttonNext.BackgroundImageDisabled")));
            this.buttonNext.BackgroundImageFocus = ((System.Drawing.Image)(resources.GetObject("buttonNext.BackgroundImageFocus")));
            this.buttonNext.BackgroundImageMouseOver = ((System.Drawing.Image)(resources.GetObject("buttonNext.BackgroundImageMouseOver")));
            this.buttonNext.BackgroundImageNormal = ((System.Drawing.Image)(resources.GetObject("buttonNext.BackgroundImageNormal")));
            this.buttonNext.CutHorizontal = 23;
            this.buttonNext.CutVertical = 23;
            this.buttonNext.Location = new System.Drawing.Point(2, 98);
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.Size = new System.Drawing.Size(47, 47);
            this.buttonNext.TabIndex = 7;
            this.buttonNext.TabStop = false;
            this.buttonNext.UseVisualStyleBackColor = true;
            this.buttonNext.Click += new System.EventHandler(NextClick);
            // 
            // ButtonPrevious
            // 
            this.buttonPrevious.BackColor = System.Drawing.Color.Transparent;
            this.buttonPrevious.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonPrevious.BackgroundImage")));
            this.buttonPrevious.BackgroundImageClick = ((System.Drawing.Image)(resources.GetObject("buttonPrevious.BackgroundImageClick")));
            this.buttonPrevious.BackgroundImageDisabled = ((System.Drawing.Image)(resources.GetObject("buttonPrevious.BackgroundImageDisabled")));
            this.buttonPrevious.BackgroundImageFocus = ((System.Drawing.Image)(resources.GetObject("buttonPrevious.BackgroundImageFocus")));
            this.buttonPrevious.BackgroundImageMouseOver = ((System.Drawing.Image)(resources.GetObject("buttonPrevious.BackgroundImageMouseOver")));
            this.buttonPrevious.BackgroundImageNormal = ((System.Drawing.Image)(resources.GetObject("buttonPrevious.BackgroundImageNormal")));
            this.buttonPrevious.CutHorizontal = 23;
            this.buttonPrevious.CutVertical = 23;
            this.buttonPrevious.Location = new System.Drawing.Point(2, 50);
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.Size = new System.Drawing.Size(47, 47);
            this.buttonPrevious.TabIndex = 6;
            this.buttonPrevious.TabStop = false;
            this.buttonPrevious.UseVisualStyleBackColor = true;
            this.buttonPrevious.Click += new System.EventHandler(PreviousClick);
            // 
            // ButtonClose
            // 
            this.buttonClose.BackColor = System.Drawing.Color.Transparent;
            this.buttonClose.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonClose.BackgroundImage")));
            this.buttonClose.BackgroundImageClick = ((System.Drawing.Image)(resources.GetObject("buttonClose.BackgroundImageClick")));
            this.buttonClose.BackgroundImageDisabled = ((System.Drawing.Image)(resources.GetObject("buttonClose.BackgroundImageDisabled")));
            this.buttonClose.BackgroundImageFocus = ((System.Drawing.Image)(resources.GetObject("buttonClose.BackgroundImageFocus")));
            this.buttonClose.BackgroundImageMouseOver = ((System.Drawing.Image)(resources.GetObject("buttonClose.BackgroundImageMouseOver")));
            this.buttonClose.BackgroundImageNormal = ((System.Drawing.Image)(resources.GetObject("buttonClose.BackgroundImageNormal")));
            this.buttonClose.CutHorizontal = 23;
            this.buttonClose.CutVertical = 23;
            this.buttonClose.Location = new System.Drawing.Point(2, 2);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(47, 47);
            this.buttonClose.TabIndex = 4;
            this.buttonClose.TabStop = false;
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(CloseClick);
            // 
            // ButtonEscape
            // 
            this.buttonEscape.BackColor = System.Drawing.Color.Transparent;
            this.buttonEscape.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonEscape.BackgroundImage")));
            this.buttonEscape.BackgroundImageClick = ((System.Drawing.Image)(resources.GetObject("buttonEscape.BackgroundImageClick")));
            this.buttonEscape.BackgroundImageDisabled = ((System.Drawing.Image)(resources.GetObject("buttonEscape.BackgroundImageDisabled")));
            this.buttonEscape.BackgroundImageFocus = ((System.Drawing.Image)(resources.GetObject("buttonEscape.BackgroundImageFocus")));
            this.buttonEscape.BackgroundImageMouseOver = ((System.Drawing.Image)(resources.GetObject("buttonEscape.BackgroundImageMouseOver")));
            this.buttonEscape.BackgroundImageNormal = ((System.Drawing.Image)(resources.GetObject("buttonEscape.BackgroundImageNormal")));
            this.buttonEscape.CutHorizontal = 23;
            this.buttonEscape.CutVertical = 23;
            this.buttonEscape.Location = new System.Drawing.Point(2, 146);
            this.buttonEscape.Name = "buttonEscape";
            this.buttonEscape.Size = new System.Drawing.Size(47, 47);
            this.buttonEscape.TabIndex = 5;
            this.buttonEscape.TabStop = false;
            this.buttonEscape.UseVisualStyleBackColor = true;
            this.buttonEscape.Visible = false;
            this.buttonEscape.Click += new System.EventHandler(EscapeClick);
            // 
            // SideBar
            //             
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.buttonNext);
            this.Controls.Add(this.buttonPrevious);
            this.Controls.Add(this.buttonClose);            
            this.Controls.Add(this.buttonEscape);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "SideBar";
            this.Size = new System.Drawing.Size(51, 195);
            this.ResumeLayout(false);
        }

        private IContainer components;
        private NoActivationButton buttonNext;
        private NoActivationButton buttonPrevious;
        private NoActivationButton buttonEscape;
        private NoActivationButton buttonClose;
    }

}
