// Stand-in for the browser engine behind Mono's WebBrowser control (Mono.WebBrowser loads the
// assembly mono-webkit when MONO_BROWSER_ENGINE=webkit; the engines it knows, gluezilla and
// webkit-sharp, can't be had here). It renders no HTML: a page is shown as its text in a read-only
// text box laid over the control, an XML document indented.
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
    public class WebBrowser : IWebBrowser, INavigation
    {
        private TextBox _view;

        public bool Load(IntPtr handle, int width, int height)
        {
            var host = Control.FromHandle(handle);
            if (host == null) return false;
            _view = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill };
            host.Controls.Add(_view);
            return true;
        }

        public void Shutdown()
        {
            if (_view != null) _view.Dispose();
            _view = null;
        }

        public void FocusIn(FocusOption focus) { if (_view != null) _view.Focus(); }
        public void FocusOut() { }
        public void Activate() { }
        public void Deactivate() { }
        public void Resize(int width, int height) { }

        public void Render(byte[] data) { Render(Encoding.UTF8.GetString(data)); }
        public void Render(string html) { Show(html); }
        public void Render(string html, string uri, string contentType) { Show(html); }
        public void ExecuteScript(string script) { throw new NotSupportedException("The stand-in runs no script"); }

        public bool Initialized { get { return _view != null; } }
        public IWindow Window { get { throw new NotSupportedException("The stand-in has no DOM"); } }
        public IDocument Document { get { throw new NotSupportedException("The stand-in has no DOM"); } }
        public bool Offline { get; set; }
        public INavigation Navigation { get { return this; } }

        /// <summary>Shows a local file (a path or a file: URL).</summary>
        public void Go(string url)
        {
            var path = url.StartsWith("file:", StringComparison.OrdinalIgnoreCase) ? new Uri(url).LocalPath : url;
            Show(File.Exists(path) ? File.ReadAllText(path) : "Not found: " + url);
        }

        public void Go(string url, LoadFlags flags) { Go(url); }

        private void Show(string text)
        {
            if (_view == null) return;
            try
            {
                var doc = new XmlDocument();
                doc.LoadXml(text);
                var sb = new StringBuilder();
                using (var w = XmlWriter.Create(sb, new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true, NewLineChars = "\r\n" }))
                    doc.Save(w);
                text = sb.ToString();
            }
            catch (XmlException)
            {
            }
            _view.Text = text;
        }

        // No history is kept: a page replaces the one before.
        public bool CanGoBack { get { return false; } }
        public bool CanGoForward { get { return false; } }
        public int HistoryCount { get { return 0; } }
        public bool Back() { return false; }
        public bool Forward() { return false; }
        public void Home() { }
        public void Reload() { }
        public void Reload(ReloadOption option) { }
        public void Stop() { }
        public void Go(int index) { }
        public void Go(int index, bool relative) { }

        public event NodeEventHandler KeyDown;
        public event NodeEventHandler KeyPress;
        public event NodeEventHandler KeyUp;
        public event NodeEventHandler MouseClick;
        public event NodeEventHandler MouseDoubleClick;
        public event NodeEventHandler MouseDown;
        public event NodeEventHandler MouseEnter;
        public event NodeEventHandler MouseLeave;
        public event NodeEventHandler MouseMove;
        public event NodeEventHandler MouseUp;
        public event EventHandler Focus;
        public event CreateNewWindowEventHandler CreateNewWindow;
        public event AlertEventHandler Alert;
        public event LoadStartedEventHandler LoadStarted;
        public event LoadCommitedEventHandler LoadCommited;
        public event ProgressChangedEventHandler ProgressChanged;
        public event LoadFinishedEventHandler LoadFinished;
        public event StatusChangedEventHandler StatusChanged;
        public event SecurityChangedEventHandler SecurityChanged;
        public event ContextMenuEventHandler ContextMenuShown;
        public event NavigationRequestedEventHandler NavigationRequested;
    }
}
