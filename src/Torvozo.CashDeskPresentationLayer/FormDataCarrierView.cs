using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using CrystalDecisions.CrystalReports.Engine;

using TorvoZo.Windows.Forms;

using Torvozo.PresentationLayer;
using Torvozo.Internationalization;
using System.Data;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Zeigt Informationen gemäß DataCarrierViewWindowManagers an.
    /// </summary>
    public class FormDataCarrierView : SecondaryWindowForm
    {
        #region ++++++++++ INSTANCE FIELDS ++++++++++

        /// <summary>Hält die letzte Teilerposition des SplitContainers fest.</summary>
        private int _splitterLastPosition;

        /// <summary>Leeres ActionPad</summary>
        private TorvoZo.Windows.Forms.ActionPad _defaultEmptyActionPad;

        /// <summary>TreeView-Pad</summary>
        private TreeViewPad _padTreeView;

        /// <summary>
        /// Gibt den Manager an, der für die Suche nach Datenträgern zuständig ist.
        /// </summary>
        /// <remarks>Wird über den Konstruktor initialisiert.</remarks>
        private IWindowManager _availableMediaWindowManager;

        /// <summary>
        /// Gibt an, welche Datenträger-Lesemediem für die Datenträgersuche verwendet werden.
        /// (Card- oder Barcode-Leser).
        /// </summary>
        /// <remarks>Wird über den Konstruktor initialisiert.</remarks>
        private DataCarrierLoadingMediumEnum _medium;

        /// <summary>
        /// Gibt den Datenträger-Viewmanager an.
        /// </summary>
        private IDataCarrierViewWindowManager _manager;

        /// <summary>Hält die neu erzeugten TabControls fest.</summary>
        private List<TabControl> _createdTabControl = new List<TabControl>();

        /// <summary>Hält die neu erzeugten TabPages fest.</summary>
        private List<TabPage> _createdTabPage = new List<TabPage>();

        /// <summary>Gibt die zuletzt selektierte TabPage an.</summary>
        /// <remarks>Wird zur Neuinitalisierung des ReportViewers herangezogen.</remarks>
        private TabPage _formerSelectedTabPage;

        /// <summary>
        /// Gibt das Proportionsverhältnis des Splitters an.
        /// </summary>
        private double _proportionFactor;

        #endregion

        #region ++++++++++ COMPONENT DESIGNER GENERATED CODE ++++++++++

        /// <summary>
        /// Gibt den Container für Desingerkomponten an.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// DataCarrierView Panel.
        /// </summary>
        private System.Windows.Forms.Panel panelDataCarrierView;

        /// <summary>
        /// Füll-Panel (ist zwischen dem rechten und linken Panel,
        /// falls bei einem automatisch die Größe geändert wird,
        /// gibt es für den Splitter keine Größenverlust).
        /// </summary>
        private System.Windows.Forms.Panel panelFill;

        /// <summary>
        /// Gibt den Panel für den Reportbereich an.
        /// </summary>
        private System.Windows.Forms.Panel panelReport;

        /// <summary>
        /// Splitter zwischen Treeview-Panel und Anzeigepanel (rechter Infoteil).
        /// </summary>
        private TorvoZo.Windows.Forms.Splitter splitter;

        /// <summary>
        /// Panel für den Treeview-Bereich.
        /// </summary>
        private System.Windows.Forms.Panel panelRight;

        /// <summary>
        /// Gibt den TreeViewPanel an.
        /// </summary>
        private System.Windows.Forms.Panel panelTreeView;

        /// <summary>
        /// Gibt den TreeView an.
        /// </summary>
        private System.Windows.Forms.TreeView treeViewDataCarrier;

        private System.Windows.Forms.Panel panelActionPad;
        private System.Windows.Forms.Timer timerClick;

        #endregion

        #region ++++++++++ CONSTRUCTORS AND DESTRUCTORS ++++++++++

        /// <summary>
        /// Erzeugt ein neues Formular zum Anzeigen eines Datenträgers.
        /// </summary>
        /// <param name="pManager">Datenträger-Viewmanager.</param>
        /// <param name="availableMediaWindowManager">Datenträger-Leser-Manager, über welchen Datenträger gesucht werden können.</param>
        /// <param name="medium">Datenträger-Lese-Medium.</param>
        public FormDataCarrierView(IDataCarrierViewWindowManager pManager,
            IWindowManager availableMediaWindowManager,
            DataCarrierLoadingMediumEnum medium)
        {
            // The empty pad is created before Manager is set, because the property setter replays
            // every manager property and may place this pad in panelActionPad when the manager
            // offers none.
            InitializeComponent();
            _defaultEmptyActionPad = new ActionPad();

            StartPosition = FormStartPosition.Manual;
            Location = PresentationLayerHelper.cStandardWindowLocation;

            _availableMediaWindowManager = availableMediaWindowManager;
            _medium = medium;
            // Setting Manager subscribes to its events and immediately fills tree, reports, action
            // pad and touch helpers via a synthetic "AllProperties" notification, so the designer
            // controls must already exist.
            Manager = pManager;

            // Starts the click timer once so the manager receives the tree's initial selection,
            // which may be null when no root node was supplied.
            treeViewDataCarrier_AfterSelect(treeViewDataCarrier, new TreeViewEventArgs(treeViewDataCarrier.SelectedNode));
        }

        #endregion

        #region +++++++++++ PROPERTIES +++++++++++

        /// <summary>
        /// Gibt den Datenträger-Viewmanager an, der zur Anzeige des
        /// Formulars verwendet wird.
        /// </summary>
        /// <value>
        /// Datenträger-Viewmanager Wert.
        /// </value>
        /// <seealso cref="Torvozo.CashDeskPresentationLayer.IDataCarrierViewWindowManager">IDataCarrierViewWindowManager</seealso>
        public IDataCarrierViewWindowManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                // Detach from the previous manager first; otherwise the old manager would keep
                // this form alive and keep driving its controls.
                if (Manager != null)
                {
                    // Events entfernen
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                    Manager.SecondaryWindowRequired -= Manager_SecondaryWindowRequired;
                }

                _manager = value;
                // The base form keeps its own manager reference; both must point to the same
                // object.
                base.Manager = _manager;

                if (Manager != null)
                {
                    // Events hinzufügen
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    // Replays all properties so the form shows the new manager's current state
                    // without waiting for a change event. This runs before SecondaryWindowRequired
                    // is hooked, so that event cannot fire during the initial fill.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                    Manager.SecondaryWindowRequired += Manager_SecondaryWindowRequired;
                }
            }
        }

        #endregion

        #region ++++++++++ METHODS (PROTECTED) ++++++++++

        /// <summary>
        /// Wird aufgerufen, wenn Dispose oder Finalize aufgerufen werden.
        /// </summary>
        /// <param name="disposing">True, wenn eine explizite Freigabe angefordert wird, andernfalls false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Touch-Panels entfernen
                TouchScreenExtension.Remove(treeViewDataCarrier);
                // Only the first control of panelReport is inspected, because the property handler
                // keeps a single report control there, either a TabControl or a lone
                // ReportViewerControl.
                if (panelReport.Controls.Count > 0)
                {
                    if (panelReport.Controls[0] is TabControl)
                    {
                        foreach (TabPage page in ((TabControl)panelReport.Controls[0]).TabPages)
                        {
                            // Es darf nur ein Control auf der Page eingebettet sein
                            if (page.Controls.Count > 0 && page.Controls[0] is ReportViewerControl)
                            {
                                ReportViewerControl rvc = ((ReportViewerControl)page.Controls[0]);
                                // The document is detached before the viewer is disposed so the
                                // report does not outlive the form.
                                ReportDocument doc = rvc.ReportDocument;
                                rvc.ReportDocument = null;
                                if (doc != null)
                                {
                                    doc.Close();
                                    doc.Dispose();
                                }
                                TouchScreenExtension.Remove(rvc);
                                rvc.HyperLinkClick -= new EventHandler<HyperLinkClickEventArgs>(reportViewer_HyperLinkClick);
                                rvc.Dispose();
                            }
                        }
                    }
                    else if (panelReport.Controls[0] is ReportViewerControl)
                    {
                        // Report löschen (damit der nicht überlebt)
                        ReportViewerControl rvc = (ReportViewerControl)panelReport.Controls[0];
                        rvc.ReportDocument = null;
                        TouchScreenExtension.Remove(rvc);
                        rvc.HyperLinkClick -= new EventHandler<HyperLinkClickEventArgs>(reportViewer_HyperLinkClick);
                        rvc.Dispose();
                    }
                }

                // Pages and tab controls are tracked separately, because every "Reports"
                // notification creates a new TabControl even when it stays empty and is never
                // added to the panel.
                if (_createdTabPage.Count > 0)
                {
                    foreach (TabPage tabPage in _createdTabPage)
                    {
                        tabPage.Dispose();
                    }
                    _createdTabPage.Clear();
                }

                if (_createdTabControl.Count > 0)
                {
                    foreach (TabControl tabControl in _createdTabControl)
                    {
                        tabControl.SelectedIndexChanged -= new EventHandler(tabControl_SelectedIndexChanged);
                        tabControl.Dispose();
                    }
                    _createdTabControl.Clear();
                }

                if (_padTreeView != null)
                {
                    _padTreeView.Dispose();
                    _padTreeView = null;
                }

                if (_defaultEmptyActionPad != null)
                {
                    _defaultEmptyActionPad.Dispose();
                    _defaultEmptyActionPad = null;
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);

            // Runs after base.Dispose so the manager's event handlers are removed even when
            // disposing is false.
            Manager = null;
        }

        /// <summary>
        /// Wird ausgeführt, sobald alle Controls initalisiert sind und das Formular angezeigt wurde.
        /// Hiermit erreicht man, dass das Formular sofort angezeigt wird,
        /// bevor die Datenträgerinformationen geladen werden.
        /// </summary>
        /// <param name="e">EventArgs.</param>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            // Anwendung muss die Messages abarbeiten um Animation (falls gegeben) zu zeigen
            Application.DoEvents();

            if (Manager != null)
            {
                // Hourglasscursor zeigen
                Cursor oldCursor = Cursor;
                this.Cursor = Cursors.WaitCursor;

                // A true result means the form should close at once, for example when nothing
                // could be loaded.
                bool closeForm = Manager.LoadDataCarrierInformation(_availableMediaWindowManager, _medium);

                // Hourglasscursor wieder ausschalten
                this.Cursor = oldCursor;

                if (closeForm)
                {
                    // Formular wieder schließen
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Wird beim Schließen des Formulars aufgerufen.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);

            if (Manager != null)
            {
                // Passes the form's result back to the manager, so the caller can read it after
                // the window is gone.
                Manager.DialogResult = DialogResult;
            }
        }

        /// <summary>
        /// Wird aufgerufen, wenn sich eine Eigenschaft des Managers geändert hat.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">PropertyChangedEventHandler.</param>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Guards against notifications arriving while the manager is being cleared during
            // disposal.
            if (Manager == null)
                return;

            // Each branch handles one property name, and "AllProperties" passes through all of
            // them in order, so a replay rebuilds the whole view.
            if (e.PropertyName == "RootNode" || e.PropertyName == "AllProperties")
            {
                // Create het TreeView
                treeViewDataCarrier.Nodes.Clear();
                TreeNode node = Manager.RootNode;
                if (node != null)
                {
                    treeViewDataCarrier.Nodes.Add(node);
                    treeViewDataCarrier.ExpandAll();
                    treeViewDataCarrier.SelectedNode = node;
                }
            }
            if (e.PropertyName == "SelectedNode" || e.PropertyName == "AllProperties")
            {
                // Add the selected node
                treeViewDataCarrier.SelectedNode = Manager.SelectedNode;
            }
            if (e.PropertyName == "NodeImageList" || e.PropertyName == "AllProperties")
            {
                // Imagelist for the treeview
                treeViewDataCarrier.ImageList = Manager.NodeImageList;
            }
            if (e.PropertyName == "Reports" || e.PropertyName == "AllProperties")
            {
                // A new TabControl is built every time and swapped in for the old one afterwards,
                // so the panel is never left empty while the new one is filled.
                TabControl tabControl = new TabControl();
                tabControl.Padding = new Point(20, 10);
                tabControl.Dock = DockStyle.Fill;
                _createdTabControl.Add(tabControl);

                if (Manager != null && Manager.Reports != null && Manager.Reports.Length > 0)
                {
                    foreach (OneToOneRelationStruct ots in Manager.Reports)
                    {
                        TabPage tp = new TabPage(ots.DisplayedName);
                        tp.BackColor = SystemColors.Control;
                        tp.Tag = ots;
                        _createdTabPage.Add(tp);
                        tp.BindingContext = this.BindingContext;

                        ReportViewerControl rvc = new ReportViewerControl();
                        rvc.Dock = DockStyle.Fill;
                        rvc.ReportDocument = null;

                        tp.Controls.Add(rvc);

                        // Bind Touch-Panels
                        if (Manager.UseTouchScreenExtension)
                        {
                            TouchScreenExtension.Add(rvc);
                        }
                        tabControl.TabPages.Add(tp);
                    }
                }

                // Alte Controls holen für späteres Löschen
                Control tabControlOld = (panelReport.Controls.Count > 0) ? panelReport.Controls[0] : null;

                if (tabControl.TabPages.Count > 0)
                {
                    #region Behalte den aktuell selektierten Registerkarten-Index bei, falls es ihn noch gibt
                    int selIndex = 0;
                    // Reselects the tab with the same caption as before, so refreshing the reports
                    // keeps the user on the same kind of report. If no caption matches, the first
                    // tab is shown.
                    if (tabControlOld is TabControl)
                    {
                        TabControl tc = (TabControl)tabControlOld;
                        for (int i = 0; i < tabControl.TabPages.Count; i++)
                        {
                            if (tabControl.TabPages[i].Text == tc.SelectedTab.Text)
                            {
                                selIndex = i;
                                break;
                            }
                        }
                    }
                    #endregion

                    // The lookup only yields indexes inside the new page range, so selIndex always
                    // falls in range here; the bounds test is a guard only.
                    tabControl.SelectedIndex = (selIndex < tabControl.TabPages.Count) ? selIndex : tabControl.TabPages.Count - 1;
                    // Hooked after the index is set and then invoked once by hand, so exactly one
                    // report document is loaded for the initial tab.
                    tabControl.SelectedIndexChanged += new EventHandler(tabControl_SelectedIndexChanged);
                    tabControl_SelectedIndexChanged(tabControl, EventArgs.Empty);

                    panelReport.Controls.Add(tabControl);
                    // Brings the new control to the front of the old one before the old one is
                    // removed, so the reports area never shows a blank gap.
                    tabControl.BringToFront();
                }
                else
                {
                    ReportViewerControl rvc = new ReportViewerControl();
                    rvc.Dock = DockStyle.Fill;
                    rvc.ReportDocument = null;

                    // Falls kein Report gegeben ist, einen leeren MyReportViewer hineinlegen
                    panelReport.Controls.Add(rvc);
                    rvc.BringToFront();

                    // Bind Touch-Panels
                    if (Manager.UseTouchScreenExtension)
                    {
                        TouchScreenExtension.Add(rvc);
                    }
                }

                // Vorhandene Controls löschen
                if (tabControlOld != null)
                {
                    if (tabControlOld is TabControl)
                    {
                        TabControl tc = (TabControl)tabControlOld;
                        tc.SelectedIndexChanged -= new EventHandler(tabControl_SelectedIndexChanged);
                        if (tc.TabPages.Count > 0)
                        {
                            foreach (TabPage tp in tc.TabPages)
                            {
                                if (tp.Controls.Count > 0 && tp.Controls[0] is ReportViewerControl)
                                {
                                    ReportViewerControl oldRvc = ((ReportViewerControl)tp.Controls[0]);
                                    ReportDocument oldRd = oldRvc.ReportDocument;
                                    oldRvc.ReportDocument = null;
                                    if (oldRd != null)
                                    {
                                        oldRd.Close();
                                        oldRd.Dispose();
                                    }
                                    oldRvc.HyperLinkClick -= new EventHandler<HyperLinkClickEventArgs>(reportViewer_HyperLinkClick);
                                    TouchScreenExtension.Remove(oldRvc);
                                    oldRvc.Dispose();
                                }
                            }
                        }
                    }
                    else if (tabControlOld is ReportViewerControl)
                    {
                        ReportViewerControl oldRvc = (ReportViewerControl)tabControlOld;
                        oldRvc.ReportDocument = null;
                        oldRvc.HyperLinkClick -= new EventHandler<HyperLinkClickEventArgs>(reportViewer_HyperLinkClick);
                        TouchScreenExtension.Remove(oldRvc);
                    }

                    // The old control is disposed before it is removed from the panel, which also
                    // disposes its tab pages.
                    tabControlOld.Dispose();
                    panelReport.Controls.Remove(tabControlOld);
                }
            }
            if (e.PropertyName == "DataCarrierViewPad" || e.PropertyName == "AllProperties")
            {
                // Wechsel der Bedienbereich
                panelActionPad.Controls.Clear();
                ActionPad ap = Manager.DataCarrierViewPad;
                if (ap != null)
                {
                    panelActionPad.Controls.Add(ap);
                    // The pad is sized to the panel once and then anchored on all sides so it
                    // follows later resizes.
                    ap.Size = panelActionPad.ClientSize;
                    ap.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                }
                else
                {
                    panelActionPad.Controls.Add(_defaultEmptyActionPad);
                }
            }
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    // The tree pad is created once and reused on later toggles; Dispose releases
                    // it.
                    if (_padTreeView == null)
                    {
                        _padTreeView = new TreeViewPad();
                        _padTreeView.CustomLocation = true;
                    }

                    // Bind Touch-Panels
                    TouchScreenExtension.Add(treeViewDataCarrier, _padTreeView);
                }
                else
                {
                    TouchScreenExtension.Remove(treeViewDataCarrier);
                }
            }
        }

        /// <summary>
        /// Weiterreichen des Events.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">SecondaryWindowEventArgs.</param>
        private void Manager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
        {
            HelperClass.OnWindowRequired(this, e);
        }

        /// <summary>
        /// TreeView darf nicht kollabieren (denn im BindingContext ist der Node nur einmal,
        /// würde der Node verschwinden, muss der State der DataCarrier Node abgearbeitet werden).
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">TreeViewCancelEventArgs.</param>
        private void treeViewDataCarrier_BeforeCollapse(object sender, TreeViewCancelEventArgs e)
        {
            // Collapsing is always refused, so every node stays visible and the selection cannot
            // vanish with a folded branch.
            e.Cancel = true;
        }

        /// <summary>
        /// Node muss im BindingContext aktualisiert werden (sehr wichtig für den Tresorbetrieb).
        /// Hierbei kann es allerdings hängen bleiben (bleibt die Zeile leider stehen wenn man wie verrückt klickt)?
        /// Deshalb besser Delay Timer und auch das Löschen im TimerTick ausführen lassen.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">EventArgs.</param>
        private void timerClick_Tick(object sender, EventArgs e)
        {
            // The timer is one-shot: stopping it first means a burst of selections results in just
            // one manager update.
            timerClick.Stop();
            if (Manager != null)
                Manager.SelectedNode = treeViewDataCarrier.SelectedNode;
        }

        /// <summary>
        /// Node muss im BindingContext aktualisiert werden (sehr wichtig für den Tresorbetrieb).
        /// Hierbei kann es allerdings hängen bleiben (bleibt die Zeile leider stehen wenn man wie verrückt klickt)?
        /// Deshalb besser Delay Timer und auch das Löschen im TimerTick ausführen lassen.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">TreeViewEventArgs.</param>
        private void treeViewDataCarrier_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Restarting the timer on each selection passes only the last one to the manager after
            // the interval ends, which debounces fast clicking.
            timerClick.Stop();
            timerClick.Start();
        }

        /// <summary>
        /// Panel hat seine Größe geändert->Splitterwerte an Proportionsvehältnis anpassen.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">EventArgs.</param>
        private void panelDataCarrierView_SizeChanged(object sender, EventArgs e)
        {
            if (_proportionFactor == 0)
            {
                // Before the user drags the splitter, the tree takes width/3.5, e.g. 849/3.5
                // rounds to 243 pixels.
                splitter.SplitPosition = Convert.ToInt32(panelDataCarrierView.Width / 3.5);
            }
            else
            {
                // Keeps the user's ratio on resize: with factor 4 a width of 1000 gives a split at
                // 250.
                splitter.SplitPosition = Convert.ToInt32(panelDataCarrierView.Width / _proportionFactor);
            }
        }

        /// <summary>
        /// Doppelklick auf den Splitter->Letzte Größe wiederherstellen oder auf Minimalgröße.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">EventArgs.</param>
        private void splitter_DoubleClick(object sender, EventArgs e)
        {
            // Toggles between hiding the tree (MinSize is 0) and restoring the last width.
            // Restoring before any collapse uses 0.
            if (splitter.SplitPosition != splitter.MinSize)
            {
                _splitterLastPosition = splitter.SplitPosition;
                splitter.SplitPosition = splitter.MinSize;
            }
            else
            {
                splitter.SplitPosition = _splitterLastPosition;
            }
        }

        /// <summary>
        /// Bewegung des Splitters beendet-> Proportionsverhältnis festhalten.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">SplitterEventArgs.</param>
        private void splitter_SplitterMoved(object sender, SplitterEventArgs e)
        {
            // A zero split is skipped to avoid dividing by zero; the last nonzero ratio is kept,
            // so a fully collapsed tree does not fix the ratio.
            if (splitter.SplitPosition != 0)
            {
                // Stored as width divided by split position, e.g. 849/283 = 3.0; the size handler
                // divides by it again.
                _proportionFactor = (double)panelDataCarrierView.Width / (double)splitter.SplitPosition;
            }
        }

        /// <summary>
        /// Tab-Position wurde geändert.
        /// </summary>
        /// <param name="sender">Gibt den Sender des Events an.</param>
        /// <param name="e">EventArgs.</param>
        private void tabControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!(sender is TabControl))
                return;

            TabControl tControl = (TabControl)sender;

            // Only tabs that hold a ReportViewerControl as their first control get a report;
            // anything else is ignored.
            if (tControl.SelectedTab == null || tControl.SelectedTab.Controls.Count == 0 || !(tControl.SelectedTab.Controls[0] is ReportViewerControl))
                return;

            // MyReportViewer Objekt holen
            ReportViewerControl rvc = ((ReportViewerControl)tControl.SelectedTab.Controls[0]);

            // Altes ReportDocument löschen
            ReportDocument rd = rvc.ReportDocument;

            // A document is built only for the selected tab; other tabs stay empty, so only one
            // report is held in memory at a time.
            if (tControl.SelectedTab.Tag is OneToOneRelationStruct)
            {
                // Neuer ReportViewer
                rvc.ReportDocument = Manager.GetReportDocument((OneToOneRelationStruct)tControl.SelectedTab.Tag);
                // The handler is removed before it is added, so revisiting a tab keeps a
                // single subscription, which the cleanup paths remove.
                rvc.HyperLinkClick -= new EventHandler<HyperLinkClickEventArgs>(reportViewer_HyperLinkClick);
                rvc.HyperLinkClick += new EventHandler<HyperLinkClickEventArgs>(reportViewer_HyperLinkClick);
            }
            else
            {
                // Falls kein Report gegeben ist, einen leeren MyReportViewer hineinlegen
                rvc.ReportDocument = null;
            }

            // The previous document is released only after the viewer has been given the new one,
            // so the viewer never refers to a disposed document.
            if (rd != null)
            {
                rd.Close();
                rd.SetDataSource((DataSet)null);
                rd.Dispose();
            }

            // Clears the tab left behind so its report can be collected; the current tab is
            // skipped because it was just filled.
            if (_formerSelectedTabPage != null && _formerSelectedTabPage != tControl.SelectedTab && _formerSelectedTabPage.Controls.Count > 0 && _formerSelectedTabPage.Controls[0] is ReportViewerControl)
            {
                // Den letzten Report löschen und den Speicher freigeben
                ReportViewerControl formerRvc = (ReportViewerControl)_formerSelectedTabPage.Controls[0];
                ReportDocument formerRd = formerRvc.ReportDocument;
                formerRvc.ReportDocument = null;
                if (formerRd != null)
                {
                    formerRd.Close();
                    formerRd.Dispose();
                }
            }
            _formerSelectedTabPage = tControl.SelectedTab;
        }

        private void reportViewer_HyperLinkClick(object sender, HyperLinkClickEventArgs e)
        {
            // The manager decides which document a clicked link opens; the viewer shows the
            // document set here.
            e.NewReportDocument = Manager.GetLinkedReportDocument(e);
        }

        #endregion

        #region ++++++++++ COMPONENT DESIGNER GENERATED CODE ++++++++++

        /// <summary>
        /// Initialisiert das Formular mit Ressourcen.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();

            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDataCarrierView));
            this.panelDataCarrierView = new System.Windows.Forms.Panel();
            this.panelFill = new System.Windows.Forms.Panel();
            this.panelReport = new System.Windows.Forms.Panel();
            this.splitter = new TorvoZo.Windows.Forms.Splitter();
            this.panelRight = new System.Windows.Forms.Panel();
            this.panelTreeView = new System.Windows.Forms.Panel();
            this.treeViewDataCarrier = new System.Windows.Forms.TreeView();
            this.panelActionPad = new System.Windows.Forms.Panel();
            this.timerClick = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelDataCarrierView.SuspendLayout();
            this.panelFill.SuspendLayout();
            this.panelRight.SuspendLayout();
            this.panelTreeView.SuspendLayout();
            this.SuspendLayout();
            //
            // labelGlossaryDefinition
            //
            this.labelGlossaryDefinition.AutoEllipsis = true;
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 489);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(628, 52);
            //
            // pictureBoxObjectImage
            //
            pictureBoxObjectImage.Location = new System.Drawing.Point(8, 496);
            //
            // panelHeader
            //
            this.panelHeader.Size = new System.Drawing.Size(860, 26);
            //
            // panelMain
            //
            this.panelMain.Size = new System.Drawing.Size(860, 485);
            //
            // buttonClose
            //
            this.buttonClose.DialogResult = DialogResult.Cancel;
            //
            // panelUserControl
            //
            this.panelUserControl.Controls.Add(this.panelActionPad);
            this.panelUserControl.Controls.Add(this.panelDataCarrierView);
            this.panelUserControl.Size = new System.Drawing.Size(860, 459);
            //
            // panelDataCarrierView
            //
            this.panelDataCarrierView.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)
                        | AnchorStyles.Right));
            this.panelDataCarrierView.Controls.Add(this.panelFill);
            this.panelDataCarrierView.Controls.Add(this.splitter);
            this.panelDataCarrierView.Controls.Add(this.panelRight);
            this.panelDataCarrierView.Location = new System.Drawing.Point(5, 6);
            this.panelDataCarrierView.Name = "panelDataCarrierView";
            this.panelDataCarrierView.Size = new System.Drawing.Size(849, 336);
            this.panelDataCarrierView.TabIndex = 24;
            this.panelDataCarrierView.SizeChanged += new System.EventHandler(this.panelDataCarrierView_SizeChanged);
            //
            // panelFill
            //
            this.panelFill.Controls.Add(this.panelReport);
            this.panelFill.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelFill.Location = new System.Drawing.Point(233, 0);
            this.panelFill.Name = "panelFill";
            this.panelFill.Size = new System.Drawing.Size(616, 336);
            this.panelFill.TabIndex = 2;
            //
            // panelReport
            //
            this.panelReport.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)
                        | AnchorStyles.Right));
            this.panelReport.Location = new System.Drawing.Point(0, 0);
            this.panelReport.Name = "panelReport";
            this.panelReport.Size = new System.Drawing.Size(619, 339);
            this.panelReport.TabIndex = 7;
            //
            // splitter
            //
            this.splitter.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("splitter.BackgroundImage")));
            this.splitter.ImageHorizontalDown = ((System.Drawing.Image)(resources.GetObject("splitter.ImageHorizontalDown")));
            this.splitter.ImageHorizontalUp = ((System.Drawing.Image)(resources.GetObject("splitter.ImageHorizontalUp")));
            this.splitter.ImageVerticalLeft = ((System.Drawing.Image)(resources.GetObject("splitter.ImageVerticalLeft")));
            this.splitter.ImageVerticalRight = ((System.Drawing.Image)(resources.GetObject("splitter.ImageVerticalRight")));
            this.splitter.Location = new System.Drawing.Point(228, 0);
            this.splitter.MinExtra = 0;
            this.splitter.MinSize = 0;
            this.splitter.Name = "splitter";
            this.splitter.ShadowColor = System.Drawing.Color.FromArgb(((int)(((byte)(38)))), ((int)(((byte)(45)))), ((int)(((byte)(52)))));
            this.splitter.Size = new System.Drawing.Size(5, 336);
            this.splitter.TabIndex = 16;
            this.splitter.TabStop = false;
            this.splitter.DoubleClick += new System.EventHandler(this.splitter_DoubleClick);
            this.splitter.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitter_SplitterMoved);
            //
            // panelRight
            //
            this.panelRight.Controls.Add(this.panelTreeView);
            this.panelRight.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelRight.Location = new System.Drawing.Point(0, 0);
            this.panelRight.Name = "panelRight";
            this.panelRight.Size = new System.Drawing.Size(228, 336);
            this.panelRight.TabIndex = 1;
            //
            // panelTreeView
            //
            this.panelTreeView.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)
                        | AnchorStyles.Right));
            this.panelTreeView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panelTreeView.Controls.Add(this.treeViewDataCarrier);
            this.panelTreeView.Location = new System.Drawing.Point(0, 0);
            this.panelTreeView.Name = "panelTreeView";
            this.panelTreeView.Size = new System.Drawing.Size(228, 336);
            this.panelTreeView.TabIndex = 3;
            //
            // treeViewDataCarrier
            //
            this.treeViewDataCarrier.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.treeViewDataCarrier.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeViewDataCarrier.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.treeViewDataCarrier.HideSelection = false;
            this.treeViewDataCarrier.Location = new System.Drawing.Point(0, 0);
            this.treeViewDataCarrier.Name = "treeViewDataCarrier";
            this.treeViewDataCarrier.ShowPlusMinus = false;
            this.treeViewDataCarrier.ShowRootLines = false;
            this.treeViewDataCarrier.Size = new System.Drawing.Size(224, 332);
            this.treeViewDataCarrier.TabIndex = 0;
            this.treeViewDataCarrier.BeforeCollapse += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeViewDataCarrier_BeforeCollapse);
            this.treeViewDataCarrier.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewDataCarrier_AfterSelect);
            //
            // panelActionPad
            //
            this.panelActionPad.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left)
                        | AnchorStyles.Right)));
            this.panelActionPad.Location = new System.Drawing.Point(5, 348);
            this.panelActionPad.Name = "panelActionPad";
            this.panelActionPad.Size = new System.Drawing.Size(848, 108);
            this.panelActionPad.TabIndex = 25;
            //
            // timerClick
            //
            this.timerClick.Tick += new System.EventHandler(this.timerClick_Tick);
            //
            // FormDataCarrierView
            //
            this.AcceptButton = this.buttonClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.CancelButton = this.buttonClose;
            this.ClientSize = new System.Drawing.Size(860, 545);
            this.Name = "FormDataCarrierView";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelDataCarrierView.ResumeLayout(false);
            this.panelFill.ResumeLayout(false);
            this.panelRight.ResumeLayout(false);
            this.panelTreeView.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
