/*
 * Shows a secondary window with up to three relation selectors, three text fields and two
 * date-time periods, and keeps each of them in step with an IGenericWindowManager in both
 * directions. When the manager raises PropertyChanged, Manager_PropertyChanged copies the named
 * property into its control, or every property when the name is "AllProperties"; dates are clamped
 * into the range a DateTimePicker accepts. The control event handlers write the user's edits back
 * into the manager. Each period is split into a date picker and a time picker. A change to either
 * part is merged with the other part held by the manager, and the end is then pulled forward so it
 * never precedes the start.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public partial class FormGeneric : SecondaryWindowForm
    {
        #region fields

        /// <summary>
        /// True from the moment firstOneToOneObject's list is refilled until the manager's selected
        /// object is applied again. While it is set, firstOneToOneObject_SelectedObjectChanged does
        /// not pass the selection changes caused by the refill on to the manager.
        /// </summary>
        private bool _firstFillList = false;
        /// <summary>
        /// Same guard as _firstFillList, for secondOneToOneObject and
        /// secondOneToOneObject_SelectedObjectChanged.
        /// </summary>
        private bool _secondFillList = false;
        /// <summary>
        /// Same guard as _firstFillList, for thirdOneToOneObject and
        /// thirdOneToOneObject_SelectedObjectChanged.
        /// </summary>
        private bool _thirdFillList = false;
        /// <summary>
        /// Prefix of every localization key this form asks for. For example, LocalizedTextEnum.From
        /// becomes the key "FormGeneric_From".
        /// </summary>
        private static string _localizationPrefix = typeof(FormGeneric).Name + "_";
        /// <summary>
        /// Width of panelFlowLayout after the last resize. panelFlowLayout_Resize subtracts it from
        /// the new width to get the amount by which every row panel must grow or shrink.
        /// </summary>
        private int _lastWidth;
        /// <summary>
        /// Texts the constructor localizes. The name of each member is used as the suffix of its
        /// localization key.
        /// </summary>
        private enum LocalizedTextEnum
        {
            PeriodIsSpecified,
            From,
            To
        }
        #endregion fields

        #region constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="FormGeneric"/> class.
        /// </summary>
        public FormGeneric()
            : this(new GenericWindowManager())
        {
        }

        /// <summary>
        /// Backing field of Manager. While it is non-null, Manager_PropertyChanged is subscribed to
        /// its PropertyChanged event.
        /// </summary>
        private IGenericWindowManager _manager;
        /// <summary>
        /// Stays true until the form has become visible once. OnVisibleChanged chooses the initial
        /// focus on that first showing only, so later hide and show cycles do not move the focus
        /// again.
        /// </summary>
        private bool _setFocus = true;
        /// <summary>
        /// Initializes a new instance of the <see cref="FormGeneric"/> class.
        /// </summary>
        /// <param name="manager">The manager.</param>
        public FormGeneric(IGenericWindowManager manager)
        {
            // Must run first, because every following line uses the controls that it creates.
            this.InitializeComponent();

            // Takes the baseline width before any Resize event, so that the first resize computes
            // its width change from the designed width.
            _lastWidth = panelFlowLayout.Width;

            //default values for datepickers
            firstPeriodStartDatePicker.Value = DateTimePicker.MinimumDateTime;
            // Manager is still null at this point. The ValueChanged handlers raised by these
            // assignments therefore write nothing to a manager and only run the start/end
            // alignment of their period.
            firstPeriodStartTimePicker.Value = DateTimePicker.MinimumDateTime;
            firstPeriodEndDatePicker.Value = DateTimePicker.MaximumDateTime;
            firstPeriodEndTimePicker.Value = DateTimePicker.MaximumDateTime;
            secondPeriodStartDatePicker.Value = DateTimePicker.MinimumDateTime;
            secondPeriodStartTimePicker.Value = DateTimePicker.MinimumDateTime;
            secondPeriodEndDatePicker.Value = DateTimePicker.MaximumDateTime;
            secondPeriodEndTimePicker.Value = DateTimePicker.MaximumDateTime;

            // Assigned after the picker defaults because the setter runs a full "AllProperties"
            // refresh. That refresh replaces these defaults with the manager's values, clamped
            // into the picker range.
            this.Manager = manager;

            // The localized captions replace the designer's placeholder texts only outside the
            // designer. In the designer the placeholders stay.
            if (!DesignMode)
            {
                firstPeriodCheckBox.Text = GetLocalizedText(LocalizedTextEnum.PeriodIsSpecified);
                firstPeriodStartDateLabel.Text = GetLocalizedText(LocalizedTextEnum.From);
                firstPeriodEndDateLabel.Text = GetLocalizedText(LocalizedTextEnum.To);

                secondPeriodCheckBox.Text = GetLocalizedText(LocalizedTextEnum.PeriodIsSpecified);
                secondPeriodStartDateLabel.Text = GetLocalizedText(LocalizedTextEnum.From);
                secondPeriodEndDateLabel.Text = GetLocalizedText(LocalizedTextEnum.To);
            }
        }

        #endregion constructors

        #region properties

        /// <summary>
        /// Replaces the manager that the form mirrors. The setter detaches the previous manager,
        /// stores the new one, also hands it to base.Manager, subscribes to its PropertyChanged
        /// event and pulls all of its values into the controls at once.
        /// </summary>
        public IGenericWindowManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                // Unsubscribes from the old manager so that it can no longer update this form. The
                // removal matches the handler added earlier because delegate equality compares
                // target and method.
                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }
                _manager = value;
                // The base window receives the same manager object, including null.
                base.Manager = _manager;
                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
                    // Synthesizes an "AllProperties" change, which every block of
                    // Manager_PropertyChanged accepts. The controls therefore show the new
                    // manager's values straight away instead of waiting for its first change
                    // event.
                    Manager_PropertyChanged(this.Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion properties


        #region methodes

        /// <summary>
        /// Gets the localized text.
        /// </summary>
        /// <param name="localizedText">The localized text.</param>
        private static string GetLocalizedText(LocalizedTextEnum localizedText)
        {
            // Uses string.Empty as the fallback text when the lookup cannot return a result.
            return GetLocalizedText(localizedText, string.Empty);
        }

        /// <summary>
        /// Gets the localized text.
        /// </summary>
        /// <param name="localizedText">The localized text.</param>
        /// <param name="defaultValue">The default value.</param>
        private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
        {
            // Key is the prefix plus the enum member name, for example
            // "FormGeneric_PeriodIsSpecified".
            string propertyName = _localizationPrefix + localizedText;
            try
            {
                // Looks the key up through the shared LocalizedText instance, in the store named
                // by MyLocalization.MdbFileName, and passes defaultValue along as the fallback.
                return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, propertyName, null, defaultValue);
            }
            catch (ObjectDisposedException)
            {
                // An ObjectDisposedException from the localization layer is absorbed and the
                // fallback text is returned instead. Any other exception propagates to the caller.
                return defaultValue;
            }
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Control.VisibleChanged"/> event.
        /// </summary>
        /// <param name="e">An <see cref="T:System.EventArgs"/> that contains the event data.</param>
        protected override void OnVisibleChanged(EventArgs e)
        {
            // The base handler runs first so that its subscribers see the change before focus is
            // moved.
            base.OnVisibleChanged(e);
            // The focus choice happens only when the form turns visible and only while _setFocus
            // is still true, which means on the first showing.
            if (Visible && _setFocus)
            {
                Control controlToSetFocus = null;
                // Focus priority is fixed: the first, second and third relation selector, then the
                // first, second and third text box, then the start date picker of the first period
                // and then of the second period. A control qualifies only when its flag is set in
                // both VisibleControls and EnabledControls. For example, if only the second
                // relation selector and the first text box are visible and enabled, the second
                // relation selector gets the focus.
                if ((Manager.VisibleControls & Controls4GenericWindowEnum.FirstOneToOneRelationControl) == Controls4GenericWindowEnum.FirstOneToOneRelationControl && (Manager.EnabledControls & Controls4GenericWindowEnum.FirstOneToOneRelationControl) == Controls4GenericWindowEnum.FirstOneToOneRelationControl)
                {
                    controlToSetFocus = firstOneToOneObject;
                }
                else if ((Manager.VisibleControls & Controls4GenericWindowEnum.SecondOneToOneRelationControl) == Controls4GenericWindowEnum.SecondOneToOneRelationControl && (Manager.EnabledControls & Controls4GenericWindowEnum.SecondOneToOneRelationControl) == Controls4GenericWindowEnum.SecondOneToOneRelationControl)
                {
                    controlToSetFocus = secondOneToOneObject;
                }
                else if ((Manager.VisibleControls & Controls4GenericWindowEnum.ThirdOneToOneRelationControl) == Controls4GenericWindowEnum.ThirdOneToOneRelationControl && (Manager.EnabledControls & Controls4GenericWindowEnum.ThirdOneToOneRelationControl) == Controls4GenericWindowEnum.ThirdOneToOneRelationControl)
                {
                    controlToSetFocus = thirdOneToOneObject;
                }
                else if ((Manager.VisibleControls & Controls4GenericWindowEnum.FirstTextBoxControl) == Controls4GenericWindowEnum.FirstTextBoxControl && (Manager.EnabledControls & Controls4GenericWindowEnum.FirstTextBoxControl) == Controls4GenericWindowEnum.FirstTextBoxControl)
                {
                    controlToSetFocus = firstTextBoxValue;
                }
                else if ((Manager.VisibleControls & Controls4GenericWindowEnum.SecondTextBoxControl) == Controls4GenericWindowEnum.SecondTextBoxControl && (Manager.EnabledControls & Controls4GenericWindowEnum.SecondTextBoxControl) == Controls4GenericWindowEnum.SecondTextBoxControl)
                {
                    controlToSetFocus = secondTextBoxValue;
                }
                else if ((Manager.VisibleControls & Controls4GenericWindowEnum.ThirdTextBoxControl) == Controls4GenericWindowEnum.ThirdTextBoxControl && (Manager.EnabledControls & Controls4GenericWindowEnum.ThirdTextBoxControl) == Controls4GenericWindowEnum.ThirdTextBoxControl)
                {
                    controlToSetFocus = thirdTextBoxValue;
                }
                else if ((Manager.VisibleControls & Controls4GenericWindowEnum.FirstTimePeriodControl) == Controls4GenericWindowEnum.FirstTimePeriodControl && (Manager.EnabledControls & Controls4GenericWindowEnum.FirstTimePeriodControl) == Controls4GenericWindowEnum.FirstTimePeriodControl)
                {
                    controlToSetFocus = firstPeriodStartDatePicker;
                }
                else if ((Manager.VisibleControls & Controls4GenericWindowEnum.SecondTimePeriodControl) == Controls4GenericWindowEnum.SecondTimePeriodControl && (Manager.EnabledControls & Controls4GenericWindowEnum.SecondTimePeriodControl) == Controls4GenericWindowEnum.SecondTimePeriodControl)
                {
                    controlToSetFocus = secondPeriodStartDatePicker;
                }

                // When no control qualifies, the focus is left wherever the framework put it.
                if (controlToSetFocus != null)
                {
                    // Select and Focus are each guarded by the matching capability check, so a
                    // control that cannot take part in either is simply skipped for that call.
                    if (controlToSetFocus.CanSelect)
                    {
                        controlToSetFocus.Select();
                    }
                    if (controlToSetFocus.CanFocus)
                    {
                        controlToSetFocus.Focus();
                    }
                }
                // Cleared even when no control was chosen, so this search runs at most once for
                // each form instance.
                _setFocus = false;
            }
        }

        /// <summary>
        /// Manager_PropertyChangeds the specified sender.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.ComponentModel.PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Each block below reacts to one manager property name, and every block also runs for
            // "AllProperties". On a full refresh the blocks run in source order, so a later block
            // can override an earlier one. LocalizedText.Colon is appended only when the label
            // does not already end with it, so a label that already ends with the colon text is
            // not doubled.
            if (e.PropertyName == "FirstOneToOneLabel" || e.PropertyName == "AllProperties")
            {
                firstOneToOneLabel.Text = Manager.FirstOneToOneLabel;
                if (!firstOneToOneLabel.Text.EndsWith(LocalizedText.Colon))
                {
                    firstOneToOneLabel.Text += LocalizedText.Colon;
                }
            }

            if (e.PropertyName == "FirstOneToOneObjects" || e.PropertyName == "AllProperties")
            {
                // The row is shown only when the object array is non-null and non-empty. On a full
                // refresh the VisibleControls block at the end runs later and sets this panel's
                // visibility again.
                this.panelFirstOneToOne.Visible = Manager.FirstOneToOneObjects != null && Manager.FirstOneToOneObjects.Length > 0;
                // The flag is raised before FillValuesList, so that any selection changes the
                // refill causes are not forwarded to the manager. It stays raised until the block
                // below applies the manager's selected object. On a full refresh that happens
                // right after this block.
                _firstFillList = true;
                firstOneToOneObject.FillValuesList(Manager.FirstOneToOneObjects);
            }
            if (e.PropertyName == "FirstOneToOneSelectedObject" || e.PropertyName == "AllProperties")
            {
                // The flag is lowered before the manager's selection is assigned. The
                // SelectedObjectChanged event this assignment raises therefore writes the same
                // value back to the manager, and from then on user choices are forwarded again.
                _firstFillList = false;
                firstOneToOneObject.SelectedObject = Manager.FirstOneToOneSelectedObject;
            }

            // Same label, list and selection handling as the first relation, applied to the second
            // relation and guarded by _secondFillList.
            if (e.PropertyName == "SecondOneToOneLabel" || e.PropertyName == "AllProperties")
            {
                secondOneToOneLabel.Text = Manager.SecondOneToOneLabel;
                if (!secondOneToOneLabel.Text.EndsWith(LocalizedText.Colon))
                {
                    secondOneToOneLabel.Text += LocalizedText.Colon;
                }
            }
            if (e.PropertyName == "SecondOneToOneObjects" || e.PropertyName == "AllProperties")
            {
                // Visible only with a non-empty array. The VisibleControls block can override this
                // on a full refresh.
                this.panelSecondOneToOne.Visible = Manager.SecondOneToOneObjects != null && Manager.SecondOneToOneObjects.Length > 0;
                _secondFillList = true;
                secondOneToOneObject.FillValuesList(Manager.SecondOneToOneObjects);

            }
            if (e.PropertyName == "SecondOneToOneSelectedObject" || e.PropertyName == "AllProperties")
            {
                // Lowered before the manager's selection is assigned, so later user choices in the
                // second selector reach the manager again.
                _secondFillList = false;
                secondOneToOneObject.SelectedObject = Manager.SecondOneToOneSelectedObject;
            }

            // Same handling for the third relation, guarded by _thirdFillList.
            if (e.PropertyName == "ThirdOneToOneLabel" || e.PropertyName == "AllProperties")
            {
                thirdOneToOneLabel.Text = Manager.ThirdOneToOneLabel;
                if (!thirdOneToOneLabel.Text.EndsWith(LocalizedText.Colon))
                {
                    thirdOneToOneLabel.Text += LocalizedText.Colon;
                }
            }
            if (e.PropertyName == "ThirdOneToOneObjects" || e.PropertyName == "AllProperties")
            {
                // Visible only with a non-empty array. The VisibleControls block can override this
                // on a full refresh.
                this.panelThirdOneToOne.Visible = Manager.ThirdOneToOneObjects != null && Manager.ThirdOneToOneObjects.Length > 0;
                _thirdFillList = true;
                thirdOneToOneObject.FillValuesList(Manager.ThirdOneToOneObjects);

            }
            if (e.PropertyName == "ThirdOneToOneSelectedObject" || e.PropertyName == "AllProperties")
            {
                // Lowered before the manager's selection is assigned, so later user choices in the
                // third selector reach the manager again.
                _thirdFillList = false;
                thirdOneToOneObject.SelectedObject = Manager.ThirdOneToOneSelectedObject;
            }

            // The text box rows follow the same label rule as the relation rows: the colon is
            // appended only when it is missing.
            if (e.PropertyName == "FirstTextBoxLabel" || e.PropertyName == "AllProperties")
            {
                firstTextBoxLabel.Text = Manager.FirstTextBoxLabel;
                if (!firstTextBoxLabel.Text.EndsWith(LocalizedText.Colon))
                {
                    firstTextBoxLabel.Text += LocalizedText.Colon;
                }
            }
            if (e.PropertyName == "FirstTextBoxMaxLength" || e.PropertyName == "AllProperties")
            {
                // Only a positive value is applied. Zero or a negative value leaves the text box's
                // current MaxLength unchanged, for example the limit set by an earlier positive
                // value.
                int maxlen = Manager.FirstTextBoxMaxLength;
                if (maxlen > 0)
                {
                    firstTextBoxValue.MaxLength = maxlen;
                }
            }
            if (e.PropertyName == "FirstTextBoxValue" || e.PropertyName == "AllProperties")
            {
                // Assigning Text raises TextChanged, and firstTextBoxValue_TextChanged then writes
                // the same text back to the manager.
                firstTextBoxValue.Text = Manager.FirstTextBoxValue;
            }

            // Same label, length and value handling for the second text box.
            if (e.PropertyName == "SecondTextBoxLabel" || e.PropertyName == "AllProperties")
            {
                secondTextBoxLabel.Text = Manager.SecondTextBoxLabel;
                if (!secondTextBoxLabel.Text.EndsWith(LocalizedText.Colon))
                {
                    secondTextBoxLabel.Text += LocalizedText.Colon;
                }
            }
            if (e.PropertyName == "SecondTextBoxMaxLength" || e.PropertyName == "AllProperties")
            {
                // Only a positive value is applied. Zero or a negative value leaves the current
                // limit unchanged.
                int maxlen = Manager.SecondTextBoxMaxLength;
                if (maxlen > 0)
                {
                    secondTextBoxValue.MaxLength = maxlen;
                }
            }
            if (e.PropertyName == "SecondTextBoxValue" || e.PropertyName == "AllProperties")
            {
                secondTextBoxValue.Text = Manager.SecondTextBoxValue;
            }
            // Same label, length and value handling for the third text box.
            if (e.PropertyName == "ThirdTextBoxLabel" || e.PropertyName == "AllProperties")
            {
                thirdTextBoxLabel.Text = Manager.ThirdTextBoxLabel;
                if (!thirdTextBoxLabel.Text.EndsWith(LocalizedText.Colon))
                {
                    thirdTextBoxLabel.Text += LocalizedText.Colon;
                }
            }
            if (e.PropertyName == "ThirdTextBoxMaxLength" || e.PropertyName == "AllProperties")
            {
                // Only a positive value is applied. Zero or a negative value leaves the current
                // limit unchanged.
                int maxlen = Manager.ThirdTextBoxMaxLength;
                if (maxlen > 0)
                {
                    thirdTextBoxValue.MaxLength = maxlen;
                }
            }
            if (e.PropertyName == "ThirdTextBoxValue" || e.PropertyName == "AllProperties")
            {
                thirdTextBoxValue.Text = Manager.ThirdTextBoxValue;
            }

            if (e.PropertyName == "FirstPeriodLabel" || e.PropertyName == "AllProperties")
            {
                // The period caption is taken as it is. Unlike the row labels, no colon is
                // appended.
                groupBoxFirstPeriod.Text = Manager.FirstPeriodLabel;
            }
            if (e.PropertyName == "FirstPeriodIsSpecified" || e.PropertyName == "AllProperties")
            {
                // Assigning Checked raises CheckedChanged when the value changes.
                // firstPeriodCheckBox_CheckedChanged then enables or disables the four pickers to
                // match.
                firstPeriodCheckBox.Checked = Manager.FirstPeriodIsSpecified;
            }
            if (e.PropertyName == "FirstPeriodEndDatePickerMinDate" || e.PropertyName == "AllProperties")
            {
                // Every period bound and value below is clamped into
                // DateTimePicker.MinimumDateTime..MaximumDateTime before it is assigned, because
                // DateTimePicker throws for dates outside that range. For example, a manager value
                // of DateTime.MinValue (year 1) becomes MinimumDateTime. The date picker and the
                // time picker of the same end always receive identical limits.
                if (Manager.FirstPeriodEndDatePickerMinDate < DateTimePicker.MinimumDateTime)
                {
                    firstPeriodEndDatePicker.MinDate = DateTimePicker.MinimumDateTime;
                    firstPeriodEndTimePicker.MinDate = DateTimePicker.MinimumDateTime;

                }
                else if (Manager.FirstPeriodEndDatePickerMinDate > DateTimePicker.MaximumDateTime)
                {
                    firstPeriodEndDatePicker.MinDate = DateTimePicker.MaximumDateTime;
                    firstPeriodEndTimePicker.MinDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    firstPeriodEndDatePicker.MinDate = Manager.FirstPeriodEndDatePickerMinDate;
                    firstPeriodEndTimePicker.MinDate = Manager.FirstPeriodEndDatePickerMinDate;
                }
            }
            // Maximum of the end pickers, clamped in the same way. On a full refresh the minimum
            // is set before the maximum, and both are set before the value.
            if (e.PropertyName == "FirstPeriodEndDatePickerMaxDate" || e.PropertyName == "AllProperties")
            {
                if (Manager.FirstPeriodEndDatePickerMaxDate < DateTimePicker.MinimumDateTime)
                {
                    firstPeriodEndDatePicker.MaxDate = DateTimePicker.MinimumDateTime;
                    firstPeriodEndTimePicker.MaxDate = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.FirstPeriodEndDatePickerMaxDate > DateTimePicker.MaximumDateTime)
                {
                    firstPeriodEndDatePicker.MaxDate = DateTimePicker.MaximumDateTime;
                    firstPeriodEndTimePicker.MaxDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    firstPeriodEndDatePicker.MaxDate = Manager.FirstPeriodEndDatePickerMaxDate;
                    firstPeriodEndTimePicker.MaxDate = Manager.FirstPeriodEndDatePickerMaxDate;
                }
            }
            // Both end pickers receive the complete date-time. The Short-format picker shows only
            // its date and the Time-format picker only its time. Each assignment raises
            // ValueChanged, and the handler merges that part back into the manager, so the manager
            // keeps the value it already has.
            if (e.PropertyName == "FirstPeriodEndDatePickerValue" || e.PropertyName == "AllProperties")
            {
                if (Manager.FirstPeriodEndDatePickerValue < DateTimePicker.MinimumDateTime)
                {
                    firstPeriodEndDatePicker.Value = DateTimePicker.MinimumDateTime;
                    firstPeriodEndTimePicker.Value = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.FirstPeriodEndDatePickerValue > DateTimePicker.MaximumDateTime)
                {
                    firstPeriodEndDatePicker.Value = DateTimePicker.MaximumDateTime;
                    firstPeriodEndTimePicker.Value = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    firstPeriodEndDatePicker.Value = Manager.FirstPeriodEndDatePickerValue;
                    firstPeriodEndTimePicker.Value = Manager.FirstPeriodEndDatePickerValue;
                }
            }
            // Limits of the start pickers, clamped in the same way. On a full refresh they are
            // applied after all of the end picker settings.
            if (e.PropertyName == "FirstPeriodStartDatePickerMinDate" || e.PropertyName == "AllProperties")
            {
                if (Manager.FirstPeriodStartDatePickerMinDate < DateTimePicker.MinimumDateTime)
                {
                    firstPeriodStartDatePicker.MinDate = DateTimePicker.MinimumDateTime;
                    firstPeriodStartTimePicker.MinDate = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.FirstPeriodStartDatePickerMinDate > DateTimePicker.MaximumDateTime)
                {
                    firstPeriodStartDatePicker.MinDate = DateTimePicker.MaximumDateTime;
                    firstPeriodStartTimePicker.MinDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    firstPeriodStartDatePicker.MinDate = Manager.FirstPeriodStartDatePickerMinDate;
                    firstPeriodStartTimePicker.MinDate = Manager.FirstPeriodStartDatePickerMinDate;
                }
            }
            // Maximum of the start pickers, clamped into the picker range.
            if (e.PropertyName == "FirstPeriodStartDatePickerMaxDate" || e.PropertyName == "AllProperties")
            {
                if (Manager.FirstPeriodStartDatePickerMaxDate < DateTimePicker.MinimumDateTime)
                {
                    firstPeriodStartDatePicker.MaxDate = DateTimePicker.MinimumDateTime;
                    firstPeriodStartTimePicker.MaxDate = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.FirstPeriodStartDatePickerMaxDate > DateTimePicker.MaximumDateTime)
                {
                    firstPeriodStartDatePicker.MaxDate = DateTimePicker.MaximumDateTime;
                    firstPeriodStartTimePicker.MaxDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    firstPeriodStartDatePicker.MaxDate = Manager.FirstPeriodStartDatePickerMaxDate;
                    firstPeriodStartTimePicker.MaxDate = Manager.FirstPeriodStartDatePickerMaxDate;
                }
            }
            // Both start pickers receive the complete clamped start value. Their ValueChanged
            // handlers then run the start/end alignment.
            if (e.PropertyName == "FirstPeriodStartDatePickerValue" || e.PropertyName == "AllProperties")
            {
                if (Manager.FirstPeriodStartDatePickerValue < DateTimePicker.MinimumDateTime)
                {
                    firstPeriodStartDatePicker.Value = DateTimePicker.MinimumDateTime;
                    firstPeriodStartTimePicker.Value = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.FirstPeriodStartDatePickerValue > DateTimePicker.MaximumDateTime)
                {
                    firstPeriodStartDatePicker.Value = DateTimePicker.MaximumDateTime;
                    firstPeriodStartTimePicker.Value = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    firstPeriodStartDatePicker.Value = Manager.FirstPeriodStartDatePickerValue;
                    firstPeriodStartTimePicker.Value = Manager.FirstPeriodStartDatePickerValue;
                }
            }

            // The second period repeats the caption, checkbox, clamped limits and values of the
            // first period, using its own controls and manager properties.
            if (e.PropertyName == "SecondPeriodLabel" || e.PropertyName == "AllProperties")
            {
                groupBoxSecondPeriod.Text = Manager.SecondPeriodLabel;
            }
            if (e.PropertyName == "SecondPeriodIsSpecified" || e.PropertyName == "AllProperties")
            {
                secondPeriodCheckBox.Checked = Manager.SecondPeriodIsSpecified;
            }
            // Minimum of the second end pickers, pinned to the nearest bound when it lies outside
            // the picker range.
            if (e.PropertyName == "SecondPeriodEndDatePickerMinDate" || e.PropertyName == "AllProperties")
            {
                if (Manager.SecondPeriodEndDatePickerMinDate < DateTimePicker.MinimumDateTime)
                {
                    secondPeriodEndDatePicker.MinDate = DateTimePicker.MinimumDateTime;
                    secondPeriodEndTimePicker.MinDate = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.SecondPeriodEndDatePickerMinDate > DateTimePicker.MaximumDateTime)
                {
                    secondPeriodEndDatePicker.MinDate = DateTimePicker.MaximumDateTime;
                    secondPeriodEndTimePicker.MinDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    secondPeriodEndDatePicker.MinDate = Manager.SecondPeriodEndDatePickerMinDate;
                    secondPeriodEndTimePicker.MinDate = Manager.SecondPeriodEndDatePickerMinDate;
                }
            }
            // Maximum of the second end pickers, clamped in the same way.
            if (e.PropertyName == "SecondPeriodEndDatePickerMaxDate" || e.PropertyName == "AllProperties")
            {
                if (Manager.SecondPeriodEndDatePickerMaxDate < DateTimePicker.MinimumDateTime)
                {
                    secondPeriodEndDatePicker.MaxDate = DateTimePicker.MinimumDateTime;
                    secondPeriodEndTimePicker.MaxDate = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.SecondPeriodEndDatePickerMaxDate > DateTimePicker.MaximumDateTime)
                {
                    secondPeriodEndDatePicker.MaxDate = DateTimePicker.MaximumDateTime;
                    secondPeriodEndTimePicker.MaxDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    secondPeriodEndDatePicker.MaxDate = Manager.SecondPeriodEndDatePickerMaxDate;
                    secondPeriodEndTimePicker.MaxDate = Manager.SecondPeriodEndDatePickerMaxDate;
                }
            }
            // Complete end value for both second end pickers. The date picker and the time picker
            // each display their own part of it.
            if (e.PropertyName == "SecondPeriodEndDatePickerValue" || e.PropertyName == "AllProperties")
            {
                if (Manager.SecondPeriodEndDatePickerValue < DateTimePicker.MinimumDateTime)
                {
                    secondPeriodEndDatePicker.Value = DateTimePicker.MinimumDateTime;
                    secondPeriodEndTimePicker.Value = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.SecondPeriodEndDatePickerValue > DateTimePicker.MaximumDateTime)
                {
                    secondPeriodEndDatePicker.Value = DateTimePicker.MaximumDateTime;
                    secondPeriodEndTimePicker.Value = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    secondPeriodEndDatePicker.Value = Manager.SecondPeriodEndDatePickerValue;
                    secondPeriodEndTimePicker.Value = Manager.SecondPeriodEndDatePickerValue;
                }
            }
            // Minimum of the second start pickers, clamped into the picker range.
            if (e.PropertyName == "SecondPeriodStartDatePickerMinDate" || e.PropertyName == "AllProperties")
            {
                if (Manager.SecondPeriodStartDatePickerMinDate < DateTimePicker.MinimumDateTime)
                {
                    secondPeriodStartDatePicker.MinDate = DateTimePicker.MinimumDateTime;
                    secondPeriodStartTimePicker.MinDate = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.SecondPeriodStartDatePickerMinDate > DateTimePicker.MaximumDateTime)
                {
                    secondPeriodStartDatePicker.MinDate = DateTimePicker.MaximumDateTime;
                    secondPeriodStartTimePicker.MinDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    secondPeriodStartDatePicker.MinDate = Manager.SecondPeriodStartDatePickerMinDate;
                    secondPeriodStartTimePicker.MinDate = Manager.SecondPeriodStartDatePickerMinDate;
                }
            }
            // Maximum of the second start pickers, clamped into the picker range.
            if (e.PropertyName == "SecondPeriodStartDatePickerMaxDate" || e.PropertyName == "AllProperties")
            {
                if (Manager.SecondPeriodStartDatePickerMaxDate < DateTimePicker.MinimumDateTime)
                {
                    secondPeriodStartDatePicker.MaxDate = DateTimePicker.MinimumDateTime;
                    secondPeriodStartTimePicker.MaxDate = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.SecondPeriodStartDatePickerMaxDate > DateTimePicker.MaximumDateTime)
                {
                    secondPeriodStartDatePicker.MaxDate = DateTimePicker.MaximumDateTime;
                    secondPeriodStartTimePicker.MaxDate = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    secondPeriodStartDatePicker.MaxDate = Manager.SecondPeriodStartDatePickerMaxDate;
                    secondPeriodStartTimePicker.MaxDate = Manager.SecondPeriodStartDatePickerMaxDate;
                }
            }
            // Complete start value for both second start pickers. The resulting ValueChanged
            // events realign the second period.
            if (e.PropertyName == "SecondPeriodStartDatePickerValue" || e.PropertyName == "AllProperties")
            {
                if (Manager.SecondPeriodStartDatePickerValue < DateTimePicker.MinimumDateTime)
                {
                    secondPeriodStartDatePicker.Value = DateTimePicker.MinimumDateTime;
                    secondPeriodStartTimePicker.Value = DateTimePicker.MinimumDateTime;
                }
                else if (Manager.SecondPeriodStartDatePickerValue > DateTimePicker.MaximumDateTime)
                {
                    secondPeriodStartDatePicker.Value = DateTimePicker.MaximumDateTime;
                    secondPeriodStartTimePicker.Value = DateTimePicker.MaximumDateTime;
                }
                else
                {
                    secondPeriodStartDatePicker.Value = Manager.SecondPeriodStartDatePickerValue;
                    secondPeriodStartTimePicker.Value = Manager.SecondPeriodStartDatePickerValue;
                }
            }

            // Registers every input control with the touch-screen extension, or unregisters it.
            // The three text boxes are registered together with
            // PresentationLayerHelper.PadKeyboard, while the relation selectors and the pickers
            // are registered without a second argument.
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    //one to one
                    TouchScreenExtension.Add(firstOneToOneObject);
                    TouchScreenExtension.Add(secondOneToOneObject);
                    TouchScreenExtension.Add(thirdOneToOneObject);
                    //textBoxes
                    TouchScreenExtension.Add(firstTextBoxValue, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(secondTextBoxValue, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(thirdTextBoxValue, PresentationLayerHelper.PadKeyboard);
                    //dates
                    TouchScreenExtension.Add(firstPeriodStartDatePicker);
                    TouchScreenExtension.Add(firstPeriodStartTimePicker);
                    TouchScreenExtension.Add(firstPeriodEndDatePicker);
                    TouchScreenExtension.Add(firstPeriodEndTimePicker);
                    TouchScreenExtension.Add(secondPeriodStartDatePicker);
                    TouchScreenExtension.Add(secondPeriodStartTimePicker);
                    TouchScreenExtension.Add(secondPeriodEndDatePicker);
                    TouchScreenExtension.Add(secondPeriodEndTimePicker);
                }
                else
                {
                    TouchScreenExtension.Remove(firstOneToOneObject);
                    TouchScreenExtension.Remove(secondOneToOneObject);
                    TouchScreenExtension.Remove(thirdOneToOneObject);
                    TouchScreenExtension.Remove(firstTextBoxValue);
                    TouchScreenExtension.Remove(secondTextBoxValue);
                    TouchScreenExtension.Remove(thirdTextBoxValue);
                    TouchScreenExtension.Remove(firstPeriodStartDatePicker);
                    TouchScreenExtension.Remove(firstPeriodStartTimePicker);
                    TouchScreenExtension.Remove(firstPeriodEndDatePicker);
                    TouchScreenExtension.Remove(firstPeriodEndTimePicker);
                    TouchScreenExtension.Remove(secondPeriodStartDatePicker);
                    TouchScreenExtension.Remove(secondPeriodStartTimePicker);
                    TouchScreenExtension.Remove(secondPeriodEndDatePicker);
                    TouchScreenExtension.Remove(secondPeriodEndTimePicker);
                }
            }

            // A control is enabled when its flag bit is set in EnabledControls. Each period is
            // switched through its group box rather than through the four pickers inside it.
            if (e.PropertyName == "EnabledControls" || e.PropertyName == "AllProperties")
            {
                firstOneToOneObject.Enabled = (Controls4GenericWindowEnum.FirstOneToOneRelationControl & Manager.EnabledControls) != 0;
                secondOneToOneObject.Enabled = (Controls4GenericWindowEnum.SecondOneToOneRelationControl & Manager.EnabledControls) != 0;
                thirdOneToOneObject.Enabled = (Controls4GenericWindowEnum.ThirdOneToOneRelationControl & Manager.EnabledControls) != 0;

                firstTextBoxValue.Enabled = (Controls4GenericWindowEnum.FirstTextBoxControl & Manager.EnabledControls) != 0;
                secondTextBoxValue.Enabled = (Controls4GenericWindowEnum.SecondTextBoxControl & Manager.EnabledControls) != 0;
                thirdTextBoxValue.Enabled = (Controls4GenericWindowEnum.ThirdTextBoxControl & Manager.EnabledControls) != 0;

                groupBoxFirstPeriod.Enabled = (Controls4GenericWindowEnum.FirstTimePeriodControl & Manager.EnabledControls) != 0;
                groupBoxSecondPeriod.Enabled = (Controls4GenericWindowEnum.SecondTimePeriodControl & Manager.EnabledControls) != 0;
            }
            // Each row panel is visible when its flag bit is set in VisibleControls. On a full
            // refresh this block runs last, so it decides the relation rows' visibility over the
            // list-based rule above. A hidden panel takes no space in the flow layout.
            if (e.PropertyName == "VisibleControls" || e.PropertyName == "AllProperties")
            {
                panelFirstOneToOne.Visible = (Controls4GenericWindowEnum.FirstOneToOneRelationControl & Manager.VisibleControls) != 0;
                panelSecondOneToOne.Visible = (Controls4GenericWindowEnum.SecondOneToOneRelationControl & Manager.VisibleControls) != 0;
                panelThirdOneToOne.Visible = (Controls4GenericWindowEnum.ThirdOneToOneRelationControl & Manager.VisibleControls) != 0;

                panelFirstTextBox.Visible = (Controls4GenericWindowEnum.FirstTextBoxControl & Manager.VisibleControls) != 0;
                panelSecondTextBox.Visible = (Controls4GenericWindowEnum.SecondTextBoxControl & Manager.VisibleControls) != 0;
                panelThirdTextBox.Visible = (Controls4GenericWindowEnum.ThirdTextBoxControl & Manager.VisibleControls) != 0;

                panelFirstPeriod.Visible = (Controls4GenericWindowEnum.FirstTimePeriodControl & Manager.VisibleControls) != 0;
                panelSecondPeriod.Visible = (Controls4GenericWindowEnum.SecondTimePeriodControl & Manager.VisibleControls) != 0;
            }
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Form.Activated"/> event.
        /// </summary>
        /// <param name="e">An <see cref="T:System.EventArgs"/> that contains the event data.</param>
        protected override void OnActivated(EventArgs e)
        {
            // The base handler runs first. In touch-screen mode, each branch below matches when
            // one input row is shown and all other rows are hidden. The first matching branch
            // opens the touch-screen extension on that row's input control, which is the start
            // date picker for a period row. When two or more rows are shown, or none, nothing is
            // opened.
            base.OnActivated(e);

            // With no manager, or with touch-screen mode off, activation adds nothing beyond the
            // base behavior.
            if (this.Manager != null && this.Manager.UseTouchScreenExtension)
            {
                if (panelFirstOneToOne.Visible && !panelSecondOneToOne.Visible && !panelThirdOneToOne.Visible && !panelFirstTextBox.Visible && !panelSecondTextBox.Visible && !panelThirdTextBox.Visible && !panelFirstPeriod.Visible && !panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(firstOneToOneObject);
                }
                else if (!panelFirstOneToOne.Visible && panelSecondOneToOne.Visible && !panelThirdOneToOne.Visible && !firstTextBoxValue.Visible && !panelSecondTextBox.Visible && !panelThirdTextBox.Visible && !panelFirstPeriod.Visible && !panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(secondOneToOneObject);
                }
                else if (!panelFirstOneToOne.Visible && !panelSecondOneToOne.Visible && panelThirdOneToOne.Visible && !firstTextBoxValue.Visible && !panelSecondTextBox.Visible && !panelThirdTextBox.Visible && !panelFirstPeriod.Visible && !panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(thirdOneToOneObject);
                }
                else if (!panelFirstOneToOne.Visible && !panelSecondOneToOne.Visible && !panelThirdOneToOne.Visible && panelFirstTextBox.Visible && !panelSecondTextBox.Visible && !panelThirdTextBox.Visible && !panelFirstPeriod.Visible && !panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(firstTextBoxValue);
                }
                else if (!panelFirstOneToOne.Visible && !panelSecondOneToOne.Visible && !panelThirdOneToOne.Visible && !panelFirstTextBox.Visible && panelSecondTextBox.Visible && !panelThirdTextBox.Visible && !panelFirstPeriod.Visible && !panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(secondTextBoxValue);
                }
                else if (!panelFirstOneToOne.Visible && !panelSecondOneToOne.Visible && !panelThirdOneToOne.Visible && !panelFirstTextBox.Visible && !panelSecondTextBox.Visible && panelThirdTextBox.Visible && !panelFirstPeriod.Visible && !panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(thirdTextBoxValue);
                }
                else if (!panelFirstOneToOne.Visible && !panelSecondOneToOne.Visible && !panelThirdOneToOne.Visible && !panelFirstTextBox.Visible && !panelSecondTextBox.Visible && !panelThirdTextBox.Visible && panelFirstPeriod.Visible && !panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(firstPeriodStartDatePicker);
                }
                else if (!panelFirstOneToOne.Visible && !panelSecondOneToOne.Visible && !panelThirdOneToOne.Visible && !panelFirstTextBox.Visible && !panelSecondTextBox.Visible && !panelThirdTextBox.Visible && !panelFirstPeriod.Visible && panelSecondPeriod.Visible)
                {
                    TouchScreenExtension.ShowTouchScreenExtension(secondPeriodStartDatePicker);
                }
            }
        }

        #region events
        /// <summary>
        /// Firsts the one to one object_ selected object changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void firstOneToOneObject_SelectedObjectChanged(object sender, EventArgs e)
        {
            // Forwards the user's selection to the manager. It is skipped while _firstFillList
            // marks a list refill in progress, so the temporary selection that the refill causes
            // does not overwrite the manager's value.
            if (Manager != null && !_firstFillList)
            {
                Manager.FirstOneToOneSelectedObject = (OneToOneRelationStruct)firstOneToOneObject.SelectedObject;
            }
        }

        /// <summary>
        /// Handles the SelectedObjectChanged event of the secondOneToOneObject control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void secondOneToOneObject_SelectedObjectChanged(object sender, EventArgs e)
        {
            // Forwards the second selector's choice to the manager, except while _secondFillList
            // is set.
            if (Manager != null && !_secondFillList)
            {
                Manager.SecondOneToOneSelectedObject = (OneToOneRelationStruct)secondOneToOneObject.SelectedObject;
            }
        }

        /// <summary>
        /// Handles the SelectedObjectChanged event of the thirdOneToOneObject control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void thirdOneToOneObject_SelectedObjectChanged(object sender, EventArgs e)
        {
            // Forwards the third selector's choice to the manager, except while _thirdFillList is
            // set.
            if (Manager != null && !_thirdFillList)
            {
                Manager.ThirdOneToOneSelectedObject = (OneToOneRelationStruct)thirdOneToOneObject.SelectedObject;
            }
        }

        /// <summary>
        /// Handles the TextChanged event of the firstTextBoxValue control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void firstTextBoxValue_TextChanged(object sender, EventArgs e)
        {
            // Runs on every change of the text, including each keystroke and each assignment from
            // Manager_PropertyChanged, and pushes the whole current text to the manager.
            if (Manager != null)
            {
                Manager.FirstTextBoxValue = firstTextBoxValue.Text;
            }
        }

        /// <summary>
        /// Handles the TextChanged event of the secondTextBoxValue control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void secondTextBoxValue_TextChanged(object sender, EventArgs e)
        {
            // Pushes the second text box's whole text to the manager on every change.
            if (Manager != null)
            {
                Manager.SecondTextBoxValue = secondTextBoxValue.Text;
            }
        }
        /// <summary>
        /// Handles the TextChanged event of the thirdTextBoxValue control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void thirdTextBoxValue_TextChanged(object sender, EventArgs e)
        {
            // Pushes the third text box's whole text to the manager on every change.
            if (Manager != null)
            {
                Manager.ThirdTextBoxValue = thirdTextBoxValue.Text;
            }
        }

        /// <summary>
        /// Handles the CheckedChanged event of the firstPeriodCheckBox control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void firstPeriodCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // The manager's previous value is read before it is overwritten, so that a real
                // transition can be detected. Turning the period on sets it to the current day,
                // from 00:00:00 to 23:59:59. Turning it off resets all four pickers to their
                // MinDate. Each of these assignments raises ValueChanged, which updates the
                // manager and realigns the pickers.
                bool oldValue = Manager.FirstPeriodIsSpecified;
                Manager.FirstPeriodIsSpecified = firstPeriodCheckBox.Checked;

                if (!oldValue && Manager.FirstPeriodIsSpecified)
                {
                    // The start date and time pickers both get today at midnight. Each picker
                    // shows only its own part of that value.
                    firstPeriodStartDatePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 0, 0, 0);
                    firstPeriodStartTimePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 0, 0, 0);
                    firstPeriodEndDatePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 23, 59, 59);
                    firstPeriodEndTimePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 23, 59, 59);
                }
                else if (oldValue && !Manager.FirstPeriodIsSpecified)
                {
                    // Turning the period off moves every picker to its own lower limit, as set by
                    // the MinDate values from the manager.
                    firstPeriodStartDatePicker.Value = firstPeriodStartDatePicker.MinDate;
                    firstPeriodStartTimePicker.Value = firstPeriodStartTimePicker.MinDate;
                    firstPeriodEndDatePicker.Value = firstPeriodEndDatePicker.MinDate;
                    firstPeriodEndTimePicker.Value = firstPeriodEndTimePicker.MinDate;
                }
            }
            // Enabling follows the checkbox even when there is no manager, so the pickers can only
            // be edited while the period is marked as specified.
            firstPeriodStartDatePicker.Enabled = firstPeriodCheckBox.Checked;
            firstPeriodStartTimePicker.Enabled = firstPeriodCheckBox.Checked;
            firstPeriodEndDatePicker.Enabled = firstPeriodCheckBox.Checked;
            firstPeriodEndTimePicker.Enabled = firstPeriodCheckBox.Checked;
        }

        /// <summary>
        /// Firsts the period start date picker_ date changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void firstPeriodStartDatePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // Combines the new day from the date picker with the hour, minute and second the
                // manager currently holds. For example, a manager value of day A at 10:30:00
                // combined with day B picked in the date picker gives day B at 10:30:00. Any
                // milliseconds are dropped.
                Manager.FirstPeriodStartDatePickerValue = new DateTime(firstPeriodStartDatePicker.Value.Year, firstPeriodStartDatePicker.Value.Month, firstPeriodStartDatePicker.Value.Day, Manager.FirstPeriodStartDatePickerValue.Hour, Manager.FirstPeriodStartDatePickerValue.Minute, Manager.FirstPeriodStartDatePickerValue.Second);
            }
            // Realigns the pickers after every start date change, even when there is no manager to
            // update.
            this.UpdateFirstPeriodPickers();
        }

        /// <summary>
        /// Firsts the period start time picker_ value changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void firstPeriodStartTimePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // The reverse of the date handler: it keeps the manager's year, month and day and
                // takes hour, minute and second from the time picker.
                Manager.FirstPeriodStartDatePickerValue = new DateTime(Manager.FirstPeriodStartDatePickerValue.Year, Manager.FirstPeriodStartDatePickerValue.Month, Manager.FirstPeriodStartDatePickerValue.Day, firstPeriodStartTimePicker.Value.Hour, firstPeriodStartTimePicker.Value.Minute, firstPeriodStartTimePicker.Value.Second);
            }
            this.UpdateFirstPeriodPickers();
        }

        /// <summary>
        /// Firsts the period end date picker_ value changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void firstPeriodEndDatePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // The end date from the date picker is combined with the end time held by the
                // manager, so changing the day keeps the chosen time.
                Manager.FirstPeriodEndDatePickerValue = new DateTime(firstPeriodEndDatePicker.Value.Year, firstPeriodEndDatePicker.Value.Month, firstPeriodEndDatePicker.Value.Day, Manager.FirstPeriodEndDatePickerValue.Hour, Manager.FirstPeriodEndDatePickerValue.Minute, Manager.FirstPeriodEndDatePickerValue.Second);
            }
            this.UpdateFirstPeriodPickers();
        }

        /// <summary>
        /// Firsts the period end time picker_ value changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void firstPeriodEndTimePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // The end time from the time picker is combined with the end date held by the
                // manager.
                Manager.FirstPeriodEndDatePickerValue = new DateTime(Manager.FirstPeriodEndDatePickerValue.Year, Manager.FirstPeriodEndDatePickerValue.Month, Manager.FirstPeriodEndDatePickerValue.Day, firstPeriodEndTimePicker.Value.Hour, firstPeriodEndTimePicker.Value.Minute, firstPeriodEndTimePicker.Value.Second);
            }
            this.UpdateFirstPeriodPickers();
        }

        /// <summary>
        /// Updates the first period pickers.
        /// </summary>
        private void UpdateFirstPeriodPickers()
        {
            // When the start day is later than the end day, the start time is reset to 00:00:00
            // and the end is moved to the start day, with 23:59:59 as its end time. For example,
            // with the start on day D+2 and the end on day D, the end date becomes D+2. Each
            // assignment raises that picker's ValueChanged, which updates the manager and calls
            // this method again.
            if (firstPeriodStartDatePicker.Value.Date.CompareTo(firstPeriodEndDatePicker.Value.Date) > 0)
            {
                firstPeriodStartTimePicker.Value = new DateTime(firstPeriodStartDatePicker.Value.Year, firstPeriodStartDatePicker.Value.Month, firstPeriodStartDatePicker.Value.Day, 0, 0, 0);
                firstPeriodEndDatePicker.Value = new DateTime(firstPeriodStartDatePicker.Value.Year, firstPeriodStartDatePicker.Value.Month, firstPeriodStartDatePicker.Value.Day, 0, 0, 0);
                firstPeriodEndTimePicker.Value = new DateTime(firstPeriodStartDatePicker.Value.Year, firstPeriodStartDatePicker.Value.Month, firstPeriodStartDatePicker.Value.Day, 23, 59, 59);
            }
            else if (firstPeriodStartDatePicker.Value.Date.Equals(firstPeriodEndDatePicker.Value.Date))
            {
                if (firstPeriodStartTimePicker.Value.TimeOfDay.CompareTo(firstPeriodEndTimePicker.Value.TimeOfDay) > 0)
                {
                    // A start time later than the end time on the same day pushes the end to
                    // 23:59:59 of that day. For example, a start of 18:00 with an end of 09:00
                    // gives an end of 23:59:59. The start itself is never moved.
                    firstPeriodEndTimePicker.Value = new DateTime(firstPeriodStartDatePicker.Value.Year, firstPeriodStartDatePicker.Value.Month, firstPeriodStartDatePicker.Value.Day, 23, 59, 59);
                }
            }
        }

        /// <summary>
        /// Secondes the period start date picker_ value changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void secondPeriodStartDatePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // Second period counterpart of firstPeriodStartDatePicker_ValueChanged: the new
                // day is combined with the start time held by the manager.
                Manager.SecondPeriodStartDatePickerValue = new DateTime(secondPeriodStartDatePicker.Value.Year, secondPeriodStartDatePicker.Value.Month, secondPeriodStartDatePicker.Value.Day, Manager.SecondPeriodStartDatePickerValue.Hour, Manager.SecondPeriodStartDatePickerValue.Minute, Manager.SecondPeriodStartDatePickerValue.Second);
            }
            this.UpdateSecondPeriodPickers();
        }

        /// <summary>
        /// Secondes the period start time picker_ value changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void secondPeriodStartTimePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // Keeps the manager's start day and takes the time from the second start time
                // picker.
                Manager.SecondPeriodStartDatePickerValue = new DateTime(Manager.SecondPeriodStartDatePickerValue.Year, Manager.SecondPeriodStartDatePickerValue.Month, Manager.SecondPeriodStartDatePickerValue.Day, secondPeriodStartTimePicker.Value.Hour, secondPeriodStartTimePicker.Value.Minute, secondPeriodStartTimePicker.Value.Second);
            }
            this.UpdateSecondPeriodPickers();
        }
        /// <summary>
        /// Secondes the period end date picker_ value changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void secondPeriodEndDatePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // New end day combined with the end time held by the manager.
                Manager.SecondPeriodEndDatePickerValue = new DateTime(secondPeriodEndDatePicker.Value.Year, secondPeriodEndDatePicker.Value.Month, secondPeriodEndDatePicker.Value.Day, Manager.SecondPeriodEndDatePickerValue.Hour, Manager.SecondPeriodEndDatePickerValue.Minute, Manager.SecondPeriodEndDatePickerValue.Second);
            }
            this.UpdateSecondPeriodPickers();
        }

        /// <summary>
        /// Secondes the period end time picker_ value changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void secondPeriodEndTimePicker_ValueChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // Keeps the manager's end day and takes the time from the second end time picker.
                Manager.SecondPeriodEndDatePickerValue = new DateTime(Manager.SecondPeriodEndDatePickerValue.Year, Manager.SecondPeriodEndDatePickerValue.Month, Manager.SecondPeriodEndDatePickerValue.Day, secondPeriodEndTimePicker.Value.Hour, secondPeriodEndTimePicker.Value.Minute, secondPeriodEndTimePicker.Value.Second);
            }
            this.UpdateSecondPeriodPickers();
        }

        /// <summary>
        /// Updates the second period pickers.
        /// </summary>
        private void UpdateSecondPeriodPickers()
        {
            // Same alignment as UpdateFirstPeriodPickers. A start day after the end day moves the
            // end to the start day, with a start time of 00:00:00 and an end time of 23:59:59.
            if (secondPeriodStartDatePicker.Value.Date.CompareTo(secondPeriodEndDatePicker.Value.Date) > 0)
            {
                secondPeriodStartTimePicker.Value = new DateTime(secondPeriodStartDatePicker.Value.Year, secondPeriodStartDatePicker.Value.Month, secondPeriodStartDatePicker.Value.Day, 0, 0, 0);
                secondPeriodEndDatePicker.Value = new DateTime(secondPeriodStartDatePicker.Value.Year, secondPeriodStartDatePicker.Value.Month, secondPeriodStartDatePicker.Value.Day, 0, 0, 0);
                secondPeriodEndTimePicker.Value = new DateTime(secondPeriodStartDatePicker.Value.Year, secondPeriodStartDatePicker.Value.Month, secondPeriodStartDatePicker.Value.Day, 23, 59, 59);
            }
            else if (secondPeriodStartDatePicker.Value.Date.Equals(secondPeriodEndDatePicker.Value.Date))
            {
                // On the same day, a start time after the end time moves only the end time, to
                // 23:59:59.
                if (secondPeriodStartTimePicker.Value.TimeOfDay.CompareTo(secondPeriodEndTimePicker.Value.TimeOfDay) > 0)
                {
                    secondPeriodEndTimePicker.Value = new DateTime(secondPeriodStartDatePicker.Value.Year, secondPeriodStartDatePicker.Value.Month, secondPeriodStartDatePicker.Value.Day, 23, 59, 59);
                }
            }
        }

        /// <summary>
        /// Handles the CheckedChanged event of the secondPeriodCheckBox control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void secondPeriodCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // The transition is detected exactly as for the first period. Switching on gives
                // today from 00:00:00 to 23:59:59, and switching off resets the pickers to their
                // lower limits.
                bool oldValue = Manager.SecondPeriodIsSpecified;
                Manager.SecondPeriodIsSpecified = secondPeriodCheckBox.Checked;

                if (!oldValue && Manager.SecondPeriodIsSpecified)
                {
                    secondPeriodStartDatePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 0, 0, 0);
                    secondPeriodStartTimePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 0, 0, 0);
                    secondPeriodEndDatePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 23, 59, 59);
                    secondPeriodEndTimePicker.Value = new DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 23, 59, 59);
                }
                else if (oldValue && !Manager.SecondPeriodIsSpecified)
                {
                    secondPeriodStartDatePicker.Value = secondPeriodStartDatePicker.MinDate;
                    secondPeriodStartTimePicker.Value = secondPeriodStartTimePicker.MinDate;
                    secondPeriodEndDatePicker.Value = secondPeriodEndDatePicker.MinDate;
                    secondPeriodEndTimePicker.Value = secondPeriodEndDatePicker.MinDate;
                }
            }
            // Enabling follows the checkbox even when there is no manager, so the second period's
            // pickers can only be edited while the period is marked as specified.
            secondPeriodStartDatePicker.Enabled = secondPeriodCheckBox.Checked;
            secondPeriodStartTimePicker.Enabled = secondPeriodCheckBox.Checked;
            secondPeriodEndDatePicker.Enabled = secondPeriodCheckBox.Checked;
            secondPeriodEndTimePicker.Enabled = secondPeriodCheckBox.Checked;
        }

        /// <summary>
        /// Handles the Resize event of the panelFlowLayout control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void panelFlowLayout_Resize(object sender, EventArgs e)
        {
            // Layout is suspended so that the eight width changes cause a single layout pass,
            // which ResumeLayout(true) performs at the end.
            panelFlowLayout.SuspendLayout();

            // Every row panel changes its width by the same amount as the flow panel. For example,
            // if the flow panel grows from 592 to 692, widthAddends is 100 and a 586-wide row
            // becomes 686. Shrinking gives a negative amount.
            int widthAddends = panelFlowLayout.Width - _lastWidth;
            panelFirstOneToOne.Width += widthAddends;
            panelSecondOneToOne.Width += widthAddends;
            panelThirdOneToOne.Width += widthAddends;
            panelFirstTextBox.Width += widthAddends;
            panelSecondTextBox.Width += widthAddends;
            panelThirdTextBox.Width += widthAddends;
            panelFirstPeriod.Width += widthAddends;
            panelSecondPeriod.Width += widthAddends;

            // The baseline is updated so that the next Resize applies only the width change that
            // follows.
            _lastWidth = panelFlowLayout.Width;
            panelFlowLayout.ResumeLayout(true);
        }
        #endregion events

        #region methods

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="System.Windows.Forms.Control"/> and its child controls and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Touch-screen registrations and the designer container are released only on an
            // explicit dispose. Every input control is passed to TouchScreenExtension.Remove
            // whether or not it was ever added.
            if (disposing)
            {
                //make sure no event handler are attaced    
                TouchScreenExtension.Remove(firstOneToOneObject);
                TouchScreenExtension.Remove(secondOneToOneObject);
                TouchScreenExtension.Remove(thirdOneToOneObject);
                TouchScreenExtension.Remove(firstTextBoxValue);
                TouchScreenExtension.Remove(secondTextBoxValue);
                TouchScreenExtension.Remove(thirdTextBoxValue);
                TouchScreenExtension.Remove(firstPeriodStartDatePicker);
                TouchScreenExtension.Remove(firstPeriodStartTimePicker);
                TouchScreenExtension.Remove(firstPeriodEndDatePicker);
                TouchScreenExtension.Remove(firstPeriodEndTimePicker);
                TouchScreenExtension.Remove(secondPeriodStartDatePicker);
                TouchScreenExtension.Remove(secondPeriodStartTimePicker);
                TouchScreenExtension.Remove(secondPeriodEndDatePicker);
                TouchScreenExtension.Remove(secondPeriodEndTimePicker);

                // components holds the designer-created components and is disposed only when it
                // exists.
                if (components != null)
                {
                    components.Dispose();
                }
            }
            // Clearing Manager goes through its setter, which unsubscribes from the manager's
            // PropertyChanged event and passes null to base.Manager. This happens after
            // base.Dispose, for both values of disposing.
            base.Dispose(disposing);
            this.Manager = null;
        }

        #endregion methods

        #endregion methodes
    }
}
