/*
 * Shows a payments list in a grid, with labels for the remaining, current, captured and money-back
 * amounts, plus a swappable action pad, all driven by an IPaymentsWindowManager. The constructor
 * builds the controls, loads icons, localized texts and the grid's DataTable, and then assigns
 * Manager. Assigning Manager subscribes to the manager's PropertyChanged and replays it with
 * "AllProperties" so every part of the form is filled at once. When the manager's Payments list
 * changes, payments_ListChanged rebuilds the DataTable from that list and restores the focused
 * row. Keys, buttons, double-clicks and focus changes are passed back to the manager, keyed by
 * each payment's Identifier, and closing hands the DialogResult to the manager, which can keep the
 * form open.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using DevExpress.Utils;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
  /// <summary>
  /// This form presents the list of Payments.
  /// </summary>
  public class FormPayments : SecondaryWindowForm
  {
    /// <summary>
    /// Also pushed into base.Manager through a cast to ISecondaryWindowManager, so a non-null
    /// manager must implement that interface as well.
    /// </summary>
    IPaymentsWindowManager _manager;
    /// <summary>
    /// Starts as the helper's default font; payments_ListChanged replaces it with any payment type
    /// or price font whose Height is larger, and then uses it as the grid row font.
    /// </summary>
    System.Drawing.Font _myFont = PresentationLayerHelper.cFont_Family10Normal;
    /// <summary>
    /// Passed as the domain argument to GetLocalizedText in FindMessage; together with a
    /// LocalizationEnum value it selects each text.
    /// </summary>
    const int _cLocalizationDomain = 5;
    /// <summary>
    /// Localized prefix with a trailing colon, set by LoadMessages and joined with the amount
    /// whenever MoneyBackAmount changes; it stays empty in design mode.
    /// </summary>
    string _labelMoneyBack = string.Empty;

    private System.ComponentModel.IContainer components;
    private ActionPadPanel panelActionPad;
    private ActionPad actionPad;
    private ToolStrip toolStripPayment;
    private ToolStripButton buttonEditPayment;
    private ToolStripButton buttonDeletePayment;
    private ToolStripButton buttonViewPayment;
    private ScalingPanel panelPayments;
    private Label labelRemainingAmount;
    private Label labelRemaining;
    private Label labelMoneyBack;
    private Grid grid;
    private GridView gridView;
    private ScalingPanel panelCurrentOperation;
    private Label labelPaymentType;
    private PictureBox pictureBoxColumn1;
    private PictureBox pictureBoxColumn2;
    /// <summary>
    /// payments_ListChanged treats this value as "no usable row" and moves the focus to the last
    /// row instead.
    /// </summary>
    private const int _cWrongSelectedRowIndex = 999999; // used when selected row index cannot be determined or just as a not used value

    /// <summary>
    /// The list whose ListChanged event is currently hooked, kept so the handler can be detached
    /// when the manager supplies another list or the form is disposed; gridView_FocusedRowChanged
    /// also indexes it by row handle.
    /// </summary>
    BindingList<Payment> _payments;
    /// <summary>
    /// Data source of the grid; the column order Identifier, PaymentType, PaymentAmount must match
    /// the object arrays that payments_ListChanged adds.
    /// </summary>
    DataTable _dataTable;
    /// <summary>
    /// The designer's pad, kept so it can be put back into panelActionPad whenever the manager's
    /// PaymentsPad is null; Dispose releases it.
    /// </summary>
    ActionPad _defaultEmptyActionPad;
    private Panel panelGridButton;
    private Panel panelAddButton;
    private ToolStrip toolStripAdd;
    private ToolStripButton buttonAddPayment;
    private Panel panelCurrentAmount;
    private Label labelAmountCaptured;
    private Label labelAmount;

    /// <summary>
    /// The contructor must call the <see cref="Manager"/> setter.
    /// </summary>
    public FormPayments (IPaymentsWindowManager pManager)
    {
      InitializeComponent(); //must be first line in constructor !
      // Captured before any manager pad can replace actionPad inside panelActionPad.
      _defaultEmptyActionPad = actionPad;
      labelRemaining.Text = string.Empty;
      labelRemainingAmount.Text = string.Empty;

      labelPaymentType.Text = string.Empty;
      labelAmount.Text = string.Empty;
      labelAmountCaptured.Text = string.Empty;

      // In the designer, resources, localization and the grid's table setup are skipped.
      if (!this.DesignMode)
      {
        LoadIcons();
        LoadMessages();
        SetGridDataSource();
      }
      // Assigned after SetGridDataSource because the setter replays "AllProperties", which fills
      // _dataTable through payments_ListChanged.
      Manager = pManager;

      this.panelPayments.BorderStyle      = BorderStyle.None;
      this.panelCurrentOperation.BorderStyle = BorderStyle.None;

      // The handler runs once right away to apply the current backgrounds; Dispose detaches it
      // again so style changes no longer reach a disposed form.
      ControlsHelper.StyleChanged += new EventHandler(ControlsHelper_StyleChanged);
      ControlsHelper_StyleChanged(this, EventArgs.Empty);
    }

    /// <summary>
    /// Each panel's size is read before its BackgroundImageScaling is assigned and written back
    /// afterwards, so the panels keep their current size whatever the assignment does to it;
    /// suspending layout lets both panels settle in one layout pass.
    /// </summary>
    void ControlsHelper_StyleChanged(object sender, EventArgs e)
    {
      SuspendLayout();
      Size size = this.panelPayments.Size;
      this.panelPayments.BackgroundImageScaling = CashDeskPanelBase.ProductionListBackground;
      this.panelPayments.Size = size;

      size = this.panelCurrentOperation.Size;
      this.panelCurrentOperation.BackgroundImageScaling = CashDeskPanelBase.CurrentOperationBackground;
      this.panelCurrentOperation.Size = size;
      ResumeLayout();
    }

    /// <summary>
    /// The <see cref="PaymentsWindowManager"/> must be set into this property.
    /// </summary>
    public IPaymentsWindowManager Manager
    {
      set
      {
        // Handlers are removed from the old manager first so it no longer drives this form;
        // assigning null therefore just detaches, which Dispose relies on.
        if (this.Manager != null)
        {
          this.Manager.PropertyChanged              -= Manager_PropertyChanged;
          this.Manager.SecondaryWindowRequired      -= new SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
        }
        _manager = value;
        base.Manager = (ISecondaryWindowManager)_manager;
        if (this.Manager != null)
        {
          // PropertyChanged is attached before the replay; the "AllProperties" call then updates
          // the grid, labels, pad, touch support and buttons in one pass.
          this.Manager.PropertyChanged              += Manager_PropertyChanged;
          Manager_PropertyChanged(this.Manager, new PropertyChangedEventArgs("AllProperties"));
          this.Manager.SecondaryWindowRequired      += new SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
        }
      }
      get
      {
        return _manager;
      }
    }

    /// <summary>
    /// passes the dialog result to the manager and cancels closing if the process cannot be finished
    /// </summary>
    /// <param name="e"></param>
    protected override void OnClosing(CancelEventArgs e)
    {
      // The manager receives the form's DialogResult before FinishProcess so it can tell OK from
      // Cancel; if FinishProcess returns false, e.Cancel keeps the form open, and the same happens
      // when Escape calls Close.
      base.OnClosing(e);
      if (this.Manager != null)
      {
        this.Manager.DialogResult = this.DialogResult;
        if (!this.Manager.FinishProcess())
        {
          e.Cancel = true;
        }
      }
    }

    /// <summary>
    /// handle keydown
    /// </summary>
    /// <param name="e"></param>
    protected override void OnKeyDown(KeyEventArgs e)
    {
      // Keys already handled by the base class are ignored; Escape closes; numpad plus or OemPlus
      // adds; Delete deletes and Insert edits the selected payment, which must exist and have a
      // non-empty Identifier.
      base.OnKeyDown(e);
      if (!e.Handled)
      {
        if (e.KeyCode == Keys.Escape)
        {
          this.Close();
        }
        else if (this.Manager != null)
        {
          if (e.KeyCode == Keys.Add || e.KeyCode == Keys.Oemplus)
          {
            // (flags & X) == X is true only when every bit of X is set in EnabledActions, matching
            // the test used to enable the buttons.
            if ((this.Manager.EnabledActions & EnabledActions4PaymentsWindowEnum.AddCurrentPayment) == EnabledActions4PaymentsWindowEnum.AddCurrentPayment)
            {
              this.Manager.AddCurrentPayment();
            }
          }
          else if (e.KeyCode == Keys.Delete)
          {
            if (this.Manager.SelectedPayment != null && !string.IsNullOrEmpty(this.Manager.SelectedPayment.Identifier))
            {
              if ((this.Manager.EnabledActions & EnabledActions4PaymentsWindowEnum.DeletePayment) == EnabledActions4PaymentsWindowEnum.DeletePayment)
              {
                this.Manager.DeletePayment(this.Manager.SelectedPayment.Identifier);
              }
            }
          }
          else if (e.KeyCode == Keys.Insert)
          {
            if (this.Manager.SelectedPayment != null && !string.IsNullOrEmpty(this.Manager.SelectedPayment.Identifier))
            {
              if ((this.Manager.EnabledActions & EnabledActions4PaymentsWindowEnum.EditPayment) == EnabledActions4PaymentsWindowEnum.EditPayment)
              {
                this.Manager.EditPayment(this.Manager.SelectedPayment.Identifier);
              }
            }
          }
        }
      }
    }

    void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      // Each block runs for its own property name or for "AllProperties", so a full refresh goes
      // through all blocks in order.
      if (this.Manager != null)
      {
        if (e.PropertyName == "Payments" || e.PropertyName == "AllProperties")
        {
          BindingList<Payment> list = this.Manager.Payments;
          // The handler is rehooked only for a different list instance, since the current list is
          // already observed; the synthetic Reset rebuilds the grid at once. A null list leaves
          // the grid rows as they were.
          if (list != _payments)
          {
            if (_payments != null)
            {
              _payments.ListChanged -= new ListChangedEventHandler(payments_ListChanged);
            }
            _payments = list;
            if (_payments != null)
            {
              _payments.ListChanged += new ListChangedEventHandler(payments_ListChanged);
              payments_ListChanged(_payments, new ListChangedEventArgs(ListChangedType.Reset, 0));
            }
          }
        }
        if (e.PropertyName == "SelectedPayment" || e.PropertyName == "AllProperties")
        {
          Payment selectedPayment = this.Manager.SelectedPayment;
          BindingList<Payment> list = this.Manager.Payments;
          if (selectedPayment != null && list != null && list.Count > 0)
          {
            // Searches for the position of the payment with the same non-empty Identifier; with
            // identifiers A, B, C and B selected, index becomes 1. Moving the focus raises
            // gridView_FocusedRowChanged, which writes SelectedPayment back from _payments.
            int index = 0;
            foreach (Payment payment in list)
            {
              if (payment != null && payment.Identifier != null &&
                payment.Identifier != string.Empty && payment.Identifier == selectedPayment.Identifier)
              {
                break;
              }
              index++;
            }
            this.gridView.FocusedRowHandle = index;
          }
        }
        if (e.PropertyName == "RemainingAmountValue" || e.PropertyName == "AllProperties")
        {
          // CustomText supplies text, font and colour together; a null value only clears the text,
          // so the label keeps its previous font and colour.
          CustomText customText = this.Manager.RemainingAmountValue;
          if (customText != null)
          {
            this.labelRemainingAmount.Text = customText.Text;
            this.labelRemainingAmount.Font = customText.Font;
            this.labelRemainingAmount.ForeColor = customText.Color;
          }
          else
          {
            this.labelRemainingAmount.Text = string.Empty;
          }
        }
        if (e.PropertyName == "CurrentPaymentType" || e.PropertyName == "AllProperties")
        {
          CustomText customText = this.Manager.CurrentPaymentType;
          if (customText != null)
          {
            this.labelPaymentType.Text = customText.Text;
            this.labelPaymentType.Font = customText.Font;
            this.labelPaymentType.ForeColor = customText.Color;
          }
          else
          {
            this.labelPaymentType.Text = string.Empty;
          }
        }
        if (e.PropertyName == "CurrentPaymentValue" || e.PropertyName == "AllProperties")
        {
          CustomText customText = this.Manager.CurrentPaymentValue;
          if (customText != null)
          {
            this.labelAmount.Text = customText.Text;
            this.labelAmount.Font = customText.Font;
            this.labelAmount.ForeColor = customText.Color;
          }
          else
          {
            this.labelAmount.Text = string.Empty;
          }
        }
        if (e.PropertyName == "CurrentPaymentValueCaptured" || e.PropertyName == "AllProperties")
        {
          CustomText customText = this.Manager.CurrentPaymentValueCaptured;
          if (customText != null)
          {
            this.labelAmountCaptured.Text = customText.Text;
            this.labelAmountCaptured.Font = customText.Font;
            this.labelAmountCaptured.ForeColor = customText.Color;
          }
          else
          {
            this.labelAmountCaptured.Text = string.Empty;
          }
        }
        if (e.PropertyName == "MoneyBackAmount" || e.PropertyName == "AllProperties")
        {
          CustomText customText = this.Manager.MoneyBackAmount;
          // Builds prefix + space + amount; a null or empty amount blanks the whole label, prefix
          // included.
          if (customText != null && !string.IsNullOrEmpty(customText.Text))
          {
            this.labelMoneyBack.Text = string.Concat(_labelMoneyBack, " ", customText.Text);
            this.labelMoneyBack.Font = customText.Font;
            this.labelMoneyBack.ForeColor = customText.Color;
          }
          else
          {
            this.labelMoneyBack.Text = string.Empty;
          }
        }

        if (e.PropertyName == "PaymentsPad" || e.PropertyName == "AllProperties")
        {
          // Controls.Clear removes the current pad without disposing it, so _defaultEmptyActionPad
          // can be added back later; a manager pad is docked to fill the panel.
          this.panelActionPad.Controls.Clear();
          ActionPad actionPad = this.Manager.PaymentsPad;
          if (actionPad != null)
          {
            actionPad.Dock = DockStyle.Fill;
            this.panelActionPad.Controls.Add(actionPad);
          }
          else
          {
            this.panelActionPad.Controls.Add(_defaultEmptyActionPad);
          }
        }

        if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
        {
          // The grid (with the GridPad layout) and both tool strips get touch support together and
          // lose it together; Dispose removes it as well.
          if (this.Manager.UseTouchScreenExtension)
          {
            TouchScreenExtension.Add(grid,PresentationLayerHelper.GridPad);
            TouchScreenExtension.Add(toolStripPayment);
            TouchScreenExtension.Add(toolStripAdd);
          }
          else
          {
            TouchScreenExtension.Remove(grid);
            TouchScreenExtension.Remove(toolStripPayment);
            TouchScreenExtension.Remove(toolStripAdd);
          }
        }
        if (e.PropertyName == "EnabledActions" || e.PropertyName == "AllProperties")
        {
          EnabledActions4PaymentsWindowEnum actions = this.Manager.EnabledActions;
          // Each button is enabled only when all bits of its flag are set.
          buttonAddPayment.Enabled = (actions & EnabledActions4PaymentsWindowEnum.AddCurrentPayment) == EnabledActions4PaymentsWindowEnum.AddCurrentPayment;
          buttonEditPayment.Enabled = (actions & EnabledActions4PaymentsWindowEnum.EditPayment) == EnabledActions4PaymentsWindowEnum.EditPayment;
          buttonViewPayment.Enabled = (actions & EnabledActions4PaymentsWindowEnum.ViewPayment) == EnabledActions4PaymentsWindowEnum.ViewPayment;
          buttonDeletePayment.Enabled = (actions & EnabledActions4PaymentsWindowEnum.DeletePayment) == EnabledActions4PaymentsWindowEnum.DeletePayment;

          // ClickOK and ClickCancel are mirrored into the base window's AvailableActions, setting
          // or clearing only BtnOk or BtnCancel and leaving other bits unchanged; these tests pass
          // when any bit of the flag is set.
          if ((actions & EnabledActions4PaymentsWindowEnum.ClickOK) != 0)
          {
            this.Manager.AvailableActions |= SecondaryWindowForm.EnabledActionsEnum.BtnOk;
          }
          else
          {
            this.Manager.AvailableActions &= ~SecondaryWindowForm.EnabledActionsEnum.BtnOk;
          }

          if ((actions & EnabledActions4PaymentsWindowEnum.ClickCancel) != 0)
          {
            this.Manager.AvailableActions |= SecondaryWindowForm.EnabledActionsEnum.BtnCancel;
          }
          else
          {
            this.Manager.AvailableActions &= ~SecondaryWindowForm.EnabledActionsEnum.BtnCancel;
          }
        }
      }
    }

    void Manager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
    {
      // The request is handed to HelperClass together with this form.
      HelperClass.OnWindowRequired(this, e);
    }

    /// <summary>
    /// Load all icons used on form Payments
    /// </summary>
    void LoadIcons()
    {
      // Each image is fetched at 32 by 32 pixels from the resource accessor and replaces the one
      // loaded by InitializeComponent.
      buttonEditPayment.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Edit", 32, 32);
      buttonDeletePayment.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Delete", 32, 32);
      buttonViewPayment.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Document-View", 32, 32);
      buttonAddPayment.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Add", 32, 32);
    }

    /// <summary>
    /// called for localizing texts.
    /// </summary>
    void LoadMessages()                                        
    {
      // The remaining caption and the money-back prefix get a localized colon; the money-back text
      // is only stored, because its label is rebuilt on every MoneyBackAmount change.
      labelRemaining.Text = FindMessage(LocalizationEnum.RemainingLabel) + LocalizedText.Colon;
      buttonEditPayment.ToolTipText = FindMessage(LocalizationEnum.ButtonEdit);
      buttonDeletePayment.ToolTipText = FindMessage(LocalizationEnum.ButtonDelete);
      buttonViewPayment.ToolTipText = FindMessage(LocalizationEnum.ButtonView);
      buttonAddPayment.ToolTipText = FindMessage(LocalizationEnum.ButtonAdd);

      _labelMoneyBack = FindMessage(LocalizationEnum.AmountMoneyBack) + LocalizedText.Colon;
    }

    /// <summary>
    /// Structure the data structures.
    /// </summary>
    void SetGridDataSource()
    {
      // Identifier uses the default string column type, while the two shown columns hold
      // CustomText objects that gridView_CustomDrawCell renders.
      _dataTable = new DataTable();
      _dataTable.Columns.Add("Identifier");
      _dataTable.Columns.Add("PaymentType", typeof(CustomText));
      _dataTable.Columns.Add("PaymentAmount", typeof(CustomText));
      grid.DataSource = _dataTable;

      GridColumn column;
      column = gridView.Columns["Identifier"];
      // The Identifier column is removed from the view but stays in the table, so the button
      // handlers can still read it by field name from the focused data.
      gridView.Columns.RemoveAt(gridView.Columns.IndexOf(column));
      column = gridView.Columns["PaymentType"];
      column.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default;
      column.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;
      column = gridView.Columns["PaymentAmount"];
      // Payment types keep the default horizontal alignment and amounts are right-aligned (Far);
      // both are centred vertically.
      column.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
      column.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center;
    }

    /// <summary>
    /// Manages grid updates.
    /// </summary>
    void payments_ListChanged(object sender, EventArgs e)
    {
      // The focused row is measured against the old row count, so this has to run before
      // Rows.Clear. Example: 3 rows with row 1 focused and a list of 4 gives the sentinel, so the
      // new last row 3 is focused; 3 rows with row 2 focused and a list of 2 also gives the
      // sentinel, so row 1 is focused; an unchanged count keeps row 1.
      if (this.Manager == null)
      {
        return;
      }

      // kept current row position before changing the source list
      int selectedRowIndex = _cWrongSelectedRowIndex;
      if (this.Manager.Payments != null)
      {
        int newNumberOfItemsInList = this.Manager.Payments.Count;
        selectedRowIndex = this.gridView.FocusedRowHandle; // current position in the grid
        if (newNumberOfItemsInList > _dataTable.Rows.Count)
        {
          selectedRowIndex = _cWrongSelectedRowIndex; // means not valid anymore
        }
        else if (newNumberOfItemsInList < _dataTable.Rows.Count)
        {
          if (selectedRowIndex > Manager.Payments.Count - 1)
          {
            selectedRowIndex = _cWrongSelectedRowIndex; // means not valid anymore
          }
        }
      }

      // remove old items
      _dataTable.Rows.Clear();   

      if (this.Manager.Payments != null && this.Manager.Payments.Count > 0)
      {
        // Rows are added in list order, so a grid row handle equals the payment's index in the
        // list, which gridView_FocusedRowChanged depends on.
        foreach (Payment payment in this.Manager.Payments)
        {
          // The tallest font among all payment types and prices becomes the row font, so every row
          // fits the largest text; RowAutoHeight is on in the designer.
          if (payment.PaymentType.Font.Height > _myFont.Height)
          {
            _myFont = payment.PaymentType.Font;
          }
          if (payment.Price.Font.Height > _myFont.Height)
          {
            _myFont = payment.Price.Font;
          }
          _dataTable.Rows.Add(new object[] { payment.Identifier, payment.PaymentType, payment.Price });
        }

        // Restores Row position
        if (selectedRowIndex == _cWrongSelectedRowIndex)
        {
          // set cursor on last payment + scroll to last position
          gridView.FocusedRowHandle = _dataTable.Rows.Count - 1;
          selectedRowIndex = gridView.FocusedRowHandle;
        }
        else
        {
          gridView.FocusedRowHandle = selectedRowIndex;
        }

        this.gridView.Appearance.Row.Font = _myFont;
      }
      else
      {
        // no rows
        selectedRowIndex = _cWrongSelectedRowIndex;
      }

      // The grid is repainted and given focus so keyboard input goes to the list after each
      // rebuild.
      this.grid.Update();
      this.grid.Select();
    }

    /// <summary>
    /// Handle button for editing an element in the list.
    /// </summary>
    /// <param name="sender">
    /// the sender
    /// </param>
    /// <param name="e">
    /// the event arguments
    /// </param>
    void buttonEditPayment_Click(object sender, EventArgs e)
    {
      // The Identifier is read from the hidden field of the first selected row and passed to the
      // manager.
      Manager.EditPayment((string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Identifier"));
    }

    /// <summary>
    /// Handle button for deleting an element in the list.
    /// </summary>
    /// <param name="sender">
    /// the sender
    /// </param>
    /// <param name="e">
    /// the event arguments
    /// </param>
    void buttonDeletePayment_Click(object sender, EventArgs e)
    {
      Manager.DeletePayment((string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Identifier"));
    }

    /// <summary>
    /// Handle button for viewing an element in the list.
    /// </summary>
    /// <param name="sender">
    /// the sender
    /// </param>
    /// <param name="e">
    /// The event arguments
    /// </param>
    void buttonViewPayment_Click(object sender, EventArgs e)
    {
      // Details are requested only when the grid has rows and a list is attached.
      if (_dataTable.Rows.Count > 0 && _payments != null)
      {
        Manager.ShowPaymentDetails((string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Identifier"));
      }
    }

    void buttonAddPayment_Click(object sender, EventArgs e)
    {
      Manager.AddCurrentPayment();
    }

    void gridView_CustomDrawCell(object sender, RowCellCustomDrawEventArgs e)
    {
      // Cells hold CustomText objects, so the drawn text and font come from that object rather
      // than the cell's default string; Handled stays false so the grid still does the drawing
      // with the changed appearance. The object's colour is not applied here.
      object cellValue = gridView.GetRowCellValue(e.RowHandle, e.Column);
      if (e.Column.Name == "colPaymentType" ||
        e.Column.Name == "colPaymentAmount")
      {
        if (cellValue is CustomText)
        {
          CustomText customText = (CustomText)cellValue;

          e.Appearance.BeginUpdate();
          e.Appearance.Font = customText.Font;
          e.DisplayText = customText.Text;
          e.Appearance.EndUpdate();

          e.Handled = false;
        }
      }
    }

    void gridView_DoubleClick(object sender, EventArgs e)
    {
      // A double-click counts as View, so the ViewPayment flag in EnabledActions gates it.
      if (this.buttonViewPayment.Enabled)
      {
        this.buttonViewPayment_Click(sender, e);
      }
    }

    void gridView_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
    {
      // The row handle is used directly as an index into _payments. Negative handles, or handles
      // past the end, set SelectedPayment to null.
      if (_dataTable.Rows.Count > 0 && _payments != null && e.FocusedRowHandle >= 0 && e.FocusedRowHandle < _payments.Count)
      {
        this.Manager.SelectedPayment = _payments[e.FocusedRowHandle];
      }
      else
      {
        this.Manager.SelectedPayment = null;
      }
    }

    void panelPayments_BackgroundImageChanged(object sender, EventArgs e)
    {
      // The part of the panel background that lies under the grid (source rectangle = grid
      // location and size in panel coordinates) is copied into a bitmap of the grid's size, so the
      // grid appears to show the panel's image.
      if (this.panelPayments.BackgroundImage != null && this.grid.Width > 0 && this.grid.Height > 0)
      {
        Bitmap bitmap = new Bitmap(grid.Width, grid.Height);
        using (Graphics graphics = Graphics.FromImage(bitmap))
        {
          graphics.DrawImage(this.panelPayments.BackgroundImage, new Rectangle(0, 0, grid.Width, grid.Height), new Rectangle(this.grid.Location, this.grid.Size), GraphicsUnit.Pixel);
        }
        // The previous bitmap is disposed only after the new one is assigned, so the grid never
        // holds a disposed image.
        Image image = this.grid.BackgroundImage;
        this.grid.BackgroundImage = bitmap;
        if (image != null)
        {
          image.Dispose();
        }
      }
    }

    #region Microsoft code

    protected override void Dispose(bool disposing)
    {
      // Detaches the touch extension, the list and style events and releases owned objects; after
      // base.Dispose, setting Manager to null detaches the manager's handlers.
      if (disposing)
      {
        TouchScreenExtension.Remove(grid);
        TouchScreenExtension.Remove(toolStripPayment);
        TouchScreenExtension.Remove(toolStripAdd);

        if (_dataTable != null)
        {
          _dataTable.Dispose();
          _dataTable = null;
        }
        if (_defaultEmptyActionPad != null)
        {
          _defaultEmptyActionPad.Dispose();
          _defaultEmptyActionPad = null;
        }

        if (_payments != null)
        {
          _payments.ListChanged -= new ListChangedEventHandler(payments_ListChanged);
        }

        ControlsHelper.StyleChanged -= new EventHandler(ControlsHelper_StyleChanged);

        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
      this.Manager = null;
    }

    private static string FindMessage(LocalizationEnum localizationNumber)
    {
      // Looks up the text in the localization file MdbFileName, under domain _cLocalizationDomain
      // and with the enum value as the message number.
      return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
    }

    /// <summary>
    /// Creates and lays out the controls and configures the controls inherited from the base form.
    /// It wires the button clicks, the grid's CustomDrawCell, FocusedRowChanged and DoubleClick,
    /// and panelPayments.BackgroundImageChanged. The sample texts set here are cleared in the
    /// constructor or replaced by manager values.
    /// </summary>
    void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPayments));
      this.panelActionPad = new TorvoZo.Windows.Forms.ActionPadPanel();
      this.actionPad = new TorvoZo.Windows.Forms.ActionPad();
      this.panelGridButton = new System.Windows.Forms.Panel();
      this.toolStripPayment = new System.Windows.Forms.ToolStrip();
      this.buttonEditPayment = new System.Windows.Forms.ToolStripButton();
      this.buttonDeletePayment = new System.Windows.Forms.ToolStripButton();
      this.buttonViewPayment = new System.Windows.Forms.ToolStripButton();
      this.panelPayments = new TorvoZo.Windows.Forms.ScalingPanel();
      this.pictureBoxColumn1 = new System.Windows.Forms.PictureBox();
      this.labelRemainingAmount = new System.Windows.Forms.Label();
      this.labelRemaining = new System.Windows.Forms.Label();
      this.labelMoneyBack = new System.Windows.Forms.Label();
      this.grid = new TorvoZo.Windows.Forms.Grid();
      this.gridView = new DevExpress.XtraGrid.Views.Grid.GridView();
      this.panelCurrentOperation = new TorvoZo.Windows.Forms.ScalingPanel();
      this.pictureBoxColumn2 = new System.Windows.Forms.PictureBox();
      this.panelCurrentAmount = new System.Windows.Forms.Panel();
      this.labelAmount = new System.Windows.Forms.Label();
      this.labelAmountCaptured = new System.Windows.Forms.Label();
      this.labelPaymentType = new System.Windows.Forms.Label();
      this.panelAddButton = new System.Windows.Forms.Panel();
      this.toolStripAdd = new System.Windows.Forms.ToolStrip();
      this.buttonAddPayment = new System.Windows.Forms.ToolStripButton();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
      this.panelHeader.SuspendLayout();
      this.panelMain.SuspendLayout();
      this.panelUserControl.SuspendLayout();
      this.panelActionPad.SuspendLayout();
      this.panelGridButton.SuspendLayout();
      this.toolStripPayment.SuspendLayout();
      this.panelPayments.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxColumn1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.gridView)).BeginInit();
      this.panelCurrentOperation.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxColumn2)).BeginInit();
      this.panelCurrentAmount.SuspendLayout();
      this.panelAddButton.SuspendLayout();
      this.toolStripAdd.SuspendLayout();
      this.SuspendLayout();
      // 
      // labelGlossaryDefinition
      // 
      this.labelGlossaryDefinition.AutoEllipsis = true;
      this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 510);
      this.labelGlossaryDefinition.Size = new System.Drawing.Size(620, 52);
      // 
      // pictureBoxObjectImage
      // 
      this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 517);
      // 
      // panelHeader
      // 
      this.panelHeader.Size = new System.Drawing.Size(852, 26);
      // 
      // panelMain
      // 
      this.panelMain.Size = new System.Drawing.Size(852, 506);
      // 
      // panelUserControl
      // 
      this.panelUserControl.Controls.Add(this.panelAddButton);
      this.panelUserControl.Controls.Add(this.panelCurrentOperation);
      this.panelUserControl.Controls.Add(this.panelPayments);
      this.panelUserControl.Controls.Add(this.panelGridButton);
      this.panelUserControl.Controls.Add(this.panelActionPad);
      this.panelUserControl.Size = new System.Drawing.Size(852, 480);
      // 
      // panelActionPad
      // 
      this.panelActionPad.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.panelActionPad.AutoSize = true;
      this.panelActionPad.BackColor = System.Drawing.Color.Transparent;
      this.panelActionPad.Controls.Add(this.actionPad);
      this.panelActionPad.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.panelActionPad.Location = new System.Drawing.Point(2, 283);
      this.panelActionPad.Name = "panelActionPad";
      this.panelActionPad.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
      this.panelActionPad.ShadeGroups = false;
      this.panelActionPad.Size = new System.Drawing.Size(848, 194);
      this.panelActionPad.SmartResize = false;
      this.panelActionPad.TabIndex = 11;
      // 
      // actionPad
      // 
      this.actionPad.BackColor = System.Drawing.Color.Transparent;
      this.actionPad.CutHorizontal = 9;
      this.actionPad.CutVertical = 15;
      this.actionPad.Dock = System.Windows.Forms.DockStyle.Fill;
      this.actionPad.FileName = "";
      this.actionPad.Font = new System.Drawing.Font("Tahoma", 8.25F);
      this.actionPad.Location = new System.Drawing.Point(0, 0);
      this.actionPad.Margin = 8;
      this.actionPad.Name = "actionPad";
      this.actionPad.Size = new System.Drawing.Size(848, 194);
      this.actionPad.TabIndex = 0;
      // 
      // panelGridButton
      // 
      this.panelGridButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.panelGridButton.Controls.Add(this.toolStripPayment);
      this.panelGridButton.Location = new System.Drawing.Point(805, 3);
      this.panelGridButton.Name = "panelGridButton";
      this.panelGridButton.Size = new System.Drawing.Size(44, 192);
      this.panelGridButton.TabIndex = 174;
      // 
      // toolStripPayment
      // 
      this.toolStripPayment.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.toolStripPayment.AutoSize = false;
      this.toolStripPayment.BackColor = System.Drawing.Color.Transparent;
      this.toolStripPayment.CanOverflow = false;
      this.toolStripPayment.Dock = System.Windows.Forms.DockStyle.None;
      this.toolStripPayment.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripPayment.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.buttonEditPayment,
            this.buttonDeletePayment,
            this.buttonViewPayment});
      this.toolStripPayment.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripPayment.Location = new System.Drawing.Point(-1, 1);
      this.toolStripPayment.Name = "toolStripPayment";
      this.toolStripPayment.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
      this.toolStripPayment.Size = new System.Drawing.Size(42, 291);
      this.toolStripPayment.Stretch = true;
      this.toolStripPayment.TabIndex = 0;
      // 
      // buttonEditPayment
      // 
      this.buttonEditPayment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.buttonEditPayment.Image = ((System.Drawing.Image)(resources.GetObject("buttonEditPayment.Image")));
      this.buttonEditPayment.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.buttonEditPayment.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonEditPayment.Name = "buttonEditPayment";
      this.buttonEditPayment.Size = new System.Drawing.Size(40, 36);
      this.buttonEditPayment.ToolTipText = "Edit one payment";
      this.buttonEditPayment.Click += new System.EventHandler(this.buttonEditPayment_Click);
      // 
      // buttonDeletePayment
      // 
      this.buttonDeletePayment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.buttonDeletePayment.Image = ((System.Drawing.Image)(resources.GetObject("buttonDeletePayment.Image")));
      this.buttonDeletePayment.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.buttonDeletePayment.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonDeletePayment.Name = "buttonDeletePayment";
      this.buttonDeletePayment.Size = new System.Drawing.Size(40, 36);
      this.buttonDeletePayment.ToolTipText = "Delete one payment";
      this.buttonDeletePayment.Click += new System.EventHandler(this.buttonDeletePayment_Click);
      // 
      // buttonViewPayment
      // 
      this.buttonViewPayment.BackColor = System.Drawing.SystemColors.Control;
      this.buttonViewPayment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.buttonViewPayment.Image = ((System.Drawing.Image)(resources.GetObject("buttonViewPayment.Image")));
      this.buttonViewPayment.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.buttonViewPayment.ImageTransparentColor = System.Drawing.SystemColors.Control;
      this.buttonViewPayment.Name = "buttonViewPayment";
      this.buttonViewPayment.Size = new System.Drawing.Size(40, 36);
      this.buttonViewPayment.ToolTipText = "Detail one payment";
      this.buttonViewPayment.Click += new System.EventHandler(this.buttonViewPayment_Click);
      // 
      // panelPayments
      // 
      this.panelPayments.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.panelPayments.BackColor = System.Drawing.Color.Transparent;
      this.panelPayments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.panelPayments.Controls.Add(this.pictureBoxColumn1);
      this.panelPayments.Controls.Add(this.labelRemainingAmount);
      this.panelPayments.Controls.Add(this.labelRemaining);
      this.panelPayments.Controls.Add(this.labelMoneyBack);
      this.panelPayments.Controls.Add(this.grid);
      this.panelPayments.CutHorizontal = 10;
      this.panelPayments.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.panelPayments.Location = new System.Drawing.Point(3, 3);
      this.panelPayments.Name = "panelPayments";
      this.panelPayments.Size = new System.Drawing.Size(796, 192);
      this.panelPayments.TabIndex = 0;
      this.panelPayments.BackgroundImageChanged += new System.EventHandler(this.panelPayments_BackgroundImageChanged);
      // 
      // pictureBoxColumn1
      // 
      this.pictureBoxColumn1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.pictureBoxColumn1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxColumn1.Image")));
      this.pictureBoxColumn1.Location = new System.Drawing.Point(647, 0);
      this.pictureBoxColumn1.Name = "pictureBoxColumn1";
      this.pictureBoxColumn1.Size = new System.Drawing.Size(1, 130);
      this.pictureBoxColumn1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
      this.pictureBoxColumn1.TabIndex = 194;
      this.pictureBoxColumn1.TabStop = false;
      // 
      // labelRemainingAmount
      // 
      this.labelRemainingAmount.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.labelRemainingAmount.AutoEllipsis = true;
      this.labelRemainingAmount.Font = new System.Drawing.Font("Tahoma", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelRemainingAmount.Location = new System.Drawing.Point(651, 156);
      this.labelRemainingAmount.Name = "labelRemainingAmount";
      this.labelRemainingAmount.Size = new System.Drawing.Size(143, 24);
      this.labelRemainingAmount.TabIndex = 3;
      this.labelRemainingAmount.Text = "0,00 €";
      this.labelRemainingAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
      this.labelRemainingAmount.UseMnemonic = false;
      // 
      // labelRemaining
      // 
      this.labelRemaining.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.labelRemaining.AutoEllipsis = true;
      this.labelRemaining.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelRemaining.Location = new System.Drawing.Point(509, 156);
      this.labelRemaining.Name = "labelRemaining";
      this.labelRemaining.Size = new System.Drawing.Size(138, 24);
      this.labelRemaining.TabIndex = 2;
      this.labelRemaining.Text = "Remaining:";
      this.labelRemaining.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.labelRemaining.UseMnemonic = false;
      // 
      // labelMoneyBack
      // 
      this.labelMoneyBack.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.labelMoneyBack.AutoEllipsis = true;
      this.labelMoneyBack.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelMoneyBack.Location = new System.Drawing.Point(4, 156);
      this.labelMoneyBack.Name = "labelMoneyBack";
      this.labelMoneyBack.Size = new System.Drawing.Size(499, 24);
      this.labelMoneyBack.TabIndex = 1;
      this.labelMoneyBack.Text = "Money Back:";
      this.labelMoneyBack.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.labelMoneyBack.UseMnemonic = false;
      // 
      // grid
      // 
      this.grid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.grid.DefaultImageAlignment = TorvoZo.Windows.Forms.Grid.ImageAlignment.CenterCenter;
      this.grid.EmbeddedNavigator.Name = "";
      this.grid.Location = new System.Drawing.Point(2, 3);
      this.grid.MainView = this.gridView;
      this.grid.Name = "grid";
      this.grid.Size = new System.Drawing.Size(790, 144);
      this.grid.TabIndex = 0;
      this.grid.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView});
      // 
      // gridView
      // 
      this.gridView.ActiveFilterEnabled = false;
      this.gridView.Appearance.Empty.BackColor = System.Drawing.Color.Transparent;
      this.gridView.Appearance.Empty.Options.UseBackColor = true;
      this.gridView.Appearance.Row.BackColor = System.Drawing.Color.Transparent;
      this.gridView.Appearance.Row.Options.UseBackColor = true;
      this.gridView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
      this.gridView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
      this.gridView.GridControl = this.grid;
      this.gridView.Name = "gridView";
      this.gridView.OptionsBehavior.Editable = false;
      this.gridView.OptionsCustomization.AllowColumnMoving = false;
      this.gridView.OptionsCustomization.AllowColumnResizing = false;
      this.gridView.OptionsCustomization.AllowFilter = false;
      this.gridView.OptionsCustomization.AllowGroup = false;
      this.gridView.OptionsCustomization.AllowSort = false;
      this.gridView.OptionsPrint.UsePrintStyles = true;
      this.gridView.OptionsSelection.EnableAppearanceFocusedCell = false;
      this.gridView.OptionsSelection.EnableAppearanceHideSelection = false;
      this.gridView.OptionsSelection.UseIndicatorForSelection = false;
      this.gridView.OptionsView.RowAutoHeight = true;
      this.gridView.OptionsView.ShowColumnHeaders = false;
      this.gridView.OptionsView.ShowDetailButtons = false;
      this.gridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
      this.gridView.OptionsView.ShowGroupPanel = false;
      this.gridView.OptionsView.ShowHorzLines = false;
      this.gridView.OptionsView.ShowIndicator = false;
      this.gridView.OptionsView.ShowPreviewLines = false;
      this.gridView.OptionsView.ShowVertLines = false;
      this.gridView.PaintStyleName = "WindowsXP";
      this.gridView.ScrollStyle = DevExpress.XtraGrid.Views.Grid.ScrollStyleFlags.LiveVertScroll;
      this.gridView.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always;
      this.gridView.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.gridView_CustomDrawCell);
      this.gridView.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridView_FocusedRowChanged);
      this.gridView.DoubleClick += new System.EventHandler(this.gridView_DoubleClick);
      // 
      // panelCurrentOperation
      // 
      this.panelCurrentOperation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.panelCurrentOperation.BackColor = System.Drawing.Color.Transparent;
      this.panelCurrentOperation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.panelCurrentOperation.Controls.Add(this.pictureBoxColumn2);
      this.panelCurrentOperation.Controls.Add(this.panelCurrentAmount);
      this.panelCurrentOperation.Controls.Add(this.labelPaymentType);
      this.panelCurrentOperation.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.panelCurrentOperation.Location = new System.Drawing.Point(2, 207);
      this.panelCurrentOperation.Name = "panelCurrentOperation";
      this.panelCurrentOperation.Size = new System.Drawing.Size(800, 64);
      this.panelCurrentOperation.TabIndex = 177;
      // 
      // pictureBoxColumn2
      // 
      this.pictureBoxColumn2.Dock = System.Windows.Forms.DockStyle.Right;
      this.pictureBoxColumn2.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxColumn2.Image")));
      this.pictureBoxColumn2.Location = new System.Drawing.Point(648, 0);
      this.pictureBoxColumn2.Name = "pictureBoxColumn2";
      this.pictureBoxColumn2.Size = new System.Drawing.Size(1, 62);
      this.pictureBoxColumn2.TabIndex = 140;
      this.pictureBoxColumn2.TabStop = false;
      // 
      // panelCurrentAmount
      // 
      this.panelCurrentAmount.Controls.Add(this.labelAmountCaptured);
      this.panelCurrentAmount.Controls.Add(this.labelAmount);
      this.panelCurrentAmount.Dock = System.Windows.Forms.DockStyle.Right;
      this.panelCurrentAmount.Location = new System.Drawing.Point(649, 0);
      this.panelCurrentAmount.Name = "panelCurrentAmount";
      this.panelCurrentAmount.Size = new System.Drawing.Size(149, 62);
      this.panelCurrentAmount.TabIndex = 141;
      // 
      // labelAmount
      // 
      this.labelAmount.AutoEllipsis = true;
      this.labelAmount.Dock = System.Windows.Forms.DockStyle.Fill;
      this.labelAmount.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelAmount.Location = new System.Drawing.Point(0, 0);
      this.labelAmount.Name = "labelAmount";
      this.labelAmount.Size = new System.Drawing.Size(149, 62);
      this.labelAmount.TabIndex = 2;
      this.labelAmount.Text = "3,00 €";
      this.labelAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
      this.labelAmount.UseMnemonic = false;
      // 
      // labelAmountCaptured
      // 
      this.labelAmountCaptured.AutoEllipsis = true;
      this.labelAmountCaptured.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelAmountCaptured.Location = new System.Drawing.Point(0, 46);
      this.labelAmountCaptured.Name = "labelAmountCaptured";
      this.labelAmountCaptured.Size = new System.Drawing.Size(149, 15);
      this.labelAmountCaptured.TabIndex = 3;
      this.labelAmountCaptured.Text = "2,99";
      this.labelAmountCaptured.TextAlign = System.Drawing.ContentAlignment.TopRight;
      this.labelAmountCaptured.UseMnemonic = false;
      // 
      // labelPaymentType
      // 
      this.labelPaymentType.AutoEllipsis = true;
      this.labelPaymentType.Dock = System.Windows.Forms.DockStyle.Fill;
      this.labelPaymentType.Font = new System.Drawing.Font("Tahoma", 15.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.labelPaymentType.Location = new System.Drawing.Point(0, 0);
      this.labelPaymentType.Name = "labelPaymentType";
      this.labelPaymentType.Size = new System.Drawing.Size(798, 62);
      this.labelPaymentType.TabIndex = 0;
      this.labelPaymentType.Text = "Cash";
      this.labelPaymentType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      this.labelPaymentType.UseMnemonic = false;
      // 
      // panelAddButton
      // 
      this.panelAddButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.panelAddButton.Controls.Add(this.toolStripAdd);
      this.panelAddButton.Location = new System.Drawing.Point(804, 220);
      this.panelAddButton.Name = "panelAddButton";
      this.panelAddButton.Size = new System.Drawing.Size(44, 41);
      this.panelAddButton.TabIndex = 178;
      // 
      // toolStripAdd
      // 
      this.toolStripAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
      this.toolStripAdd.AutoSize = false;
      this.toolStripAdd.BackColor = System.Drawing.Color.Transparent;
      this.toolStripAdd.CanOverflow = false;
      this.toolStripAdd.Dock = System.Windows.Forms.DockStyle.None;
      this.toolStripAdd.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStripAdd.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.buttonAddPayment});
      this.toolStripAdd.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow;
      this.toolStripAdd.Location = new System.Drawing.Point(0, 0);
      this.toolStripAdd.Name = "toolStripAdd";
      this.toolStripAdd.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
      this.toolStripAdd.Size = new System.Drawing.Size(42, 50);
      this.toolStripAdd.Stretch = true;
      this.toolStripAdd.TabIndex = 0;
      // 
      // buttonAddPayment
      // 
      this.buttonAddPayment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
      this.buttonAddPayment.Image = ((System.Drawing.Image)(resources.GetObject("buttonAddPayment.Image")));
      this.buttonAddPayment.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
      this.buttonAddPayment.ImageTransparentColor = System.Drawing.Color.Transparent;
      this.buttonAddPayment.Name = "buttonAddPayment";
      this.buttonAddPayment.Size = new System.Drawing.Size(40, 36);
      this.buttonAddPayment.ToolTipText = "Add one payment";
      this.buttonAddPayment.Click += new System.EventHandler(this.buttonAddPayment_Click);
      // 
      // FormPayments
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(852, 566);
      this.ForeColor = System.Drawing.SystemColors.ControlText;
      this.Name = "FormPayments";
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
      this.panelHeader.ResumeLayout(false);
      this.panelHeader.PerformLayout();
      this.panelMain.ResumeLayout(false);
      this.panelUserControl.ResumeLayout(false);
      this.panelUserControl.PerformLayout();
      this.panelActionPad.ResumeLayout(false);
      this.panelGridButton.ResumeLayout(false);
      this.toolStripPayment.ResumeLayout(false);
      this.toolStripPayment.PerformLayout();
      this.panelPayments.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxColumn1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.gridView)).EndInit();
      this.panelCurrentOperation.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.pictureBoxColumn2)).EndInit();
      this.panelCurrentAmount.ResumeLayout(false);
      this.panelAddButton.ResumeLayout(false);
      this.toolStripAdd.ResumeLayout(false);
      this.toolStripAdd.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion

    /// <summary>
    /// Localization numbers
    /// </summary>
    private enum LocalizationEnum
    {
      /// <summary>
      /// Each value is cast to int and used by FindMessage as the message number within
      /// _cLocalizationDomain, so changing a value changes which text appears.
      /// </summary>
      RemainingLabel = 1,
      ButtonEdit = 3,
      ButtonDelete = 4,
      ButtonView = 5,
      ButtonAdd = 6,
      AmountMoneyBack = 7,
    }
  }
}
