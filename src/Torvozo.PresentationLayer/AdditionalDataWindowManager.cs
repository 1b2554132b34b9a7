/*
 * Default manager for the additional-data window. It supplies no control and enables no actions,
 * and ApplyToAll starts as true. Navigation, finish and cancel do nothing except reject calls
 * after disposal. All members are virtual, so derived managers can supply real steps and flags
 * while keeping the disposal checks.
 */
namespace Torvozo.PresentationLayer {
  
  using System;
  
  public class AdditionalDataWindowManager : TorvoZo.Windows.Forms.SecondaryWindowManager, IAdditionalDataWindowManager {
    
    private bool _applyToAll = true;
    
    public AdditionalDataWindowManager() {
    }
    
    public virtual System.Windows.Forms.Control AdditionalDataControl {
      get {
        if (this.Disposed) {
          throw new ObjectDisposedException(this.GetType().Name);
        }
        // Null leaves FormAdditionalData's panel empty.
        return null;
      }
    }

    public virtual EnabledActions4AdditionalDataWindowEnum EnabledActions {
      get {
        if (this.Disposed) {
          throw new ObjectDisposedException(this.GetType().Name);
        }
        // None hides Back, Next, Skip, Finish, Skip & Finish and the checkbox in
        // FormAdditionalData, and disables its Cancel button.
        return EnabledActions4AdditionalDataWindowEnum.None;
      }
    }

    public virtual bool ApplyToAll {
      get {
        if (this.Disposed) {
          throw new ObjectDisposedException(this.GetType().Name);
        }
        return this._applyToAll;
      }
      set {
        if (this.Disposed) {
          throw new ObjectDisposedException(this.GetType().Name);
        }
        // PropertyChanged fires only on a real change, so assigning the current value raises
        // nothing.
        if (this.ApplyToAll != value) {
          this._applyToAll = value;
	        this.OnPropertyChanged(new System.ComponentModel.PropertyChangedEventArgs("ApplyToAll"));
        }
      }
    }
    
    public virtual void GoToNext(bool withSkip) {
      if (this.Disposed) {
        throw new ObjectDisposedException(this.GetType().Name);
      }
    }
    
    public virtual void GoToBack() {
      if (this.Disposed) {
        throw new ObjectDisposedException(this.GetType().Name);
      }
    }

    public virtual bool FinishProcess(bool withSkip) {
      if (this.Disposed) {
        throw new ObjectDisposedException(this.GetType().Name);
      }
      // Returning true lets FormAdditionalData set DialogResult.OK and close.
      return true;
    }

    public virtual void CancelProcess() {
      if (this.Disposed) {
        throw new ObjectDisposedException(this.GetType().Name);
      }
    }
    
  }

}
