/*
 * Lays out a status panel with a clock, four text slots and up to four status images. The
 * constructor, `OnResize` and every text or image setter that changes a value call `UpdateLayout`.
 * `UpdateLayout` shows only controls that have text or an image. It places the images in one or
 * two columns at the right of `DisplayRectangle`, then fits the text labels into the width left
 * over. The `_updateLayoutIsOK` flag stays false until the constructor has cleared the designer's
 * placeholder texts, so earlier layout calls return at once. A one-second timer rewrites the
 * clock, and clicks from every control except the clock pass through one handler that raises a
 * matching public event.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace Torvozo.CashDeskPresentationLayer {
    /// <summary>
    /// StatusChannel is a channel layer extension showing a clock, status texts and status images.
    /// </summary>
    public partial class StatusChannel : TorvoZo.Windows.Forms.ChannelBase {
        public StatusChannel() {
            InitializeComponent();

            // The clock gets its text here because the timer's first tick comes only after its
            // 1000 ms interval; "F" is the current culture's full date and long time pattern.
            labelTopLeft.Text = DateTime.Now.ToString("F");
            // Emptying these texts replaces the designer placeholders, so `UpdateLayout` hides all
            // four labels until a caller sets a text.
            labelMiddleRight.Text = string.Empty;
            labelMiddleLeft.Text = string.Empty;
            labelTopRight.Text = string.Empty;
            labelBottom.Text = string.Empty;
            // Set only after the labels are reset; any `UpdateLayout` call before this point, such
            // as one from a resize during `InitializeComponent`, returns without touching the
            // controls.
            _updateLayoutIsOK = true;
            UpdateLayout();
        }

        #region properties
        /// <summary>
        /// Text shown in the top row to the right of the clock. Setting an equal value does
        /// nothing, so repeated assignments cause no relayout; an empty value hides the label on
        /// the next layout.
        /// </summary>
        public string TextTopRight {
            get { return labelTopRight.Text; }
            set {
                if (TextTopRight != value) {
                    labelTopRight.Text = value;
                    UpdateLayout();
                }
            }
        }
        /// <summary>
        /// Text shown under the clock in the left column; its width, together with the clock's,
        /// decides how wide that column is.
        /// </summary>
        public string TextMiddleLeft {
            get { return labelMiddleLeft.Text; }
            set {
                if (TextMiddleLeft != value) {
                    labelMiddleLeft.Text = value;
                    UpdateLayout();
                }
            }
        }
        /// <summary>
        /// Text shown beside the small icon in the middle row; the label and icon are shown or
        /// hidden together, depending on whether this text is empty.
        /// </summary>
        public string TextMiddleRight {
            get { return labelMiddleRight.Text; }
            set {
                if (TextMiddleRight != value) {
                    labelMiddleRight.Text = value;
                    UpdateLayout();
                }
            }
        }
        /// <summary>
        /// Text on the bottom row, spanning the whole text area; when it is empty, the middle-right
        /// label grows down into that row.
        /// </summary>
        public string TextBottom {
            get { return labelBottom.Text; }
            set {
                if (TextBottom != value) {
                    labelBottom.Text = value;
                    UpdateLayout();
                }
            }
        }
        /// <summary>
        /// Images are compared by reference; assigning null hides this picture box and moves the
        /// remaining images into a new arrangement.
        /// </summary>
        public System.Drawing.Image StatusImageA {
            get { return pictureBoxStatusImageA.Image; }
            set {
                if (StatusImageA != value) {
                    pictureBoxStatusImageA.Image = value;
                    UpdateLayout();
                }
            }
        }
        /// <summary>
        /// Tooltip setters only update the `ToolTip` component and do not call `UpdateLayout`,
        /// because tooltips take no space.
        /// </summary>
        public string ToolTipStatusImageA {
            get { return toolTip.GetToolTip(pictureBoxStatusImageA); }
            set {
                if (ToolTipStatusImageA != value) {
                    toolTip.SetToolTip(pictureBoxStatusImageA, value);
                }
            }
        }
        public System.Drawing.Image StatusImageB {
            get { return pictureBoxStatusImageB.Image; }
            set {
                if (StatusImageB != value) {
                    pictureBoxStatusImageB.Image = value;
                    UpdateLayout();
                }
            }
        }
        public string ToolTipStatusImageB {
            get { return toolTip.GetToolTip(pictureBoxStatusImageB); }
            set {
                if (ToolTipStatusImageB != value) {
                    toolTip.SetToolTip(pictureBoxStatusImageB, value);
                }
            }
        }
        public System.Drawing.Image StatusImageC {
            get { return pictureBoxStatusImageC.Image; }
            set {
                if (StatusImageC != value) {
                    pictureBoxStatusImageC.Image = value;
                    UpdateLayout();
                }
            }
        }
        public string ToolTipStatusImageC {
            get { return toolTip.GetToolTip(pictureBoxStatusImageC); }
            set {
                if (ToolTipStatusImageC != value) {
                    toolTip.SetToolTip(pictureBoxStatusImageC, value);
                }
            }
        }
        public System.Drawing.Image StatusImageD {
            get { return pictureBoxStatusImageD.Image; }
            set {
                if (StatusImageD != value) {
                    pictureBoxStatusImageD.Image = value;
                    UpdateLayout();
                }
            }
        }
        public string ToolTipStatusImageD {
            get { return toolTip.GetToolTip(pictureBoxStatusImageD); }
            set {
                if (ToolTipStatusImageD != value) {
                    toolTip.SetToolTip(pictureBoxStatusImageD, value);
                }
            }
        }
        #endregion

        #region clicked-events
        public event EventHandler TextTopRightClicked;
        /// <summary>
        /// Raises the event for current subscribers; with none attached the call does nothing. The
        /// other `On...Clicked` methods below follow the same pattern.
        /// </summary>
        protected void OnTextTopRightClicked(EventArgs e) {
            if (TextTopRightClicked != null) {
                TextTopRightClicked(this, e);
            }
        }
        public event EventHandler TextMiddleLeftClicked;
        protected void OnTextMiddleLeftClicked(EventArgs e) {
            if (TextMiddleLeftClicked != null) {
                TextMiddleLeftClicked(this, e);
            }
        }
        public event EventHandler TextMiddleRightClicked;
        protected void OnTextMiddleRightClicked(EventArgs e) {
            if (TextMiddleRightClicked != null) {
                TextMiddleRightClicked(this, e);
            }
        }
        public event EventHandler TextBottomClicked;
        protected void OnTextBottomClicked(EventArgs e) {
            if (TextBottomClicked != null) {
                TextBottomClicked(this, e);
            }
        }
        public event EventHandler StatusImageAClicked;
        protected void OnStatusImageAClicked(EventArgs e) {
            if (StatusImageAClicked != null) {
                StatusImageAClicked(this, e);
            }
        }
        public event EventHandler StatusImageBClicked;
        protected void OnStatusImageBClicked(EventArgs e) {
            if (StatusImageBClicked != null) {
                StatusImageBClicked(this, e);
            }
        }
        public event EventHandler StatusImageCClicked;
        protected void OnStatusImageCClicked(EventArgs e) {
            if (StatusImageCClicked != null) {
                StatusImageCClicked(this, e);
            }
        }
        public event EventHandler StatusImageDClicked;
        protected void OnStatusImageDClicked(EventArgs e) {
            if (StatusImageDClicked != null) {
                StatusImageDClicked(this, e);
            }
        }
        #endregion
        #region methods
        /// <summary>
        /// `base.OnResize` runs first so that `DisplayRectangle` already reflects the new size when
        /// the layout is recomputed.
        /// </summary>
        protected override void OnResize(System.EventArgs e) {
            base.OnResize(e);
            UpdateLayout();
        }

        /// <summary>
        /// Recomputes visibility and positions of all child controls. Images are placed first,
        /// because the width they take (`statusImageWidth`) limits the width available for text.
        /// `SuspendLayout` and `ResumeLayout` wrap the work so that child moves do not trigger
        /// layout passes one by one.
        /// </summary>
        public void UpdateLayout() {
            if (!_updateLayoutIsOK) {
                return;
            }
            this.SuspendLayout();

            // Visibility follows content: a label is shown only with non-empty text, and a picture
            // box only with a non-null image.
            labelTopRight.Visible = !string.IsNullOrEmpty(labelTopRight.Text);
            labelMiddleLeft.Visible = !string.IsNullOrEmpty(labelMiddleLeft.Text);
            labelMiddleRight.Visible = !string.IsNullOrEmpty(labelMiddleRight.Text);
            pictureBoxMiddleRight.Visible = labelMiddleRight.Visible;
            labelBottom.Visible = !string.IsNullOrEmpty(labelBottom.Text);
            pictureBoxStatusImageA.Visible = pictureBoxStatusImageA.Image != null;
            pictureBoxStatusImageB.Visible = pictureBoxStatusImageB.Image != null;
            pictureBoxStatusImageC.Visible = pictureBoxStatusImageC.Image != null;
            pictureBoxStatusImageD.Visible = pictureBoxStatusImageD.Image != null;

            int statusImageWidth = 0;
            // The four branches below cover exactly one, two, three or four visible images; with
            // none visible, no branch runs and `statusImageWidth` stays 0.
            if ((pictureBoxStatusImageA.Visible && !pictureBoxStatusImageB.Visible && !pictureBoxStatusImageC.Visible && !pictureBoxStatusImageD.Visible) ||
                (!pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && !pictureBoxStatusImageC.Visible && !pictureBoxStatusImageD.Visible) ||
                (!pictureBoxStatusImageA.Visible && !pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && !pictureBoxStatusImageD.Visible) ||
                (!pictureBoxStatusImageA.Visible && !pictureBoxStatusImageB.Visible && !pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible)) {
                // one image visible
                Control control1 = pictureBoxStatusImageA;
                if (pictureBoxStatusImageB.Visible) {
                    control1 = pictureBoxStatusImageB;
                } else if (pictureBoxStatusImageC.Visible) {
                    control1 = pictureBoxStatusImageC;
                } else if (pictureBoxStatusImageD.Visible) {
                    control1 = pictureBoxStatusImageD;
                }
                // A single image is centred vertically. For example, with a 480×66 control and
                // padding 6, `DisplayRectangle` is (6,6,468,54), so a 24 px image gets Top
                // 6+27-12=21 and Left 468-24=444, and `statusImageWidth` becomes 6+24=30.
                control1.Top = this.DisplayRectangle.Y + ((this.DisplayRectangle.Height / 2) - (control1.Height / 2));
                control1.Left = this.DisplayRectangle.Width - control1.Width; // DisplayRectangle already cuts off padding, so we cannot add it at this point
                statusImageWidth = margin + control1.Width;
            } else if ((pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && !pictureBoxStatusImageC.Visible && !pictureBoxStatusImageD.Visible) ||
                        (pictureBoxStatusImageA.Visible && !pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && !pictureBoxStatusImageD.Visible) ||
                        (pictureBoxStatusImageA.Visible && !pictureBoxStatusImageB.Visible && !pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible) ||
                        (!pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && !pictureBoxStatusImageD.Visible) ||
                        (!pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && !pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible) ||
                        (!pictureBoxStatusImageA.Visible && !pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible)) {
                // two images visible
                Control control1 = pictureBoxStatusImageA;
                // `control1` is the first visible image in A, B, C order and `control2` is the
                // next one. For example, with C and D visible, `control1` becomes C; C is then
                // excluded for `control2`, which falls through to D.
                if (!pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible) {
                    control1 = pictureBoxStatusImageB;
                } else if (!pictureBoxStatusImageA.Visible) {
                    control1 = pictureBoxStatusImageC;
                }
                Control control2 = pictureBoxStatusImageB;
                if (pictureBoxStatusImageC.Visible && (control1 != pictureBoxStatusImageC)) {
                    control2 = pictureBoxStatusImageC;
                } else if (pictureBoxStatusImageD.Visible) {
                    control2 = pictureBoxStatusImageD;
                }
                // Two images stack in one column, centred at a quarter and at three quarters of
                // the height; with height 54 they get Top 6+13-12=7 and 6+40-12=34, using integer
                // division.
                control1.Top = this.DisplayRectangle.Y + this.DisplayRectangle.Height / 4 - control1.Height / 2;
                control1.Left = this.DisplayRectangle.Width - control1.Width;
                control2.Top = this.DisplayRectangle.Y + 3 * this.DisplayRectangle.Height / 4 - control2.Height / 2;
                control2.Left = this.DisplayRectangle.Width - control2.Width;
                statusImageWidth = margin + control1.Width;
            } else if ((pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && !pictureBoxStatusImageD.Visible) ||
                        (pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && !pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible) ||
                        (pictureBoxStatusImageA.Visible && !pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible) ||
                        (!pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible)) {
                // three images visible
                Control control1 = pictureBoxStatusImageA;
                // `control1` and `control2` form the top row and `control3` goes below `control1`.
                // The cases work out as A,B,C → A B / C; A,B,D → A B / D; A,C,D → A C / D; B,C,D →
                // B C / D.
                if (!pictureBoxStatusImageA.Visible) {
                    control1 = pictureBoxStatusImageB;
                }
                Control control2 = pictureBoxStatusImageB;
                if (!pictureBoxStatusImageA.Visible || !pictureBoxStatusImageB.Visible) {
                    control2 = pictureBoxStatusImageC;
                }
                Control control3 = pictureBoxStatusImageC;
                if (pictureBoxStatusImageD.Visible) {
                    control3 = pictureBoxStatusImageD;
                }
                control1.Top = this.DisplayRectangle.Y + this.DisplayRectangle.Height / 4 - control1.Height / 2;
                // The left column starts one image width plus margin in from the right, so both
                // rows share column positions; with 24 px images this is 468-54=414.
                control1.Left = this.DisplayRectangle.Width - (control1.Width + margin + control2.Width);
                control2.Top = this.DisplayRectangle.Y + this.DisplayRectangle.Height / 4 - control2.Height / 2;
                control2.Left = this.DisplayRectangle.Width - control2.Width;
                control3.Top = this.DisplayRectangle.Y + 3 * this.DisplayRectangle.Height / 4 - control3.Height / 2;
                control3.Left = this.DisplayRectangle.Width - (control1.Width + margin + control2.Width);
                // Two columns are reserved: 6+24+6+24=60 px with 24 px images.
                statusImageWidth = margin + control1.Width + margin + control2.Width;
            } else if (pictureBoxStatusImageA.Visible && pictureBoxStatusImageB.Visible && pictureBoxStatusImageC.Visible && pictureBoxStatusImageD.Visible) {
                // all four images visible
                pictureBoxStatusImageA.Top = this.DisplayRectangle.Y + ((this.DisplayRectangle.Height / 4) - (pictureBoxStatusImageA.Height / 2));
                pictureBoxStatusImageA.Left = this.DisplayRectangle.Width - (pictureBoxStatusImageA.Width + margin + pictureBoxStatusImageB.Width);
                pictureBoxStatusImageB.Top = this.DisplayRectangle.Y + ((this.DisplayRectangle.Height / 4) - (pictureBoxStatusImageB.Height / 2));
                pictureBoxStatusImageB.Left = this.DisplayRectangle.Width - pictureBoxStatusImageB.Width;
                pictureBoxStatusImageC.Top = this.DisplayRectangle.Y + 3 * this.DisplayRectangle.Height / 4 - pictureBoxStatusImageC.Height / 2;
                pictureBoxStatusImageC.Left = this.DisplayRectangle.Width - (pictureBoxStatusImageC.Width + margin + pictureBoxStatusImageD.Width);
                pictureBoxStatusImageD.Top = this.DisplayRectangle.Y + 3 * this.DisplayRectangle.Height / 4 - pictureBoxStatusImageD.Height / 2;
                pictureBoxStatusImageD.Left = this.DisplayRectangle.Width - pictureBoxStatusImageD.Width;
                statusImageWidth = margin + pictureBoxStatusImageA.Width + margin + pictureBoxStatusImageB.Width;
            }

            // Width left for text after the images, for example 468-30=438 with one image.
            int statusTextWidth = this.DisplayRectangle.Width - statusImageWidth;

            if (labelTopRight.Visible) {
                // By default the top-right text takes the right half of the text area, for example
                // Left 6+219=225 and Width 219. The middle-right block below may widen it.
                labelTopRight.Left = this.DisplayRectangle.X + (statusTextWidth / 2);
                labelTopRight.Width = statusTextWidth / 2;
            }

            // `AutoSize` is reset on every pass, so a label shrunk on an earlier pass first grows
            // back to its natural text width before it is measured.
            labelTopLeft.AutoSize = true;
            labelTopLeft.Top = this.DisplayRectangle.Y;

            labelMiddleLeft.AutoSize = true;
            // The middle-left label is centred using the clock label's height, for example
            // 6+27-8=25.
            labelMiddleLeft.Top = this.DisplayRectangle.Y + ((this.DisplayRectangle.Height / 2) - (labelTopLeft.Height / 2));

            // The left column is as wide as the wider of the clock and the visible middle-left
            // text, plus margin, but at most half the text area. With widths 150 and 105 and a
            // text area of 438, this gives min(156, 219)=156; a 250 px clock would give 219 and be
            // cut to 213.
            int leftWidth = Math.Min((labelMiddleLeft.Visible ? Math.Max(labelTopLeft.Width, labelMiddleLeft.Width) : labelTopLeft.Width) + margin, statusTextWidth / 2);
            if (labelTopLeft.Width > leftWidth) {
                labelTopLeft.AutoSize = false;
                // Fixed-width labels keep the designer's `AutoEllipsis`, so text that no longer
                // fits is cut with an ellipsis.
                labelTopLeft.Width = leftWidth - margin;
            }
            if (labelMiddleLeft.Visible && labelMiddleLeft.Width > leftWidth) {
                labelMiddleLeft.AutoSize = false;
                labelMiddleLeft.Width = leftWidth - margin;
            }

            if (labelMiddleRight.Visible) {
                pictureBoxMiddleRight.Top = labelMiddleLeft.Top;
                // The icon sits right after the left column when the middle-left text is shown,
                // and at the left edge of the text area when it is not.
                pictureBoxMiddleRight.Left = this.DisplayRectangle.X + (labelMiddleLeft.Visible ? leftWidth : 0);

                labelMiddleRight.Top = pictureBoxMiddleRight.Top;
                labelMiddleRight.Left = pictureBoxMiddleRight.Right;
                // `leftWidth` is subtracted even when the middle-left label is hidden; for example
                // 438-156-16=266.
                labelMiddleRight.Width = statusTextWidth - leftWidth - pictureBoxMiddleRight.Width;
                if (!labelBottom.Visible) {
                    // Without a bottom text, the label extends to the bottom of
                    // `DisplayRectangle`, for example 60-25=35 px instead of the clock's 16.
                    labelMiddleRight.Height = this.DisplayRectangle.Y + this.DisplayRectangle.Height - labelMiddleRight.Top;
                } else {
                    labelMiddleRight.Height = labelTopLeft.Height;
                }

                if (labelMiddleLeft.Visible) { // left and right mustn't overlap, left wins,
                    // This overrides the half-width placement set earlier, so the top-right text
                    // starts at the icon and spans the rest of the text area.
                    labelTopRight.Left = pictureBoxMiddleRight.Left; // even 'though it is top right
                    labelTopRight.Width = statusTextWidth - leftWidth;
                }
            }

            if (labelBottom.Visible) {
                // The label is aligned to the bottom edge of `DisplayRectangle`; its Left stays at
                // the designer value.
                labelBottom.Top = this.DisplayRectangle.Y + this.DisplayRectangle.Height - labelBottom.Height;
                labelBottom.Width = statusTextWidth;
            }

            // Pairs with the `SuspendLayout` above; the early return happens before the suspend,
            // so the two calls stay balanced.
            this.ResumeLayout();
        }

        #endregion

        /// <summary>
        /// Runs every 1000 ms (the designer enables the timer) and only rewrites the text. A clock
        /// label that `UpdateLayout` has fixed to a narrower width keeps that width, with ellipsis,
        /// until the next layout pass.
        /// </summary>
        private void timerClock_Tick(object sender, System.EventArgs e) {
            labelTopLeft.Text = DateTime.Now.ToString("F");
        }

        #region clicked-event handling
        /// <summary>
        /// The designer routes clicks from every label and picture box except the clock to this
        /// method. The sender is matched against each control, and the small icon raises the same
        /// event as the middle-right text.
        /// </summary>
        private void Control_Click(object sender, System.EventArgs e) {
            if (sender == labelBottom) {
                OnTextBottomClicked(e);
            } else if (sender == labelMiddleLeft) {
                OnTextMiddleLeftClicked(e);
            } else if (sender == labelMiddleRight || sender == pictureBoxMiddleRight) {
                OnTextMiddleRightClicked(e);
            } else if (sender == labelTopRight) {
                OnTextTopRightClicked(e);
            } else if (sender == pictureBoxStatusImageA) {
                OnStatusImageAClicked(e);
            } else if (sender == pictureBoxStatusImageB) {
                OnStatusImageBClicked(e);
            } else if (sender == pictureBoxStatusImageC) {
                OnStatusImageCClicked(e);
            } else if (sender == pictureBoxStatusImageD) {
                OnStatusImageDClicked(e);
            }
        }
        #endregion
    }
}
