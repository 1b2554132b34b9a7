/*
 * Holds the HTML text for the about window and a fixed 600x500 window size; any read or write
 * after disposal throws ObjectDisposedException.
 */
namespace Torvozo.PresentationLayer {
  
  using System;
  
  public class AboutBoxManager : TorvoZo.Windows.Forms.SecondaryWindowManager, IAboutBoxManager {

    private string _htmlContent = String.Empty;

    public AboutBoxManager() {
      this.Size = new System.Drawing.Size(600, 500);
      this.ValidationLayout =
        TorvoZo.Windows.Forms.SecondaryWindowForm.ValidationLayoutEnum.NoScanner;
    }

    public string HtmlContent {
      get {
        if (this.Disposed) {
          throw new ObjectDisposedException(this.GetType().Name);
        }
        return this._htmlContent;
      }
      set {
        if (this.Disposed) {
          throw new ObjectDisposedException(this.GetType().Name);
        }
        this._htmlContent = value;
        // Raised on every assignment, even with an unchanged value, so a listening AboutBox
        // re-renders each time.
        this.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("HtmlContent"));
      }
    }
    
  }
  
}
