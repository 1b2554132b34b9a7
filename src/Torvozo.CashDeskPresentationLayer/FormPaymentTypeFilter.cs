/*
 * Edits a payment type filter by mirroring an IPaymentTypeFilterWindowManager in both directions.
 * Manager_PropertyChanged copies manager properties into the controls, either one property by name
 * or all of them for the name "AllProperties". The control event handlers write the user's edits
 * back into the manager. The Manager setter moves the PropertyChanged subscription to the new
 * manager and forces a full refresh, and Dispose detaches touch-screen support and drops the
 * manager.
 */
using System;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.CashDeskPresentationLayer {
  public partial class FormPaymentTypeFilter : SecondaryWindowForm {
    /// <summary>
    /// Backing field. Assign through Manager so that the event subscription and base.Manager stay
    /// in step.
    /// </summary>
    private IPaymentTypeFilterWindowManager _manager;
    private const Int32 _cLocalizationDomain = 16;
    /// <summary>
    /// Each value is a message number within the localization domain _cLocalizationDomain, and
    /// FindMessage reads it.
    /// </summary>
    private enum LocalizationEnum : int {
      PaymentType = 0,
      Amount = 1,
      Indifferent = 2,
      Attribute = 3,
      Value = 4
    }
    private static string FindMessage(LocalizationEnum localizationNumber) {
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
        _cLocalizationDomain, (Int32)localizationNumber);
    }
    public FormPaymentTypeFilter() : this(new PaymentTypeFilterWindowManager()) { }
    public FormPaymentTypeFilter(IPaymentTypeFilterWindowManager manager) {
      // The controls must exist before their texts are localized and before the manager refresh
      // writes into them.
      InitializeComponent();
      // Localized captions are loaded only at run time. In the designer, the texts set in
      // InitializeComponent stay.
      if(!base.DesignMode) {
        this.labelPaymentType.Text = FindMessage(LocalizationEnum.PaymentType) + LocalizedText.Colon;
        this.checkBoxIndifferent.Text = FindMessage(LocalizationEnum.Indifferent);
        this.labelAmount.Text = FindMessage(LocalizationEnum.Amount) + LocalizedText.Colon;
        this.labelAttribute.Text = FindMessage(LocalizationEnum.Attribute) + LocalizedText.Colon;
        this.labelValue.Text = FindMessage(LocalizationEnum.Value) + LocalizedText.Colon;
      }
      this.Manager = manager;
    }
    public IPaymentTypeFilterWindowManager Manager {
      get { return _manager; }
      set {
        // Unsubscribe from the previous manager first, otherwise its changes would keep reaching
        // this form.
        if(this.Manager != null) {
          this.Manager.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
        }
        _manager = value;
        base.Manager = _manager;
        if(this.Manager != null) {
          this.Manager.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
          // Pushes every manager value into the controls at once. Setting a control here can raise
          // its change event, and that event writes the value back into the manager, because
          // Manager is already assigned.
          Manager_PropertyChanged(this.Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
        }
      }
    }
    protected override void OnShown(EventArgs e) {
      base.OnShown(e);
      // Puts the initial focus on the payment type selector once the form is visible.
      this.oneToOnePaymentType.Select();
      this.oneToOnePaymentType.Focus();
    }
    private void Manager_PropertyChanged(object sender,
      System.ComponentModel.PropertyChangedEventArgs e) {
      // Each block runs for its own property name or for "AllProperties". An unknown name changes
      // nothing.
      if(e.PropertyName == "PaymentTypes" || e.PropertyName == "AllProperties") {
        this.oneToOnePaymentType.FillValuesList(this.Manager.PaymentTypes);
      }
      if(e.PropertyName == "SelectedPaymentType" || e.PropertyName == "AllProperties") {
        this.oneToOnePaymentType.SelectedObject = this.Manager.SelectedPaymentType;
      }
      if(e.PropertyName == "IndifferentAmount" || e.PropertyName == "AllProperties") {
        this.checkBoxIndifferent.Checked = this.Manager.IndifferentAmount;
      }
      if(e.PropertyName == "Amount" || e.PropertyName == "AllProperties") {
        this.numericBoxAmount.Value = (Double)this.Manager.Amount;
      }
      if(e.PropertyName == "AmountLabel" || e.PropertyName == "AllProperties") {
        this.labelAmountValue.Text = this.Manager.AmountLabel;
      }
      if(e.PropertyName == "Attributes" || e.PropertyName == "AllProperties") {
        this.oneToOneAttribute.FillValuesList(this.Manager.Attributes);
      }
      if(e.PropertyName == "SelectedAttribute" || e.PropertyName == "AllProperties") {
        this.oneToOneAttribute.SelectedObject = this.Manager.SelectedAttribute;
      }
      if(e.PropertyName == "AttributeValues" || e.PropertyName == "AllProperties") {
        this.oneToOneAttributeValue.FillValuesList(this.Manager.AttributeValues);
      }
      if(e.PropertyName == "SelectedAttributeValue" || e.PropertyName == "AllProperties") {
        this.oneToOneAttributeValue.SelectedObject = this.Manager.SelectedAttributeValue;
      }
      if(e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties") {
        // Adds or removes touch-screen support for all five input controls together.
        if(this.Manager.UseTouchScreenExtension) {
          TouchScreenExtension.Add(this.numericBoxAmount);
          TouchScreenExtension.Add(this.oneToOnePaymentType);
          TouchScreenExtension.Add(this.checkBoxIndifferent);
          TouchScreenExtension.Add(this.oneToOneAttribute);
          TouchScreenExtension.Add(this.oneToOneAttributeValue);
        } else {
          TouchScreenExtension.Remove(this.numericBoxAmount);
          TouchScreenExtension.Remove(this.oneToOnePaymentType);
          TouchScreenExtension.Remove(this.checkBoxIndifferent);
          TouchScreenExtension.Remove(this.oneToOneAttribute);
          TouchScreenExtension.Remove(this.oneToOneAttributeValue);
        }
      }
      // EnabledControls is a bit set, and a control is enabled when its bit is present. For
      // example, PaymentType | Amount enables the payment type selector and the amount box and
      // disables the other three controls.
      if(e.PropertyName == "EnabledControls" || e.PropertyName == "AllProperties") {
        this.oneToOnePaymentType.Enabled = (this.Manager.EnabledControls & Controls4PaymentTypeFilterWindowEnum.PaymentType) != 0;
        this.checkBoxIndifferent.Enabled = (this.Manager.EnabledControls & Controls4PaymentTypeFilterWindowEnum.IndifferentAmount) != 0;
        this.numericBoxAmount.Enabled = (this.Manager.EnabledControls & Controls4PaymentTypeFilterWindowEnum.Amount) != 0;
        this.oneToOneAttribute.Enabled = (this.Manager.EnabledControls & Controls4PaymentTypeFilterWindowEnum.Attribute) != 0;
        this.oneToOneAttributeValue.Enabled = (this.Manager.EnabledControls & Controls4PaymentTypeFilterWindowEnum.AttributeValue) != 0;
      }
    }
    private void oneToOnePaymentType_SelectedObjectChanged(object sender, EventArgs e) {
      if(this.Manager != null) {
        this.Manager.SelectedPaymentType = (OneToOneRelationStruct)this.oneToOnePaymentType.SelectedObject;
      }
    }
    private void checkBoxIndifferent_CheckedChanged(object sender, EventArgs e) {
      if(this.Manager != null) {
        this.Manager.IndifferentAmount = this.checkBoxIndifferent.Checked;
      }
    }
    private void numericBoxAmount_ValueChanged(object sender, EventArgs e) {
      // Without a manager, the edit is neither stored nor reverted.
      if(this.Manager == null) { return; }
      try {
        // new decimal(double) throws OverflowException for values outside the decimal range, NaN
        // or infinity, and the catch below then restores the manager's amount.
        decimal amountToSet = new decimal(numericBoxAmount.Value);
        // Only amounts with at most two decimal places are stored. For example, 12.34 equals its
        // rounding and is passed on, while 12.345 rounds to 12.34, differs, and the box is reset
        // to Manager.Amount.
        if(amountToSet > decimal.MinValue &&
          amountToSet < decimal.MaxValue &&
          amountToSet == decimal.Round((decimal)this.numericBoxAmount.Value, 2)) {
          this.Manager.Amount = amountToSet;
        } else {
          this.numericBoxAmount.Value = (Double)this.Manager.Amount;
        }
      } catch {
        this.numericBoxAmount.Value = (Double)this.Manager.Amount;
      }
    }
    private void oneToOneAttribute_SelectedObjectChanged(object sender, EventArgs e) {
      if(this.Manager != null) {
        this.Manager.SelectedAttribute = (OneToOneRelationStruct)this.oneToOneAttribute.SelectedObject;
      }
    }
    private void oneToOneAttributeValue_SelectedObjectChanged(object sender, EventArgs e) {
      if(this.Manager != null) {
        this.Manager.SelectedAttributeValue = (OneToOneRelationStruct)this.oneToOneAttributeValue.SelectedObject;
      }
    }
    protected override void Dispose(Boolean disposing) {
      if(disposing) {
        // Detaches all five controls from touch-screen support, whatever UseTouchScreenExtension
        // currently says.
        TouchScreenExtension.Remove(this.numericBoxAmount);
        TouchScreenExtension.Remove(this.oneToOnePaymentType);
        TouchScreenExtension.Remove(this.checkBoxIndifferent);
        TouchScreenExtension.Remove(this.oneToOneAttribute);
        TouchScreenExtension.Remove(this.oneToOneAttributeValue);
        if(components != null) { components.Dispose(); }
      }
      base.Dispose(disposing);
      // Clearing Manager unsubscribes from the manager's PropertyChanged and clears base.Manager,
      // so that the manager's event no longer holds this form. This runs on both the disposing and
      // the non-disposing path.
      this.Manager = null;
    }
  }
}
