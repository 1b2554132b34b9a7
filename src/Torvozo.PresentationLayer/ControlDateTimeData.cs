/*
 * Binds a date, time or date-and-time value held by an IDateTimeDataControlManager to a label and
 * two pickers, one showing the date and one the time of day. Assigning Manager subscribes to its
 * PropertyChanged and replays all settings through Manager_PropertyChanged. That handler sets
 * picker visibility from DateTimeType, plus the ranges, label, touch pads and values, while
 * _managerRefreshing is true. User edits in either picker are combined in
 * dateTimePickers_ValueChanged according to DateTimeType and written to Manager.Value and
 * Manager.Modified. The parent form's Activated event is tracked through visibility changes, so
 * the touch pad can be reopened for the focused date picker.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// ControlDateTimeData
    /// generic date and time field control (label and date/time pickers)
    /// </summary>
    public partial class ControlDateTimeData : UserControl 
    {
        #region fields

        /// <summary>
        /// Guards dateTimePickers_ValueChanged during Manager_PropertyChanged, so picker updates
        /// made from the manager are not echoed back into it as edits.
        /// </summary>
        bool _managerRefreshing;
        private IDateTimeDataControlManager _manager;
        /// <summary>
        /// The form whose Activated event this control subscribed to. It is kept so the handler can
        /// be removed after the control leaves that form.
        /// </summary>
        private Form _parentForm;
        #endregion fields 

        #region constructor

        /// <summary>
        /// The parameterless form leaves Manager null; the pickers stay unbound until Manager is
        /// assigned.
        /// </summary>
        public ControlDateTimeData()
            : this(null)
        {
        }

        public ControlDateTimeData(IDateTimeDataControlManager manager)
        {
            InitializeComponent();
            this.Manager = manager;
        }

        #endregion constructor

        #region properties

        public IDateTimeDataControlManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                // The handler is detached from the old manager before the swap, so a replaced
                // manager stops driving these pickers.
                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }
                _manager = value;
                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
                    // "AllProperties" runs every branch of the handler, so the pickers reflect the
                    // new manager immediately.
                    Manager_PropertyChanged(this.Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion properties

        #region event

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (this.Manager == null)
            {
                return;
            }
            _managerRefreshing = true;
            if ((e.PropertyName == "DateTimeTypeEnum") || (e.PropertyName == "AllProperties"))
            {
                // Date and DateUsingNowInsteadOfToday show only the date picker, Time shows only
                // the time picker, and DateTime shows both. A type not listed leaves visibility as
                // it was.
                switch (this.Manager.DateTimeType)
                {
                    case DateTimeTypeEnum.Date:
                    case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
                        {
                            this.dateTimePickerDate.Visible = true;
                            this.dateTimePickerTime.Visible = false;
                            break;
                        }
                    case DateTimeTypeEnum.Time:
                        {
                            this.dateTimePickerDate.Visible = false;
                            this.dateTimePickerTime.Visible = true;
                            break;
                        }
                    case DateTimeTypeEnum.DateTime:
                        {
                            this.dateTimePickerDate.Visible = true;
                            this.dateTimePickerTime.Visible = true;
                            break;
                        }
                }
            }
            if ((e.PropertyName == "MaxDateTime") || (e.PropertyName == "AllProperties"))
            {
                DateTime maxDateTime = this.Manager.MaxDateTime;
                // The pickers accept dates only up to DateTimePicker.MaximumDateTime. The
                // manager's default upper bound, DateTime.MaxValue, is therefore clamped before
                // being applied. Both pickers share the same range.
                if (maxDateTime > DateTimePicker.MaximumDateTime)
                {
                    maxDateTime = DateTimePicker.MaximumDateTime;
                }
                this.dateTimePickerDate.MaxDate = maxDateTime;
                this.dateTimePickerTime.MaxDate = maxDateTime;
            }
            if ((e.PropertyName == "MinDateTime") || (e.PropertyName == "AllProperties"))
            {
                DateTime minDateTime = this.Manager.MinDateTime;
                // Likewise DateTime.MinValue, the default lower bound, is raised to
                // DateTimePicker.MinimumDateTime before it reaches the pickers.
                if (minDateTime < DateTimePicker.MinimumDateTime)
                {
                    minDateTime = DateTimePicker.MinimumDateTime;
                }
                this.dateTimePickerDate.MinDate = minDateTime;
                this.dateTimePickerTime.MinDate = minDateTime;
            }
            if ((e.PropertyName == "Modified") || (e.PropertyName == "AllProperties"))
            {
                // Modified, and every full refresh, are passed on to the host as the control's
                // Click event.
                OnClick(EventArgs.Empty);
            }
            if ((e.PropertyName == "Name") || (e.PropertyName == "AllProperties"))
            {
                string name = this.Manager.Name;
                // A null or empty Name hides the label strip. Otherwise the label shows the name
                // plus the localized colon.
                if (!string.IsNullOrEmpty(name))
                {
                    labelName.Text = name + LocalizedText.Colon;
                    panelLabelName.Visible = true;
                }
                else
                {
                    panelLabelName.Visible = false;
                }
            }
            if ((e.PropertyName == "UseTouchScreenExtension") || (e.PropertyName == "AllProperties"))
            {
                if (this.Manager.UseTouchScreenExtension)
                {
                    // Both pickers share the one pad from PresentationLayerHelper, so this control
                    // never disposes it.
                    TouchScreenExtension.Add(this.dateTimePickerDate, PresentationLayerHelper.PadDateTime);
                    TouchScreenExtension.Add(this.dateTimePickerTime, PresentationLayerHelper.PadDateTime);
                }
                else
                {
                    TouchScreenExtension.Remove(this.dateTimePickerDate);
                    TouchScreenExtension.Remove(this.dateTimePickerTime);
                }
            }
            if ((e.PropertyName == "Value") || (e.PropertyName == "AllProperties"))
            {
                object valueObject = this.Manager.Value;
                if ((valueObject != null) && (valueObject is DateTime))
                {
                    DateTime value = (DateTime)valueObject;
                    // Values are checked against the date picker's range, and an out-of-range
                    // value is written back to Manager.Value as the nearest bound. With
                    // DataControlManager that raises a nested Value notification, which reaches
                    // the else branch and shows the clamped value. For example, a value before
                    // MinDateTime is replaced by the picker's MinDate.
                    if (value > this.dateTimePickerDate.MaxDate)
                    {
                        Manager.Value = dateTimePickerDate.MaxDate;
                    }
                    else if (value < this.dateTimePickerDate.MinDate)
                    {
                        Manager.Value = dateTimePickerDate.MinDate;
                    }
                    else
                    {
                        // Both pickers receive the full value. The short date format shows only
                        // its date and the time format only its time of day.
                        dateTimePickerDate.Value = value;
                        dateTimePickerTime.Value = value;
                    }
                }
            }
            // Cleared after all branches, so later picker changes count as user edits again.
            _managerRefreshing = false;
        }

        #endregion event

        #region event handler

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            // While on a form, the control follows that form's Activated event only when both are
            // visible and drops it otherwise. Once off any form, it detaches from the remembered
            // form and forgets it.
            if (this.ParentForm != null)
            {
                _parentForm = this.ParentForm;
                if (this.Visible && _parentForm.Visible)
                {
                    _parentForm.Activated += new EventHandler(ParentForm_Activated);
                }
                else
                {
                    _parentForm.Activated -= new EventHandler(ParentForm_Activated);
                }
            }
            else if (_parentForm != null)
            {
                _parentForm.Activated -= new EventHandler(ParentForm_Activated);
                _parentForm = null;
            }
        }

        private void ParentForm_Activated(object sender, EventArgs e)
        {
            if (_parentForm != null)
            { 
                if (Manager != null)
                {
                    if (Manager.UseTouchScreenExtension)
                    {
                        // Reopens the touch pad for the date picker when the form regains
                        // activation, provided this control is the form's active control and the
                        // date picker has focus. The time picker is not reopened here.
                        if ((_parentForm.ActiveControl == this) &&
                            (dateTimePickerDate.Focused))
                        { 
                            TouchScreenExtension.ShowTouchScreenExtension(dateTimePickerDate);
                        }
                    }
                }
            }
        }

        private void dateTimePickers_ValueChanged(object sender, EventArgs e)
        {
            //prevent recursion in case of PropertyChanged event handler
            if ((this.Manager == null) ||
                (_managerRefreshing))
            {
                return;
            }
            // Starts from today at midnight. Time fills this in with a time of day, and a
            // DateTimeType not handled below keeps it as is.
            DateTime dateTimeValue = DateTime.Today;
            switch (this.Manager.DateTimeType)
            {
                case DateTimeTypeEnum.DateTime:
                    {
                        // The date part comes from the date picker and the time of day from the
                        // time picker. For example, a chosen day and 14:30 give that day at 14:30.
                        dateTimeValue = dateTimePickerDate.Value.Date;
                        dateTimeValue = dateTimeValue.Add(dateTimePickerTime.Value.TimeOfDay);
                        break;
                    }
                case DateTimeTypeEnum.Date:
                case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
                    {
                        dateTimeValue = dateTimePickerDate.Value.Date;
                        // With DateUsingNowInsteadOfToday, choosing today stores the current time
                        // rather than midnight. Any other day stays at midnight, as it does for
                        // Date.
                        if ((dateTimeValue == DateTime.Today) &&
                            (Manager.DateTimeType == DateTimeTypeEnum.DateUsingNowInsteadOfToday))
                        {
                            dateTimeValue = DateTime.Now;
                        }
                        break;
                    }
                case DateTimeTypeEnum.Time:
                    {
                        // Time keeps today's date, so 14:30 on the time picker yields today at
                        // 14:30.
                        dateTimeValue = dateTimeValue.Add(dateTimePickerTime.Value.TimeOfDay);
                        break;
                    }
            }
            // Written only after the whole value is composed, then marked modified and reported as
            // Click.
            this.Manager.Value = dateTimeValue;
            this.Manager.Modified = true;
            OnClick(EventArgs.Empty);
        }

        #endregion event handler

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {

                // Both pickers lose their pads and the form's Activated handler is removed, so the
                // form no longer calls into a disposed control.
                TouchScreenExtension.Remove(this.dateTimePickerDate);
                TouchScreenExtension.Remove(this.dateTimePickerTime);

                if (_parentForm != null)
                {
                    _parentForm.Activated -= new EventHandler(ParentForm_Activated);
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);

            // Clearing Manager after base disposal unsubscribes this control from the manager's
            // PropertyChanged.
            this.Manager = null;
        }
    }
}
