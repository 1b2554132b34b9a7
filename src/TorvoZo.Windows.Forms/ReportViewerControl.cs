/*
 * Wraps two stacked Crystal Reports viewers into one control with its own print, export, zoom,
 * copy, e-mail and page navigation buttons, plus a breadcrumb trail for drilling into linked
 * reports and subreports. A new document is loaded under a shared lock into whichever viewer is
 * hidden. A 500 ms timer then makes that viewer the visible one by sending the other back,
 * reapplies zoom, raises the private ReportDocumentUpdated event and refreshes the page buttons. A
 * click on a report object either follows a hyperlink, whose HyperLinkClick handler may supply a
 * new document, or drills into a subreport, and each step adds links at the top that lead back.
 * Zoom level, page count, the remembered clicked object and the print and zoom split-button
 * choices are shared state that UpdateReportActions and UpdateNavigationButtons turn into button
 * states.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Threading;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Windows.Forms;
using TorvoZo.Drawing;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.Properties;

namespace TorvoZo.Windows.Forms
{
    /// <summary>
    ///   A standard wrapper for the crystal report viewer that supports drilling
    /// </summary>
    public class ReportViewerControl : UserControl
    {
        /// <summary>
        /// Bounds of a percentage zoom. The ZoomLevel setter clamps to them, and
        /// UpdateReportActions compares against them to decide whether zoom in and zoom out stay
        /// enabled.
        /// </summary>
        private const int _cZoomMax = 400;
        private const int _cZoomMin = 25;
        private const int _cZoomOffset = 5;

        /// <summary>
        /// Page count read from the hidden viewer's PageView when a document is loaded, or 0 when
        /// it could not be read. It drives the page label, the navigation buttons and the end page
        /// passed to PrintToPrinter.
        /// </summary>
        private int _totalPagesNumber;
        /// <summary>
        /// Which print item the split button repeats: true for direct printing through the
        /// document, false for printing through the visible viewer.
        /// </summary>
        private bool _print;
        /// <summary>
        /// Which zoom item the split button repeats. The zoom handlers flip it at a bound, e.g. a
        /// zoom-in click at 400 switches the split button to zoom out.
        /// </summary>
        private bool _zoomIn;
        /// <summary>
        /// The 32-pixel images replace the designer images at load time and are disposed in
        /// Dispose. They stay null in design mode, because LoadImages then never runs.
        /// </summary>
        private Image _imagePrint32;
        private Image _imagePrintSetting32;
        private Image _imageExport32;
        private Image _imageZoomIn32;
        private Image _imageZoomOut32;
        private Image _imageFitWholePage32;
        private Image _imageFitPageWidth32;
        private Image _imageCopy32;
        private Image _imageNavigateFirst32;
        private Image _imageNavigatePrevious32;
        private Image _imageNavigateNext32;
        private Image _imageNavigateLast32;
        private Image _imageEMail32;
        /// <summary>
        /// The viewer currently in front. Navigation, the print dialog, export, zoom and subreport
        /// view switching all act on it, while the other viewer only receives the next document.
        /// </summary>
        private CrystalReportViewer _visibleViewer;
        /// <summary>
        /// Tab control found inside the viewer that received the current document, hooked for
        /// Ctrl+C and lost focus. When its selected tab's first child is a PageControl, that
        /// control gives the displayed zoom scale and gets its wait cursor reset.
        /// </summary>
        private TabControl _reportViewerTabControl;
        /// <summary>
        /// Cleared only when a qualifying ClickPage reads it. A right click on an object that fails
        /// the ClickPage test returns before reading it, so the flag then stays set for the next
        /// click.
        /// </summary>
        private bool _rightClickOccurred;
        /// <summary>
        /// Built by FollowLink and read by RaiseHyperLinkEvent. That method takes no parameters, so
        /// the args travel through this field, and the handler writes NewReportDocument back into
        /// the same object.
        /// </summary>
        private HyperLinkClickEventArgs _hyperLinkClickEventArgs;
        /// <summary>
        /// False until the control first becomes visible. While it is false, UpdateReportDocument
        /// loads the hidden viewer and resets the cursor without starting the swap timer.
        /// </summary>
        private bool _onShown;
        /// <summary>
        /// Written only in UpdateReportDocument, inside the lock on _locker.
        /// </summary>
        private ReportDocument _reportDocument;
        private bool _enableSubReportClick;
        private bool _eMailVisible;
        private bool _eMailEnabled;
        /// <summary>
        /// Every breadcrumb link created, kept so Dispose can unhook and dispose them. Entries stay
        /// in the list when the trail is cut back.
        /// </summary>
        private List<LinkLabel> _linkLabels = new List<LinkLabel>();
        /// <summary>
        /// Arrow labels of the breadcrumb trail, kept for Dispose in the same way as the links.
        /// </summary>
        private List<Label> _labels = new List<Label>();
        /// <summary>
        /// The ReportDocument setter, UpdateReportDocument and the swap timer tick each take this
        /// lock.
        /// </summary>
        private object _locker = new object();
        /// <summary>
        /// 1 and 2 are the fit modes, page width and whole page; every other stored value is a
        /// percentage from 25 to 400, enforced by the ZoomLevel setter.
        /// </summary>
        private int _zoomLevel = 1;
        /// <summary>
        /// Right is also where InitializeComponent docks the action panel.
        /// </summary>
        private ActionButtonsLocationEnum _actionButtonsLocation = ActionButtonsLocationEnum.Right;
        // Every viewer handles Application.ThreadException, so the dialog is shown only by the first.
        private static Exception _shownException;

        public ReportViewerControl()
        {
            InitializeComponent();
            // Application-wide subscription; Dispose removes it, so each live control holds
            // exactly one handler.
            Application.ThreadException += CrystalReport_UIThreadException;

            // Animation and logo are turned off on both viewers. The progress button is also
            // hidden whenever it paints, through CrystalProgressButton_Paint.
            crystalReportViewer.ShowProgressAnimation(false);
            crystalReportViewer.ShowLogo = false;

            crystalReportViewerBis.ShowProgressAnimation(false);
            crystalReportViewerBis.ShowLogo = false;

            // crystalReportViewerBis starts as the visible viewer, so the first document is loaded
            // into crystalReportViewer.
            crystalReportViewer.SendToBack();
            _visibleViewer = crystalReportViewerBis;

            // The split buttons start on their first menu item, matching _print and _zoomIn.
            // LoadMessages later overwrites the print tooltip with localized text.
            toolStripSplitButtonPrint.ToolTipText = toolStripMenuItemPrint.Text;
            _print = true;
            
            toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomIn.Text;
            _zoomIn = true;
            
            CopiesToPrinter = 1;
            // These run the property setters. ZoomLevel refreshes the fit buttons and action
            // states. ReportDocument = null goes through UpdateReportDocument, which loads null
            // into the hidden viewer and, with _onShown still false, resets the cursor without
            // starting the timer.
            ZoomLevel = 1;
            WaitingFormTimeoutInSeconds = 3;
            ReportDocument = null;
        }

        private void CrystalReport_UIThreadException(object sender, ThreadExceptionEventArgs t)
        {
            // Application-wide handler. NullReferenceExceptions whose Source is the Crystal
            // Windows Forms assembly are ignored silently. Every other exception is written
            // to Trace and shown in the standard thread exception dialog, once for all viewers.
            // The handler is removed again in Dispose.
            if (t == null ||
                !(t.Exception is NullReferenceException && t.Exception.Source == "CrystalDecisions.Windows.Forms"))
            {
                if (t != null && t.Exception != null)
                {
                    Trace.WriteLine("\n\n!!! Exception caught !!!\n");
                    Trace.WriteLine(t.Exception);
                    // Compared by reference, so when several controls receive the same exception
                    // only the first shows the dialog. Only the last exception is remembered, so a
                    // different one shows a new dialog.
                    if (t.Exception != _shownException)
                    {
                        _shownException = t.Exception;
                        using (var dialog = new ThreadExceptionDialog(t.Exception))
                        {
                            // Abort in the standard dialog ends the application; any other result
                            // returns and lets it continue.
                            if (dialog.ShowDialog() == DialogResult.Abort)
                            {
                                Application.Exit();
                            }
                        }
                    }
                }
            }
        }

        [Browsable(false)]
        public ReportDocument ReportDocument
        {
            get { return _reportDocument; }
            // Setting a document cuts the breadcrumb trail back to its first entry, disposing
            // every document tagged after it. It then resets zoom to page width and loads the new
            // document. A non-null value is dropped when this control or either viewer is already
            // disposed. Null is still let through, so the viewers get cleared.
            set
            {
                // Ignore new report document if report viewer is disposed or still in disposing process
                if (value != null && (IsDisposed || crystalReportViewer.IsDisposed || crystalReportViewerBis.IsDisposed))
                {
                    return;
                }

                lock (_locker)
                {
                    if (flowLayoutPanelTop.Controls.Count > 0)
                    {
                        // Passing the first breadcrumb label as if it had been clicked removes the
                        // whole trail, since index 0 removes everything. Documents held by later
                        // labels are closed and disposed there.
                        ReportViewerControl_ReportDocumentUpdated2(_visibleViewer, new ObjectEventArgs(flowLayoutPanelTop.Controls[0]));
                    }

                    // The page-width reset acts on the old document. When none was loaded,
                    // toolStripButtonPageWidth_Click returns at once and only the Checked state
                    // changes.
                    if (!(IsDisposed || crystalReportViewer.IsDisposed || crystalReportViewerBis.IsDisposed))
                    {
                        toolStripButtonPageWidth.Checked = true;
                        toolStripButtonPageWidth_Click(toolStripButtonPageWidth, EventArgs.Empty);
                    }
                }

                // Called outside the lock, because UpdateReportDocument takes it again itself.
                UpdateReportDocument(value, null);
            }
        }

        [DefaultValue(1)]
        [Browsable(true)]
        public int ZoomLevel
        {
            get { return _zoomLevel; }

            // 1 means fit page width and 2 means fit whole page. Any other value is a percentage
            // clamped to 25..400. For example, 500 becomes 400 and 10 becomes 25, so the clamp can
            // never produce 1 or 2.
            set
            {
                if (value == 1)
                {
                    // Zoom page width
                    _zoomLevel = 1;
                }
                else if (value == 2)
                {
                    // Zoom whole page
                    _zoomLevel = 2;
                }
                else
                {
                    // Zero and negative values end at 25 as well.
                    _zoomLevel = Math.Max(_cZoomMin, Math.Min(_cZoomMax, value));
                }

                // Runs even when the value did not change, so the fit buttons, the action states
                // and the visible viewer's zoom are always brought in line with _zoomLevel.
                RefreshZoomLevel();
            }
        }

        /// <summary>
        /// Number of copies passed to PrintToPrinter by the direct print item. The print-settings
        /// item goes through the visible viewer instead and does not read it.
        /// </summary>
        [DefaultValue(1)]
        [Browsable(true)]
        public int CopiesToPrinter { get; set; }

        [DefaultValue(ActionButtonsLocationEnum.Right)]
        [Browsable(true)]
        [Description("The action buttons location.")]
        public ActionButtonsLocationEnum ActionButtonsLocation
        {
            get { return _actionButtonsLocation; }

            // The layout is recalculated on every set, even when the value does not change. The
            // strip is made taller than its panel: by 10 pixels when docked left or right, and by
            // 1 pixel when docked at the top.
            set
            {
                // None only hides the panel. The switch has no case for it, so the panel keeps its
                // last dock and size.
                _actionButtonsLocation = value;
                panelToolStripReport.Visible = value != ActionButtonsLocationEnum.None;

                switch (value)
                {
                    case ActionButtonsLocationEnum.Right:
                        panelToolStripReport.Dock = DockStyle.Right;
                        toolStripReportActions.Size = panelToolStripReport.Size;
                        toolStripReportActions.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
                        toolStripReportActions.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
                        // The panel width follows the strip: its preferred width plus its X
                        // offset, e.g. a preferred width of 50 at X 0 gives a 50-pixel panel.
                        panelToolStripReport.Width = toolStripReportActions.PreferredSize.Width + toolStripReportActions.Location.X;
                        // Workaround... Small height corrupts display for some reason.
                        toolStripReportActions.Height = panelToolStripReport.Height + 10;
                        break;

                    case ActionButtonsLocationEnum.Left:
                    // TopLefttoBottomLeft is laid out exactly like Left.
                    case ActionButtonsLocationEnum.TopLefttoBottomLeft:
                        panelToolStripReport.Dock = DockStyle.Left;
                        toolStripReportActions.Size = panelToolStripReport.Size;
                        toolStripReportActions.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
                        toolStripReportActions.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
                        panelToolStripReport.Width = toolStripReportActions.PreferredSize.Width + toolStripReportActions.Location.X;
                        // Workaround... Small height corrupts display for some reason.
                        toolStripReportActions.Height = panelToolStripReport.Height + 10;
                        break;

                    case ActionButtonsLocationEnum.Top:
                        panelToolStripReport.Dock = DockStyle.Top;
                        toolStripReportActions.Size = panelToolStripReport.Size;
                        toolStripReportActions.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow;
                        toolStripReportActions.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                        // Docked at the top, the panel height follows the strip's preferred height
                        // plus its Y offset.
                        panelToolStripReport.Height = toolStripReportActions.PreferredSize.Height + toolStripReportActions.Location.Y;
                        // Workaround... Small height corrupts display for some reason.
                        toolStripReportActions.Height = panelToolStripReport.Height + 1;
                        break;
                }
            }
        }

        /// <summary>
        /// Passed to AbortableTask.DoAbortableWork when a hyperlink is followed.
        /// </summary>
        [DefaultValue(3)]
        [Browsable(true)]
        public int WaitingFormTimeoutInSeconds { get; set; }

        [DefaultValue(false)]
        [Browsable(true)]
        public bool EnableSubReportClick
        {
            get { return _enableSubReportClick; }

            set
            {
                _enableSubReportClick = value;

                // Both viewers get the same setting, because either one may be the visible viewer
                // after a swap.
                crystalReportViewer.EnableDrillDown = EnableSubReportClick;
                crystalReportViewerBis.EnableDrillDown = EnableSubReportClick;
            }
        }

        [DefaultValue(false)]
        [Browsable(true)]
        public bool EMailVisible
        {
            get { return _eMailVisible; }

            set
            {
                // The button state is refreshed only on an actual change.
                var mustUpdate = EMailVisible != value;
                _eMailVisible = value;

                if (mustUpdate)
                {
                    UpdateReportActions();
                }
            }
        }

        [DefaultValue(false)]
        [Browsable(true)]
        public bool EMailEnabled
        {
            get { return _eMailEnabled; }

            set
            {
                // Same change check as EMailVisible, so the action states are recomputed only when
                // the flag actually changes.
                var mustUpdate = EMailEnabled != value;
                _eMailEnabled = value;

                if (mustUpdate)
                {
                    UpdateReportActions();
                }
            }
        }

        /// <summary>
        /// Raised from FollowLink through AbortableTask, possibly while a waiting form is shown. A
        /// handler may set NewReportDocument on the args to have that document loaded and added to
        /// the trail.
        /// </summary>
        public event EventHandler<HyperLinkClickEventArgs> HyperLinkClick;

        protected virtual void OnHyperLinkClick(HyperLinkClickEventArgs e)
        {
            if (HyperLinkClick != null)
            {
                HyperLinkClick(this, e);
            }
        }

        /// <summary>
        /// Raised only by the e-mail button; the control itself sends nothing.
        /// </summary>
        public event EventHandler<EventArgs> EMailClick;

        protected virtual void OnEMailClick(EventArgs e)
        {
            if (EMailClick != null)
            {
                EMailClick(this, e);
            }
        }

        /// <summary>
        /// Private event. Only the two breadcrumb methods subscribe to it, and Dispose removes
        /// both.
        /// </summary>
        private event EventHandler<ObjectEventArgs> ReportDocumentUpdated;

        /// <summary>
        /// Runs only on the first time the control becomes visible. A document set while hidden is
        /// then swapped in through the timer, after layout has given the viewers their real size.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);

            if (Visible && !_onShown)
            {
                _onShown = true;

                if (ReportDocument != null)
                {
                    // Assume that resizing has occurred since control was hidden
                    timerUpdateReportDocument.Start();
                }
            }
        }

        protected override void OnLoad(EventArgs args)
        {
            base.OnLoad(args);

            // Images and localized texts are loaded only at run time; in the designer the
            // resources from InitializeComponent remain.
            if (!DesignMode)
            {
                LoadImages();
                LoadMessages();
            }
        }

        /// <summary>
        /// Each image is requested at 32 by 32 and assigned to its tool strip item, replacing the
        /// designer image. Print and zoom images are shared between a split button and its menu
        /// item, and each field is disposed once in Dispose.
        /// </summary>
        private void LoadImages()
        {
            _imagePrint32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.Print", 32, 32);
            _imagePrintSetting32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.PrintSetting", 32, 32);
            _imageExport32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.Export", 32, 32);
            _imageZoomIn32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.ZoomIn", 32, 32);
            _imageZoomOut32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.ZoomOut", 32, 32);
            _imageFitWholePage32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.FitWholePage", 32, 32);
            _imageFitPageWidth32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.FitPageWidth", 32, 32);
            _imageCopy32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.Copy", 32, 32);
            _imageNavigateFirst32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.NavigateBeginingLeft", 32, 32);
            _imageNavigatePrevious32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.NavigateLeft", 32, 32);
            _imageNavigateNext32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.NavigateRight", 32, 32);
            _imageNavigateLast32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.NavigateEndRight", 32, 32);
            _imageEMail32 = ResourceAccessorNew.MyInstance.GetBitmap(@"TorvoZo.Resources.Actions.At", 32, 32);

            toolStripSplitButtonPrint.Image = _imagePrint32;
            toolStripMenuItemPrint.Image = _imagePrint32;
            toolStripMenuItemPrintSettings.Image = _imagePrintSetting32;
            toolStripButtonExport.Image = _imageExport32;
            toolStripSplitButtonZoom.Image = _imageZoomIn32;
            toolStripMenuItemZoomIn.Image = _imageZoomIn32;
            toolStripMenuItemZoomOut.Image = _imageZoomOut32;
            toolStripButtonWholePage.Image = _imageFitWholePage32;
            toolStripButtonPageWidth.Image = _imageFitPageWidth32;
            toolStripButtonCopy.Image = _imageCopy32;
            toolStripButtonFirst.Image = _imageNavigateFirst32;
            toolStripButtonPrevious.Image = _imageNavigatePrevious32;
            toolStripButtonNext.Image = _imageNavigateNext32;
            toolStripButtonLast.Image = _imageNavigateLast32;
            toolStripButtonEmail.Image = _imageEMail32;
        }

        private void LoadMessages()
        {
            // Each text comes from Localization.GetText with the resource string and a key. The
            // zoom split button's tooltip is not set here; it keeps the text given by the
            // constructor or the zoom handlers.
            toolStripSplitButtonPrint.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonPrint, "ReportViewerControl_ToolStripSplitButtonPrint_ToolTip");
            toolStripMenuItemPrint.Text = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonPrint, "ReportViewerControl_ToolStripMenuItemPrint_Text");
            toolStripMenuItemPrintSettings.Text = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonPrintWithSettings, "ReportViewerControl_ToolStripMenuItemPrintSettings_Text");
            toolStripButtonExport.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonExport, "ReportViewerControl_ToolStripButtonExport_ToolTip");
            toolStripMenuItemZoomIn.Text = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonZoomIn, "ReportViewerControl_ToolStripMenuItemZoomIn_Text");
            toolStripMenuItemZoomOut.Text = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonZoomOut, "ReportViewerControl_ToolStripMenuItemZoomOut_Text");
            toolStripButtonWholePage.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonWholePage, "ReportViewerControl_ToolStripButtonWholePage_ToolTip");
            toolStripButtonPageWidth.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonPageWidth, "ReportViewerControl_ToolStripButtonPageWidth_ToolTip");
            toolStripButtonCopy.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonCopy, "ReportViewerControl_ToolStripButtonCopy_ToolTip");
            copyToolStripMenuItem.Text = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonCopy, "ReportViewerControl_CopyToolStripMenuItem_Text");
            followLinkMenuToolStripMenuItem.Text = Localization.GetText(Properties.Resources.ReportViewerControl_MenuItemFollowLink, "ReportViewerControl_FollowLinkMenuToolStripMenuItem_Text");
            toolStripButtonFirst.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonFirstPage, "ReportViewerControl_ToolStripButtonFirst_ToolTip");
            toolStripButtonPrevious.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonPreviousPage, "ReportViewerControl_ToolStripButtonPrevious_ToolTip");
            toolStripButtonNext.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonNextPage, "ReportViewerControl_ToolStripButtonNext_ToolTip");
            toolStripButtonLast.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonLastPage, "ReportViewerControl_ToolStripButtonLast_ToolTip");
            toolStripButtonEmail.ToolTipText = Localization.GetText(Properties.Resources.ReportViewerControl_ButtonEMail, "ReportViewerControl_ToolStripButtonEMail_ToolTip");
        }

        /// <summary>
        /// Recomputes the state of every action button from ReportDocument, ZoomLevel, the
        /// fit-button check states, the remembered copy object and the e-mail flags. It runs after
        /// zoom changes, copy-target changes and changes to the e-mail properties.
        /// </summary>
        private void UpdateReportActions()
        {
            var reportExists = ReportDocument != null;
            toolStripMenuItemPrint.Enabled = reportExists;
            toolStripMenuItemPrintSettings.Enabled = reportExists;
            // The split button also needs at least one installed printer, but the menu items
            // underneath only need a document.
            toolStripSplitButtonPrint.Enabled = reportExists && PrinterSettings.InstalledPrinters.Count > 0;
            toolStripButtonExport.Enabled = reportExists;
            // The fit-mode checks keep zoom in and zoom out enabled while ZoomLevel is 1 or 2.
            // Those values would otherwise fail the percentage bounds.
            toolStripMenuItemZoomIn.Enabled = reportExists && (_zoomLevel < _cZoomMax || toolStripButtonWholePage.Checked || toolStripButtonPageWidth.Checked);
            toolStripMenuItemZoomOut.Enabled = reportExists && (_zoomLevel > _cZoomMin || toolStripButtonWholePage.Checked || toolStripButtonPageWidth.Checked);
            // The split button itself is enabled whenever there is a document, even at a bound.
            // Its click then only flips the direction.
            toolStripSplitButtonZoom.Enabled = reportExists;
            toolStripButtonPageWidth.Enabled = reportExists;
            toolStripButtonWholePage.Enabled = reportExists;

            // Copy is enabled only for a remembered clicked object that is not a subreport and has
            // text. The object is cleared on lost focus or on a click on nothing copyable.
            toolStripButtonCopy.Enabled = false;
            if (copyToolStripMenuItem.Tag is ObjectInfo)
            {
                var objectInfo = (ObjectInfo)copyToolStripMenuItem.Tag;
                toolStripButtonCopy.Enabled = reportExists && objectInfo.ObjectType != ObjectType.SubreportObject && !string.IsNullOrEmpty(objectInfo.Text);
            }

            // Visibility depends on EMailVisible alone; enabling also needs EMailEnabled and a
            // document.
            toolStripButtonEmail.Visible = EMailVisible;
            toolStripButtonEmail.Enabled = EMailVisible && EMailEnabled && reportExists;
        }

        /// <summary>
        /// The viewer can report -1 as the current page. That is shown as page 1 when the report
        /// has pages. For an empty report, page 0 is shown, e.g. "0/0".
        /// </summary>
        private void UpdateNavigationButtons()
        {
            // Read from the visible viewer, so it reflects any navigation call made just before.
            var pageNumber = _visibleViewer.GetCurrentPageNumber();

            if (_totalPagesNumber > 0 && pageNumber == -1)
            {
                pageNumber = 1;
            }
            else if (_totalPagesNumber == 0)
            {
                pageNumber = 0;
            }

            // For example, on page 1 of 5 First and Previous are disabled, Next and Last are
            // enabled, and the label reads 1/5.
            toolStripButtonFirst.Enabled = ReportDocument != null && pageNumber > 1;
            toolStripButtonPrevious.Enabled = toolStripButtonFirst.Enabled;
            // For example, on page 3 of 3, Next and Last are disabled, while First and Previous
            // stay enabled because 3 > 1.
            toolStripButtonNext.Enabled = ReportDocument != null && pageNumber > 0 && pageNumber < _totalPagesNumber;
            toolStripButtonLast.Enabled = toolStripButtonNext.Enabled;
            toolStripLabelPageNumber.Text = string.Format("{0}/{1}", pageNumber, _totalPagesNumber);
            
            // Center toolstrip horizontally
            toolStripNavigation.Location = new Point(panelNavigation.Width / 2 - toolStripNavigation.Width / 2, toolStripNavigation.Location.Y);
            // The panel is kept one pixel shorter than its tool strip. It is shown only for
            // reports of more than one page.
            panelNavigation.Height = toolStripNavigation.Height - 1;
            panelNavigation.Visible = (ReportDocument != null && _totalPagesNumber > 1);
        }

        private void toolStripButtonFirst_Click(object sender, EventArgs e)
        {
            // Each navigation button moves the visible viewer, then re-reads its page to refresh
            // the buttons and the label.
            _visibleViewer.ShowFirstPage();
            UpdateNavigationButtons();
        }

        private void toolStripButtonPrevious_Click(object sender, EventArgs e)
        {
            _visibleViewer.ShowPreviousPage();
            UpdateNavigationButtons();
        }

        private void toolStripButtonNext_Click(object sender, EventArgs e)
        {
            _visibleViewer.ShowNextPage();
            UpdateNavigationButtons();
        }

        private void toolStripButtonLast_Click(object sender, EventArgs e)
        {
            _visibleViewer.ShowLastPage();
            UpdateNavigationButtons();
        }

        /// <summary>
        /// The split button repeats whichever print item was chosen last. The two item handlers
        /// record that choice in _print and in the button image.
        /// </summary>
        private void toolStripSplitButtonPrint_ButtonClick(object sender, EventArgs e)
        {
            if (_print)
            {
                toolStripMenuItemPrint_Click(this, e);
            }
            else
            {
                toolStripMenuItemPrintSettings_Click(this, e);
            }
        }

        private void toolStripMenuItemPrint_Click(object sender, EventArgs e)
        {
            // Image, tooltip and _print change before the document check, so the split button
            // remembers this choice even when nothing is printed.
            toolStripSplitButtonPrint.Image = _imagePrint32;
            toolStripSplitButtonPrint.ToolTipText = toolStripMenuItemPrint.Text;
            _print = true;

            if (ReportDocument != null)
            {
                // Prints pages 1 through _totalPagesNumber without collation. With the page count
                // still 0, the end page passed is 0.
                ReportDocument.PrintToPrinter(CopiesToPrinter, false, 0, _totalPagesNumber);
            }
        }

        private void toolStripMenuItemPrintSettings_Click(object sender, EventArgs e)
        {
            toolStripSplitButtonPrint.Image = _imagePrintSetting32;
            toolStripSplitButtonPrint.ToolTipText = toolStripMenuItemPrintSettings.Text;
            _print = false;

            // The document is printed through the visible viewer rather than PrintToPrinter;
            // CopiesToPrinter is not used on this path.
            _visibleViewer.PrintReport();
        }

        private void toolStripButtonExport_Click(object sender, EventArgs e)
        {
            // Export goes through the visible viewer as well.
            _visibleViewer.ExportReport();
        }

        private void toolStripSplitButtonZoom_ButtonClick(object sender, EventArgs e)
        {
            if (_zoomIn)
            {
                toolStripMenuItemZoomIn_Click(this, e);
            }
            else
            {
                toolStripMenuItemZoomOut_Click(this, e);
            }
        }

        /// <summary>
        /// In a fit mode, ZoomLevel is 1 or 2 and is not a percentage. So the step starts from the
        /// scale the page control actually displays. For example, a ZoomingScale of 0.87 gives 87,
        /// and the new zoom is 92. When no page control is found, the fit value itself is used: 1 +
        /// 5 = 6, which clamps to 25.
        /// </summary>
        private void toolStripMenuItemZoomIn_Click(object sender, EventArgs e)
        {
            if (ZoomLevel == 1 || ZoomLevel == 2)
            {
                // Zoom to current scale
                toolStripSplitButtonZoom.Image = _imageZoomIn32;
                toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomIn.Text;
                _zoomIn = true;

                // Starts from the fit value. It is replaced by the displayed scale when the
                // selected tab's first child is a PageControl.
                int currentZoomLevel = ZoomLevel;
                if (_reportViewerTabControl != null && _reportViewerTabControl.SelectedTab != null && _reportViewerTabControl.SelectedTab.Controls.Count > 0 &&
                    _reportViewerTabControl.SelectedTab.Controls[0] is PageControl)
                {
                    // The cast truncates, e.g. a scale of 0.876 gives 87, not 88.
                    currentZoomLevel = (int)(((PageControl)_reportViewerTabControl.SelectedTab.Controls[0]).ZoomingScale * 100.0d);
                }

                // The new value goes through the ZoomLevel setter, so it is clamped and leaves the
                // fit mode, e.g. a displayed 398 gives 403, which clamps to 400.
                ZoomLevel = currentZoomLevel + 5;
            }
            else if (ZoomLevel < _cZoomMax)
            {
                toolStripSplitButtonZoom.Image = _imageZoomIn32;
                toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomIn.Text;
                _zoomIn = true;

                // From 395 one step reaches 400, and the next click lands in the else branch
                // below.
                ZoomLevel = ZoomLevel + 5;
            }
            else
            {
                // At 400 nothing zooms. The split button flips to zoom out, so its next click goes
                // down.
                toolStripSplitButtonZoom.Image = _imageZoomOut32;
                toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomOut.Text;
                _zoomIn = false;
            }
        }

        /// <summary>
        /// Mirror of zoom in. For example, a displayed scale of 0.30 gives 30, and the new zoom is
        /// 25. Below 25 the result clamps back to 25.
        /// </summary>
        private void toolStripMenuItemZoomOut_Click(object sender, EventArgs e)
        {
            if (ZoomLevel == 1 || ZoomLevel == 2)
            {
                // Zoom to current scale
                toolStripSplitButtonZoom.Image = _imageZoomOut32;
                toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomOut.Text;
                _zoomIn = false;

                int currentZoomLevel = ZoomLevel;
                if (_reportViewerTabControl != null && _reportViewerTabControl.SelectedTab != null && _reportViewerTabControl.SelectedTab.Controls.Count > 0 &&
                    _reportViewerTabControl.SelectedTab.Controls[0] is PageControl)
                {
                    // Same truncation as in zoom in, e.g. 0.999 gives 99 and then 94.
                    currentZoomLevel = (int)(((PageControl)_reportViewerTabControl.SelectedTab.Controls[0]).ZoomingScale * 100.0d);
                }

                ZoomLevel = currentZoomLevel - 5;
            }
            else if (ZoomLevel > _cZoomMin)
            {
                toolStripSplitButtonZoom.Image = _imageZoomOut32;
                toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomOut.Text;
                _zoomIn = false;

                // From 30 one step gives 25. At 25 the next click reaches the else branch and
                // flips the split button to zoom in.
                ZoomLevel = ZoomLevel - 5;
            }
            else
            {
                toolStripSplitButtonZoom.Image = _imageZoomIn32;
                toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomIn.Text;
                _zoomIn = true;
            }
        }

        private void toolStripButtonPageWidth_Click(object sender, EventArgs e)
        {
            // Without a document nothing changes here, not even the split button; the button's own
            // CheckOnClick state is left as the click made it.
            if (ReportDocument == null)
            {
                return;
            }

            toolStripSplitButtonZoom.Image = _imageZoomIn32;
            toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomIn.Text;
            _zoomIn = true;
            // The setter runs RefreshZoomLevel, which checks this button again even if
            // CheckOnClick has just unchecked it, and unchecks whole page.
            ZoomLevel = 1;
        }

        private void toolStripButtonWholePage_Click(object sender, EventArgs e)
        {
            if (ReportDocument == null)
            {
                return;
            }

            toolStripSplitButtonZoom.Image = _imageZoomIn32;
            toolStripSplitButtonZoom.ToolTipText = toolStripMenuItemZoomIn.Text;
            _zoomIn = true;
            // RefreshZoomLevel likewise checks this button and unchecks page width.
            ZoomLevel = 2;
        }

        private void ReportDocument_Disposed(object sender, EventArgs e)
        {
            // Runs when the loaded document is disposed. Null is then loaded into the hidden
            // viewer and, once the control has been shown, swapped in by the timer.
            UpdateReportDocument(null, null);
        }

        /// <summary>
        /// Loads the document into the hidden viewer while the visible one keeps showing the old
        /// report. The swap happens later, in timerUpdateReportDocument_Tick, or right away if the
        /// control has never been shown. A null document clears the hidden viewer. The same lock
        /// guards this method, the ReportDocument setter and the timer tick, so they never
        /// interleave.
        /// </summary>
        private void UpdateReportDocument(ReportDocument reportDocument, ObjectEventArgs e)
        {
            lock (_locker)
            {
                // Wait cursor
                UseWaitCursor = true;
                // UseWaitCursor covers the child controls and Cursor covers this control. Both are
                // reset in the tick, or further down when the control has not been shown yet.
                Cursor = Cursors.WaitCursor;

                // Detach from the old document before _reportDocument is replaced. Otherwise
                // disposing an old document would call back into here and clear the new one.
                if (ReportDocument != null)
                {
                    ReportDocument.Disposed -= ReportDocument_Disposed;
                }

                // The tab control belongs to whichever viewer held the previous document. Handlers
                // are moved to the tab control inside the viewer that receives the new document.
                if (_reportViewerTabControl != null)
                {
                    _reportViewerTabControl.KeyDown -= TabControl_KeyDown;
                    _reportViewerTabControl.LostFocus -= TabControl_LostFocus;
                }
                _reportViewerTabControl = null;

                // Remembered clicked objects belong to the old document and are dropped, so Copy
                // and Follow Link cannot act on them.
                copyToolStripMenuItem.Tag = null;
                followLinkMenuToolStripMenuItem.Tag = null;

                // Paint handlers leave the visible viewer's progress buttons; the hidden viewer's
                // buttons get them further down.
                foreach (Control control in _visibleViewer.Controls)
                {
                    if (control is ProgressButton)
                    {
                        control.Paint -= CrystalProgressButton_Paint;
                    }
                }

                _reportDocument = reportDocument;
                // The hidden viewer is always the one that is not _visibleViewer. Both viewers are
                // stacked at the same location, so only z-order decides which one the user sees.
                var invisibleViewer = crystalReportViewer;
                if (_visibleViewer == crystalReportViewer)
                {
                    invisibleViewer = crystalReportViewerBis;
                }

                // The document is loaded while this viewer lies behind the visible one, so the
                // user keeps seeing the old report until the swap.
                invisibleViewer.ReportSource = ReportDocument;

                if (ReportDocument != null)
                {
                    ReportDocument.Disposed += ReportDocument_Disposed;
                }

                // Reaches into the viewer's own child controls: first child, then its first child.
                // When that layout does not match, no tab control is hooked, and Ctrl+C and
                // lost-focus handling are simply skipped.
                if (invisibleViewer.Controls.Count > 0 &&
                   invisibleViewer.Controls[0].Controls.Count > 0 &&
                   invisibleViewer.Controls[0].Controls[0] is TabControl)
                {
                    _reportViewerTabControl = (TabControl)invisibleViewer.Controls[0].Controls[0];
                    _reportViewerTabControl.KeyDown += TabControl_KeyDown;
                    _reportViewerTabControl.LostFocus += TabControl_LostFocus;
                }
                
                foreach (Control control in invisibleViewer.Controls)
                {
                    if (control is ProgressButton)
                    {
                        control.Paint += CrystalProgressButton_Paint;
                    }
                }

                // Zero pages is kept when the first child is not a PageView.
                // UpdateNavigationButtons then shows "0/0" and hides the navigation panel.
                _totalPagesNumber = 0;
                if (invisibleViewer.Controls.Count > 0 && invisibleViewer.Controls[0] is PageView)
                {
                    // Read right after ReportSource is set, from the viewer that received the
                    // document.
                    _totalPagesNumber = ((PageView)invisibleViewer.Controls[0]).GetLastPageNumber();
                }

                // The Tag must be set before the timer starts, because the tick reads it to raise
                // ReportDocumentUpdated.
                timerUpdateReportDocument.Tag = e;
                // Before the first show, no timer is started and the wait cursor is reset here.
                // OnVisibleChanged starts the timer later if a document is set by then.
                if (_onShown)
                {
                    timerUpdateReportDocument.Start();
                }
                else
                {
                    UseWaitCursor = false;
                    Cursor = Cursors.Default;

                    // The page control's own UseWaitCursor is cleared too, here and in the tick.
                    if (_reportViewerTabControl != null && _reportViewerTabControl.SelectedTab != null && _reportViewerTabControl.SelectedTab.Controls.Count > 0 &&
                        _reportViewerTabControl.SelectedTab.Controls[0] is PageControl)
                    {
                        _reportViewerTabControl.SelectedTab.Controls[0].UseWaitCursor = false;
                    }
                }
            }
        }

        /// <summary>
        /// The viewer's progress button is hidden every time it paints. Handlers are moved between
        /// viewers together with the document.
        /// </summary>
        void CrystalProgressButton_Paint(object sender, PaintEventArgs e)
        {
            ((Control)sender).Visible = false;
        }

        /// <summary>
        /// Second half of the double-buffered swap. Whichever viewer now holds the current
        /// ReportDocument becomes visible, and the other one is sent back and emptied. The visible
        /// viewer is picked by comparing ReportSource, not by flipping the old choice. So if
        /// several updates were queued before the tick, the viewer holding the latest document
        /// still wins.
        /// </summary>
        private void timerUpdateReportDocument_Tick(object sender, EventArgs e)
        {
            // Stop first so this runs once per UpdateReportDocument call. Without it the 500 ms
            // timer would keep repeating the swap.
            timerUpdateReportDocument.Stop();

            lock (_locker)
            {
                var visibleViewer = crystalReportViewer;
                var invisibleViewer = crystalReportViewerBis;
                // For example, with crystalReportViewerBis in front and two documents set before
                // the tick, both load into crystalReportViewer, the second replacing the first.
                // The test finds the second document is not in crystalReportViewerBis, so
                // crystalReportViewer is shown.
                if (crystalReportViewerBis.ReportSource == ReportDocument)
                {
                    visibleViewer = crystalReportViewerBis;
                    invisibleViewer = crystalReportViewer;
                }

                _visibleViewer = visibleViewer;
                // Zoom is applied after _visibleViewer is reassigned, so the newly shown viewer
                // gets the current zoom rather than the one being hidden.
                RefreshZoomLevel();

                // The old viewer is sent back and emptied. The document it showed is not disposed
                // here.
                invisibleViewer.SendToBack();
                invisibleViewer.ReportSource = null;

                // Breadcrumb handlers subscribe just before UpdateReportDocument and unsubscribe
                // themselves when they run. So each one fires for exactly one document change. The
                // timer Tag carries the object that started the change, or null when the change
                // came from the property setter.
                if (ReportDocumentUpdated != null)
                {
                    ReportDocumentUpdated(this, timerUpdateReportDocument.Tag is ObjectEventArgs ? (ObjectEventArgs)timerUpdateReportDocument.Tag : new ObjectEventArgs(timerUpdateReportDocument.Tag));
                }

                // The page count was read at load time; the current page is now read from the
                // viewer just made visible.
                UpdateNavigationButtons();

                // Reset wait cursor
                UseWaitCursor = false;
                Cursor = Cursors.Default;

                if (_reportViewerTabControl != null && _reportViewerTabControl.SelectedTab != null && _reportViewerTabControl.SelectedTab.Controls.Count > 0 &&
                    _reportViewerTabControl.SelectedTab.Controls[0] is PageControl)
                {
                    _reportViewerTabControl.SelectedTab.Controls[0].UseWaitCursor = false;
                }
            }
        }

        private void timerSubReportDrillDown_Tick(object sender, EventArgs e)
        {
            // Stopped at once so the zoom is reapplied a single time per drill.
            timerSubReportDrillDown.Stop();
            RefreshZoomLevel();
        }

        /// <summary>
        /// Checks the fit button that matches ZoomLevel and clears the other; for a percentage both
        /// are cleared. UpdateReportActions runs before and after the viewer zoom, so the buttons
        /// are current even when no viewer is set.
        /// </summary>
        private void RefreshZoomLevel()
        {
            toolStripButtonPageWidth.Checked = ZoomLevel == 1;
            toolStripButtonWholePage.Checked = ZoomLevel == 2;
            UpdateReportActions();

            if (_visibleViewer != null) // _visibleViewer may be null if Dispose has been called.
            {
                // The viewer's Zoom takes the same encoding: 1 is page width, 2 is whole page, any
                // other value is a percentage.
                _visibleViewer.Zoom(ZoomLevel);
                UpdateReportActions();
            }
        }

        /// <summary>
        /// When subreport click is off, the drill is marked handled. When it is on, zoom is
        /// reapplied shortly after, on a 10 ms timer, once the viewer has opened the subreport
        /// view.
        /// </summary>
        private void crystalReportViewer_DrillDownSubreport(object source, DrillSubreportEventArgs e)
        {
            e.Handled = !EnableSubReportClick;

            if (EnableSubReportClick)
            {
                timerSubReportDrillDown.Start();
            }
        }

        /// <summary>
        /// Also covers group drill-down, so the viewer never opens its own new view.
        /// </summary>
        private void crystalReportViewer_Drill(object source, DrillEventArgs e)
        {
            e.Handled = true; // Do not let the report viewer open new preview
        }

        /// <summary>
        /// Left and right clicks both arrive here. Right clicks are recognised by the flag set in
        /// contextMenuStripDummy_Opening, which the viewer raises before the click. Only field,
        /// text, line, blob and subreport objects with a hyperlink or text are acted on. Any other
        /// click clears the copy target.
        /// </summary>
        private void crystalReportViewer_ClickPage(object sender, PageMouseEventArgs e)
        {
            // For example, an object type not listed here, or a field with neither hyperlink nor
            // text, fails this test and clears the copy target.
            if (e == null ||
                e.ObjectInfo == null ||
                !(e.ObjectInfo.ObjectType == ObjectType.BlobFieldObject ||
                e.ObjectInfo.ObjectType == ObjectType.FieldObject ||
                e.ObjectInfo.ObjectType == ObjectType.LineObject ||
                e.ObjectInfo.ObjectType == ObjectType.SubreportObject ||
                e.ObjectInfo.ObjectType == ObjectType.TextObject) ||
                string.IsNullOrEmpty(e.ObjectInfo.Hyperlink) && string.IsNullOrEmpty(e.ObjectInfo.Text))
            {
                ResetCopyButton();
                return;
            }

            // Right mouse button
            if (_rightClickOccurred)
            {
                _rightClickOccurred = false;

                // Both menu items get the object. contextMenuStripReportViewer_Opening then
                // decides which items are shown, or cancels the menu.
                copyToolStripMenuItem.Tag = e.ObjectInfo;
                followLinkMenuToolStripMenuItem.Tag = e.ObjectInfo;
                // Shown at the screen mouse position. The click is marked handled, so the viewer
                // does nothing more with it.
                contextMenuStripReportViewer.Show(Control.MousePosition);
                e.Handled = true;
                return;
            }

            // Left mouse button
            copyToolStripMenuItem.Tag = e.ObjectInfo;
            UpdateReportActions();

            // For a hyperlink this may load a new document before the click returns.
            FollowLink(e.ObjectInfo);
            // Subreport clicks are left unhandled, so the viewer still performs its own drill-down
            // into the subreport.
            e.Handled = e.ObjectInfo.ObjectType != ObjectType.SubreportObject;
        }

        /// <summary>
        /// Subreport objects only add a breadcrumb. The viewer's own drill-down shows the
        /// subreport. Hyperlinks are handed to the HyperLinkClick handler through AbortableTask,
        /// with a waiting form after WaitingFormTimeoutInSeconds. When the handler supplies
        /// NewReportDocument, it is loaded and the old document is kept in the trail.
        /// </summary>
        private void FollowLink(ObjectInfo objectInfo)
        {
            if (objectInfo.ObjectType == ObjectType.SubreportObject)
            {
                if (EnableSubReportClick)
                {
                    // Called directly rather than through ReportDocumentUpdated, because no
                    // document swap takes place. Its unsubscribe at the start is then a no-op, and
                    // the new entry's Tag is a view index.
                    ReportViewerControl_ReportDocumentUpdated1(this, new ObjectEventArgs(objectInfo));
                }
                return;
            }

            if (string.IsNullOrEmpty(objectInfo.Hyperlink))
            {
                return;
            }

            // Wait cursor
            UseWaitCursor = true;
            Cursor = Cursors.WaitCursor;

            // The args carry the current document, so the handler and later the first breadcrumb
            // know which report the link came from.
            _hyperLinkClickEventArgs = new HyperLinkClickEventArgs();
            _hyperLinkClickEventArgs.ReportDocument = ReportDocument;
            _hyperLinkClickEventArgs.ObjectName = objectInfo.Name;
            _hyperLinkClickEventArgs.ObjectType = objectInfo.ObjectType;
            _hyperLinkClickEventArgs.ObjectValue = objectInfo.Text;
            _hyperLinkClickEventArgs.HyperLinkValue = objectInfo.Hyperlink;

            // Update wait form with exit button on main form
            var hyperLinkClickWaitCursor = new AbortableTask
                                               {
                                                   WaitingFormOwner = ParentForm,
                                                   WaitingFormMessage =
                                                       Localization.GetText(Properties.Resources.ReportViewerControl_AbortableTaskMessage,
                                                                            "ReportViewerControl_AbortableTask_Message")
                                               };

            // DoAbortableWork returning true is taken as the work being abandoned, so any new
            // document is ignored. On the load path the wait cursor stays on until the timer tick
            // resets it.
            if (!hyperLinkClickWaitCursor.DoAbortableWork(RaiseHyperLinkEvent, WaitingFormTimeoutInSeconds) &&
                _hyperLinkClickEventArgs.NewReportDocument != null)
            {
                // Subscribe before UpdateReportDocument, because the tick that raises the event
                // may come right after.
                ReportDocumentUpdated += ReportViewerControl_ReportDocumentUpdated1;
                // The args travel as the timer Tag, so Updated1 reads the old document from
                // HyperLinkClickEventArgs.ReportDocument.
                UpdateReportDocument(_hyperLinkClickEventArgs.NewReportDocument, new ObjectEventArgs(_hyperLinkClickEventArgs));
                return;
            }

            // Reset wait cursor
            UseWaitCursor = false;
            Cursor = Cursors.Default;

            if (_reportViewerTabControl != null && _reportViewerTabControl.SelectedTab != null && _reportViewerTabControl.SelectedTab.Controls.Count > 0 &&
                _reportViewerTabControl.SelectedTab.Controls[0] is PageControl)
            {
                _reportViewerTabControl.SelectedTab.Controls[0].UseWaitCursor = false;
            }
        }

        private void RaiseHyperLinkEvent()
        {
            // Runs HyperLinkClick with the args stored by FollowLink, inside AbortableTask.
            OnHyperLinkClick(_hyperLinkClickEventArgs);
        }

        /// <summary>
        /// Builds the breadcrumb trail. On the first drill, the starting report gets a link. Each
        /// drill adds an arrow and a disabled link for the new view. Link Tags hold either a
        /// ReportDocument, which is disposed when the trail is cut back, or an int view index for
        /// subreports.
        /// </summary>
        private void ReportViewerControl_ReportDocumentUpdated1(object sender, ObjectEventArgs e)
        {
            // Unsubscribes first, so a later swap, e.g. one from the property setter, adds no
            // trail entry.
            ReportDocumentUpdated -= ReportViewerControl_ReportDocumentUpdated1;

            // The hyperlink path passes HyperLinkClickEventArgs and the subreport path passes
            // ObjectInfo; anything else adds nothing.
            if (e == null || !(e.Object is HyperLinkClickEventArgs) && !(e.Object is ObjectInfo))
            {
                return;
            }

            var hyperLinkClickEventArgs = e.Object as HyperLinkClickEventArgs;
            var subreportObjectInfo = e.Object as ObjectInfo;

            LinkLabel linkLabel;

            // For a hyperlink, ReportDocument already points to the new report when this runs. So
            // the first link takes the old one from the event args, and the trailing link takes
            // the current one.
            if (flowLayoutPanelTop.Controls.Count == 0)
            {
                linkLabel = new LinkLabel();
                linkLabel.AutoSize = true;
                linkLabel.LinkColor = SystemColors.ControlText;
                linkLabel.VisitedLinkColor = SystemColors.ControlText;
                linkLabel.ActiveLinkColor = Colors.DarkGrey;
                linkLabel.TextAlign = ContentAlignment.MiddleLeft;
                if (hyperLinkClickEventArgs != null)
                {
                    // An empty title falls back to the file name. The document goes into the Tag,
                    // so clicking this link can reload it.
                    linkLabel.Text = !string.IsNullOrEmpty(hyperLinkClickEventArgs.ReportDocument.SummaryInfo.ReportTitle)
                                         ? hyperLinkClickEventArgs.ReportDocument.SummaryInfo.ReportTitle
                                         : hyperLinkClickEventArgs.ReportDocument.FileName;
                    linkLabel.Tag = hyperLinkClickEventArgs.ReportDocument;
                }
                else if (subreportObjectInfo != null)
                {
                    // For a subreport no swap took place, so ReportDocument is still the main
                    // report.
                    linkLabel.Text = !string.IsNullOrEmpty(ReportDocument.SummaryInfo.ReportTitle)
                                         ? ReportDocument.SummaryInfo.ReportTitle
                                         : ReportDocument.FileName;
                    linkLabel.Tag = ReportDocument;
                }
                linkLabel.LinkClicked += LinkLabel_LinkClicked;
                _linkLabels.Add(linkLabel);

                flowLayoutPanelTop.Controls.Add(linkLabel);
            }
            else if (flowLayoutPanelTop.Controls[flowLayoutPanelTop.Controls.Count - 1].Tag is int) // Restart from document
            {
                // The last control is the subreport link and the one before it its arrow. Both are
                // removed, so the new arrow and link below take their place.
                flowLayoutPanelTop.Controls.RemoveAt(flowLayoutPanelTop.Controls.Count - 1);
                flowLayoutPanelTop.Controls.RemoveAt(flowLayoutPanelTop.Controls.Count - 1);
            }
            else
            {
                // Re-enables the previous last link so it can be clicked to go back. Only the
                // newest entry stays disabled.
                flowLayoutPanelTop.Controls[flowLayoutPanelTop.Controls.Count - 1].Enabled = true;
            }

            // Add arrow label
            var arrowLabel = new Label();
            arrowLabel.AutoSize = true;
            arrowLabel.Text = "->";
            arrowLabel.TextAlign = ContentAlignment.MiddleLeft;
            // The arrow is disabled, so it is drawn greyed like the current entry.
            arrowLabel.Enabled = false;
            _labels.Add(arrowLabel);

            flowLayoutPanelTop.Controls.Add(arrowLabel);

            // Add new report document link label
            linkLabel = new LinkLabel();
            linkLabel.AutoSize = true;
            linkLabel.LinkColor = SystemColors.ControlText;
            linkLabel.VisitedLinkColor = SystemColors.ControlText;
            linkLabel.ActiveLinkColor = Colors.DarkGrey;
            linkLabel.TextAlign = ContentAlignment.MiddleLeft;
            // The newest link is disabled because it is the entry being shown.
            linkLabel.Enabled = false;
            if (hyperLinkClickEventArgs != null)
            {
                // For a hyperlink this runs from the tick after the swap, so ReportDocument is
                // already the new document.
                linkLabel.Text = !string.IsNullOrEmpty(ReportDocument.SummaryInfo.ReportTitle)
                                     ? ReportDocument.SummaryInfo.ReportTitle
                                     : ReportDocument.FileName;
                linkLabel.Tag = ReportDocument;
            }
            else if (subreportObjectInfo != null)
            {
                linkLabel.Text = subreportObjectInfo.Text;
                // ViewCount + 1 is recorded as the view index for this subreport.
                // LinkLabel_LinkClicked assigns it to ActiveViewIndex.
                linkLabel.Tag = _visibleViewer.ViewCount + 1;
            }
            // Every link, first or trailing, goes through the same click handler and is recorded
            // in _linkLabels.
            linkLabel.LinkClicked += LinkLabel_LinkClicked;
            _linkLabels.Add(linkLabel);

            flowLayoutPanelTop.Controls.Add(linkLabel);
        }

        /// <summary>
        /// An int Tag switches the viewer's active view inside the same document. A ReportDocument
        /// Tag reloads that document through the double-buffered path and trims the trail once the
        /// swap is done.
        /// </summary>
        private void LinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Only left clicks on link labels act.
            if (e.Button != MouseButtons.Left || !(sender is LinkLabel))
            {
                return;
            }

            var linkLabel = (LinkLabel)sender;
            if (linkLabel.Tag == null)
            {
                return;
            }

            if (linkLabel.Tag is int) // Clicked on the view count showing the subreport
            {
                // Switching views needs no reload, so the trail is trimmed right away rather than
                // after a timer tick.
                _visibleViewer.ActiveViewIndex = (int)linkLabel.Tag;
                ReportViewerControl_ReportDocumentUpdated2(this, new ObjectEventArgs(linkLabel));
                return;
            }
            
            var reportDocument = (ReportDocument)linkLabel.Tag;
            // Subscribed before the reload, so the tick trims the trail back to the clicked link.
            ReportDocumentUpdated += ReportViewerControl_ReportDocumentUpdated2;
            UpdateReportDocument(reportDocument, new ObjectEventArgs(sender));
        }

        /// <summary>
        /// Removes every breadcrumb after the given link and disables that link as the new current
        /// entry. When the first link is given, the whole trail is removed, including that link,
        /// and the panel is hidden. Documents held by removed entries are emptied, closed and
        /// disposed. The clicked link's own document is kept, because it is the one now shown.
        /// </summary>
        private void ReportViewerControl_ReportDocumentUpdated2(object sender, ObjectEventArgs e)
        {
            ReportDocumentUpdated -= ReportViewerControl_ReportDocumentUpdated2;

            if (e == null || !(e.Object is LinkLabel))
            {
                return;
            }

            var linkLabel = (LinkLabel)e.Object;
            flowLayoutPanelTop.ScrollControlIntoView(linkLabel);

            // For example, with links A, arrow, B, arrow, C and B clicked, index is 2. B is kept
            // and disabled, the second arrow and C are removed, and C's document is disposed.
            var index = flowLayoutPanelTop.Controls.IndexOf(linkLabel);

            // The removal list is copied first because removing controls while indexing
            // flowLayoutPanelTop.Controls would shift the indices.
            var controlsToRemove = new List<Control>(flowLayoutPanelTop.Controls.Count - index);
            for (var i = index; i < flowLayoutPanelTop.Controls.Count; i++)
            {
                controlsToRemove.Add(flowLayoutPanelTop.Controls[i]);
            }

            if (index == 0)
            {
                flowLayoutPanelTop.Visible = false;
            }

            flowLayoutPanelTop.SuspendLayout();

            foreach (var control in controlsToRemove)
            {
                if (control != linkLabel && control.Tag is ReportDocument)
                {
                    var reportDocument = (ReportDocument)control.Tag;
                    // Clearing the data source may throw, and is ignored so that Close and Dispose
                    // still run.
                    try
                    {
                        reportDocument.SetDataSource((DataTable)null);
                    }
                    catch
                    {
                        // Do nothing
                    }
                    reportDocument.Close();
                    reportDocument.Dispose();
                    control.Tag = null;
                }

                // With index 0 every control is removed. Otherwise every control except the
                // clicked link is removed, and that link is disabled as the current entry.
                if (index == 0 || index > 0 && control != linkLabel)
                {
                    flowLayoutPanelTop.Controls.Remove(control);

                    if (control is LinkLabel)
                    {
                        ((LinkLabel)control).LinkClicked -= LinkLabel_LinkClicked;
                    }
                    control.Tag = null;
                    control.Dispose();
                }
                else
                {
                    control.Enabled = false;
                }
            }

            flowLayoutPanelTop.ResumeLayout();
        }

        /// <summary>
        /// Ctrl+C in the report area copies the object last clicked. It does nothing when no
        /// copyable object was remembered.
        /// </summary>
        private void TabControl_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.C)
            {
                toolStripButtonCopy_Click(toolStripButtonCopy, EventArgs.Empty);
            }
        }

        private void TabControl_LostFocus(object sender, EventArgs e)
        {
            // Leaving the report area forgets the copy target, which disables the Copy button.
            ResetCopyButton();
        }

        private void ResetCopyButton()
        {
            // Used when focus leaves the report area or a click hits nothing copyable.
            copyToolStripMenuItem.Tag = null;
            UpdateReportActions();
        }

        /// <summary>
        /// Sizes the breadcrumb panel to one row: the first control's height plus margins plus one
        /// pixel, and the scroll bar height when it shows. With no controls the height is 0 and the
        /// panel hides itself.
        /// </summary>
        private void flowLayoutPanelTop_Layout(object sender, LayoutEventArgs e)
        {
            SuspendLayout();

            var height = 0;
            if (flowLayoutPanelTop.Controls.Count > 0)
            {
                // For example, a 16-pixel link with the zero margin set in InitializeComponent
                // gives 17; a visible horizontal scroll bar adds the system scroll bar height.
                height = flowLayoutPanelTop.Controls[0].Height + flowLayoutPanelTop.Margin.Vertical + 1; // +1 forbottom panel
            }

            if (flowLayoutPanelTop.HorizontalScroll.Visible)
            {
                height += SystemInformation.HorizontalScrollBarHeight;
            }

            // ClientSize is changed only when it differs, since setting it can start another
            // layout pass.
            if (flowLayoutPanelTop.ClientSize.Height != height)
            {
                flowLayoutPanelTop.ClientSize = new Size(flowLayoutPanelTop.ClientSize.Width, height);
            }

            flowLayoutPanelTop.Visible = height > 0;

            ResumeLayout();
        }

        private void flowLayoutPanelTop_ControlAdded(object sender, ControlEventArgs e)
        {
            // Contents do not wrap, so the trail is a single row, and the newest entry is scrolled
            // into view.
            flowLayoutPanelTop.ScrollControlIntoView(e.Control);
        }

        /// <summary>
        /// This dummy menu is attached to both viewers only to detect right clicks. Opening is
        /// always cancelled, so it is never shown. The flag makes the next ClickPage show
        /// contextMenuStripReportViewer instead.
        /// </summary>
        private void contextMenuStripDummy_Opening(object sender, CancelEventArgs e)
        {
            _rightClickOccurred = true;
            e.Cancel = true;
        }

        /// <summary>
        /// Follow Link needs a hyperlink. Copy needs text and a non-subreport object. If neither
        /// applies, opening is cancelled.
        /// </summary>
        private void contextMenuStripReportViewer_Opening(object sender, CancelEventArgs e)
        {
            ObjectInfo objectInfo = null;
            if (followLinkMenuToolStripMenuItem.Tag is ObjectInfo)
            {
                objectInfo = (ObjectInfo)followLinkMenuToolStripMenuItem.Tag;
            }

            var followLinkVisible = objectInfo != null && !string.IsNullOrEmpty(objectInfo.Hyperlink);
            followLinkMenuToolStripMenuItem.Visible = followLinkVisible;

            var copyVisible = objectInfo != null && objectInfo.ObjectType != ObjectType.SubreportObject && !string.IsNullOrEmpty(objectInfo.Text);
            copyToolStripMenuItem.Visible = copyVisible;

            e.Cancel = !followLinkVisible && !copyVisible;
        }

        private void followLinkMenuToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (!(followLinkMenuToolStripMenuItem.Tag is ObjectInfo))
            {
                return;
            }
            // Menu path to FollowLink for the object remembered on the right click.
            var objectInfo = (ObjectInfo)followLinkMenuToolStripMenuItem.Tag;
            if (string.IsNullOrEmpty(objectInfo.Hyperlink))
            {
                return;
            }
            FollowLink(objectInfo);
        }

        private void copyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (!(copyToolStripMenuItem.Tag is ObjectInfo))
            {
                return;
            }
            var objectInfo = (ObjectInfo)copyToolStripMenuItem.Tag;
            if (string.IsNullOrEmpty(objectInfo.Text))
            {
                return;
            }

            // The wait cursor is held for about 100 ms, so the copy gives visible feedback.
            var initialCursor = Cursor;
            Cursor = Cursors.WaitCursor;

            // The empty-text check above is needed, because Clipboard.SetText rejects null or
            // empty text.
            Clipboard.SetText(objectInfo.Text);
            Thread.Sleep(100);

            Cursor = initialCursor;
        }

        private void toolStripButtonCopy_Click(object sender, EventArgs e)
        {
            // The Copy button and Ctrl+C both go through the menu item's handler, so the Tag on
            // copyToolStripMenuItem is the single copy target.
            copyToolStripMenuItem_Click(copyToolStripMenuItem, EventArgs.Empty);
        }

        private void toolStripButtonEmail_Click(object sender, EventArgs e)
        {
            // With no subscriber the click does nothing.
            if (this.EMailClick != null)
            {
                OnEMailClick(e);
            }
        }

        private void crystalReportViewer_ViewZoom(object source, ZoomEventArgs e)
        {
            e.Handled = false;
        }

        private void crystalReportViewer_Error(object source, ExceptionEventArgs e)
        {
            // Every viewer error is marked handled, and nothing else is done with it here.
            e.Handled = true;
        }

        /// <summary>
        /// The IsDisposed check makes a second call return at once. Event links to the documents,
        /// tab control and labels are removed before the viewers and images are disposed. Both
        /// viewers' ReportSource is set to null before their controls are disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (IsDisposed)
            {
                return;
            }

            if (disposing)
            {
                // The static event is removed first; otherwise Application would keep a reference
                // to this control and call it after disposal.
                Application.ThreadException -= CrystalReport_UIThreadException;

                if (ReportDocument != null)
                {
                    ReportDocument.Disposed -= ReportDocument_Disposed;
                }

                if (_reportViewerTabControl != null)
                {
                    _reportViewerTabControl.KeyDown -= TabControl_KeyDown;
                    _reportViewerTabControl.LostFocus -= TabControl_LostFocus;
                }

                _reportViewerTabControl = null;
                copyToolStripMenuItem.Tag = null;
                followLinkMenuToolStripMenuItem.Tag = null;

                foreach (Control control in _visibleViewer.Controls)
                {
                    if (control is ProgressButton)
                    {
                        control.Paint -= CrystalProgressButton_Paint;
                    }
                }

                // Removes any breadcrumb handler still waiting for a tick.
                ReportDocumentUpdated -= ReportViewerControl_ReportDocumentUpdated1;
                ReportDocumentUpdated -= ReportViewerControl_ReportDocumentUpdated2;

                if (_linkLabels.Count > 0)
                {
                    foreach (var linkLabel in _linkLabels)
                    {
                        linkLabel.LinkClicked -= LinkLabel_LinkClicked;
                        linkLabel.Dispose();
                    }
                    _linkLabels.Clear();
                }

                if (_labels.Count > 0)
                {
                    foreach (var label in _labels)
                    {
                        label.Dispose();
                    }
                    _labels.Clear();
                }

                // Each viewer is checked separately, as the setter also does, since either may
                // already be disposed.
                if (!crystalReportViewer.IsDisposed)
                {
                    crystalReportViewer.ReportSource = null;
                    CrystalReportControlsHelper.DisposeControlsRecursively(crystalReportViewer, true);
                }

                if (!crystalReportViewerBis.IsDisposed)
                {
                    crystalReportViewerBis.ReportSource = null;
                    CrystalReportControlsHelper.DisposeControlsRecursively(crystalReportViewerBis, true);
                }

                CrystalReportControlsHelper.DisposeControlsRecursively(this, false);

                // Each image is null when LoadImages never ran, e.g. in design mode.
                if (_imagePrint32 != null)
                {
                    _imagePrint32.Dispose();
                }
                if (_imagePrintSetting32 != null)
                {
                    _imagePrintSetting32.Dispose();
                }
                if (_imageExport32 != null)
                {
                    _imageExport32.Dispose();
                }
                if (_imageZoomIn32 != null)
                {
                    _imageZoomIn32.Dispose();
                }
                if (_imageZoomOut32 != null)
                {
                    _imageZoomOut32.Dispose();
                }
                if (_imageFitWholePage32 != null)
                {
                    _imageFitWholePage32.Dispose();
                }
                if (_imageFitPageWidth32 != null)
                {
                    _imageFitPageWidth32.Dispose();
                }
                if (_imageCopy32 != null)
                {
                    _imageCopy32.Dispose();
                }
                if (_imageNavigateFirst32 != null)
                {
                    _imageNavigateFirst32.Dispose();
                }
                if (_imageNavigatePrevious32 != null)
                {
                    _imageNavigatePrevious32.Dispose();
                }
                if (_imageNavigateNext32 != null)
                {
                    _imageNavigateNext32.Dispose();
                }
                if (_imageNavigateLast32 != null)
                {
                    _imageNavigateLast32.Dispose();
                }
                if (_imageEMail32 != null)
                {
                    _imageEMail32.Dispose();
                }
                // components owns both timers and both context menus.
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        private IContainer components;
        private Panel panelReportViewer;
        /// <summary>
        /// crystalReportViewer and crystalReportViewerBis are configured identically in
        /// InitializeComponent, with the same event handlers, so either one can be the visible
        /// viewer.
        /// </summary>
        private CrystalReportViewer crystalReportViewer;
        private Panel panelToolStripReport;
        private ToolStrip toolStripReportActions;
        private ToolStripSplitButton toolStripSplitButtonPrint;
        private ToolStripMenuItem toolStripMenuItemPrint;
        private ToolStripMenuItem toolStripMenuItemPrintSettings;
        private ToolStripButton toolStripButtonExport;
        private ToolStripButton toolStripButtonPageWidth;
        private ToolStripSplitButton toolStripSplitButtonZoom;
        private ToolStripMenuItem toolStripMenuItemZoomIn;
        private ToolStripMenuItem toolStripMenuItemZoomOut;
        private ToolStripButton toolStripButtonWholePage;
        private ContextMenuStrip contextMenuStripReportViewer;
        private ToolStripLabel toolStripLabelSeparator1;
        private ToolStripLabel toolStripLabelSeparator2;
        private ToolStripLabel toolStripLabelSeparator3;
        private ToolStripButton toolStripButtonCopy;
        private ToolStripButton toolStripButtonEmail;
        private ToolStripMenuItem followLinkMenuToolStripMenuItem;
        private FlowLayoutPanel flowLayoutPanelTop;
        /// <summary>
        /// Assigned to both viewers; its single item is never shown.
        /// </summary>
        private ContextMenuStrip contextMenuStripDummy;
        private ToolStripMenuItem dummyToolStripMenuItem;
        private ToolStripMenuItem copyToolStripMenuItem;
        private CrystalReportViewer crystalReportViewerBis;
        /// <summary>
        /// A Windows Forms timer ticks on the UI thread, so the swap runs on the thread that owns
        /// the controls.
        /// </summary>
        private System.Windows.Forms.Timer timerUpdateReportDocument;
        private System.Windows.Forms.Timer timerSubReportDrillDown;
        private Panel panelNavigation;
        private ToolStrip toolStripNavigation;
        private ToolStripButton toolStripButtonFirst;
        private ToolStripButton toolStripButtonPrevious;
        private ToolStripLabel toolStripLabelPageNumber;
        private ToolStripButton toolStripButtonNext;
        private ToolStripButton toolStripButtonLast;

        /// <summary>
        /// Both viewers have their own toolbar, status bar and tool panel turned off, and each is
        /// placed at (-5, -26) at 661 by 351 inside the 653 by 320 panel. Both wire ViewZoom,
        /// ClickPage, Drill, DrillDownSubreport and Error to the same handlers. The swap timer
        /// ticks every 500 ms and the drill timer every 10 ms. The breadcrumb panel starts hidden,
        /// bold and non-wrapping.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ReportViewerControl));
            this.panelReportViewer = new Panel();
            this.crystalReportViewer = new CrystalReportViewer();
            this.contextMenuStripDummy = new ContextMenuStrip(this.components);
            this.dummyToolStripMenuItem = new ToolStripMenuItem();
            this.crystalReportViewerBis = new CrystalReportViewer();
            this.contextMenuStripReportViewer = new ContextMenuStrip(this.components);
            this.followLinkMenuToolStripMenuItem = new ToolStripMenuItem();
            this.copyToolStripMenuItem = new ToolStripMenuItem();
            this.panelToolStripReport = new Panel();
            this.toolStripReportActions = new ToolStrip();
            this.toolStripSplitButtonPrint = new ToolStripSplitButton();
            this.toolStripMenuItemPrint = new ToolStripMenuItem();
            this.toolStripMenuItemPrintSettings = new ToolStripMenuItem();
            this.toolStripButtonExport = new ToolStripButton();
            this.toolStripLabelSeparator1 = new ToolStripLabel();
            this.toolStripSplitButtonZoom = new ToolStripSplitButton();
            this.toolStripMenuItemZoomIn = new ToolStripMenuItem();
            this.toolStripMenuItemZoomOut = new ToolStripMenuItem();
            this.toolStripButtonPageWidth = new ToolStripButton();
            this.toolStripButtonWholePage = new ToolStripButton();
            this.toolStripLabelSeparator2 = new ToolStripLabel();
            this.toolStripLabelSeparator3 = new ToolStripLabel();
            this.toolStripButtonCopy = new ToolStripButton();
            this.toolStripButtonEmail = new ToolStripButton();
            this.flowLayoutPanelTop = new FlowLayoutPanel();
            this.timerUpdateReportDocument = new System.Windows.Forms.Timer(this.components);
            this.timerSubReportDrillDown = new System.Windows.Forms.Timer(this.components);
            this.panelNavigation = new Panel();
            this.toolStripNavigation = new ToolStrip();
            this.toolStripButtonFirst = new ToolStripButton();
            this.toolStripButtonPrevious = new ToolStripButton();
            this.toolStripLabelPageNumber = new ToolStripLabel();
            this.toolStripButtonNext = new ToolStripButton();
            this.toolStripButtonLast = new ToolStripButton();
            this.panelReportViewer.SuspendLayout();
            this.contextMenuStripDummy.SuspendLayout();
            this.contextMenuStripReportViewer.SuspendLayout();
            this.panelToolStripReport.SuspendLayout();
            this.toolStripReportActions.SuspendLayout();
            this.panelNavigation.SuspendLayout();
            this.toolStripNavigation.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelReportViewer
            // 
            this.panelReportViewer.Controls.Add(this.crystalReportViewer);
            this.panelReportViewer.Controls.Add(this.crystalReportViewerBis);
            this.panelReportViewer.Dock = DockStyle.Fill;
            this.panelReportViewer.Location = new Point(0, 46);
            this.panelReportViewer.Name = "panelReportViewer";
            this.panelReportViewer.Size = new Size(653, 320);
            this.panelReportViewer.TabIndex = 1;
            // 
            // crystalReportViewer
            // 
            this.crystalReportViewer.ActiveViewIndex = -1;
            this.crystalReportViewer.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.crystalReportViewer.BorderStyle = BorderStyle.FixedSingle;
            this.crystalReportViewer.ContextMenuStrip = this.contextMenuStripDummy;
            this.crystalReportViewer.Cursor = Cursors.Default;
            this.crystalReportViewer.DisplayStatusBar = false;
            this.crystalReportViewer.DisplayToolbar = false;
            this.crystalReportViewer.EnableDrillDown = false;
            this.crystalReportViewer.EnableRefresh = false;
            this.crystalReportViewer.EnableToolTips = false;
            this.crystalReportViewer.Location = new Point(-5, -26);
            this.crystalReportViewer.Name = "crystalReportViewer";
            this.crystalReportViewer.ReuseParameterValuesOnRefresh = true;
            this.crystalReportViewer.SelectionFormula = "";
            this.crystalReportViewer.ShowCloseButton = false;
            this.crystalReportViewer.ShowExportButton = false;
            this.crystalReportViewer.ShowGotoPageButton = false;
            this.crystalReportViewer.ShowGroupTreeButton = false;
            this.crystalReportViewer.ShowPageNavigateButtons = false;
            this.crystalReportViewer.ShowParameterPanelButton = false;
            this.crystalReportViewer.ShowPrintButton = false;
            this.crystalReportViewer.ShowRefreshButton = false;
            this.crystalReportViewer.ShowTextSearchButton = false;
            this.crystalReportViewer.ShowZoomButton = false;
            this.crystalReportViewer.Size = new Size(661, 351);
            this.crystalReportViewer.TabIndex = 0;
            this.crystalReportViewer.ToolPanelView = ToolPanelViewType.None;
            this.crystalReportViewer.ViewTimeSelectionFormula = "";
            this.crystalReportViewer.ViewZoom += new ZoomEventHandler(this.crystalReportViewer_ViewZoom);
            this.crystalReportViewer.ClickPage += new PageMouseEventHandler(this.crystalReportViewer_ClickPage);
            this.crystalReportViewer.Drill += new DrillEventHandler(this.crystalReportViewer_Drill);
            this.crystalReportViewer.DrillDownSubreport += new DrillSubreportEventHandler(this.crystalReportViewer_DrillDownSubreport);
            this.crystalReportViewer.Error += new ExceptionEventHandler(this.crystalReportViewer_Error);
            // 
            // contextMenuStripDummy
            // 
            this.contextMenuStripDummy.Items.AddRange(new ToolStripItem[] {
            this.dummyToolStripMenuItem});
            this.contextMenuStripDummy.Name = "contextMenuStripReportViewer";
            this.contextMenuStripDummy.Size = new Size(147, 26);
            this.contextMenuStripDummy.Opening += new CancelEventHandler(this.contextMenuStripDummy_Opening);
            // 
            // dummyToolStripMenuItem
            // 
            this.dummyToolStripMenuItem.Name = "dummyToolStripMenuItem";
            this.dummyToolStripMenuItem.Size = new Size(146, 22);
            this.dummyToolStripMenuItem.Text = "DummyMenu";
            // 
            // crystalReportViewerBis
            // 
            this.crystalReportViewerBis.ActiveViewIndex = -1;
            this.crystalReportViewerBis.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.crystalReportViewerBis.BorderStyle = BorderStyle.FixedSingle;
            this.crystalReportViewerBis.ContextMenuStrip = this.contextMenuStripDummy;
            this.crystalReportViewerBis.Cursor = Cursors.Default;
            this.crystalReportViewerBis.DisplayStatusBar = false;
            this.crystalReportViewerBis.DisplayToolbar = false;
            this.crystalReportViewerBis.EnableDrillDown = false;
            this.crystalReportViewerBis.EnableRefresh = false;
            this.crystalReportViewerBis.EnableToolTips = false;
            this.crystalReportViewerBis.Location = new Point(-5, -26);
            this.crystalReportViewerBis.Name = "crystalReportViewerBis";
            this.crystalReportViewerBis.ReuseParameterValuesOnRefresh = true;
            this.crystalReportViewerBis.SelectionFormula = "";
            this.crystalReportViewerBis.ShowCloseButton = false;
            this.crystalReportViewerBis.ShowExportButton = false;
            this.crystalReportViewerBis.ShowGotoPageButton = false;
            this.crystalReportViewerBis.ShowGroupTreeButton = false;
            this.crystalReportViewerBis.ShowPageNavigateButtons = false;
            this.crystalReportViewerBis.ShowParameterPanelButton = false;
            this.crystalReportViewerBis.ShowPrintButton = false;
            this.crystalReportViewerBis.ShowRefreshButton = false;
            this.crystalReportViewerBis.ShowTextSearchButton = false;
            this.crystalReportViewerBis.ShowZoomButton = false;
            this.crystalReportViewerBis.Size = new Size(661, 351);
            this.crystalReportViewerBis.TabIndex = 1;
            this.crystalReportViewerBis.ToolPanelView = ToolPanelViewType.None;
            this.crystalReportViewerBis.ViewTimeSelectionFormula = "";
            this.crystalReportViewerBis.ViewZoom += new ZoomEventHandler(this.crystalReportViewer_ViewZoom);
            this.crystalReportViewerBis.ClickPage += new PageMouseEventHandler(this.crystalReportViewer_ClickPage);
            this.crystalReportViewerBis.Drill += new DrillEventHandler(this.crystalReportViewer_Drill);
            this.crystalReportViewerBis.DrillDownSubreport += new DrillSubreportEventHandler(this.crystalReportViewer_DrillDownSubreport);
            this.crystalReportViewerBis.Error += new ExceptionEventHandler(this.crystalReportViewer_Error);
            // 
            // contextMenuStripReportViewer
            // 
            this.contextMenuStripReportViewer.Items.AddRange(new ToolStripItem[] {
            this.followLinkMenuToolStripMenuItem,
            this.copyToolStripMenuItem});
            this.contextMenuStripReportViewer.Name = "contextMenuStripReportViewer";
            this.contextMenuStripReportViewer.Size = new Size(168, 48);
            this.contextMenuStripReportViewer.Opening += new CancelEventHandler(this.contextMenuStripReportViewer_Opening);
            // 
            // followLinkMenuToolStripMenuItem
            // 
            this.followLinkMenuToolStripMenuItem.Name = "followLinkMenuToolStripMenuItem";
            this.followLinkMenuToolStripMenuItem.Size = new Size(167, 22);
            this.followLinkMenuToolStripMenuItem.Text = "&Follow Link";
            this.followLinkMenuToolStripMenuItem.Click += new EventHandler(this.followLinkMenuToolStripMenuItem_Click);
            // 
            // copyToolStripMenuItem
            // 
            this.copyToolStripMenuItem.Name = "copyToolStripMenuItem";
            this.copyToolStripMenuItem.Size = new Size(167, 22);
            this.copyToolStripMenuItem.Text = "&Copy (CTRL + C)";
            this.copyToolStripMenuItem.Click += new EventHandler(this.copyToolStripMenuItem_Click);
            // 
            // panelToolStripReport
            // 
            this.panelToolStripReport.Controls.Add(this.toolStripReportActions);
            this.panelToolStripReport.Dock = DockStyle.Right;
            this.panelToolStripReport.Location = new Point(653, 46);
            this.panelToolStripReport.Name = "panelToolStripReport";
            this.panelToolStripReport.Size = new Size(55, 363);
            this.panelToolStripReport.TabIndex = 2;
            // 
            // toolStripReportActions
            // 
            this.toolStripReportActions.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            this.toolStripReportActions.AutoSize = false;
            this.toolStripReportActions.BackColor = Color.Transparent;
            this.toolStripReportActions.Dock = DockStyle.None;
            this.toolStripReportActions.GripStyle = ToolStripGripStyle.Hidden;
            this.toolStripReportActions.Items.AddRange(new ToolStripItem[] {
            this.toolStripSplitButtonPrint,
            this.toolStripButtonExport,
            this.toolStripLabelSeparator1,
            this.toolStripSplitButtonZoom,
            this.toolStripButtonPageWidth,
            this.toolStripButtonWholePage,
            this.toolStripLabelSeparator2,
            this.toolStripButtonCopy,
            this.toolStripLabelSeparator3,
            this.toolStripButtonEmail});
            this.toolStripReportActions.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
            this.toolStripReportActions.Location = new Point(0, 0);
            this.toolStripReportActions.Name = "toolStripReportActions";
            this.toolStripReportActions.RenderMode = ToolStripRenderMode.System;
            this.toolStripReportActions.Size = new Size(50, 380);
            this.toolStripReportActions.TabIndex = 0;
            // 
            // toolStripSplitButtonPrint
            // 
            this.toolStripSplitButtonPrint.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripSplitButtonPrint.DropDownItems.AddRange(new ToolStripItem[] {
            this.toolStripMenuItemPrint,
            this.toolStripMenuItemPrintSettings});
            this.toolStripSplitButtonPrint.Image = ((Image)(resources.GetObject("toolStripSplitButtonPrint.Image")));
            this.toolStripSplitButtonPrint.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripSplitButtonPrint.ImageTransparentColor = Color.Magenta;
            this.toolStripSplitButtonPrint.Name = "toolStripSplitButtonPrint";
            this.toolStripSplitButtonPrint.Size = new Size(48, 36);
            this.toolStripSplitButtonPrint.ToolTipText = "Printing";
            this.toolStripSplitButtonPrint.ButtonClick += new EventHandler(this.toolStripSplitButtonPrint_ButtonClick);
            // 
            // toolStripMenuItemPrint
            // 
            this.toolStripMenuItemPrint.BackColor = Color.Transparent;
            this.toolStripMenuItemPrint.Image = ((Image)(resources.GetObject("toolStripMenuItemPrint.Image")));
            this.toolStripMenuItemPrint.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripMenuItemPrint.Name = "toolStripMenuItemPrint";
            this.toolStripMenuItemPrint.Size = new Size(190, 38);
            this.toolStripMenuItemPrint.Text = "Print";
            this.toolStripMenuItemPrint.Click += new EventHandler(this.toolStripMenuItemPrint_Click);
            // 
            // toolStripMenuItemPrintSettings
            // 
            this.toolStripMenuItemPrintSettings.BackColor = Color.Transparent;
            this.toolStripMenuItemPrintSettings.Image = ((Image)(resources.GetObject("toolStripMenuItemPrintSettings.Image")));
            this.toolStripMenuItemPrintSettings.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripMenuItemPrintSettings.Name = "toolStripMenuItemPrintSettings";
            this.toolStripMenuItemPrintSettings.Size = new Size(190, 38);
            this.toolStripMenuItemPrintSettings.Text = "Print With Settings";
            this.toolStripMenuItemPrintSettings.Click += new EventHandler(this.toolStripMenuItemPrintSettings_Click);
            // 
            // toolStripButtonExport
            // 
            this.toolStripButtonExport.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonExport.Image = ((Image)(resources.GetObject("toolStripButtonExport.Image")));
            this.toolStripButtonExport.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonExport.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonExport.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonExport.Name = "toolStripButtonExport";
            this.toolStripButtonExport.Size = new Size(48, 36);
            this.toolStripButtonExport.ToolTipText = "Export";
            this.toolStripButtonExport.Click += new EventHandler(this.toolStripButtonExport_Click);
            // 
            // toolStripLabelSeparator1
            // 
            this.toolStripLabelSeparator1.AutoSize = false;
            this.toolStripLabelSeparator1.Name = "toolStripLabelSeparator1";
            this.toolStripLabelSeparator1.Size = new Size(48, 20);
            // 
            // toolStripSplitButtonZoom
            // 
            this.toolStripSplitButtonZoom.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripSplitButtonZoom.DropDownItems.AddRange(new ToolStripItem[] {
            this.toolStripMenuItemZoomIn,
            this.toolStripMenuItemZoomOut});
            this.toolStripSplitButtonZoom.Image = ((Image)(resources.GetObject("toolStripSplitButtonZoom.Image")));
            this.toolStripSplitButtonZoom.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripSplitButtonZoom.ImageTransparentColor = Color.White;
            this.toolStripSplitButtonZoom.Name = "toolStripSplitButtonZoom";
            this.toolStripSplitButtonZoom.Size = new Size(48, 36);
            this.toolStripSplitButtonZoom.ButtonClick += new EventHandler(this.toolStripSplitButtonZoom_ButtonClick);
            // 
            // toolStripMenuItemZoomIn
            // 
            this.toolStripMenuItemZoomIn.BackColor = Color.Transparent;
            this.toolStripMenuItemZoomIn.Image = ((Image)(resources.GetObject("toolStripMenuItemZoomIn.Image")));
            this.toolStripMenuItemZoomIn.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripMenuItemZoomIn.Name = "toolStripMenuItemZoomIn";
            this.toolStripMenuItemZoomIn.Size = new Size(148, 38);
            this.toolStripMenuItemZoomIn.Text = "Zoom In";
            this.toolStripMenuItemZoomIn.Click += new EventHandler(this.toolStripMenuItemZoomIn_Click);
            // 
            // toolStripMenuItemZoomOut
            // 
            this.toolStripMenuItemZoomOut.BackColor = Color.Transparent;
            this.toolStripMenuItemZoomOut.Image = ((Image)(resources.GetObject("toolStripMenuItemZoomOut.Image")));
            this.toolStripMenuItemZoomOut.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripMenuItemZoomOut.Name = "toolStripMenuItemZoomOut";
            this.toolStripMenuItemZoomOut.Size = new Size(148, 38);
            this.toolStripMenuItemZoomOut.Text = "Zoom Out";
            this.toolStripMenuItemZoomOut.Click += new EventHandler(this.toolStripMenuItemZoomOut_Click);
            // 
            // toolStripButtonPageWidth
            // 
            this.toolStripButtonPageWidth.Checked = true;
            this.toolStripButtonPageWidth.CheckOnClick = true;
            this.toolStripButtonPageWidth.CheckState = CheckState.Checked;
            this.toolStripButtonPageWidth.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonPageWidth.Image = ((Image)(resources.GetObject("toolStripButtonPageWidth.Image")));
            this.toolStripButtonPageWidth.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonPageWidth.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonPageWidth.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonPageWidth.Name = "toolStripButtonPageWidth";
            this.toolStripButtonPageWidth.Size = new Size(48, 36);
            this.toolStripButtonPageWidth.ToolTipText = "Fit to Page Width";
            this.toolStripButtonPageWidth.Click += new EventHandler(this.toolStripButtonPageWidth_Click);
            // 
            // toolStripButtonWholePage
            // 
            this.toolStripButtonWholePage.CheckOnClick = true;
            this.toolStripButtonWholePage.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonWholePage.Image = ((Image)(resources.GetObject("toolStripButtonWholePage.Image")));
            this.toolStripButtonWholePage.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonWholePage.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonWholePage.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonWholePage.Name = "toolStripButtonWholePage";
            this.toolStripButtonWholePage.Size = new Size(48, 36);
            this.toolStripButtonWholePage.ToolTipText = "Fit to Whole Page";
            this.toolStripButtonWholePage.Click += new EventHandler(this.toolStripButtonWholePage_Click);
            // 
            // toolStripLabelSeparator2
            // 
            this.toolStripLabelSeparator2.AutoSize = false;
            this.toolStripLabelSeparator2.Name = "toolStripLabelSeparator2";
            this.toolStripLabelSeparator2.Size = new Size(48, 20);
            // 
            // toolStripLabelSeparator3
            // 
            this.toolStripLabelSeparator3.AutoSize = false;
            this.toolStripLabelSeparator3.Name = "toolStripLabelSeparator3";
            this.toolStripLabelSeparator3.Size = new Size(48, 20);
            // 
            // toolStripButtonCopy
            // 
            this.toolStripButtonCopy.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonCopy.Image = ((Image)(resources.GetObject("toolStripButtonCopy.Image")));
            this.toolStripButtonCopy.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonCopy.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonCopy.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonCopy.Name = "toolStripButtonCopy";
            this.toolStripButtonCopy.Size = new Size(48, 36);
            this.toolStripButtonCopy.ToolTipText = "Copy (CTRL + C)";
            this.toolStripButtonCopy.Click += new EventHandler(this.toolStripButtonCopy_Click);
            // 
            // toolStripButtonEmail
            // 
            this.toolStripButtonEmail.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonEmail.Image = ((Image)(resources.GetObject("toolStripButtonEMail.Image")));
            this.toolStripButtonEmail.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonEmail.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonEmail.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonEmail.Name = "toolStripButtonEMail";
            this.toolStripButtonEmail.Size = new Size(48, 36);
            this.toolStripButtonEmail.ToolTipText = "Send report by email";
            this.toolStripButtonEmail.Click += new EventHandler(this.toolStripButtonEmail_Click);
            // 
            // flowLayoutPanelTop
            // 
            this.flowLayoutPanelTop.AutoScroll = true;
            this.flowLayoutPanelTop.Dock = DockStyle.Top;
            this.flowLayoutPanelTop.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.flowLayoutPanelTop.Location = new Point(0, 0);
            this.flowLayoutPanelTop.Margin = new Padding(0);
            this.flowLayoutPanelTop.Name = "flowLayoutPanelTop";
            this.flowLayoutPanelTop.Size = new Size(708, 46);
            this.flowLayoutPanelTop.TabIndex = 0;
            this.flowLayoutPanelTop.Visible = false;
            this.flowLayoutPanelTop.WrapContents = false;
            this.flowLayoutPanelTop.ControlAdded += new ControlEventHandler(this.flowLayoutPanelTop_ControlAdded);
            this.flowLayoutPanelTop.Layout += new LayoutEventHandler(this.flowLayoutPanelTop_Layout);
            // 
            // timerUpdateReportDocument
            // 
            this.timerUpdateReportDocument.Interval = 500;
            this.timerUpdateReportDocument.Tick += new EventHandler(this.timerUpdateReportDocument_Tick);
            // 
            // timerSubReportDrillDown
            // 
            this.timerSubReportDrillDown.Interval = 10;
            this.timerSubReportDrillDown.Tick += new EventHandler(this.timerSubReportDrillDown_Tick);
            // 
            // panelNavigation
            // 
            this.panelNavigation.Controls.Add(this.toolStripNavigation);
            this.panelNavigation.Dock = DockStyle.Bottom;
            this.panelNavigation.Location = new Point(0, 366);
            this.panelNavigation.Name = "panelNavigation";
            this.panelNavigation.Size = new Size(653, 43);
            this.panelNavigation.TabIndex = 4;
            this.panelNavigation.Visible = false;
            // 
            // toolStripNavigation
            // 
            this.toolStripNavigation.Anchor = AnchorStyles.Top;
            this.toolStripNavigation.BackColor = Color.Transparent;
            this.toolStripNavigation.Dock = DockStyle.None;
            this.toolStripNavigation.GripStyle = ToolStripGripStyle.Hidden;
            this.toolStripNavigation.Items.AddRange(new ToolStripItem[] {
            this.toolStripButtonFirst,
            this.toolStripButtonPrevious,
            this.toolStripLabelPageNumber,
            this.toolStripButtonNext,
            this.toolStripButtonLast});
            this.toolStripNavigation.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.toolStripNavigation.Location = new Point(214, 1);
            this.toolStripNavigation.Name = "toolStripNavigation";
            this.toolStripNavigation.RenderMode = ToolStripRenderMode.System;
            this.toolStripNavigation.Size = new Size(194, 39);
            this.toolStripNavigation.TabIndex = 1;
            // 
            // toolStripButtonFirst
            // 
            this.toolStripButtonFirst.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonFirst.Image = ((Image)(resources.GetObject("toolStripButtonFirst.Image")));
            this.toolStripButtonFirst.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonFirst.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonFirst.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonFirst.Name = "toolStripButtonFirst";
            this.toolStripButtonFirst.Size = new Size(36, 36);
            this.toolStripButtonFirst.ToolTipText = "Export";
            this.toolStripButtonFirst.Click += new EventHandler(this.toolStripButtonFirst_Click);
            // 
            // toolStripButtonPrevious
            // 
            this.toolStripButtonPrevious.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonPrevious.Image = ((Image)(resources.GetObject("toolStripButtonPrevious.Image")));
            this.toolStripButtonPrevious.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonPrevious.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonPrevious.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonPrevious.Name = "toolStripButtonPrevious";
            this.toolStripButtonPrevious.Size = new Size(36, 36);
            this.toolStripButtonPrevious.ToolTipText = "Export";
            this.toolStripButtonPrevious.Click += new EventHandler(this.toolStripButtonPrevious_Click);
            // 
            // toolStripLabelPageNumber
            // 
            this.toolStripLabelPageNumber.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.toolStripLabelPageNumber.Name = "toolStripLabelPageNumber";
            this.toolStripLabelPageNumber.Size = new Size(47, 36);
            this.toolStripLabelPageNumber.Text = "100/100";
            // 
            // toolStripButtonNext
            // 
            this.toolStripButtonNext.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonNext.Image = ((Image)(resources.GetObject("toolStripButtonNext.Image")));
            this.toolStripButtonNext.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonNext.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonNext.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonNext.Name = "toolStripButtonNext";
            this.toolStripButtonNext.Size = new Size(36, 36);
            this.toolStripButtonNext.ToolTipText = "Export";
            this.toolStripButtonNext.Click += new EventHandler(this.toolStripButtonNext_Click);
            // 
            // toolStripButtonLast
            // 
            this.toolStripButtonLast.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.toolStripButtonLast.Image = ((Image)(resources.GetObject("toolStripButtonLast.Image")));
            this.toolStripButtonLast.ImageAlign = ContentAlignment.MiddleLeft;
            this.toolStripButtonLast.ImageScaling = ToolStripItemImageScaling.None;
            this.toolStripButtonLast.ImageTransparentColor = Color.Magenta;
            this.toolStripButtonLast.Name = "toolStripButtonLast";
            this.toolStripButtonLast.Size = new Size(36, 36);
            this.toolStripButtonLast.ToolTipText = "Export";
            this.toolStripButtonLast.Click += new EventHandler(this.toolStripButtonLast_Click);
            // 
            // ReportViewerControl
            // 
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.Controls.Add(this.panelReportViewer);
            this.Controls.Add(this.panelNavigation);
            this.Controls.Add(this.panelToolStripReport);
            this.Controls.Add(this.flowLayoutPanelTop);
            this.DoubleBuffered = true;
            this.Name = "ReportViewerControl";
            this.Size = new Size(708, 409);
            this.panelReportViewer.ResumeLayout(false);
            this.contextMenuStripDummy.ResumeLayout(false);
            this.contextMenuStripReportViewer.ResumeLayout(false);
            this.panelToolStripReport.ResumeLayout(false);
            this.toolStripReportActions.ResumeLayout(false);
            this.toolStripReportActions.PerformLayout();
            this.panelNavigation.ResumeLayout(false);
            this.panelNavigation.PerformLayout();
            this.toolStripNavigation.ResumeLayout(false);
            this.toolStripNavigation.PerformLayout();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Where the action tool strip is placed; applied by the ActionButtonsLocation setter.
        /// </summary>
        public enum ActionButtonsLocationEnum
        {
            /// <summary>
            /// Hides the action panel.
            /// </summary>
            None,
            Left,
            Right,
            Top,
            /// <summary>
            /// Laid out the same as Left.
            /// </summary>
            TopLefttoBottomLeft
        }

        /// <summary>
        /// Carries any object through ReportDocumentUpdated: a LinkLabel, an ObjectInfo,
        /// HyperLinkClickEventArgs, or null.
        /// </summary>
        private class ObjectEventArgs : EventArgs
        {
            /// <summary>
            /// Accepts any value, null included, so the tick can wrap a Tag that is not already an
            /// ObjectEventArgs.
            /// </summary>
            public ObjectEventArgs(object o)
            {
                Object = o;
            }

            /// <summary>
            /// Set only in the constructor.
            /// </summary>
            public object Object { get; private set; }
        }
    }
}
