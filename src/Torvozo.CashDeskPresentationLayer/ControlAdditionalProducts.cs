/*
 * Shows the additional products from an IAdditionalProductsControlManager in a grid, together with
 * three total lines, an optional action pad and edit/check buttons, and sends user actions back to
 * the manager. Assigning Manager subscribes to its events and replays every property through
 * Manager_PropertyChanged as "AllProperties". That handler switches on the property name. For the
 * product list it builds a grouped copy in which child items follow their main item, and
 * AdditionalProducts_ListChanged copies it row by row into the DataTable bound to the grid. Focus
 * changes, clicks and the space key go back to the manager through SelectedAdditionalProduct,
 * EditAdditionalProduct and CheckAdditionalProduct. The _refreshingList flag keeps a rebuild from
 * feeding the focused row back to the manager.
 */
namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Windows.Forms;
    using DevExpress.Utils;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.Base;
    using DevExpress.XtraGrid.Views.Grid.ViewInfo;
    using DevExpress.XtraEditors.Repository;
    using Torvozo.Internationalization;
    using Torvozo.PresentationLayer;
    using TorvoZo.Resources;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    public partial class ControlAdditionalProducts : UserControl
    {
        /// <summary>
        /// Text numbers inside localization domain _cLocalizationDomain, read by FindMessage for
        /// the tooltips of the two buttons.
        /// </summary>
        private enum LocalizationEnum { ButtonEdit = 3, ButtonCheck = 4 };
        private const int _cLocalizationDomain = 0;
        /// <summary>
        /// Looks up one localized string from the localization database named by
        /// MyLocalization.MdbFileName, using the fixed domain and the enum value as the text
        /// number.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber) { return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber); }
        /// <summary>
        /// Marker for "no row chosen yet" in AdditionalProducts_ListChanged; it is compared against
        /// real row indexes, so it only works while the table has fewer rows than this value.
        /// </summary>
        private const int _cWrongSelectedRowIndex = 999999;
        /// <summary>
        /// Largest row font seen so far, applied to the whole grid row appearance. It is only
        /// replaced by a font with a greater Height and never reset, so after a list with large
        /// fonts the rows stay at that size.
        /// </summary>
        private Font _myFont = PresentationLayerHelper.cFont_Family10Bold;
        /// <summary>
        /// 16x16 status icons for the SaveImage column: checked, checked but not modifiable, and
        /// unchecked. All three are disposed in Dispose.
        /// </summary>
        private Image _imgChecked16 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Checked", 16, 16);
        private Image _imgDisabledChecked16 = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Status.DisabledChecked", 16, 16);
        private Image _imgUnchecked16 = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Unchecked", 16, 16);
        /// <summary>
        /// Data source of the grid. Its column order, set in SetGridDataSource, must match the
        /// object arrays added in AdditionalProducts_ListChanged.
        /// </summary>
        private DataTable _dataTable;
        /// <summary>
        /// True only while Manager_PropertyChanged forces a refill, so that
        /// gridView_FocusedRowChanged does not write the focused row back to the manager.
        /// </summary>
        private bool _refreshingList;
        /// <summary>
        /// Grouped copy of the manager's list in display order. A grid row index equals an index
        /// into this list, which gridView_FocusedRowChanged relies on.
        /// </summary>
        private BindingList<AdditionalProduct> _additionalProducts;
        /// <summary>
        /// The manager's own list, watched so that any change to it triggers a full regrouping.
        /// </summary>
        private BindingList<AdditionalProduct> _managerAdditionalProducts;
        /// <summary>
        /// The designer's ActionPad, put back into panelActionPad whenever the manager supplies no
        /// pad. Controls.Clear takes it out without disposing it, so Dispose disposes it directly.
        /// </summary>
        private ActionPad _defaultEmptyActionPad;
        private ActionPad _additionalProductsPad;
        /// <summary>
        /// Parameterless constructor, which leaves the control without a manager.
        /// </summary>
        public ControlAdditionalProducts() : this(null) { }
        public ControlAdditionalProducts(IAdditionalProductsControlManager manager)
        {
            InitializeComponent();
            _defaultEmptyActionPad = this.actionPad;
            // Icons, tooltips and the grid table are set up only outside design mode.
            if (!this.DesignMode)
            {
                LoadIcons();
                LoadMessages();
                SetGridDataSource();
            }
            // Manager is assigned last because its "AllProperties" replay reads gridView columns
            // and _dataTable, which SetGridDataSource creates.
            Manager = manager;
        }
        private IAdditionalProductsControlManager _manager;
        public IAdditionalProductsControlManager Manager
        {
            get { return _manager; }
            // Unsubscribes from the old manager before subscribing to the new one, so assigning
            // the same manager again does not double its handlers. Setting null only unsubscribes
            // and leaves the grid and labels as they were.
            set
            {
                if (Manager != null)
                {
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                    Manager.SecondaryWindowRequired -= Manager_SecondaryWindowRequired;
                }
                _manager = value;
                if (Manager != null)
                {
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    Manager.SecondaryWindowRequired += Manager_SecondaryWindowRequired;
                    // Replays every property so that the control fully reflects a newly assigned
                    // manager.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        /// <summary>
        /// Forwards the manager's request for another window to HelperClass, with the form hosting
        /// this control as the owner.
        /// </summary>
        private void Manager_SecondaryWindowRequired(object sender, SecondaryWindowEventArgs e)
        {
            HelperClass.OnWindowRequired(this.FindForm(), e);
        }
        /// <summary>
        /// Each block runs for its own property names and for "AllProperties", so a full refresh
        /// runs every block in order: list, totals, pad, totals, selection, touch extension,
        /// columns, actions.
        /// </summary>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (Manager == null) return;
            if (e.PropertyName == "AdditionalProducts" || e.PropertyName == "AllProperties")
            {
                BindingList<AdditionalProduct> tempNewAdditionalProducts = Manager.AdditionalProducts;
                // _additionalProducts is always a list built here, never the manager's list, so
                // this check skips the rebuild only when both are null.
                if (!ReferenceEquals(tempNewAdditionalProducts, _additionalProducts))
                {
                    if (_additionalProducts != null) _additionalProducts.ListChanged -= AdditionalProducts_ListChanged;
                    if (_managerAdditionalProducts != null) _managerAdditionalProducts.ListChanged -= ManagerAdditionalProducts_ListChanged;
                    _managerAdditionalProducts = tempNewAdditionalProducts;
                    if (_managerAdditionalProducts != null) _managerAdditionalProducts.ListChanged += ManagerAdditionalProducts_ListChanged;
                    BindingList<AdditionalProduct> tempNewAdditionalProductsOrdered = null;
                    // Groups one level deep. Items with an empty MainIdentifier are roots; any
                    // other item is placed right after the root whose Identifier equals its
                    // MainIdentifier, keeping its relative order. Example: [A, B(main A), C,
                    // D(main A)] becomes [A, B, D, C]. An item whose MainIdentifier matches no
                    // root is left out of the copy.
                    if (tempNewAdditionalProducts != null)
                    {
                        tempNewAdditionalProductsOrdered = new BindingList<AdditionalProduct>();
                        BindingList<AdditionalProduct> tempNewAdditionalProducts1 = new BindingList<AdditionalProduct>();
                        Dictionary<string, BindingList<AdditionalProduct>> tempNewAdditionalProducts2 = new Dictionary<string, BindingList<AdditionalProduct>>();
                        foreach (AdditionalProduct ap in tempNewAdditionalProducts)
                        {
                            if (string.IsNullOrEmpty(ap.MainIdentifier))
                                tempNewAdditionalProducts1.Add(ap);
                            else
                            {
                                if (!tempNewAdditionalProducts2.ContainsKey(ap.MainIdentifier))
                                    tempNewAdditionalProducts2[ap.MainIdentifier] = new BindingList<AdditionalProduct>();
                                tempNewAdditionalProducts2[ap.MainIdentifier].Add(ap);
                            }
                        }
                        foreach (AdditionalProduct ap in tempNewAdditionalProducts1)
                        {
                            tempNewAdditionalProductsOrdered.Add(ap);
                            if (tempNewAdditionalProducts2.ContainsKey(ap.Identifier) && tempNewAdditionalProducts2[ap.Identifier] != null && tempNewAdditionalProducts2[ap.Identifier].Count > 0)
                                foreach (AdditionalProduct ap2 in tempNewAdditionalProducts2[ap.Identifier])
                                    tempNewAdditionalProductsOrdered.Add(ap2);
                        }
                    }
                    // The control listens to both the manager's list and the grouped copy, so it is
                    // unsubscribed from the old ones above before they are replaced.
                    _additionalProducts = tempNewAdditionalProductsOrdered;
                    if (_additionalProducts != null)
                        _additionalProducts.ListChanged += AdditionalProducts_ListChanged;
                    // The list is refilled under the flag, so the focus moves made while refilling
                    // do not change the manager's selection.
                    _refreshingList = true;
                    AdditionalProducts_ListChanged(_additionalProducts, new ListChangedEventArgs(ListChangedType.Reset, 0));
                    _refreshingList = false;
                }
            }
            // A null CustomText clears only the text; font and color keep their last values. The
            // panel is hidden once both label and value are empty.
            if (e.PropertyName == "LabelAdditionalProductsAmount" || e.PropertyName == "ValueAdditionalProductsAmount" || e.PropertyName == "AllProperties")
            {
                CustomText tempLabelAdditionalProductsAmount = Manager.LabelAdditionalProductsAmount;
                if (tempLabelAdditionalProductsAmount != null)
                {
                    labelAdditionalProducts_Text.Text = tempLabelAdditionalProductsAmount.Text;
                    labelAdditionalProducts_Text.Font = tempLabelAdditionalProductsAmount.Font;
                    labelAdditionalProducts_Text.ForeColor = tempLabelAdditionalProductsAmount.Color;
                }
                else
                    labelAdditionalProducts_Text.Text = string.Empty;
                CustomText tempValueAdditionalProductsAmount = Manager.ValueAdditionalProductsAmount;
                if (tempValueAdditionalProductsAmount != null)
                {
                    labelAdditionalProducts_Value.Text = tempValueAdditionalProductsAmount.Text;
                    labelAdditionalProducts_Value.Font = tempValueAdditionalProductsAmount.Font;
                    labelAdditionalProducts_Value.ForeColor = tempValueAdditionalProductsAmount.Color;
                }
                else
                    labelAdditionalProducts_Value.Text = string.Empty;
                panelTotalAdditionalProducts.Visible = !string.IsNullOrEmpty(labelAdditionalProducts_Text.Text) || !string.IsNullOrEmpty(labelAdditionalProducts_Value.Text);
            }
            // When the manager supplies a pad, it fills the fixed 245-pixel bottom row of the
            // table layout. Without one, the empty default pad is put back, the panel is hidden
            // and the grid and button panels span both rows, taking the freed height.
            if (e.PropertyName == "AdditionalProductsPad" || e.PropertyName == "AllProperties")
            {
                panelActionPad.Controls.Clear();
                _additionalProductsPad = Manager.AdditionalProductsPad;
                if (_additionalProductsPad != null)
                {
                    _additionalProductsPad.Dock = DockStyle.Fill;
                    panelActionPad.Controls.Add(_additionalProductsPad);
                    panelActionPad.Visible = true;
                    this.tableLayoutPanel.SetRowSpan(this.panelAdditionalProducts, 1);
                    this.tableLayoutPanel.SetRowSpan(this.panelButton, 1);
                }
                else
                {
                    panelActionPad.Controls.Add(_defaultEmptyActionPad);
                    panelActionPad.Visible = false;
                    this.tableLayoutPanel.SetRowSpan(this.panelAdditionalProducts, 2);
                    this.tableLayoutPanel.SetRowSpan(this.panelButton, 2);
                }
            }
            // Same rule as the additional-products total: a null CustomText blanks the label, and
            // the line is hidden when both parts are empty.
            if (e.PropertyName == "LabelAmountWithout" || e.PropertyName == "ValueAmountWithout" || e.PropertyName == "AllProperties")
            {
                CustomText tempLabelAmountWithout = Manager.LabelAmountWithout;
                if (tempLabelAmountWithout != null)
                {
                    labelWithout_Text.Text = tempLabelAmountWithout.Text;
                    labelWithout_Text.Font = tempLabelAmountWithout.Font;
                    labelWithout_Text.ForeColor = tempLabelAmountWithout.Color;
                }
                else
                    labelWithout_Text.Text = string.Empty;
                CustomText tempValueAmountWithout = Manager.ValueAmountWithout;
                if (tempValueAmountWithout != null)
                {
                    labelWithout_Value.Text = tempValueAmountWithout.Text;
                    labelWithout_Value.Font = tempValueAmountWithout.Font;
                    labelWithout_Value.ForeColor = tempValueAmountWithout.Color;
                }
                else
                    labelWithout_Value.Text = string.Empty;
                panelTotalWithout.Visible = !string.IsNullOrEmpty(labelWithout_Text.Text) || !string.IsNullOrEmpty(labelWithout_Value.Text);
            }
            // Same rule for the grand total line inside groupBoxTotal.
            if (e.PropertyName == "LabelAmountWith" || e.PropertyName == "ValueAmountWith" || e.PropertyName == "AllProperties")
            {
                CustomText tempLabelAmountWith = Manager.LabelAmountWith;
                if (tempLabelAmountWith != null)
                {
                    labelWith_Text.Text = tempLabelAmountWith.Text;
                    labelWith_Text.Font = tempLabelAmountWith.Font;
                    labelWith_Text.ForeColor = tempLabelAmountWith.Color;
                }
                else
                    labelWith_Text.Text = string.Empty;
                CustomText tempValueAmountWith = Manager.ValueAmountWith;
                if (tempValueAmountWith != null)
                {
                    labelWith_Value.Text = tempValueAmountWith.Text;
                    labelWith_Value.Font = tempValueAmountWith.Font;
                    labelWith_Value.ForeColor = tempValueAmountWith.Color;
                }
                else
                    labelWith_Value.Text = string.Empty;
                panelTotalWith.Visible = !string.IsNullOrEmpty(labelWith_Text.Text) || !string.IsNullOrEmpty(labelWith_Value.Text);
            }
            // Finds the row of the manager's selected item by Identifier. Items with an empty
            // Identifier never match, and when nothing matches the index ends at Count. Example:
            // three rows and no match give 3. Setting FocusedRowHandle raises
            // gridView_FocusedRowChanged, which may write the selection back to the manager.
            if (e.PropertyName == "SelectedAdditionalProduct" || e.PropertyName == "AllProperties")
            {
                AdditionalProduct tempSelectedAdditionalProduct = Manager.SelectedAdditionalProduct;
                BindingList<AdditionalProduct> tempAdditionalProducts = _additionalProducts;
                if (tempSelectedAdditionalProduct != null && tempAdditionalProducts != null && tempAdditionalProducts.Count > 0)
                {
                    int tempFocusedRow = 0;
                    foreach (AdditionalProduct ap in tempAdditionalProducts)
                        if (ap != null && !string.IsNullOrEmpty(ap.Identifier) && ap.Identifier == tempSelectedAdditionalProduct.Identifier)
                            break;
                        else
                            tempFocusedRow++;
                    this.gridView.FocusedRowHandle = tempFocusedRow;
                }
            }
            // Adds or removes the touch-screen extension on the grid, using the shared GridPad
            // from PresentationLayerHelper.
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                    TouchScreenExtension.Add(grid, PresentationLayerHelper.GridPad);
                else
                    TouchScreenExtension.Remove(grid);
            }
            // The first quantity and the separator after it are shown or hidden together.
            if (e.PropertyName == "DisplayFirstQuantity" || e.PropertyName == "AllProperties")
            {
                bool tempDisplayFirstQuantity = Manager.DisplayFirstQuantity;
                gridView.Columns["FirstQuantity"].Visible = tempDisplayFirstQuantity;
                gridView.Columns["Mult1"].Visible = tempDisplayFirstQuantity;
            }
            // The button panel is hidden when neither action is enabled, and the check-image
            // column follows the Check flag.
            if (e.PropertyName == "EnabledActions" || e.PropertyName == "AllProperties")
            {
                EnabledActions4AdditionalProductsControlEnum tempEnabledActions = Manager.EnabledActions;
                bool tempEnableEdit = (tempEnabledActions & EnabledActions4AdditionalProductsControlEnum.Edit) == EnabledActions4AdditionalProductsControlEnum.Edit;
                bool tempEnableCheck = (tempEnabledActions & EnabledActions4AdditionalProductsControlEnum.Check) == EnabledActions4AdditionalProductsControlEnum.Check;

                this.panelButton.Visible = tempEnableEdit || tempEnableCheck;
                this.buttonEdit.Visible = tempEnableEdit;
                this.buttonCheck.Visible = tempEnableCheck;

                this.gridView.Columns["SaveImage"].Visible = tempEnableCheck;

                // Raises the focus handler with the same row as both old and new, so the manager's
                // selection and the button states are recalculated under the new flags.
                this.gridView_FocusedRowChanged(this, new FocusedRowChangedEventArgs(this.gridView.FocusedRowHandle, this.gridView.FocusedRowHandle));
            }
        }
        /// <summary>
        /// Refills the grid table from the grouped copy of the manager's list. The focused row is the row of the
        /// previously selected item if it is still present, otherwise the first row.
        /// </summary>
        private void AdditionalProducts_ListChanged(object sender, EventArgs e)
        {
            if (Manager == null) return;
            // tempRowToSelect becomes the first row added (0 whenever the list is non-empty).
            // tempRowToSelect2 becomes the row whose Identifier equals the previous selection.
            // Example: previous selection "X" at position 2 gives focus 2; if "X" is gone, focus
            // goes to 0.
            int tempRowToSelect = _cWrongSelectedRowIndex;
            int tempRowToSelect2 = _cWrongSelectedRowIndex;
            // The old selection is read before the table is cleared, because clearing and
            // refocusing can change Manager.SelectedAdditionalProduct.
            string oldId = (Manager.SelectedAdditionalProduct != null ? Manager.SelectedAdditionalProduct.Identifier : null);
            _dataTable.Rows.Clear();
            if (_additionalProducts != null && _additionalProducts.Count > 0)
            {
                foreach (AdditionalProduct ap in _additionalProducts)
                {
                    // Keeps the tallest font among the five cell texts of every item so that all
                    // rows share one height.
                    if (ap.FirstQuantity.Font.Height > _myFont.Height) _myFont = ap.FirstQuantity.Font;
                    if (ap.AdditionalProductData.Font.Height > _myFont.Height) _myFont = ap.AdditionalProductData.Font;
                    if (ap.Price.Font.Height > _myFont.Height) _myFont = ap.Price.Font;
                    if (ap.SecondQuantity.Font.Height > _myFont.Height) _myFont = ap.SecondQuantity.Font;
                    if (ap.UnitPrice.Font.Height > _myFont.Height) _myFont = ap.UnitPrice.Font;

                    Image tempImg = null;
                    // Without the Check action there is no image. A checked item gets the normal
                    // or the disabled icon depending on AllowModify, and an unchecked item always
                    // gets the unchecked icon; non-modifiable rows are grayed in
                    // gridView_CustomDrawCell.
                    if ((Manager.EnabledActions & EnabledActions4AdditionalProductsControlEnum.Check) == EnabledActions4AdditionalProductsControlEnum.Check)
                    {
                        if (ap.Checked && ap.AllowModify)
                            tempImg = _imgChecked16;
                        else if (ap.Checked && !ap.AllowModify)
                            tempImg = _imgDisabledChecked16;
                        else if (!ap.Checked && ap.AllowModify)
                            tempImg = _imgUnchecked16;
                        else if (!ap.Checked && !ap.AllowModify)
                            tempImg = _imgUnchecked16;
                    }

                    // Values must follow the column order of SetGridDataSource. The label is
                    // stored twice: as CustomText for drawing and as a plain string for the
                    // visible memo column.
                    _dataTable.Rows.Add(new object[] { 
                        ap.Identifier,
                        ap.AllowModify,
                        tempImg,

                        ap.FirstQuantity,
                        ap.FirstSeparator,  // property "Mult1"
                        ap.SecondQuantity,
                        ap.SecondSeparator,  // property "Mult2"
                        ap.AdditionalProductData,
                        ap.AdditionalProductData.Text,
                        ap.UnitPrice,
                        ap.Price
                    });
                    if (tempRowToSelect == _cWrongSelectedRowIndex)
                        tempRowToSelect = _dataTable.Rows.Count - 1;
	                if (tempRowToSelect2 == _cWrongSelectedRowIndex && oldId != null && oldId == ap.Identifier)
        	            tempRowToSelect2 = _dataTable.Rows.Count - 1;
                }
                if (tempRowToSelect2 != _cWrongSelectedRowIndex)
                    this.gridView.FocusedRowHandle = tempRowToSelect2;
                else
                    this.gridView.FocusedRowHandle = tempRowToSelect;

                // For an empty list the table is only cleared; focus, font and grid selection stay
                // unchanged, while the grid update and the button states still run.
                gridView.Appearance.Row.Font = _myFont; 
                grid.Select();
            }
            grid.Update();
            UpdateSelectionActions();
        }
        /// <summary>
        /// Any change in the manager's list is handled like a new list: regrouping, then a full
        /// refill.
        /// </summary>
        private void ManagerAdditionalProducts_ListChanged(object sender, ListChangedEventArgs e)
        {
            Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AdditionalProducts"));
        }
        /// <summary>
        /// Key presses the control has not handled go to the manager's ProcessKeyPress instead of
        /// base.OnKeyPress.
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (!e.Handled && Manager != null)
                Manager.ProcessKeyPress(e);
        }
        /// <summary>
        /// Both buttons are enabled only when the manager has a selected item whose AllowModify is
        /// true.
        /// </summary>
        private void UpdateSelectionActions()
        {
            bool tempEnableActions = Manager != null && Manager.SelectedAdditionalProduct != null && Manager.SelectedAdditionalProduct.AllowModify;
            this.buttonCheck.Enabled = tempEnableActions;
            this.buttonEdit.Enabled = tempEnableActions;
        }
        private void LoadIcons()
        {
            // Replaces the designer's resource images with 32x32 bitmaps from the resource
            // accessor.
            this.buttonCheck.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Checked", 32, 32);
            this.buttonEdit.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Edit", 32, 32);
        }
        private void LoadMessages()
        {
            buttonEdit.ToolTipText = FindMessage(LocalizationEnum.ButtonEdit);
            buttonCheck.ToolTipText = FindMessage(LocalizationEnum.ButtonCheck);
        }
        /// <summary>
        /// Builds the DataTable and binds it to the grid, then configures the generated columns by
        /// field name. Identifier, AllowModify and LabelCT are hidden data used by event handlers
        /// and drawing.
        /// </summary>
        private void SetGridDataSource()
        {
            // A memo editor on the Label column lets long labels wrap, and together with
            // RowAutoHeight this makes the row grow to fit.
            RepositoryItemMemoEdit tempRepositoryItemMemoEdit = new RepositoryItemMemoEdit();
            grid.RepositoryItems.Add(tempRepositoryItemMemoEdit);

            _dataTable = new DataTable();
            _dataTable.Columns.Add("Identifier");
            _dataTable.Columns.Add("AllowModify", typeof(bool));
            _dataTable.Columns.Add("SaveImage", typeof(Bitmap));
            _dataTable.Columns.Add("FirstQuantity", typeof(CustomText));
            _dataTable.Columns.Add("Mult1", typeof(CustomText));
            _dataTable.Columns.Add("SecondQuantity", typeof(CustomText));
            _dataTable.Columns.Add("Mult2", typeof(CustomText));
            _dataTable.Columns.Add("LabelCT", typeof(CustomText));
            _dataTable.Columns.Add("Label", typeof(string));
            _dataTable.Columns.Add("UnitPriceString", typeof(CustomText));
            _dataTable.Columns.Add("PriceString", typeof(CustomText));
            grid.DataSource = _dataTable;

            grid.DefaultImageDisplay = true;

            gridView.Columns["Identifier"].Visible = false;
            gridView.Columns["AllowModify"].Visible = false;

            GridColumn tempColumSaveImage = gridView.Columns["SaveImage"];
            tempColumSaveImage.Width = 25;
            tempColumSaveImage.OptionsColumn.FixedWidth = true;
            tempColumSaveImage.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            tempColumSaveImage.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            GridColumn tempColumnFirstQuantity = gridView.Columns["FirstQuantity"];
            tempColumnFirstQuantity.Width = 40;
            tempColumnFirstQuantity.OptionsColumn.FixedWidth = true;
            tempColumnFirstQuantity.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            tempColumnFirstQuantity.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            GridColumn tempColumnMult1 = gridView.Columns["Mult1"];
            tempColumnMult1.MinWidth = 15;
            tempColumnMult1.Width = 15;
            tempColumnMult1.OptionsColumn.FixedWidth = true;
            tempColumnMult1.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            tempColumnMult1.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            GridColumn tempColumnSecondQuantity = gridView.Columns["SecondQuantity"];
            tempColumnSecondQuantity.Width = 40;
            tempColumnSecondQuantity.OptionsColumn.FixedWidth = true;
            tempColumnSecondQuantity.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            tempColumnSecondQuantity.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            GridColumn tempColumnMult2 = gridView.Columns["Mult2"];
            tempColumnMult2.MinWidth = 15;
            tempColumnMult2.Width = 15;
            tempColumnMult2.OptionsColumn.FixedWidth = true;
            tempColumnMult2.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center;
            tempColumnMult2.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            gridView.Columns["LabelCT"].Visible = false;

            GridColumn tempColumnLabel = gridView.Columns["Label"];
            tempColumnLabel.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near;
            tempColumnLabel.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;
            tempColumnLabel.ColumnEdit = tempRepositoryItemMemoEdit;

            GridColumn tempColumnUnitPriceString = gridView.Columns["UnitPriceString"];
            tempColumnUnitPriceString.Width = 87;
            tempColumnUnitPriceString.OptionsColumn.FixedWidth = true;
            tempColumnUnitPriceString.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far;
            tempColumnUnitPriceString.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;

            GridColumn tempColumnPriceString = gridView.Columns["PriceString"];
            tempColumnPriceString.Width = 87;
            tempColumnPriceString.OptionsColumn.FixedWidth = true;
            tempColumnPriceString.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far;
            tempColumnPriceString.AppearanceCell.TextOptions.VAlignment = VertAlignment.Center;
        }
        /// <summary>
        /// For CustomText cells and the Label column, replaces the display text, font and color
        /// with those of the CustomText. Label takes them from the hidden LabelCT column of the
        /// same row. PriceString gets a trailing space, and a color equal to ControlText is left to
        /// the grid appearance.
        /// </summary>
        private void gridView_CustomDrawCell(object sender, RowCellCustomDrawEventArgs e)
        {
            if (e != null)
            {
                object tempValueCT = gridView.GetRowCellValue(e.RowHandle, e.Column);
                if ((tempValueCT is CustomText) || (e.Column.Caption == "Label"))
                {
                    CustomText ct = null;
                    if (tempValueCT is CustomText)
                        ct = (CustomText)tempValueCT;
                    else
                        ct = (CustomText)gridView.GetRowCellValue(e.RowHandle, gridView.Columns["LabelCT"]);

                    e.Appearance.BeginUpdate();
                    e.DisplayText = ct.Text + (e.Column.Caption == "PriceString" ? " " : string.Empty);
                    e.Appearance.Font = ct.Font;
                    if (ct.Color != System.Drawing.SystemColors.ControlText)
                        e.Appearance.ForeColor = ct.Color;
                    e.Appearance.EndUpdate();

                    // Leaving Handled false lets the grid paint the cell itself with the changed
                    // text and appearance.
                    e.Handled = false;
                }

                // Runs for every cell, after the CustomText color, so rows of non-modifiable items
                // are always drawn in GrayText.
                if (!(bool)gridView.GetDataRow(e.RowHandle)["AllowModify"])
                    e.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
            }
        }
        /// <summary>
        /// A click on the check-image cell of a modifiable row focuses that row first, so
        /// buttonCheck_Click acts on the clicked item. Button states are refreshed after every
        /// mouse down.
        /// </summary>
        private void gridView_MouseDown(object sender, MouseEventArgs e)
        {
            GridHitInfo tempHitInfo = gridView.CalcHitInfo(e.X, e.Y);
            if (tempHitInfo != null && tempHitInfo.HitTest == GridHitTest.RowCell && tempHitInfo.Column != null && tempHitInfo.Column.Caption == "SaveImage")
                if ((bool)gridView.GetDataRow(tempHitInfo.RowHandle)["AllowModify"])
                {
                    gridView.FocusedRowHandle = tempHitInfo.RowHandle;
                    buttonCheck_Click(sender, EventArgs.Empty);
                }
            UpdateSelectionActions();
        }
        /// <summary>
        /// Space toggles the focused item like the check button; every other key goes to OnKeyPress
        /// and on to the manager.
        /// </summary>
        private void gridView_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == ' ')
            {
                buttonCheck_Click(sender, EventArgs.Empty);
            }
            else
                OnKeyPress(e);
        }
        private void gridView_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
        {
            if (Manager == null || _refreshingList)
                return;
            // Focus cannot rest on a non-modifiable row: it is set back to the previous row, which
            // raises this handler again for that row.
            if (e.FocusedRowHandle >= 0 && !(bool)gridView.GetDataRow(e.FocusedRowHandle)["AllowModify"])
            {
                gridView.FocusedRowHandle = e.PrevFocusedRowHandle;
                return;
            }
            // The row handle is used directly as the index into _additionalProducts, which holds
            // because the table is filled in list order. Negative or out-of-range handles clear
            // the manager's selection.
            if (_dataTable.Rows.Count > 0 && _additionalProducts != null && e.FocusedRowHandle >= 0 && e.FocusedRowHandle < _additionalProducts.Count && gridView.GetRowCellValue(e.FocusedRowHandle, "Identifier") != null)
                Manager.SelectedAdditionalProduct = _additionalProducts[e.FocusedRowHandle];
            else
                Manager.SelectedAdditionalProduct = null;

            UpdateSelectionActions();
        }
        /// <summary>
        /// Does nothing unless the manager allows Edit. Otherwise it passes the Identifier of the
        /// first selected row to the manager.
        /// </summary>
        private void buttonEdit_Click(object sender, EventArgs e)
        {
            if (Manager == null || (Manager.EnabledActions & EnabledActions4AdditionalProductsControlEnum.Edit) != EnabledActions4AdditionalProductsControlEnum.Edit)
                return;

            Manager.EditAdditionalProduct((string)gridView.GetRowCellValue(gridView.GetSelectedRows()[0], "Identifier"));
        }
        /// <summary>
        /// Does nothing unless the manager allows Check or while no row is selected. The manager
        /// receives the Identifier and decides what checking means; the control redraws when the
        /// manager's list or properties change.
        /// </summary>
        private void buttonCheck_Click(object sender, EventArgs e)
        {
            if (Manager == null || (Manager.EnabledActions & EnabledActions4AdditionalProductsControlEnum.Check) != EnabledActions4AdditionalProductsControlEnum.Check)
                return;

            int[] tempSelectedRows = gridView.GetSelectedRows();
            if (tempSelectedRows == null || tempSelectedRows.Length == 0)
                return;

            Manager.CheckAdditionalProduct((string)gridView.GetRowCellValue(tempSelectedRows[0], "Identifier"));
        }
        /// <summary>
        /// Unsubscribes from both lists before clearing the grouped copy, so the clear does not
        /// refill the grid. Clearing the copy leaves the manager's list untouched.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TouchScreenExtension.Remove(grid);

                if (_additionalProducts != null)
                {
                    _additionalProducts.ListChanged -= AdditionalProducts_ListChanged;
                    _additionalProducts.Clear();
                }
                if (_managerAdditionalProducts != null)
                    _managerAdditionalProducts.ListChanged -= ManagerAdditionalProducts_ListChanged;
                if (_imgChecked16 != null)
                {
                    _imgChecked16.Dispose();
                    _imgChecked16 = null;
                }
                if (_imgDisabledChecked16 != null)
                {
                    _imgDisabledChecked16.Dispose();
                    _imgDisabledChecked16 = null;
                }
                if (_imgUnchecked16 != null)
                {
                    _imgUnchecked16.Dispose();
                    _imgUnchecked16 = null;
                }
                if (_defaultEmptyActionPad != null)
                {
                    _defaultEmptyActionPad.Dispose();
                    _defaultEmptyActionPad = null;
                }
                if (_dataTable != null)
                {
                    _dataTable.Dispose();
                    _dataTable = null;
                }
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
            // Setting Manager to null after base.Dispose removes this control's handlers from the
            // manager's events, so the manager stops calling into a disposed control.
            Manager = null;
        }
    }
}
