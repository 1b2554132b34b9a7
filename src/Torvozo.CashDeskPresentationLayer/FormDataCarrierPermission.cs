/*
 * Shows a stack of optional input rows (customer and price-category choices, reloading and
 * paylater products, a reload unit, two paylater times, a start date, a cancellation price, a
 * refund product and a refund credit) and keeps them in two-way sync with an
 * IDataCarrierPermissionWindowManager. Assigning Manager subscribes to its PropertyChanged event
 * and replays every property through Manager_PropertyChanged under the name "AllProperties". Later
 * notifications update only the controls that match the property name. User edits flow back
 * through the control event handlers, which round or clamp numbers and dates to the manager's or
 * the picker's range before they write the manager property. Localized labels are set once in the
 * constructor, the first focus is placed when the form is first shown, and Dispose removes touch
 * support and detaches the manager.
 */
using System.Drawing;
using System.Windows.Forms;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Derives from SecondaryWindowForm and reuses its header, main panel, user control panel,
    /// glossary label and picture box, which InitializeComponent uses without declaring them. This
    /// class fills the user control panel with its own rows and passes its manager on to the base
    /// through base.Manager.
    /// </summary>
    public class FormDataCarrierPermission : SecondaryWindowForm
    {
        /// <summary>
        /// The position of each member is its message number within _cLocalizationDomain. Inserting
        /// or reordering members would load the wrong texts.
        /// </summary>
        private enum LocalizationEnum
        {
            /// <summary>
            /// B2CCustomer is message number 0 and B2BCustomer is 1, and the numbers go up by one
            /// for each following member.
            /// </summary>
            B2CCustomer,
            B2BCustomer,
            PriceCategory,
            ReloadingProduct,
            ReloadUnit,
            StartDate,
            /// <summary>
            /// EndDate (6) has no row of its own. Its text is the prefix that
            /// Manager_PropertyChanged puts in front of the manager's EndDateLabel inside the start
            /// date row.
            /// </summary>
            EndDate,
            CancellationPrice,
            RefundProduct,
            RefundCredit,
            /// <summary>
            /// Total (10) is no row label either. The Manager setter puts it on labelRefundCredit
            /// in place of the RefundCredit text when a reloading or paylater product row is
            /// visible.
            /// </summary>
            Total,
            /// <summary>
            /// The three paylater members come after Total, so their message numbers are 11, 12 and
            /// 13, although their rows are the sixth to eighth on the form.
            /// </summary>
            PaylaterProduct,
            PaylaterTimeOver,
            /// <summary>
            /// This spelling is used as it stands by the labelPaylaterTimeReload assignment in the
            /// constructor. Its position, and with it message number 13, must stay.
            /// </summary>
            PaylaterTimetReload
        }

        /// <summary>
        /// Every lookup in FindMessage passes this domain. Together with a LocalizationEnum value
        /// it selects one text from the file named by MyLocalization.MdbFileName.
        /// </summary>
        private const int _cLocalizationDomain = 21;

        /// <summary>
        /// Looks up the text for one field in localization domain 21. The enum's numeric value is
        /// the message number, so the order of the LocalizationEnum members must not change.
        /// </summary>
        private static string FindMessage (LocalizationEnum localizationNumber)
        {
            // This method keeps no copy of its own, so each constructor label, each EndDateLabel
            // refresh and the Total swap in the Manager setter calls LocalizedText.MyInstance
            // again.
            return Internationalization.LocalizedText.MyInstance.GetLocalizedText
                (
                MyLocalization.MdbFileName,
                _cLocalizationDomain,
                (int) localizationNumber
                );
        }


        /// <summary>
        /// This flag is true until the form first becomes visible. It makes the initial focus
        /// placement in OnVisibleChanged happen only once.
        /// </summary>
        private bool _setFocus = true;


        /// <summary>
        /// This constructor hands a new DataCarrierPermissionWindowManager to the constructor below
        /// and has no body of its own.
        /// </summary>
        public FormDataCarrierPermission () : this (new DataCarrierPermissionWindowManager())
        {

        }


        /// <summary>
        /// Builds the controls, puts the localized labels in place, and then attaches the manager.
        /// The manager is attached last because its setter replays every property onto controls
        /// that must already exist.
        /// </summary>
        public FormDataCarrierPermission (IDataCarrierPermissionWindowManager manager)
        {
            // This must run first, because it creates every control field. The label assignments
            // below and the Manager setter would otherwise write to fields that are still null.
            InitializeComponent();

            // Label lookup goes through the localization database, so it runs only at run time and
            // not in the designer.
            if (!DesignMode)
            {
                // The colon is fetched once and reused for all twelve row labels below. The end
                // date label and the Total swap fetch it again on their own.
                string colon = Internationalization.LocalizedText.Colon;

                // Each label is the localized text for its field with the localized colon
                // appended.
                labelB2CCustomer.Text = FindMessage (LocalizationEnum.B2CCustomer) + colon;
                labelB2BCustomer.Text = FindMessage (LocalizationEnum.B2BCustomer) + colon;
                labelPriceCategory.Text = FindMessage (LocalizationEnum.PriceCategory) + colon;
                labelReloadingProduct.Text = FindMessage (LocalizationEnum.ReloadingProduct) + colon;
                labelReloadUnit.Text = FindMessage (LocalizationEnum.ReloadUnit) + colon;
                labelPaylaterProduct.Text = FindMessage (LocalizationEnum.PaylaterProduct) + colon;
                labelPaylaterTimeOver.Text = FindMessage (LocalizationEnum.PaylaterTimeOver) + colon;
                labelPaylaterTimeReload.Text = FindMessage (LocalizationEnum.PaylaterTimetReload) + colon;
                // labelEndDate is not set here, because its text needs the manager's EndDateLabel.
                // Manager_PropertyChanged builds it instead.
                labelStartDate.Text = FindMessage (LocalizationEnum.StartDate) + colon;
                labelCancellationPrice.Text = FindMessage (LocalizationEnum.CancellationPrice) + colon;
                labelRefundProduct.Text = FindMessage (LocalizationEnum.RefundProduct) + colon;
                // This text can be overwritten right away by the Manager assignment below, which
                // swaps in the Total text when a reloading or paylater product row is visible.
                labelRefundCredit.Text = FindMessage (LocalizationEnum.RefundCredit) + colon;
            }

            // Both constructors end here, because the parameterless one chains to this one.
            // Passing null leaves every control at its designer value and attaches nothing.
            Manager = manager;
        }


        #region Manager

        /// <summary>
        /// This is the backing field for Manager. The rest of the class reads it through the
        /// property, so the handlers, OnVisibleChanged and base.Manager all see the one instance.
        /// </summary>
        private IDataCarrierPermissionWindowManager _manager;

        /// <summary>
        /// Setting the manager moves the PropertyChanged subscription from the old manager to the
        /// new one. It then pushes every property onto the controls, so the form always mirrors the
        /// manager it currently holds.
        /// </summary>
        public IDataCarrierPermissionWindowManager Manager
        {
            get { return _manager; }
            set
            {
                // The handler is detached from the old manager before the field is replaced.
                // Otherwise the old manager would keep updating this form.
                if (Manager != null)
                    Manager.PropertyChanged -= Manager_PropertyChanged;

                // From here on, Manager returns the new value, so the null checks below test the
                // manager that was just assigned, not the old one.
                _manager = value;

                // The base form gets the same instance, so both levels always refer to one
                // manager.
                base.Manager = _manager;

                if (Manager != null)
                {
                    // The subscription is made before the replay below. So if the manager raises a
                    // notification while the replay's control handlers write values back, this
                    // form receives it too.
                    Manager.PropertyChanged += Manager_PropertyChanged;

                    // "AllProperties" matches every branch of Manager_PropertyChanged. This is
                    // what loads the lists, values, ranges, labels, touch support and enabled and
                    // visible states for a newly attached manager.
                    Manager_PropertyChanged (Manager, new System.ComponentModel.PropertyChangedEventArgs ("AllProperties"));

                    // When a reloading product or a paylater product row is visible, the refund
                    // credit label shows the localized "Total" text instead. This is decided only
                    // here, when the manager is attached. A later VisibleControls change does not
                    // switch the label back.
                    if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.ReloadingProduct) != 0 ||
                        (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PaylaterProduct) != 0)
                        labelRefundCredit.Text = FindMessage (LocalizationEnum.Total) + Internationalization.LocalizedText.Colon;
                }
            }
        }

        #endregion


        /// <summary>
        /// The first time the form becomes visible, focus goes to the first field that is both
        /// visible and enabled. Fields are checked in the same top-to-bottom order as the rows are
        /// laid out. If no field qualifies, focus is left where it is, and the flag is still
        /// cleared.
        /// </summary>
        protected override void OnVisibleChanged (System.EventArgs e)
        {
            // The base handler runs first, so the base form's own handling of the visibility
            // change is finished before focus is placed here.
            base.OnVisibleChanged (e);

            // A hide also raises this event, with Visible false, and it is ignored. Only the first
            // show with the flag still set places focus.
            if (Visible && _setFocus)
            {
                // This stays null when no row qualifies, and that skips the Select and Focus calls
                // below.
                Control control = null;

                // A field counts only when its flag is set in both VisibleControls and
                // EnabledControls. A visible but disabled field is skipped.
                if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.B2CCustomer) == Controls4DataCarrierPermissionWindowEnum.B2CCustomer &&
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.B2CCustomer) == Controls4DataCarrierPermissionWindowEnum.B2CCustomer)
                {
                    // The test compares with == against the flag, so every bit of the flag must be
                    // set. For a single-bit flag this gives the same answer as the != 0 tests in
                    // Manager_PropertyChanged.
                    control = oneToOneB2CCustomer;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.B2BCustomer) == Controls4DataCarrierPermissionWindowEnum.B2BCustomer &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.B2BCustomer) == Controls4DataCarrierPermissionWindowEnum.B2BCustomer)
                {
                    control = oneToOneB2BCustomer;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PriceCategory) == Controls4DataCarrierPermissionWindowEnum.PriceCategory &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PriceCategory) == Controls4DataCarrierPermissionWindowEnum.PriceCategory)
                {
                    control = oneToOnePriceCategory;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.ReloadingProduct) == Controls4DataCarrierPermissionWindowEnum.ReloadingProduct &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.ReloadingProduct) == Controls4DataCarrierPermissionWindowEnum.ReloadingProduct)
                {
                    control = oneToOneReloadingProduct;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.ReloadingUnit) == Controls4DataCarrierPermissionWindowEnum.ReloadingUnit &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.ReloadingUnit) == Controls4DataCarrierPermissionWindowEnum.ReloadingUnit)
                {
                    // The reload unit box is tested between the reloading product and the paylater
                    // product, the same place its row has in the layout. If only ReloadingUnit and
                    // StartDate are both visible and enabled, focus goes here because it is tested
                    // first.
                    control = numericBoxReloadUnit;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PaylaterProduct) == Controls4DataCarrierPermissionWindowEnum.PaylaterProduct &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PaylaterProduct) == Controls4DataCarrierPermissionWindowEnum.PaylaterProduct)
                {
                    control = oneToOnePaylaterProduct;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver) == Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver) == Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver)
                {
                    control = dateTimePickerPaylaterTimeOver;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload) == Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload) == Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload)
                {
                    control = dateTimePickerPaylaterTimeReload;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.StartDate) == Controls4DataCarrierPermissionWindowEnum.StartDate &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.StartDate) == Controls4DataCarrierPermissionWindowEnum.StartDate)
                {
                    // StartDate is tested after the three paylater rows even though its
                    // LocalizationEnum number is lower. The order of these tests follows the
                    // layout, not the enum.
                    control = dateTimePickerStartDate;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.CancellationPrice) == Controls4DataCarrierPermissionWindowEnum.CancellationPrice &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.CancellationPrice) == Controls4DataCarrierPermissionWindowEnum.CancellationPrice)
                {
                    control = numericBoxCancellationPrice;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.RefundProduct) == Controls4DataCarrierPermissionWindowEnum.RefundProduct &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.RefundProduct) == Controls4DataCarrierPermissionWindowEnum.RefundProduct)
                {
                    control = oneToOneRefundProduct;
                }
                else if ((Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.RefundCredit) == Controls4DataCarrierPermissionWindowEnum.RefundCredit &&
                         (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.RefundCredit) == Controls4DataCarrierPermissionWindowEnum.RefundCredit)
                {
                    // RefundCredit is the last candidate. If it fails as well, control stays null
                    // and focus stays where the base form left it.
                    control = numericBoxRefundCredit;
                }

                if (control != null)
                {
                    // Select is called as well as Focus, so the control is made active within the
                    // form as well as given keyboard focus.
                    control.Select();
                    control.Focus();
                }

                // Cleared even when no control was chosen, so later show and hide cycles never
                // move the user's focus.
                _setFocus = false;
            }
        }


        #region Manager-Events

        /// <summary>
        /// Copies manager state onto the controls. Each block runs for its own property name or for
        /// "AllProperties". The blocks run in file order, so for "AllProperties" the
        /// VisibleControls block at the end decides row visibility last. That overrides the
        /// visibility set from whether each list is empty.
        /// </summary>
        private void Manager_PropertyChanged (object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // B2C customers
            if (e.PropertyName == "B2CCustomers" || e.PropertyName == "AllProperties")
            {
                // A row is hidden when its list is null or empty, and shown when the list has at
                // least one entry. A later VisibleControls change can override this.
                panelB2CCustomerTop.Visible = Manager.B2CCustomers != null && Manager.B2CCustomers.Length > 0;

                // The manager's selection is read before the list is refilled and assigned again
                // afterwards. This way the manager's selection is what the control shows after the
                // refill, whatever the control selected while filling.
                OneToOneRelationStruct rel = Manager.SelectedB2CCustomer;
                // The list is refilled even when the array is null or empty. Only the panel
                // visibility above reflects that case.
                oneToOneB2CCustomer.FillValuesList (Manager.B2CCustomers);
                // If the control raises SelectedObjectChanged for this assignment, its handler
                // writes the same value back to Manager.SelectedB2CCustomer.
                oneToOneB2CCustomer.SelectedObject = rel;
            }

            // This also runs for "AllProperties", right after the refill above, so the selection
            // is set twice in that case.
            if (e.PropertyName == "SelectedB2CCustomer" || e.PropertyName == "AllProperties")
            {
                // A notification for SelectedB2CCustomer alone moves only the selection and leaves
                // the list and the row visibility as they are.
                oneToOneB2CCustomer.SelectedObject = Manager.SelectedB2CCustomer;
            }


            // B2B customers
            if (e.PropertyName == "B2BCustomers" || e.PropertyName == "AllProperties")
            {
                // The B2B row follows the B2C pattern: it is hidden on a null or empty array, the
                // list is refilled, and the manager's selection is restored.
                panelB2BCustomerTop.Visible = Manager.B2BCustomers != null && Manager.B2BCustomers.Length > 0;

                OneToOneRelationStruct rel = Manager.SelectedB2BCustomer;
                oneToOneB2BCustomer.FillValuesList (Manager.B2BCustomers);
                oneToOneB2BCustomer.SelectedObject = rel;
            }

            if (e.PropertyName == "SelectedB2BCustomer" || e.PropertyName == "AllProperties")
            {
                oneToOneB2BCustomer.SelectedObject = Manager.SelectedB2BCustomer;
            }


            // Price categories
            if (e.PropertyName == "PriceCategories" || e.PropertyName == "AllProperties")
            {
                // The price category row is shown only when the manager offers at least one
                // category, until the VisibleControls block decides otherwise.
                panelPriceCategoryTop.Visible = Manager.PriceCategories != null && Manager.PriceCategories.Length > 0;

                OneToOneRelationStruct rel = Manager.SelectedPriceCategory;
                oneToOnePriceCategory.FillValuesList (Manager.PriceCategories);
                oneToOnePriceCategory.SelectedObject = rel;
            }

            if (e.PropertyName == "SelectedPriceCategory" || e.PropertyName == "AllProperties")
            {
                oneToOnePriceCategory.SelectedObject = Manager.SelectedPriceCategory;
            }


            // Reloading products
            if (e.PropertyName == "ReloadingProducts" || e.PropertyName == "AllProperties")
            {
                // The reloading product list controls only this row. The reload unit row below has
                // no list, so its visibility comes from VisibleControls alone.
                panelReloadingProductTop.Visible = Manager.ReloadingProducts != null && Manager.ReloadingProducts.Length > 0;

                OneToOneRelationStruct rel = Manager.SelectedReloadingProduct;
                oneToOneReloadingProduct.FillValuesList (Manager.ReloadingProducts);
                oneToOneReloadingProduct.SelectedObject = rel;
            }

            if (e.PropertyName == "SelectedReloadingProduct" || e.PropertyName == "AllProperties")
            {
                oneToOneReloadingProduct.SelectedObject = Manager.SelectedReloadingProduct;
            }


            // Reload unit
            if (e.PropertyName == "ReloadingUnit" || e.PropertyName == "AllProperties")
            {
                // Setting the box value raises ValueChanged, which clamps the value and writes it
                // back to the manager.
                numericBoxReloadUnit.Value = Manager.ReloadingUnit;
            }


            // Paylater products
            if (e.PropertyName == "PaylaterProducts" || e.PropertyName == "AllProperties")
            {
                // The paylater product row uses the same null-or-empty test. Its two time rows
                // below have no list and no such test.
                panelPaylaterProductTop.Visible = Manager.PaylaterProducts != null && Manager.PaylaterProducts.Length > 0;

                OneToOneRelationStruct rel = Manager.SelectedPaylaterProduct;
                oneToOnePaylaterProduct.FillValuesList (Manager.PaylaterProducts);
                oneToOnePaylaterProduct.SelectedObject = rel;
            }

            if (e.PropertyName == "SelectedPaylaterProduct" || e.PropertyName == "AllProperties")
            {
                oneToOnePaylaterProduct.SelectedObject = Manager.SelectedPaylaterProduct;
            }


            // Paylater time over
            if (e.PropertyName == "MinPaylaterTimeOver" || e.PropertyName == "AllProperties")
            {
                // For each picker the minimum is applied before the maximum, and both before the
                // value. A DateTimePicker rejects a value outside MinDate..MaxDate, and rejects a
                // minimum later than the current maximum. The manager's ranges must therefore be
                // consistent when "AllProperties" is replayed.
                dateTimePickerPaylaterTimeOver.MinDate = Manager.MinPaylaterTimeOver;
            }

            if (e.PropertyName == "MaxPaylaterTimeOver" || e.PropertyName == "AllProperties")
            {
                // A maximum earlier than the picker's current MinDate is rejected by the
                // DateTimePicker, so a lone MaxPaylaterTimeOver notification relies on the range
                // already applied.
                dateTimePickerPaylaterTimeOver.MaxDate = Manager.MaxPaylaterTimeOver;
            }

            if (e.PropertyName == "PaylaterTimeOver" || e.PropertyName == "AllProperties")
            {
                // The value must lie inside the MinDate..MaxDate range set just above.
                dateTimePickerPaylaterTimeOver.Value = Manager.PaylaterTimeOver;
            }


            // Paylater time reload
            if (e.PropertyName == "MinPaylaterTimeReload" || e.PropertyName == "AllProperties")
            {
                // The same order applies here: minimum, then maximum, then value.
                dateTimePickerPaylaterTimeReload.MinDate = Manager.MinPaylaterTimeReload;
            }

            if (e.PropertyName == "MaxPaylaterTimeReload" || e.PropertyName == "AllProperties")
            {
                dateTimePickerPaylaterTimeReload.MaxDate = Manager.MaxPaylaterTimeReload;
            }

            if (e.PropertyName == "PaylaterTimeReload" || e.PropertyName == "AllProperties")
            {
                dateTimePickerPaylaterTimeReload.Value = Manager.PaylaterTimeReload;
            }


            // Start date
            if (e.PropertyName == "MinStartDate" || e.PropertyName == "AllProperties")
            {
                // The same order applies here: minimum, then maximum, then value.
                dateTimePickerStartDate.MinDate = Manager.MinStartDate;
            }

            if (e.PropertyName == "MaxStartDate" || e.PropertyName == "AllProperties")
            {
                dateTimePickerStartDate.MaxDate = Manager.MaxStartDate;
            }

            if (e.PropertyName == "StartDate" || e.PropertyName == "AllProperties")
            {
                // An earlier StartDate notification may have been clamped by
                // dateTimePickerStartDate_ValueChanged, so the manager's StartDate is the value
                // the user last saw.
                dateTimePickerStartDate.Value = Manager.StartDate;
            }

            if (e.PropertyName == "EndDateLabel" || e.PropertyName == "AllProperties")
            {
                // The end date text comes from the manager. It follows the localized label and
                // colon, separated by a space.
                labelEndDate.Text = FindMessage (LocalizationEnum.EndDate) + Internationalization.LocalizedText.Colon + " " +
                                    Manager.EndDateLabel;
            }


            // Cancellation price
            if (e.PropertyName == "CancellationPrice" || e.PropertyName == "AllProperties")
            {
                // NumericBox holds a double, so the decimal price is converted here. The change
                // handler converts it back to decimal.
                numericBoxCancellationPrice.Value = decimal.ToDouble (Manager.CancellationPrice);
            }

            if (e.PropertyName == "CancellationPriceLabel" || e.PropertyName == "AllProperties")
            {
                // The descriptive text next to the cancellation price is taken as given from the
                // manager.
                labelCancellationPriceValue.Text = Manager.CancellationPriceLabel;
            }


            // Refund products
            if (e.PropertyName == "RefundProducts" || e.PropertyName == "AllProperties")
            {
                // The refund product row uses the same test. An empty refund list hides it until a
                // VisibleControls notification shows it again.
                panelRefundProductTop.Visible = Manager.RefundProducts != null && Manager.RefundProducts.Length > 0;

                OneToOneRelationStruct rel = Manager.SelectedRefundProduct;
                oneToOneRefundProduct.FillValuesList (Manager.RefundProducts);
                oneToOneRefundProduct.SelectedObject = rel;
            }

            if (e.PropertyName == "SelectedRefundProduct" || e.PropertyName == "AllProperties")
            {
                oneToOneRefundProduct.SelectedObject = Manager.SelectedRefundProduct;
            }


            // Refund credit
            if (e.PropertyName == "RefundCredit" || e.PropertyName == "AllProperties")
            {
                // Setting the value raises ValueChanged, which clamps it to
                // MinRefundCredit..MaxRefundCredit and writes it back.
                numericBoxRefundCredit.Value = Manager.RefundCredit;
            }

            if (e.PropertyName == "RefundCreditLabel" || e.PropertyName == "AllProperties")
            {
                // The text beside the refund credit box comes from the manager, as given.
                labelRefundUnitPrice.Text = Manager.RefundCreditLabel;
            }


            // touch screen extension
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                // Date pickers are registered with the PadDateTime pad, while numeric boxes and
                // lists use the default. The two branches must list the same twelve controls, so
                // that switching the extension off removes everything it added.
                if (Manager.UseTouchScreenExtension)
                {
                    // PadDateTime is passed for all three pickers, including the two paylater
                    // pickers whose Format is Time, so they share the same pad.
                    TouchScreenExtension.Add (dateTimePickerStartDate, PresentationLayerHelper.PadDateTime);
                    TouchScreenExtension.Add (numericBoxCancellationPrice);
                    TouchScreenExtension.Add (numericBoxRefundCredit);
                    TouchScreenExtension.Add (numericBoxReloadUnit);
                    TouchScreenExtension.Add (dateTimePickerPaylaterTimeOver, PresentationLayerHelper.PadDateTime);
                    TouchScreenExtension.Add (dateTimePickerPaylaterTimeReload, PresentationLayerHelper.PadDateTime);

                    TouchScreenExtension.Add (oneToOneB2CCustomer);
                    TouchScreenExtension.Add (oneToOneB2BCustomer);
                    TouchScreenExtension.Add (oneToOnePriceCategory);
                    TouchScreenExtension.Add (oneToOneReloadingProduct);
                    TouchScreenExtension.Add (oneToOnePaylaterProduct);
                    TouchScreenExtension.Add (oneToOneRefundProduct);
                }
                else
                {
                    // Remove is called for all twelve controls even if they were never added, for
                    // example when the first replay arrives with UseTouchScreenExtension false.
                    TouchScreenExtension.Remove (dateTimePickerStartDate);
                    TouchScreenExtension.Remove (numericBoxCancellationPrice);
                    TouchScreenExtension.Remove (numericBoxRefundCredit);
                    TouchScreenExtension.Remove (numericBoxReloadUnit);
                    TouchScreenExtension.Remove (dateTimePickerPaylaterTimeOver);
                    TouchScreenExtension.Remove (dateTimePickerPaylaterTimeReload);

                    TouchScreenExtension.Remove (oneToOneB2CCustomer);
                    TouchScreenExtension.Remove (oneToOneB2BCustomer);
                    TouchScreenExtension.Remove (oneToOnePriceCategory);
                    TouchScreenExtension.Remove (oneToOneReloadingProduct);
                    TouchScreenExtension.Remove (oneToOnePaylaterProduct);
                    TouchScreenExtension.Remove (oneToOneRefundProduct);
                }
            }


            // enabled or disabled controls
            if (e.PropertyName == "EnabledControls" || e.PropertyName == "AllProperties")
            {
                // A control is enabled when its flag is present in EnabledControls. Any nonzero
                // result of the mask counts.
                oneToOneB2CCustomer.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.B2CCustomer) != 0;
                oneToOneB2BCustomer.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.B2BCustomer) != 0;
                oneToOnePriceCategory.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PriceCategory) != 0;
                oneToOneReloadingProduct.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.ReloadingProduct) != 0;

                // The reload unit box follows its own ReloadingUnit flag and not ReloadingProduct.
                // So the product list can be enabled while its unit box stays disabled.
                numericBoxReloadUnit.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.ReloadingUnit) != 0;

                oneToOnePaylaterProduct.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PaylaterProduct) != 0;
                dateTimePickerPaylaterTimeOver.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver) != 0;
                dateTimePickerPaylaterTimeReload.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload) != 0;

                // Disabling the start date picker does not change the end date label beside it,
                // which keeps showing the manager's EndDateLabel.
                dateTimePickerStartDate.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.StartDate) != 0;

                numericBoxCancellationPrice.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.CancellationPrice) != 0;

                oneToOneRefundProduct.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.RefundProduct) != 0;
                // Disabling the refund credit box leaves labelRefundUnitPrice as it is, so the
                // manager's RefundCreditLabel text stays visible.
                numericBoxRefundCredit.Enabled =
                    (Manager.EnabledControls & Controls4DataCarrierPermissionWindowEnum.RefundCredit) != 0;
            }


            // visible or invisible controls
            if (e.PropertyName == "VisibleControls" || e.PropertyName == "AllProperties")
            {
                // Whole rows are shown or hidden. Each Top panel is docked, so a hidden row
                // collapses and the rows below move up.
                panelB2CCustomerTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.B2CCustomer) != 0;
                panelB2BCustomerTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.B2BCustomer) != 0;
                panelPriceCategoryTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PriceCategory) != 0;
                // Because this block runs after the list blocks for "AllProperties", a row with an
                // empty list is shown again when its flag is set. With RefundProducts empty and
                // the RefundProduct flag set, panelRefundProductTop ends up visible.
                panelReloadingProductTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.ReloadingProduct) != 0;

                // The reload unit row has no list, so only this flag controls its visibility.
                panelReloadingUnitTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.ReloadingUnit) != 0;

                panelPaylaterProductTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PaylaterProduct) != 0;
                panelPaylaterTimeOverTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeOver) != 0;
                panelPaylaterTimeReloadTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.PaylaterTimeReload) != 0;

                // This row also holds labelEndDate, so clearing the StartDate flag hides the end
                // date text as well.
                panelValidityStartDateTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.StartDate) != 0;

                // The cancellation price row carries labelCancellationPriceValue too, so the
                // manager's CancellationPriceLabel text is hidden together with the box.
                panelCancellationPriceTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.CancellationPrice) != 0;

                panelRefundProductTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.RefundProduct) != 0;
                // Hiding the refund credit row does not undo the Total text on labelRefundCredit,
                // which the Manager setter decides only when a manager is attached.
                panelRefundCreditTop.Visible =
                    (Manager.VisibleControls & Controls4DataCarrierPermissionWindowEnum.RefundCredit) != 0;
            }
        }

        #endregion


        #region controls events

        /// <summary>
        /// Writes the user's choice back to the manager. While no manager is attached, the change
        /// is ignored.
        /// </summary>
        private void oneToOneB2CCustomer_SelectedObjectChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
                Manager.SelectedB2CCustomer = (OneToOneRelationStruct) oneToOneB2CCustomer.SelectedObject;
        }


        /// <summary>
        /// This writes the same way as the B2C handler. The control's SelectedObject is cast to
        /// OneToOneRelationStruct and stored as the manager's B2B selection, and nothing happens
        /// while no manager is attached.
        /// </summary>
        private void oneToOneB2BCustomer_SelectedObjectChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
                Manager.SelectedB2BCustomer = (OneToOneRelationStruct) oneToOneB2BCustomer.SelectedObject;
        }


        /// <summary>
        /// The chosen price category goes straight to the manager. Unlike the number and date
        /// handlers, no check against a range is made.
        /// </summary>
        private void oneToOnePriceCategory_SelectedObjectChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
                Manager.SelectedPriceCategory = (OneToOneRelationStruct) oneToOnePriceCategory.SelectedObject;
        }


        /// <summary>
        /// The chosen reloading product is stored on the manager. The reload unit is kept
        /// separately by numericBoxReloadUnit_ValueChanged and is not changed here.
        /// </summary>
        private void oneToOneReloadingProduct_SelectedObjectChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
                Manager.SelectedReloadingProduct = (OneToOneRelationStruct) oneToOneReloadingProduct.SelectedObject;
        }


        /// <summary>
        /// The entered value is rounded to a whole number and clamped to
        /// MinReloadingUnit..MaxReloadingUnit before it reaches the manager. For example, with a
        /// range of 1..10, an entry of 12 stores 10, 0 stores 1, and 3.6 stores 4. Decimal rounding
        /// is to even, so 2.5 stores 2.
        /// </summary>
        private void numericBoxReloadUnit_ValueChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                // The (decimal) cast throws OverflowException for NaN, infinities or values beyond
                // the decimal range, and the (int) cast throws for rounded results outside the int
                // range. In those cases the clamp below is not reached.
                int value = (int) System.Math.Round ((decimal) numericBoxReloadUnit.Value, 0);

                // One of the three branches always assigns, even when the value equals the
                // manager's current one, so every ValueChanged leads to a write to the manager.
                if (value < Manager.MinReloadingUnit)
                    Manager.ReloadingUnit = Manager.MinReloadingUnit;
                else if (value > Manager.MaxReloadingUnit)
                    Manager.ReloadingUnit = Manager.MaxReloadingUnit;
                else
                    Manager.ReloadingUnit = value;
            }
        }


        /// <summary>
        /// The picked date is clamped to the picker's own MinDate..MaxDate range, which mirrors the
        /// manager's range, before it is stored as StartDate.
        /// </summary>
        private void dateTimePickerStartDate_ValueChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                // The bounds come from the picker and not from the manager. They match the manager
                // only after its MinStartDate and MaxStartDate notifications have been applied.
                System.DateTime value = dateTimePickerStartDate.Value;

                if (value < dateTimePickerStartDate.MinDate)
                    Manager.StartDate = dateTimePickerStartDate.MinDate;
                else if (value > dateTimePickerStartDate.MaxDate)
                    Manager.StartDate = dateTimePickerStartDate.MaxDate;
                else
                    Manager.StartDate = value;
            }
        }


		/// <summary>
		/// Unlike the unit boxes, the price keeps its fraction. It is clamped to
		/// MinCancellationPrice..MaxCancellationPrice. With a range of 0..20, an entry of 25.5
		/// stores 20, and 7.25 stores 7.25.
		/// </summary>
		private void numericBoxCancellationPrice_ValueChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                // No rounding is done here. The double is converted to decimal and compared with
                // the decimal limits, so with a range of 0..20 a typed -3, which AllowNegativeSign
                // permits, stores 0.
                decimal value = (decimal) numericBoxCancellationPrice.Value;

                if (value < Manager.MinCancellationPrice)
                    Manager.CancellationPrice = Manager.MinCancellationPrice;
                else if (value > Manager.MaxCancellationPrice)
                    Manager.CancellationPrice = Manager.MaxCancellationPrice;
                else
                    Manager.CancellationPrice = value;
            }
        }


        /// <summary>
        /// The chosen refund product is stored on the manager. The refund credit amount is handled
        /// separately by numericBoxRefundCredit_ValueChanged.
        /// </summary>
        private void oneToOneRefundProduct_SelectedObjectChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
                Manager.SelectedRefundProduct = (OneToOneRelationStruct) oneToOneRefundProduct.SelectedObject;
        }


        /// <summary>
        /// Refund credit is rounded to a whole number, then clamped to
        /// MinRefundCredit..MaxRefundCredit. With a range of 0..5, an entry of 6.4 stores 5.
        /// </summary>
        private void numericBoxRefundCredit_ValueChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                // This is the same rounding as for the reload unit: Math.Round on a decimal rounds
                // to even, so 4.5 stores 4 and 5.5 stores 6 when the range allows them, and the
                // casts throw on out-of-range input as described there.
                int value = (int) System.Math.Round ((decimal) numericBoxRefundCredit.Value, 0);

                if (value < Manager.MinRefundCredit)
                    Manager.RefundCredit = Manager.MinRefundCredit;
                else if (value > Manager.MaxRefundCredit)
                    Manager.RefundCredit = Manager.MaxRefundCredit;
                else
                    Manager.RefundCredit = value;
            }
        }


        /// <summary>
        /// The chosen paylater product is stored on the manager. The two paylater times are written
        /// by their own picker handlers below.
        /// </summary>
        private void oneToOnePaylaterProduct_SelectedObjectChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
                Manager.SelectedPaylaterProduct = (OneToOneRelationStruct) oneToOnePaylaterProduct.SelectedObject;
        }


        /// <summary>
        /// The paylater over time is clamped to its picker's range before it is stored.
        /// </summary>
        private void dateTimePickerPaylaterTimeOver_ValueChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                // Value carries both the date and the time. With Format set to Time only the time
                // of day is edited, but the comparisons below use the full DateTime.
                System.DateTime value = dateTimePickerPaylaterTimeOver.Value;

                if (value < dateTimePickerPaylaterTimeOver.MinDate)
                    Manager.PaylaterTimeOver = dateTimePickerPaylaterTimeOver.MinDate;
                else if (value > dateTimePickerPaylaterTimeOver.MaxDate)
                    Manager.PaylaterTimeOver = dateTimePickerPaylaterTimeOver.MaxDate;
                else
                    Manager.PaylaterTimeOver = value;
            }
        }


        /// <summary>
        /// The paylater reload time is clamped to its picker's range before it is stored.
        /// </summary>
        private void dateTimePickerPaylaterTimeReload_ValueChanged (object sender, System.EventArgs e)
        {
            if (Manager != null)
            {
                // This follows the same clamp as the paylater over time, against this picker's own
                // MinDate and MaxDate.
                System.DateTime value = dateTimePickerPaylaterTimeReload.Value;

                if (value < dateTimePickerPaylaterTimeReload.MinDate)
                    Manager.PaylaterTimeReload = dateTimePickerPaylaterTimeReload.MinDate;
                else if (value > dateTimePickerPaylaterTimeReload.MaxDate)
                    Manager.PaylaterTimeReload = dateTimePickerPaylaterTimeReload.MaxDate;
                else
                    Manager.PaylaterTimeReload = value;
            }
        }

        #endregion


        #region Designer

        /// <summary>
        /// This is the designer container field. Dispose disposes it only when it is not null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// This is the outer panel. It holds the first row and the first Fill panel, and every
        /// other row is nested inside that chain.
        /// </summary>
        private Panel panelDataCarrierPermission;
        private Panel panelB2CCustomerFill;
        private Panel panelB2BCustomerFill;
        private Panel panelPriceCategoryFill;
        private Panel panelReloadingUnitFill;
        private Panel panelReloadingUnitTop;
        private NumericBox numericBoxReloadUnit;
        private Label labelReloadUnit;
        private Panel panelReloadingProductTop;
        private Label labelReloadingProduct;
        private Panel panelPriceCategoryTop;
        private Label labelPriceCategory;
        private Panel panelB2BCustomerTop;
        private Label labelB2BCustomer;
        private Panel panelB2CCustomerTop;
        private Label labelB2CCustomer;
        private OneToOneRelation oneToOneB2BCustomer;
        private OneToOneRelation oneToOneB2CCustomer;
        private OneToOneRelation oneToOneReloadingProduct;
        private OneToOneRelation oneToOnePriceCategory;
        private Panel panelPaylaterProductTop;
        private Panel panelPaylaterTimeReloadFill;
        private Panel panelValidityStartDateFill;
        private Panel panelCancellationPriceFill;
        private Panel panelRefundProductFill;
        private Panel panelRefundCreditFill;
        private Panel panelRefundCreditTop;
        private Label labelRefundCredit;
        private NumericBox numericBoxRefundCredit;
        private Label labelRefundUnitPrice;
        private Panel panelRefundProductTop;
        private OneToOneRelation oneToOneRefundProduct;
        private Label labelRefundProduct;
        private Panel panelCancellationPriceTop;
        private Label labelCancellationPrice;
        private NumericBox numericBoxCancellationPrice;
        private Label labelCancellationPriceValue;
        private Panel panelValidityStartDateTop;
        private DateTimePicker dateTimePickerStartDate;
        private Label labelStartDate;
        private Label labelEndDate;
        private Panel panelPaylaterTimeOverTop;
        private Panel panelPaylaterTimeOverFill;
        private Panel panelPaylaterTimeReloadTop;
        private Label labelPaylaterTimeReload;
        private Panel panelPaylaterProductFill;
        private Label labelPaylaterTimeOver;
        private Label labelPaylaterProduct;
        private OneToOneRelation oneToOnePaylaterProduct;
        private Panel panelReloadingProductFill;
        private DateTimePicker dateTimePickerPaylaterTimeOver;
        private DateTimePicker dateTimePickerPaylaterTimeReload;


        /// <summary>
        /// Touch support is removed from all twelve controls before the components are disposed,
        /// matching what the touch screen branch added. After disposal the manager is detached,
        /// which also unsubscribes from its PropertyChanged event.
        /// </summary>
        protected override void Dispose (bool disposing)
        {
            // The control cleanup runs only when Dispose is called explicitly. A call with false
            // skips straight to the base dispose.
            if (disposing)
            {
                TouchScreenExtension.Remove (dateTimePickerStartDate);
                TouchScreenExtension.Remove (numericBoxCancellationPrice);
                TouchScreenExtension.Remove (numericBoxRefundCredit);
                TouchScreenExtension.Remove (numericBoxReloadUnit);
                TouchScreenExtension.Remove (dateTimePickerPaylaterTimeOver);
                TouchScreenExtension.Remove (dateTimePickerPaylaterTimeReload);

                TouchScreenExtension.Remove (oneToOneB2CCustomer);
                TouchScreenExtension.Remove (oneToOneB2BCustomer);
                TouchScreenExtension.Remove (oneToOnePriceCategory);
                TouchScreenExtension.Remove (oneToOneReloadingProduct);
                TouchScreenExtension.Remove (oneToOnePaylaterProduct);
                TouchScreenExtension.Remove (oneToOneRefundProduct);

                // The null check guards the container disposal. The controls themselves are
                // disposed by the base class as children of the form.
                if (components != null)
                    components.Dispose();
            }

            // The base dispose runs before the manager is cleared. The setter then touches only
            // the event subscription and base.Manager, not the controls that are already disposed.
            base.Dispose (disposing);

            // Assigning null runs the setter, which unsubscribes the handler and clears the base
            // manager too.
            Manager = null;
        }      


        /// <summary>
        /// Designer layout. Each field is a Top panel 31 pixels high, paired with a Fill panel that
        /// holds the remaining rows, nested in display order. For example, 392 minus 31 gives 361
        /// for panelB2CCustomerFill, and 361 minus 31 gives 330 for the next panel. The innermost
        /// Fill panel is left with 20.
        /// </summary>
        private void InitializeComponent ()
        {
            // The resource manager reads the browse and edit button images of the six
            // OneToOneRelation controls from this form's resources by key.
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager (typeof (FormDataCarrierPermission));
            // All controls are created before any property is set, so the parent and child wiring
            // below can refer to any of them.
            panelDataCarrierPermission = new Panel();
            panelB2CCustomerFill = new Panel();
            panelB2BCustomerFill = new Panel();
            panelPriceCategoryFill = new Panel();
            panelReloadingProductFill = new Panel();
            panelReloadingUnitFill = new Panel();
            panelPaylaterProductFill = new Panel();
            panelPaylaterTimeOverFill = new Panel();
            panelPaylaterTimeReloadFill = new Panel();
            panelValidityStartDateFill = new Panel();
            panelCancellationPriceFill = new Panel();
            panelRefundProductFill = new Panel();
            panelRefundCreditFill = new Panel();
            panelRefundCreditTop = new Panel();
            labelRefundCredit = new Label();
            numericBoxRefundCredit = new NumericBox();
            labelRefundUnitPrice = new Label();
            panelRefundProductTop = new Panel();
            oneToOneRefundProduct = new OneToOneRelation();
            labelRefundProduct = new Label();
            panelCancellationPriceTop = new Panel();
            labelCancellationPrice = new Label();
            numericBoxCancellationPrice = new NumericBox();
            labelCancellationPriceValue = new Label();
            panelValidityStartDateTop = new Panel();
            dateTimePickerStartDate = new DateTimePicker();
            labelStartDate = new Label();
            labelEndDate = new Label();
            panelPaylaterTimeReloadTop = new Panel();
            dateTimePickerPaylaterTimeReload = new DateTimePicker();
            labelPaylaterTimeReload = new Label();
            panelPaylaterTimeOverTop = new Panel();
            dateTimePickerPaylaterTimeOver = new DateTimePicker();
            labelPaylaterTimeOver = new Label();
            panelPaylaterProductTop = new Panel();
            oneToOnePaylaterProduct = new OneToOneRelation();
            labelPaylaterProduct = new Label();
            panelReloadingUnitTop = new Panel();
            numericBoxReloadUnit = new NumericBox();
            labelReloadUnit = new Label();
            panelReloadingProductTop = new Panel();
            oneToOneReloadingProduct = new OneToOneRelation();
            labelReloadingProduct = new Label();
            panelPriceCategoryTop = new Panel();
            oneToOnePriceCategory = new OneToOneRelation();
            labelPriceCategory = new Label();
            panelB2BCustomerTop = new Panel();
            oneToOneB2BCustomer = new OneToOneRelation();
            labelB2BCustomer = new Label();
            panelB2CCustomerTop = new Panel();
            oneToOneB2CCustomer = new OneToOneRelation();
            labelB2CCustomer = new Label();
            ((System.ComponentModel.ISupportInitialize) pictureBoxObjectImage).BeginInit();
            // The inherited panels and every new container suspend layout, so the many size, dock
            // and add calls below do not each trigger a layout pass. They resume near the end of
            // this method.
            panelHeader.SuspendLayout();
            panelMain.SuspendLayout();
            panelUserControl.SuspendLayout();
            panelDataCarrierPermission.SuspendLayout();
            panelB2CCustomerFill.SuspendLayout();
            panelB2BCustomerFill.SuspendLayout();
            panelPriceCategoryFill.SuspendLayout();
            panelReloadingProductFill.SuspendLayout();
            panelReloadingUnitFill.SuspendLayout();
            panelPaylaterProductFill.SuspendLayout();
            panelPaylaterTimeOverFill.SuspendLayout();
            panelPaylaterTimeReloadFill.SuspendLayout();
            panelValidityStartDateFill.SuspendLayout();
            panelCancellationPriceFill.SuspendLayout();
            panelRefundProductFill.SuspendLayout();
            panelRefundCreditTop.SuspendLayout();
            panelRefundProductTop.SuspendLayout();
            panelCancellationPriceTop.SuspendLayout();
            panelValidityStartDateTop.SuspendLayout();
            panelPaylaterTimeReloadTop.SuspendLayout();
            panelPaylaterTimeOverTop.SuspendLayout();
            panelPaylaterProductTop.SuspendLayout();
            panelReloadingUnitTop.SuspendLayout();
            panelReloadingProductTop.SuspendLayout();
            panelPriceCategoryTop.SuspendLayout();
            panelB2BCustomerTop.SuspendLayout();
            panelB2CCustomerTop.SuspendLayout();
            SuspendLayout();

            // base controls
            labelGlossaryDefinition.Location = new Point (54, 422);
            // These controls are inherited from the base form and are moved and resized to fit
            // this form's 602 by 478 client area.
            labelGlossaryDefinition.Size = new Size (370, 52);
            pictureBoxObjectImage.Location = new Point (8, 429);
            panelHeader.Size = new Size (602, 26);
            panelMain.Size = new Size (602, 418);
            // The permission panel goes into the base form's user control area, which is 392
            // pixels high, the same height as the panel.
            panelUserControl.Controls.Add (panelDataCarrierPermission);
            // The user control area is 602 wide, and the permission panel placed inside it at (0,
            // 0) is 600 wide.
            panelUserControl.Size = new Size (602, 392);

            // panelDataCarrierPermission
            panelDataCarrierPermission.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            // The Fill panel is added before its Top sibling. In Windows Forms, docking is applied
            // from the last added control to the first, so the Top row takes its strip first and
            // the Fill panel gets the rest.
            panelDataCarrierPermission.Controls.Add (panelB2CCustomerFill);
            panelDataCarrierPermission.Controls.Add (panelB2CCustomerTop);
            // This panel is anchored on all four sides and not docked, so it keeps its place at
            // (0, 0) and grows and shrinks with the user control area.
            panelDataCarrierPermission.Location = new Point (0, 0);
            panelDataCarrierPermission.Name = "panelDataCarrierPermission";
            panelDataCarrierPermission.Size = new Size (600, 392);
            panelDataCarrierPermission.TabIndex = 16;

            // panelB2CCustomerFill
            panelB2CCustomerFill.Controls.Add (panelB2BCustomerFill);
            // Each Fill panel repeats the pattern: add the next Fill, then the next Top, then dock
            // as Fill. The rows therefore stack as B2C, B2B, price category, reloading product,
            // reload unit, paylater product, paylater time over, paylater time reload, start date,
            // cancellation price, refund product and refund credit.
            panelB2CCustomerFill.Controls.Add (panelB2BCustomerTop);
            panelB2CCustomerFill.Dock = DockStyle.Fill;
            // (0, 31) is the spot directly below the 31-pixel Top row. Docking places the panel
            // there when the layout runs, so this value only mirrors that result.
            panelB2CCustomerFill.Location = new Point (0, 31);
            panelB2CCustomerFill.Name = "panelB2CCustomerFill";
            panelB2CCustomerFill.Size = new Size (600, 361);
            panelB2CCustomerFill.TabIndex = 1;

            // panelB2BCustomerFill
            panelB2BCustomerFill.Controls.Add (panelPriceCategoryFill);
            panelB2BCustomerFill.Controls.Add (panelPriceCategoryTop);
            panelB2BCustomerFill.Dock = DockStyle.Fill;
            panelB2BCustomerFill.Location = new Point (0, 31);
            panelB2BCustomerFill.Name = "panelB2BCustomerFill";
            panelB2BCustomerFill.Size = new Size (600, 330);
            panelB2BCustomerFill.TabIndex = 2;

            // panelPriceCategoryFill
            panelPriceCategoryFill.Controls.Add (panelReloadingProductFill);
            panelPriceCategoryFill.Controls.Add (panelReloadingProductTop);
            panelPriceCategoryFill.Dock = DockStyle.Fill;
            panelPriceCategoryFill.Location = new Point (0, 31);
            panelPriceCategoryFill.Name = "panelPriceCategoryFill";
            panelPriceCategoryFill.Size = new Size (600, 299);
            panelPriceCategoryFill.TabIndex = 2;

            // panelReloadingProductFill
            panelReloadingProductFill.Controls.Add (panelReloadingUnitFill);
            panelReloadingProductFill.Controls.Add (panelReloadingUnitTop);
            panelReloadingProductFill.Dock = DockStyle.Fill;
            panelReloadingProductFill.Location = new Point (0, 31);
            panelReloadingProductFill.Name = "panelReloadingProductFill";
            panelReloadingProductFill.Size = new Size (600, 268);
            panelReloadingProductFill.TabIndex = 3;

            // panelReloadingUnitFill
            panelReloadingUnitFill.Controls.Add (panelPaylaterProductFill);
            panelReloadingUnitFill.Controls.Add (panelPaylaterProductTop);
            panelReloadingUnitFill.Dock = DockStyle.Fill;
            panelReloadingUnitFill.Location = new Point (0, 31);
            panelReloadingUnitFill.Name = "panelReloadingUnitFill";
            panelReloadingUnitFill.Size = new Size (600, 237);
            panelReloadingUnitFill.TabIndex = 2;

            // panelPaylaterProductFill
            panelPaylaterProductFill.Controls.Add (panelPaylaterTimeOverFill);
            panelPaylaterProductFill.Controls.Add (panelPaylaterTimeOverTop);
            panelPaylaterProductFill.Dock = DockStyle.Fill;
            panelPaylaterProductFill.Location = new Point (0, 31);
            panelPaylaterProductFill.Name = "panelPaylaterProductFill";
            panelPaylaterProductFill.Size = new Size (600, 206);
            panelPaylaterProductFill.TabIndex = 8;

            // panelPaylaterTimeOverFill
            panelPaylaterTimeOverFill.Controls.Add (panelPaylaterTimeReloadFill);
            panelPaylaterTimeOverFill.Controls.Add (panelPaylaterTimeReloadTop);
            panelPaylaterTimeOverFill.Dock = DockStyle.Fill;
            panelPaylaterTimeOverFill.Location = new Point (0, 31);
            panelPaylaterTimeOverFill.Name = "panelPaylaterTimeOverFill";
            panelPaylaterTimeOverFill.Size = new Size (600, 175);
            panelPaylaterTimeOverFill.TabIndex = 6;

            // panelPaylaterTimeReloadFill
            panelPaylaterTimeReloadFill.Controls.Add (panelValidityStartDateFill);
            panelPaylaterTimeReloadFill.Controls.Add (panelValidityStartDateTop);
            panelPaylaterTimeReloadFill.Dock = DockStyle.Fill;
            panelPaylaterTimeReloadFill.Location = new Point (0, 31);
            panelPaylaterTimeReloadFill.Name = "panelPaylaterTimeReloadFill";
            panelPaylaterTimeReloadFill.Size = new Size (600, 144);
            panelPaylaterTimeReloadFill.TabIndex = 3;

            // panelValidityStartDateFill
            panelValidityStartDateFill.Controls.Add (panelCancellationPriceFill);
            panelValidityStartDateFill.Controls.Add (panelCancellationPriceTop);
            panelValidityStartDateFill.Dock = DockStyle.Fill;
            panelValidityStartDateFill.Location = new Point (0, 31);
            panelValidityStartDateFill.Name = "panelValidityStartDateFill";
            panelValidityStartDateFill.Size = new Size (600, 113);
            panelValidityStartDateFill.TabIndex = 2;

            // panelCancellationPriceFill
            panelCancellationPriceFill.Controls.Add (panelRefundProductFill);
            panelCancellationPriceFill.Controls.Add (panelRefundProductTop);
            panelCancellationPriceFill.Dock = DockStyle.Fill;
            panelCancellationPriceFill.Location = new Point (0, 31);
            panelCancellationPriceFill.Name = "panelCancellationPriceFill";
            panelCancellationPriceFill.Size = new Size (600, 82);
            panelCancellationPriceFill.TabIndex = 0;

            // panelRefundProductFill
            panelRefundProductFill.Controls.Add (panelRefundCreditFill);
            panelRefundProductFill.Controls.Add (panelRefundCreditTop);
            panelRefundProductFill.Dock = DockStyle.Fill;
            panelRefundProductFill.Location = new Point (0, 31);
            panelRefundProductFill.Name = "panelRefundProductFill";
            panelRefundProductFill.Size = new Size (600, 51);
            panelRefundProductFill.TabIndex = 3;

            // panelRefundCreditFill
            panelRefundCreditFill.Dock = DockStyle.Fill;
            panelRefundCreditFill.Location = new Point (0, 31);
            panelRefundCreditFill.Name = "panelRefundCreditFill";
            // The innermost Fill holds no controls. When rows above are hidden, the height they
            // free ends up in this panel at the bottom.
            panelRefundCreditFill.Size = new Size (600, 20);
            panelRefundCreditFill.TabIndex = 1;

            // panelRefundCreditTop
            panelRefundCreditTop.Controls.Add (labelRefundCredit);
            // The label, the credit box and the unit price label share one Top row. Their TabIndex
            // values 0, 1 and 2 set the tab stops from left to right.
            panelRefundCreditTop.Controls.Add (numericBoxRefundCredit);
            panelRefundCreditTop.Controls.Add (labelRefundUnitPrice);
            panelRefundCreditTop.Dock = DockStyle.Top;
            panelRefundCreditTop.Location = new Point (0, 0);
            panelRefundCreditTop.Name = "panelRefundCreditTop";
            panelRefundCreditTop.Size = new Size (600, 31);
            panelRefundCreditTop.TabIndex = 0;

            // labelRefundCredit
            labelRefundCredit.AutoSize = true;
            labelRefundCredit.Location = new Point (4, 8);
            labelRefundCredit.Name = "labelRefundCredit";
            labelRefundCredit.Size = new Size (78, 13);
            labelRefundCredit.TabIndex = 0;
            // This is design-time text only. The constructor replaces it with the localized text,
            // and the Manager setter may then replace that with the Total text.
            labelRefundCredit.Text = "Refund Credit:";

            // numericBoxRefundCredit
            numericBoxRefundCredit.Location = new Point (155, 4);
            numericBoxRefundCredit.Name = "numericBoxRefundCredit";
            numericBoxRefundCredit.Size = new Size (137, 21);
            numericBoxRefundCredit.TabIndex = 1;
            numericBoxRefundCredit.Text = "0";
            numericBoxRefundCredit.TextAlign = HorizontalAlignment.Right;
            // The initial value is set before ValueChanged is subscribed on the next line, so
            // building the form does not call numericBoxRefundCredit_ValueChanged.
            numericBoxRefundCredit.Value = 0D;
            numericBoxRefundCredit.ValueChanged += numericBoxRefundCredit_ValueChanged;

            // labelRefundUnitPrice
            labelRefundUnitPrice.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            // This label is anchored left and right, so it widens with the row while the box keeps
            // its fixed width of 137 pixels.
            labelRefundUnitPrice.Location = new Point (301, 4);
            labelRefundUnitPrice.Name = "labelRefundUnitPrice";
            labelRefundUnitPrice.Size = new Size (293, 20);
            labelRefundUnitPrice.TabIndex = 2;
            // This placeholder is shown until Manager_PropertyChanged applies the manager's
            // RefundCreditLabel.
            labelRefundUnitPrice.Text = "x  0,00 €  =  0,00 €";
            labelRefundUnitPrice.TextAlign = ContentAlignment.MiddleLeft;

            // panelRefundProductTop
            panelRefundProductTop.Controls.Add (oneToOneRefundProduct);
            panelRefundProductTop.Controls.Add (labelRefundProduct);
            panelRefundProductTop.Dock = DockStyle.Top;
            panelRefundProductTop.Location = new Point (0, 0);
            panelRefundProductTop.Name = "panelRefundProductTop";
            panelRefundProductTop.Size = new Size (600, 31);
            panelRefundProductTop.TabIndex = 0;

            // oneToOneRefundProduct
            oneToOneRefundProduct.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneRefundProduct.ButtonBrowseImage = (Image) resources.GetObject ("oneToOneRefundProduct.ButtonBrowseImage");
            // Both the browse button and the edit button of this list are switched off, here and
            // on the other five lists.
            oneToOneRefundProduct.ButtonBrowseVisible = false;
            oneToOneRefundProduct.ButtonEditImage = (Image) resources.GetObject ("oneToOneRefundProduct.ButtonEditImage");
            oneToOneRefundProduct.ButtonEditVisible = false;
            oneToOneRefundProduct.Font = new Font ("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            oneToOneRefundProduct.Location = new Point (155, 4);
            oneToOneRefundProduct.Name = "oneToOneRefundProduct";
            // SelectedObject is reset before SelectedObjectChanged is subscribed at the end of
            // this block, so the reset does not reach the handler.
            oneToOneRefundProduct.SelectedObject = null;
            oneToOneRefundProduct.Size = new Size (435, 21);
            // Sorting is off, so the control is not asked to reorder the array that FillValuesList
            // receives from the manager.
            oneToOneRefundProduct.Sorted = false;
            oneToOneRefundProduct.TabIndex = 1;
            oneToOneRefundProduct.WithNullObject = false;
            oneToOneRefundProduct.SelectedObjectChanged += oneToOneRefundProduct_SelectedObjectChanged;

            // labelRefundProduct
            labelRefundProduct.AutoSize = true;
            labelRefundProduct.Location = new Point (4, 8);
            labelRefundProduct.Name = "labelRefundProduct";
            labelRefundProduct.Size = new Size (86, 13);
            labelRefundProduct.TabIndex = 0;
            labelRefundProduct.Text = "Refund Product:";

            // panelCancellationPriceTop
            panelCancellationPriceTop.Controls.Add (labelCancellationPrice);
            panelCancellationPriceTop.Controls.Add (numericBoxCancellationPrice);
            panelCancellationPriceTop.Controls.Add (labelCancellationPriceValue);
            panelCancellationPriceTop.Dock = DockStyle.Top;
            panelCancellationPriceTop.Location = new Point (0, 0);
            panelCancellationPriceTop.Name = "panelCancellationPriceTop";
            panelCancellationPriceTop.Size = new Size (600, 31);
            panelCancellationPriceTop.TabIndex = 0;

            // labelCancellationPrice
            labelCancellationPrice.AutoSize = true;
            labelCancellationPrice.Location = new Point (4, 8);
            labelCancellationPrice.Name = "labelCancellationPrice";
            labelCancellationPrice.Size = new Size (95, 13);
            labelCancellationPrice.TabIndex = 0;
            labelCancellationPrice.Text = "Cancellation Price:";

            // numericBoxCancellationPrice
            numericBoxCancellationPrice.AllowDecimalSeparator = true;
            numericBoxCancellationPrice.AllowNegativeSign = true;
            numericBoxCancellationPrice.Location = new Point (155, 4);
            numericBoxCancellationPrice.Name = "numericBoxCancellationPrice";
            numericBoxCancellationPrice.Size = new Size (137, 21);
            numericBoxCancellationPrice.TabIndex = 1;
            numericBoxCancellationPrice.Text = "0";
            numericBoxCancellationPrice.TextAlign = HorizontalAlignment.Right;
            numericBoxCancellationPrice.Value = 0D;
            // The handler is attached after Value is set to 0, the same order as for the other two
            // numeric boxes.
            numericBoxCancellationPrice.ValueChanged += numericBoxCancellationPrice_ValueChanged;

            // labelCancellationPriceValue
            labelCancellationPriceValue.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            labelCancellationPriceValue.Location = new Point (301, 6);
            labelCancellationPriceValue.Name = "labelCancellationPriceValue";
            labelCancellationPriceValue.Size = new Size (293, 16);
            labelCancellationPriceValue.TabIndex = 2;
            // This placeholder is replaced by the manager's CancellationPriceLabel in
            // Manager_PropertyChanged.
            labelCancellationPriceValue.Text = "-> 0,00 €";
            labelCancellationPriceValue.TextAlign = ContentAlignment.MiddleLeft;

            // panelValidityStartDateTop
            panelValidityStartDateTop.Controls.Add (dateTimePickerStartDate);
            panelValidityStartDateTop.Controls.Add (labelStartDate);
            // labelEndDate is added to the start date row, so it shares that row's visibility and
            // follows the StartDate flag.
            panelValidityStartDateTop.Controls.Add (labelEndDate);
            panelValidityStartDateTop.Dock = DockStyle.Top;
            panelValidityStartDateTop.Location = new Point (0, 0);
            panelValidityStartDateTop.Name = "panelValidityStartDateTop";
            panelValidityStartDateTop.Size = new Size (600, 31);
            panelValidityStartDateTop.TabIndex = 0;

            // dateTimePickerStartDate
            dateTimePickerStartDate.Format = DateTimePickerFormat.Short;
            dateTimePickerStartDate.Location = new Point (155, 4);
            dateTimePickerStartDate.Name = "dateTimePickerStartDate";
            dateTimePickerStartDate.Size = new Size (137, 21);
            dateTimePickerStartDate.TabIndex = 1;
            // This handler is attached without any MinDate or MaxDate set here, so the range comes
            // later from the manager's replay.
            dateTimePickerStartDate.ValueChanged += dateTimePickerStartDate_ValueChanged;

            // labelStartDate
            labelStartDate.AutoSize = true;
            labelStartDate.Location = new Point (4, 8);
            labelStartDate.Name = "labelStartDate";
            labelStartDate.Size = new Size (98, 13);
            labelStartDate.TabIndex = 0;
            labelStartDate.Text = "Validity Start Date:";

            // labelEndDate
            labelEndDate.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            labelEndDate.Location = new Point (301, 4);
            labelEndDate.Name = "labelEndDate";
            labelEndDate.Size = new Size (293, 20);
            labelEndDate.TabIndex = 2;
            // This placeholder is rebuilt in Manager_PropertyChanged from the localized EndDate
            // text, the colon and the manager's EndDateLabel.
            labelEndDate.Text = "-> 01/01/2010";
            labelEndDate.TextAlign = ContentAlignment.MiddleLeft;

            // panelPaylaterTimeReloadTop
            panelPaylaterTimeReloadTop.Controls.Add (dateTimePickerPaylaterTimeReload);
            panelPaylaterTimeReloadTop.Controls.Add (labelPaylaterTimeReload);
            panelPaylaterTimeReloadTop.Dock = DockStyle.Top;
            panelPaylaterTimeReloadTop.Location = new Point (0, 0);
            panelPaylaterTimeReloadTop.Name = "panelPaylaterTimeReloadTop";
            panelPaylaterTimeReloadTop.Size = new Size (600, 31);
            panelPaylaterTimeReloadTop.TabIndex = 0;

            // dateTimePickerPaylaterTimeReload
            dateTimePickerPaylaterTimeReload.Format = DateTimePickerFormat.Time;
            dateTimePickerPaylaterTimeReload.Location = new Point (155, 4);
            dateTimePickerPaylaterTimeReload.Name = "dateTimePickerPaylaterTimeReload";
            dateTimePickerPaylaterTimeReload.Size = new Size (137, 21);
            dateTimePickerPaylaterTimeReload.TabIndex = 1;
            dateTimePickerPaylaterTimeReload.ValueChanged += dateTimePickerPaylaterTimeReload_ValueChanged;

            // labelPaylaterTimeReload
            labelPaylaterTimeReload.AutoSize = true;
            labelPaylaterTimeReload.Location = new Point (4, 8);
            labelPaylaterTimeReload.Name = "labelPaylaterTimeReload";
            labelPaylaterTimeReload.Size = new Size (112, 13);
            labelPaylaterTimeReload.TabIndex = 0;
            labelPaylaterTimeReload.Text = "Paylater Time Reload:";

            // panelPaylaterTimeOverTop
            panelPaylaterTimeOverTop.Controls.Add (dateTimePickerPaylaterTimeOver);
            panelPaylaterTimeOverTop.Controls.Add (labelPaylaterTimeOver);
            panelPaylaterTimeOverTop.Dock = DockStyle.Top;
            panelPaylaterTimeOverTop.Location = new Point (0, 0);
            panelPaylaterTimeOverTop.Name = "panelPaylaterTimeOverTop";
            panelPaylaterTimeOverTop.Size = new Size (600, 31);
            panelPaylaterTimeOverTop.TabIndex = 0;

            // dateTimePickerPaylaterTimeOver
            dateTimePickerPaylaterTimeOver.Format = DateTimePickerFormat.Time;
            dateTimePickerPaylaterTimeOver.Location = new Point (155, 4);
            dateTimePickerPaylaterTimeOver.Name = "dateTimePickerPaylaterTimeOver";
            dateTimePickerPaylaterTimeOver.Size = new Size (137, 21);
            dateTimePickerPaylaterTimeOver.TabIndex = 1;
            dateTimePickerPaylaterTimeOver.ValueChanged += dateTimePickerPaylaterTimeOver_ValueChanged;

            // labelPaylaterTimeOver
            labelPaylaterTimeOver.AutoSize = true;
            labelPaylaterTimeOver.Location = new Point (4, 8);
            labelPaylaterTimeOver.Name = "labelPaylaterTimeOver";
            labelPaylaterTimeOver.Size = new Size (103, 13);
            labelPaylaterTimeOver.TabIndex = 0;
            labelPaylaterTimeOver.Text = "Paylater Time Over:";

            // panelPaylaterProductTop
            panelPaylaterProductTop.Controls.Add (oneToOnePaylaterProduct);
            panelPaylaterProductTop.Controls.Add (labelPaylaterProduct);
            panelPaylaterProductTop.Dock = DockStyle.Top;
            panelPaylaterProductTop.Location = new Point (0, 0);
            panelPaylaterProductTop.Name = "panelPaylaterProductTop";
            panelPaylaterProductTop.Size = new Size (600, 31);
            panelPaylaterProductTop.TabIndex = 0;

            // oneToOnePaylaterProduct
            oneToOnePaylaterProduct.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOnePaylaterProduct.ButtonBrowseImage = (Image) resources.GetObject ("oneToOnePaylaterProduct.ButtonBrowseImage");
            oneToOnePaylaterProduct.ButtonBrowseVisible = false;
            oneToOnePaylaterProduct.ButtonEditImage = (Image) resources.GetObject ("oneToOnePaylaterProduct.ButtonEditImage");
            oneToOnePaylaterProduct.ButtonEditVisible = false;
            oneToOnePaylaterProduct.Font = new Font ("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            oneToOnePaylaterProduct.Location = new Point (155, 4);
            oneToOnePaylaterProduct.Name = "oneToOnePaylaterProduct";
            oneToOnePaylaterProduct.SelectedObject = null;
            oneToOnePaylaterProduct.Size = new Size (435, 21);
            oneToOnePaylaterProduct.Sorted = false;
            oneToOnePaylaterProduct.TabIndex = 1;
            oneToOnePaylaterProduct.WithNullObject = false;
            oneToOnePaylaterProduct.SelectedObjectChanged += oneToOnePaylaterProduct_SelectedObjectChanged;

            // labelPaylaterProduct
            labelPaylaterProduct.AutoSize = true;
            labelPaylaterProduct.Location = new Point (4, 8);
            labelPaylaterProduct.Name = "labelPaylaterProduct";
            labelPaylaterProduct.Size = new Size (91, 13);
            labelPaylaterProduct.TabIndex = 0;
            labelPaylaterProduct.Text = "Paylater Product:";

            // panelReloadingUnitTop
            panelReloadingUnitTop.Controls.Add (numericBoxReloadUnit);
            panelReloadingUnitTop.Controls.Add (labelReloadUnit);
            panelReloadingUnitTop.Dock = DockStyle.Top;
            panelReloadingUnitTop.Location = new Point (0, 0);
            panelReloadingUnitTop.Name = "panelReloadingUnitTop";
            panelReloadingUnitTop.Size = new Size (600, 31);
            panelReloadingUnitTop.TabIndex = 0;

            // numericBoxReloadUnit
            numericBoxReloadUnit.Location = new Point (155, 4);
            numericBoxReloadUnit.Name = "numericBoxReloadUnit";
            numericBoxReloadUnit.Size = new Size (137, 21);
            numericBoxReloadUnit.TabIndex = 1;
            numericBoxReloadUnit.Text = "0";
            numericBoxReloadUnit.TextAlign = HorizontalAlignment.Right;
            // This box has the default input settings, unlike the cancellation price box. Its
            // handler rounds every value to a whole number anyway.
            numericBoxReloadUnit.Value = 0D;
            numericBoxReloadUnit.ValueChanged += numericBoxReloadUnit_ValueChanged;

            // labelReloadUnit
            labelReloadUnit.AutoSize = true;
            labelReloadUnit.Location = new Point (4, 8);
            labelReloadUnit.Name = "labelReloadUnit";
            labelReloadUnit.Size = new Size (66, 13);
            labelReloadUnit.TabIndex = 0;
            labelReloadUnit.Text = "Reload Unit:";

            // panelReloadingProductTop
            panelReloadingProductTop.Controls.Add (oneToOneReloadingProduct);
            panelReloadingProductTop.Controls.Add (labelReloadingProduct);
            panelReloadingProductTop.Dock = DockStyle.Top;
            panelReloadingProductTop.Location = new Point (0, 0);
            panelReloadingProductTop.Name = "panelReloadingProductTop";
            panelReloadingProductTop.Size = new Size (600, 31);
            panelReloadingProductTop.TabIndex = 0;

            // oneToOneReloadingProduct
            oneToOneReloadingProduct.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneReloadingProduct.ButtonBrowseImage = (Image) resources.GetObject ("oneToOneReloadingProduct.ButtonBrowseImage");
            oneToOneReloadingProduct.ButtonBrowseVisible = false;
            oneToOneReloadingProduct.ButtonEditImage = (Image) resources.GetObject ("oneToOneReloadingProduct.ButtonEditImage");
            oneToOneReloadingProduct.ButtonEditVisible = false;
            oneToOneReloadingProduct.Font = new Font ("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            oneToOneReloadingProduct.Location = new Point (155, 4);
            oneToOneReloadingProduct.Name = "oneToOneReloadingProduct";
            oneToOneReloadingProduct.SelectedObject = null;
            oneToOneReloadingProduct.Size = new Size (435, 21);
            oneToOneReloadingProduct.Sorted = false;
            oneToOneReloadingProduct.TabIndex = 1;
            oneToOneReloadingProduct.WithNullObject = false;
            oneToOneReloadingProduct.SelectedObjectChanged += oneToOneReloadingProduct_SelectedObjectChanged;

            // labelReloadingProduct
            labelReloadingProduct.AutoSize = true;
            labelReloadingProduct.Location = new Point (4, 8);
            labelReloadingProduct.Name = "labelReloadingProduct";
            labelReloadingProduct.Size = new Size (98, 13);
            labelReloadingProduct.TabIndex = 0;
            labelReloadingProduct.Text = "Reloading Product:";

            // panelPriceCategoryTop
            panelPriceCategoryTop.Controls.Add (oneToOnePriceCategory);
            panelPriceCategoryTop.Controls.Add (labelPriceCategory);
            panelPriceCategoryTop.Dock = DockStyle.Top;
            panelPriceCategoryTop.Location = new Point (0, 0);
            panelPriceCategoryTop.Name = "panelPriceCategoryTop";
            panelPriceCategoryTop.Size = new Size (600, 31);
            panelPriceCategoryTop.TabIndex = 0;

            // oneToOnePriceCategory
            oneToOnePriceCategory.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOnePriceCategory.ButtonBrowseImage = (Image) resources.GetObject ("oneToOnePriceCategory.ButtonBrowseImage");
            oneToOnePriceCategory.ButtonBrowseVisible = false;
            oneToOnePriceCategory.ButtonEditImage = (Image) resources.GetObject ("oneToOnePriceCategory.ButtonEditImage");
            oneToOnePriceCategory.ButtonEditVisible = false;
            oneToOnePriceCategory.Font = new Font ("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            oneToOnePriceCategory.Location = new Point (155, 4);
            oneToOnePriceCategory.Name = "oneToOnePriceCategory";
            oneToOnePriceCategory.SelectedObject = null;
            oneToOnePriceCategory.Size = new Size (435, 21);
            oneToOnePriceCategory.Sorted = false;
            oneToOnePriceCategory.TabIndex = 1;
            oneToOnePriceCategory.WithNullObject = false;
            oneToOnePriceCategory.SelectedObjectChanged += oneToOnePriceCategory_SelectedObjectChanged;

            // labelPriceCategory
            labelPriceCategory.AutoSize = true;
            labelPriceCategory.Location = new Point (3, 8);
            labelPriceCategory.Name = "labelPriceCategory";
            labelPriceCategory.Size = new Size (82, 13);
            labelPriceCategory.TabIndex = 0;
            labelPriceCategory.Text = "Price Category:";

            // panelB2BCustomerTop
            panelB2BCustomerTop.Controls.Add (oneToOneB2BCustomer);
            panelB2BCustomerTop.Controls.Add (labelB2BCustomer);
            panelB2BCustomerTop.Dock = DockStyle.Top;
            panelB2BCustomerTop.Location = new Point (0, 0);
            panelB2BCustomerTop.Name = "panelB2BCustomerTop";
            panelB2BCustomerTop.Size = new Size (600, 31);
            panelB2BCustomerTop.TabIndex = 0;

            // oneToOneB2BCustomer
            oneToOneB2BCustomer.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneB2BCustomer.ButtonBrowseImage = (Image) resources.GetObject ("oneToOneB2BCustomer.ButtonBrowseImage");
            oneToOneB2BCustomer.ButtonBrowseVisible = false;
            oneToOneB2BCustomer.ButtonEditImage = (Image) resources.GetObject ("oneToOneB2BCustomer.ButtonEditImage");
            oneToOneB2BCustomer.ButtonEditVisible = false;
            oneToOneB2BCustomer.Font = new Font ("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            oneToOneB2BCustomer.Location = new Point (155, 4);
            oneToOneB2BCustomer.Name = "oneToOneB2BCustomer";
            oneToOneB2BCustomer.SelectedObject = null;
            oneToOneB2BCustomer.Size = new Size (435, 21);
            oneToOneB2BCustomer.Sorted = false;
            oneToOneB2BCustomer.TabIndex = 1;
            oneToOneB2BCustomer.WithNullObject = false;
            oneToOneB2BCustomer.SelectedObjectChanged += oneToOneB2BCustomer_SelectedObjectChanged;

            // labelB2BCustomer
            labelB2BCustomer.AutoSize = true;
            labelB2BCustomer.Location = new Point (4, 9);
            labelB2BCustomer.Name = "labelB2BCustomer";
            labelB2BCustomer.Size = new Size (78, 13);
            labelB2BCustomer.TabIndex = 0;
            labelB2BCustomer.Text = "B2B Customer:";

            // panelB2CCustomerTop
            panelB2CCustomerTop.Controls.Add (oneToOneB2CCustomer);
            panelB2CCustomerTop.Controls.Add (labelB2CCustomer);
            panelB2CCustomerTop.Dock = DockStyle.Top;
            panelB2CCustomerTop.Location = new Point (0, 0);
            panelB2CCustomerTop.Name = "panelB2CCustomerTop";
            panelB2CCustomerTop.Size = new Size (600, 31);
            panelB2CCustomerTop.TabIndex = 0;

            // oneToOneB2CCustomer
            oneToOneB2CCustomer.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            oneToOneB2CCustomer.ButtonBrowseImage = (Image) resources.GetObject ("oneToOneB2CCustomer.ButtonBrowseImage");
            oneToOneB2CCustomer.ButtonBrowseVisible = false;
            oneToOneB2CCustomer.ButtonEditImage = (Image) resources.GetObject ("oneToOneB2CCustomer.ButtonEditImage");
            oneToOneB2CCustomer.ButtonEditVisible = false;
            oneToOneB2CCustomer.Font = new Font ("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            oneToOneB2CCustomer.Location = new Point (155, 4);
            oneToOneB2CCustomer.Name = "oneToOneB2CCustomer";
            oneToOneB2CCustomer.SelectedObject = null;
            oneToOneB2CCustomer.Size = new Size (435, 21);
            oneToOneB2CCustomer.Sorted = false;
            oneToOneB2CCustomer.TabIndex = 1;
            oneToOneB2CCustomer.WithNullObject = false;
            oneToOneB2CCustomer.SelectedObjectChanged += oneToOneB2CCustomer_SelectedObjectChanged;

            // labelB2CCustomer
            labelB2CCustomer.AutoSize = true;
            labelB2CCustomer.Location = new Point (4, 8);
            labelB2CCustomer.Name = "labelB2CCustomer";
            labelB2CCustomer.Size = new Size (79, 13);
            labelB2CCustomer.TabIndex = 0;
            labelB2CCustomer.Text = "B2C Customer:";

            // FormDataCarrierPermission
            AutoScaleDimensions = new SizeF (96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            // The client area is 602 by 478. Of its height the user control area uses 392, and the
            // glossary label and picture box are placed at y 422 and 429.
            ClientSize = new Size (602, 478);
            Name = "FormDataCarrierPermission";
            Text = "FormDataCarrierPermission";
            ((System.ComponentModel.ISupportInitialize) pictureBoxObjectImage).EndInit();
            // ResumeLayout(false) lifts the suspension without running a layout at once. The
            // PerformLayout calls that follow force one pass where they are called.
            panelHeader.ResumeLayout (false);
            panelHeader.PerformLayout();
            panelMain.ResumeLayout (false);
            panelUserControl.ResumeLayout (false);
            // The row containers resume in the order they were suspended, outermost first,
            // matching the SuspendLayout calls above.
            panelDataCarrierPermission.ResumeLayout (false);
            panelB2CCustomerFill.ResumeLayout (false);
            panelB2BCustomerFill.ResumeLayout (false);
            panelPriceCategoryFill.ResumeLayout (false);
            panelReloadingProductFill.ResumeLayout (false);
            panelReloadingUnitFill.ResumeLayout (false);
            panelPaylaterProductFill.ResumeLayout (false);
            panelPaylaterTimeOverFill.ResumeLayout (false);
            panelPaylaterTimeReloadFill.ResumeLayout (false);
            panelValidityStartDateFill.ResumeLayout (false);
            panelCancellationPriceFill.ResumeLayout (false);
            panelRefundProductFill.ResumeLayout (false);
            panelRefundCreditTop.ResumeLayout (false);
            panelRefundCreditTop.PerformLayout();
            panelRefundProductTop.ResumeLayout (false);
            panelRefundProductTop.PerformLayout();
            panelCancellationPriceTop.ResumeLayout (false);
            panelCancellationPriceTop.PerformLayout();
            panelValidityStartDateTop.ResumeLayout (false);
            panelValidityStartDateTop.PerformLayout();
            panelPaylaterTimeReloadTop.ResumeLayout (false);
            panelPaylaterTimeReloadTop.PerformLayout();
            panelPaylaterTimeOverTop.ResumeLayout (false);
            panelPaylaterTimeOverTop.PerformLayout();
            panelPaylaterProductTop.ResumeLayout (false);
            panelPaylaterProductTop.PerformLayout();
            panelReloadingUnitTop.ResumeLayout (false);
            panelReloadingUnitTop.PerformLayout();
            panelReloadingProductTop.ResumeLayout (false);
            panelReloadingProductTop.PerformLayout();
            panelPriceCategoryTop.ResumeLayout (false);
            panelPriceCategoryTop.PerformLayout();
            panelB2BCustomerTop.ResumeLayout (false);
            panelB2BCustomerTop.PerformLayout();
            panelB2CCustomerTop.ResumeLayout (false);
            panelB2CCustomerTop.PerformLayout();
            ResumeLayout (false);
            // A final layout pass on the whole form docks all rows into place, using the sizes and
            // the Fill and Top order set above.
            PerformLayout();
        }

        #endregion
    }
}
