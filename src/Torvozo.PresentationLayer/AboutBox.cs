/*
 * Shows an about window whose HTML body comes from an IAboutBoxManager. The form copies
 * HtmlContent into the base view whenever the manager reports a change, and closes itself when the
 * manager raises CloseWindowRequired. Assigning Manager moves both event subscriptions from the
 * old manager to the new one, and Dispose clears Manager so no handler stays attached.
 */
namespace Torvozo.PresentationLayer {
  
  using System;
  using System.ComponentModel;
  using System.Drawing;
  using System.Windows.Forms;

  public class AboutBox : TorvoZo.Windows.Forms.AboutBoxNew {

    private IAboutBoxManager _manager;

    private IContainer components = null;


    /// <summary>
    /// Without an argument, a new AboutBoxManager is created, so the window starts with its empty
    /// HtmlContent.
    /// </summary>
    public AboutBox() : this(new AboutBoxManager()) { }


    public AboutBox(IAboutBoxManager manager) {
      this.InitializeComponent();
      this.Manager = manager;
    }
    
    public IAboutBoxManager Manager {
      get { return this._manager; }
      set {
        if (this.Manager != null) {
          this.Manager.CloseWindowRequired -= new EventHandler(this.Manager_CloseWindowRequired);
          this.Manager.PropertyChanged -= new PropertyChangedEventHandler(this.Manager_PropertyChanged);
        }
        this._manager = value;
        base.Manager = this._manager;
        if (this.Manager != null) {
          this.Manager.CloseWindowRequired += new EventHandler(this.Manager_CloseWindowRequired);
          this.Manager.PropertyChanged += new PropertyChangedEventHandler(this.Manager_PropertyChanged);
          // The synthetic "AllProperties" name makes the handler push the current HtmlContent at
          // once, so text set before the manager was attached still shows.
          this.Manager_PropertyChanged(this.Manager, new PropertyChangedEventArgs("AllProperties"));
        }
      }
    }
    
    private void Manager_CloseWindowRequired(object sender, EventArgs e) {
      this.Close();
    }

    private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e) {
      if (e.PropertyName == "HtmlContent" || e.PropertyName == "AllProperties") {
        this.SetHtmlContent(this.Manager.HtmlContent);
      }
    }
    
    protected override void Dispose(bool disposing) {
      if( disposing && (this.components != null)) {
        this.components.Dispose();
      }
      base.Dispose(disposing);
      this.Manager = null;
    }

    private void InitializeComponent() {
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
      this.panelHeader.SuspendLayout();
      this.panelMain.SuspendLayout();
      this.SuspendLayout();
      // 
      // AboutBox
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(594, 487);
      this.Name = "AboutBox";
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
      this.panelHeader.ResumeLayout(false);
      this.panelHeader.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();
    }

  }

}
