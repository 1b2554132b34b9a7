// Stand-in for CrystalDecisions.Windows.Forms.CrystalReportViewer (Crystal Reports WinForms
// viewer): shows the plain listing of its ReportDocument page by page (viewer > PageView >
// TabControl > PageControl, as the callers walk it), with zoom, navigation, text search, page
// clicks, printing and export.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace CrystalDecisions.Windows.Forms
{
    public enum ToolPanelViewType { None, GroupTree, ParameterPanel }
    public enum ObjectType { Unknown, FieldObject, TextObject, LineObject, BoxObject, SubreportObject, OleObject, ChartObject, CrossTabObject, BlobFieldObject, MapObject, OlapGridObject }

    /// <summary>What a click on a page hit: here one line of the listing.</summary>
    public class ObjectInfo
    {
        public ObjectType ObjectType { get; internal set; }
        public string Name { get; internal set; }
        public string Text { get; internal set; }
        public string Hyperlink { get; internal set; }
    }

    public class PageMouseEventArgs : EventArgs
    {
        public PageMouseEventArgs(ObjectInfo objectInfo, MouseButtons button) { ObjectInfo = objectInfo; Button = button; }
        public ObjectInfo ObjectInfo { get; private set; }
        public MouseButtons Button { get; private set; }
        public bool Handled { get; set; }
    }
    public delegate void PageMouseEventHandler(object sender, PageMouseEventArgs e);

    public class DrillEventArgs : EventArgs { public bool Handled { get; set; } }
    public delegate void DrillEventHandler(object source, DrillEventArgs e);

    public class DrillSubreportEventArgs : EventArgs { public bool Handled { get; set; } }
    public delegate void DrillSubreportEventHandler(object source, DrillSubreportEventArgs e);

    public class ZoomEventArgs : EventArgs
    {
        public ZoomEventArgs(int newZoomFactor) { NewZoomFactor = newZoomFactor; }
        public int NewZoomFactor { get; private set; }
        public bool Handled { get; set; }
    }
    public delegate void ZoomEventHandler(object source, ZoomEventArgs e);

    public class ExceptionEventArgs : EventArgs
    {
        public ExceptionEventArgs(Exception exception) { Exception = exception; }
        public Exception Exception { get; private set; }
        public bool Handled { get; set; }
    }
    public delegate void ExceptionEventHandler(object source, ExceptionEventArgs e);

    public class NavigateEventArgs : EventArgs
    {
        public NavigateEventArgs(int currentPageNumber, int newPageNumber) { CurrentPageNumber = currentPageNumber; NewPageNumber = newPageNumber; }
        public int CurrentPageNumber { get; private set; }
        public int NewPageNumber { get; private set; }
        public bool Handled { get; set; }
    }
    public delegate void NavigateEventHandler(object source, NavigateEventArgs e);

    /// <summary>The progress animation shown while a report loads.</summary>
    public class ProgressButton : Control
    {
    }

    /// <summary>Draws one page of the listing at the viewer's zoom.</summary>
    public class PageControl : ScrollableControl
    {
        private readonly CrystalReportViewer _viewer;

        internal PageControl(CrystalReportViewer viewer)
        {
            _viewer = viewer;
            DoubleBuffered = true;
            AutoScroll = true;
            BackColor = SystemColors.AppWorkspace;
        }

        public double ZoomingScale { get { return _viewer.ZoomFactor / 100.0; } }

        internal Font PageFont { get { return new Font(FontFamily.GenericMonospace, 9f * _viewer.ZoomFactor / 100f); } }

        internal Rectangle PageBounds
        {
            get
            {
                float scale = _viewer.ZoomFactor / 100f;
                return new Rectangle(10 + AutoScrollPosition.X, 10 + AutoScrollPosition.Y, (int)(595 * scale * 96 / 72), (int)(842 * scale * 96 / 72));
            }
        }

        internal void UpdateScroll() { AutoScrollMinSize = new Size(PageBounds.Width + 20, PageBounds.Height + 20); Invalidate(); }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle page = PageBounds;
            e.Graphics.FillRectangle(Brushes.White, page);
            e.Graphics.DrawRectangle(Pens.Gray, page);
            List<string> lines = _viewer.CurrentPageLines;
            using (Font font = PageFont)
            {
                float lineHeight = font.GetHeight(e.Graphics);
                for (int i = 0; i < lines.Count; i++)
                    e.Graphics.DrawString(lines[i], font, Brushes.Black, page.X + 40 * _viewer.ZoomFactor / 100f, page.Y + 40 * _viewer.ZoomFactor / 100f + i * lineHeight);
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            Rectangle page = PageBounds;
            ObjectInfo info = null;
            using (Graphics g = CreateGraphics())
            using (Font font = PageFont)
            {
                int line = (int)((e.Y - page.Y - 40 * _viewer.ZoomFactor / 100f) / font.GetHeight(g));
                List<string> lines = _viewer.CurrentPageLines;
                if (page.Contains(e.Location) && line >= 0 && line < lines.Count && lines[line].Length > 0)
                    info = new ObjectInfo { ObjectType = ObjectType.TextObject, Name = "Line" + (line + 1), Text = lines[line], Hyperlink = string.Empty };
            }
            _viewer.OnClickPage(new PageMouseEventArgs(info, e.Button));
        }
    }

    /// <summary>The page area of the viewer: a tab per view holding a PageControl.</summary>
    public class PageView : Control
    {
        private readonly CrystalReportViewer _viewer;

        internal PageView(CrystalReportViewer viewer)
        {
            _viewer = viewer;
            TabControl = new TabControl { Dock = DockStyle.Fill };
            TabPage tab = new TabPage("Main Report");
            PageControl = new PageControl(viewer) { Dock = DockStyle.Fill };
            tab.Controls.Add(PageControl);
            TabControl.TabPages.Add(tab);
            Controls.Add(TabControl);
        }

        internal TabControl TabControl { get; private set; }
        internal PageControl PageControl { get; private set; }

        public int GetLastPageNumber() { return _viewer.PageCount; }
    }

    public class CrystalReportViewer : UserControl
    {
        private readonly PageView _pageView;
        private readonly ProgressButton _progressButton = new ProgressButton { Visible = false, Size = new Size(16, 16) };
        private object _reportSource;
        private List<List<string>> _pages = new List<List<string>>();
        private int _currentPage;

        public CrystalReportViewer()
        {
            _pageView = new PageView(this) { Dock = DockStyle.Fill };
            Controls.Add(_pageView);
            Controls.Add(_progressButton);
            ZoomFactor = 100;
            SelectionFormula = string.Empty;
            ViewTimeSelectionFormula = string.Empty;
        }

        public event PageMouseEventHandler ClickPage;
        public event DrillEventHandler Drill;
        public event DrillSubreportEventHandler DrillDownSubreport;
        public event ExceptionEventHandler Error;
        public event NavigateEventHandler Navigate;
        public event ZoomEventHandler ViewZoom;

        public int ActiveViewIndex { get; set; }
        public bool DisplayStatusBar { get; set; }
        public bool DisplayToolbar { get; set; }
        public bool EnableDrillDown { get; set; }
        public bool EnableRefresh { get; set; }
        public bool EnableToolTips { get; set; }
        public bool ReuseParameterValuesOnRefresh { get; set; }
        public string SelectionFormula { get; set; }
        public string ViewTimeSelectionFormula { get; set; }
        public bool ShowCloseButton { get; set; }
        public bool ShowExportButton { get; set; }
        public bool ShowGotoPageButton { get; set; }
        public bool ShowGroupTreeButton { get; set; }
        public bool ShowPageNavigateButtons { get; set; }
        public bool ShowParameterPanelButton { get; set; }
        public bool ShowPrintButton { get; set; }
        public bool ShowRefreshButton { get; set; }
        public bool ShowTextSearchButton { get; set; }
        public bool ShowZoomButton { get; set; }
        public bool ShowLogo { get; set; }
        public ToolPanelViewType ToolPanelView { get; set; }

        /// <summary>The document shown: a ReportDocument.</summary>
        public object ReportSource
        {
            get { return _reportSource; }
            set
            {
                _reportSource = value;
                try
                {
                    _pages = Report != null ? Report.GetPages() : new List<List<string>>();
                }
                catch (Exception exception)
                {
                    _pages = new List<List<string>>();
                    ExceptionEventArgs args = new ExceptionEventArgs(exception);
                    if (Error != null) Error(this, args);
                    if (!args.Handled) throw;
                }
                _currentPage = _pages.Count > 0 ? 1 : 0;
                _pageView.PageControl.UpdateScroll();
                if (_currentPage > 0 && Navigate != null) Navigate(this, new NavigateEventArgs(0, 1));
            }
        }

        private ReportDocument Report { get { return _reportSource as ReportDocument; } }

        /// <summary>The parameters of the shown document.</summary>
        public ParameterFields ParameterFieldInfo { get { return Report != null ? Report.ParameterFields : new ParameterFields(); } }

        public int ViewCount { get { return _pageView.TabControl.TabPages.Count; } }

        internal int PageCount { get { return _pages.Count; } }
        internal int ZoomFactor { get; private set; }
        internal List<string> CurrentPageLines { get { return _currentPage > 0 ? _pages[_currentPage - 1] : new List<string>(); } }

        public void ShowProgressAnimation(bool enable) { _progressButton.Visible = enable; }

        /// <summary>1 fits the page width, 2 the whole page; other values are percents.</summary>
        public void Zoom(int zoomLevel)
        {
            ZoomEventArgs args = new ZoomEventArgs(zoomLevel);
            if (ViewZoom != null) ViewZoom(this, args);
            if (args.Handled) return;
            Size area = _pageView.PageControl.ClientSize;
            float pageWidth = 595f * 96 / 72 + 20, pageHeight = 842f * 96 / 72 + 20;
            int factor = zoomLevel == 1 ? (int)(area.Width * 100 / pageWidth)
                       : zoomLevel == 2 ? (int)(Math.Min(area.Width / pageWidth, area.Height / pageHeight) * 100) : zoomLevel;
            ZoomFactor = Math.Max(10, factor);
            _pageView.PageControl.UpdateScroll();
        }

        public int GetCurrentPageNumber() { return _currentPage; }

        public void ShowFirstPage() { ShowNthPage(1); }
        public void ShowLastPage() { ShowNthPage(_pages.Count); }
        public void ShowNextPage() { ShowNthPage(_currentPage + 1); }
        public void ShowPreviousPage() { ShowNthPage(_currentPage - 1); }

        public void ShowNthPage(int pageNumber)
        {
            if (pageNumber < 1 || pageNumber > _pages.Count) return;
            NavigateEventArgs args = new NavigateEventArgs(_currentPage, pageNumber);
            if (Navigate != null) Navigate(this, args);
            if (args.Handled) return;
            _currentPage = pageNumber;
            _pageView.PageControl.Invalidate();
        }

        /// <summary>Goes to the next page (from the current one) holding text.</summary>
        public bool SearchForText(string text)
        {
            if (string.IsNullOrEmpty(text)) return false;
            for (int i = 0; i < _pages.Count; i++)
            {
                int page = (_currentPage + i) % _pages.Count + 1;
                foreach (string line in _pages[page - 1])
                    if (line.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0)
                    {
                        ShowNthPage(page);
                        return true;
                    }
            }
            return false;
        }

        public void PrintReport()
        {
            if (Report == null) return;
            using (PrintDocument document = new PrintDocument())
            using (PrintDialog dialog = new PrintDialog { Document = document, AllowSomePages = true, UseEXDialog = true })
            {
                document.PrinterSettings.MinimumPage = 1;
                document.PrinterSettings.MaximumPage = Math.Max(1, _pages.Count);
                document.PrinterSettings.FromPage = 1;
                document.PrinterSettings.ToPage = Math.Max(1, _pages.Count);
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                bool some = document.PrinterSettings.PrintRange == PrintRange.SomePages;
                ReportDocument.Print(document, _pages, some ? document.PrinterSettings.FromPage - 1 : 0, some ? document.PrinterSettings.ToPage - 1 : _pages.Count - 1);
            }
        }

        public void ExportReport()
        {
            if (Report == null) return;
            using (SaveFileDialog dialog = new SaveFileDialog { Filter = "PDF (*.pdf)|*.pdf|Text (*.txt)|*.txt", DefaultExt = "pdf" })
            {
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                Report.ExportToDisk(dialog.FilterIndex == 1 ? ExportFormatType.PortableDocFormat : ExportFormatType.Text, dialog.FileName);
            }
        }

        internal void OnClickPage(PageMouseEventArgs e)
        {
            if (ClickPage != null) ClickPage(this, e);
        }
    }
}
