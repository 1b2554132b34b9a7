namespace TorvoZo.Windows.Forms
{
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using CrystalDecisions.CrystalReports.Engine;
	using TorvoZo.Resources;

	public class ReportPreviewForm : Form
	{
		private ReportDocument _reportDocument;

	    // Designer fields
		private ReportViewerControl reportViewerControl;
		private Timer timerUpdateReportDocument;
	    private IContainer components;

        /// <summary>Parameterless constructor for use by the Visual Studio .NET designer only.</summary>
		public ReportPreviewForm()
		{
            InitializeComponent();
		}

		/// <summary>Contructor of the form that takes a report as parameter.</summary>
		/// <param name="reportDocument">The report to be displayed by the form.</param>
		public ReportPreviewForm(ReportDocument reportDocument)
		{
			// Windows Form Designer support
			this.InitializeComponent();

			// Variables of the form
			this._reportDocument = reportDocument;
        }

        /// <summary>Releases the resources used by the form.</summary>
        /// <param name="disposing">True if disposnig or false if not disposing.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Dipose the managed resources.
                this._reportDocument = null;
                // Only references are dropped here. This form never calls Dispose on the report
                // document, so the caller keeps ownership of it.
                this.reportViewerControl.ReportDocument = null;
                
                if (this.components != null)
                {
                    this.components.Dispose();
                }

                // Dispose recursively the form.
                CrystalReportControlsHelper.DisposeControlsRecursively(this.reportViewerControl, true);
            }

            // Dispose the base.
            base.Dispose(disposing);
        }

        /// <summary>Method required by the Designer.</summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportPreviewForm));
            this.reportViewerControl = new ReportViewerControl();
            this.timerUpdateReportDocument = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // reportViewerControl
            // 
            resources.ApplyResources(this.reportViewerControl, "reportViewerControl");
            this.reportViewerControl.Name = "reportViewerControl";
            this.reportViewerControl.ReportDocument = null;
            // 
            // timerUpdateReportDocument
            // 
            this.timerUpdateReportDocument.Tick += new System.EventHandler(this.timerUpdateReportDocument_Tick);
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.reportViewerControl);
            this.Name = "ReportPreviewForm";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.ResumeLayout(false);
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            // The report is not given to the viewer here. The timer defers the assignment until a
            // later Tick, after the shown form has been processed. The interval is never set, so
            // the Windows Forms default of 100 ms applies.
            this.timerUpdateReportDocument.Start(); // that's a little trick
        }

        private void timerUpdateReportDocument_Tick(object sender, EventArgs e)
        {
            // Stop first, so the report is assigned only once rather than on every tick.
            this.timerUpdateReportDocument.Stop();
            this.reportViewerControl.ReportDocument = this._reportDocument;
        }
	}

    [Obsolete("From V02.02.00: Use ReportPreviewForm instead")]
    public class FormReportPreview : ReportPreviewForm
    {
        public FormReportPreview()
            : base()
        {

        }

        public FormReportPreview(ReportDocument reportDocument)
            : base(reportDocument)
        {
        }
    }
}
