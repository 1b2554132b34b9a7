/*
 * Binds one date held by an IDateTimeDataControlManager to a label and a month calendar that
 * allows a single selected day. Assigning Manager subscribes to the manager's PropertyChanged and
 * replays every setting through Manager_PropertyChanged. That handler pushes range, label, touch
 * overlay and value into the controls while _managerRefreshing is set. A day picked by the user
 * flows back through monthCalendar_DateChanged into Manager.Value and Manager.Modified and is
 * reported as a Click. Dispose removes the overlay, disposes the pad and detaches from the
 * manager.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// ControlDateData
    /// generic date field control (label and calendar pair)
    /// </summary>
    public partial class ControlDateData : UserControl 
    {
        #region fields

        /// <summary>
        /// True while manager state is pushed into the calendar, so its DateChanged does not
        /// write back into the manager.
        /// </summary>
        bool _managerRefreshing;
        /// <summary>
        /// Touch pad shown over the calendar. It is created on first use, reused when the extension
        /// is toggled off and on, and disposed with the control.
        /// </summary>
        private DateTimePickerPad _padDateTime;
        private IDateTimeDataControlManager _manager;

        #endregion fields 

        #region constructor

        /// <summary>
        /// The parameterless form leaves Manager null, so the calendar stays unbound until Manager
        /// is assigned.
        /// </summary>
        public ControlDateData()
            : this(null)
        {
        }

        public ControlDateData(IDateTimeDataControlManager manager)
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
                // manager no longer drives this control.
                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }
                _manager = value;
                if (this.Manager != null)
                {
                    this.Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
                    // The synthetic "AllProperties" name makes the handler apply every branch at
                    // once. This brings the calendar in line with the new manager without waiting
                    // for its events.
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
            // Set for the whole refresh, so the DateChanged raised by MaxDate, MinDate or SetDate
            // below is ignored instead of being written back as a user edit.
            _managerRefreshing = true;
            if ((e.PropertyName == "MaxDate") || (e.PropertyName == "AllProperties"))
            {
                DateTime maxDateTime = this.Manager.MaxDateTime;
                DateTime dateTime = DateTime.Now;
                // Value is clamped only when the range is not inverted and Value reads back as a
                // date after ToString and TryParse. For example, a value one day after MaxDateTime
                // becomes MaxDateTime. Assigning Manager.Value here raises a Value notification
                // that re-enters this handler.
                if ((this.Manager.MinDateTime <= maxDateTime) &&
                    (this.Manager.Value != null) && DateTime.TryParse(this.Manager.Value.ToString(), out dateTime) &&
                    (dateTime > maxDateTime))
                {
                    Manager.Value = maxDateTime;
                }
                this.monthCalendar.MaxDate = maxDateTime;
            }
            if ((e.PropertyName == "MinDate") || (e.PropertyName == "AllProperties"))
            {
                DateTime minDateTime = this.Manager.MinDateTime;
                DateTime dateTime = DateTime.Now;
                // Same rule at the lower end: a value before MinDateTime becomes MinDateTime, and
                // an inverted range leaves the value as it is.
                if ((this.Manager.MaxDateTime >= minDateTime) &&
                    (this.Manager.Value != null) && DateTime.TryParse(this.Manager.Value.ToString(), out dateTime) &&
                    (dateTime < minDateTime))
                {
                    this.Manager.Value = minDateTime;
                }
                this.monthCalendar.MinDate = minDateTime;
            }
            if ((e.PropertyName == "Modified") || (e.PropertyName == "AllProperties"))
            {
                // Modified, and every full refresh, are reported to the host as the control's
                // Click event.
                OnClick(EventArgs.Empty);
            }
            if ((e.PropertyName == "Name") || (e.PropertyName == "AllProperties"))
            {
                string name = this.Manager.Name;
                // A null or empty Name hides the whole label strip. Otherwise the text is the name
                // followed by the localized colon.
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
                    if (_padDateTime == null)
                    {
                        _padDateTime = new DateTimePickerPad();
                    }
                    TouchScreenExtension.AddOverlay(this.monthCalendar, _padDateTime);
                }
                else
                {
                    TouchScreenExtension.RemoveOverlay(this.monthCalendar);
                }
            }
            if ((e.PropertyName == "Value") || (e.PropertyName == "AllProperties"))
            {
                object valueObject = this.Manager.Value;
                // Null and non-DateTime values leave the calendar selection unchanged. The
                // calendar is clamped on its own: a value outside its range selects the nearest
                // bound without changing Manager.Value.
                if ((valueObject != null) && (valueObject is DateTime))
                {
                    DateTime value = (DateTime)valueObject;
                    if (value < this.monthCalendar.MinDate)
                    {
                        this.monthCalendar.SetDate(this.monthCalendar.MinDate);
                    }
                    else if (value > this.monthCalendar.MaxDate)
                    {
                        this.monthCalendar.SetDate(this.monthCalendar.MaxDate);
                    }
                    else
                    {
                        // SetDate raises DateChanged when the selection moves, which
                        // monthCalendar_DateChanged ignores while the manager is pushed here.
                        this.monthCalendar.SetDate(value);
                    }
                }
            }
            // Cleared after the last branch, so later calendar changes are treated as user edits
            // again.
            _managerRefreshing = false;
        }

        #endregion event

        #region event handler

        private void monthCalendar_DateChanged(object sender, DateRangeEventArgs e)
        {
            if ((this.Manager == null) ||
                (_managerRefreshing))
            {
                return;
            }
            // Only the start of the selection is read, and with MaxSelectionCount at 1 it is the
            // one chosen day. Rebuilding from year, month and day keeps the stored value at
            // midnight.
            DateTime selectedDate = this.monthCalendar.SelectionRange.Start;
            this.Manager.Value = new DateTime(selectedDate.Year, selectedDate.Month, selectedDate.Day);
            // Marks the field edited and raises Click, so the host learns of the user's choice.
            this.Manager.Modified = true;
            OnClick(EventArgs.Empty);
        }

        #endregion event handler

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The overlay is removed before the pad it shows is disposed.
                TouchScreenExtension.RemoveOverlay(this.monthCalendar);

                if (_padDateTime != null)
                {
                    _padDateTime.Dispose();
                    _padDateTime = null;
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);

            // Clearing Manager after base disposal unsubscribes from the manager, so it no longer
            // calls into this control.
            this.Manager = null;
        }
    }
}
