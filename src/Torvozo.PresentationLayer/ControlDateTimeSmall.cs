/*
 * Shows a date and/or time entry row bound to an IDateTimeSmallControlManager, made of a date
 * picker, a time picker and an unknown checkbox that stands for a null value. Manager
 * PropertyChanged notifications flow into Manager_PropertyChanged. That handler fits the bounds
 * and the value into what DateTimePicker accepts, writes the normalized bounds back to the manager
 * and resizes the capture panel. User edits flow back to the manager through
 * controls_ValueChanged. The shared _managerRefreshing flag keeps these two paths from feeding
 * each other.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Torvozo.Helpers;
using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
  public class ControlDateTimeSmall : ControlBaseCapture
  {
    /// <summary>
    /// True while Manager_PropertyChanged is pushing values into the child controls. Change events
    /// raised by the pickers and checkbox during that time are not sent back to the manager.
    /// </summary>
    private bool _managerRefreshing;
    private IDateTimeSmallControlManager _manager;

    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.DateTimePicker dateTimePickerTime;
    private System.Windows.Forms.DateTimePicker dateTimePickerDate;
    private System.Windows.Forms.Panel panelCapture;
    private System.Windows.Forms.CheckBox checkBoxUnknown;

    public ControlDateTimeSmall()
      : this(null)
    {
    }

    public ControlDateTimeSmall(IDateTimeSmallControlManager manager)
      : base(manager)
    {
      // The base constructor has already built the caption/capture table, so the capture panel can
      // be attached to it here.
      InitializeComponent();

      // Reapplies the layout on top of InitializeComponent's settings. The date picker becomes 120
      // - 36 = 84 pixels wide with no margin, the time picker stays 67, and the checkbox is pinned
      // to 15×21 with AutoSize off. The width sums in Manager_PropertyChanged rely on these fixed
      // widths.
      this.panelCapture.SuspendLayout();
      this.SuspendLayout();
      //
      // dateTimePickerTime
      //
      this.dateTimePickerTime.Dock = System.Windows.Forms.DockStyle.Left;
      this.dateTimePickerTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
      this.dateTimePickerTime.Location = new System.Drawing.Point(99, 0);
      this.dateTimePickerTime.Margin = new System.Windows.Forms.Padding(0);
      this.dateTimePickerTime.MaximumSize = new System.Drawing.Size(67, 21);
      this.dateTimePickerTime.MinimumSize = new System.Drawing.Size(67, 21);
      this.dateTimePickerTime.ShowUpDown = true;
      this.dateTimePickerTime.Size = new System.Drawing.Size(67, 21);
      this.dateTimePickerTime.TabIndex = 2;
      //
      // dateTimePickerDate
      //
      this.dateTimePickerDate.Dock = System.Windows.Forms.DockStyle.Left;
      this.dateTimePickerDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
      this.dateTimePickerDate.Location = new System.Drawing.Point(15, 0);
      this.dateTimePickerDate.Margin = new System.Windows.Forms.Padding(0);
      this.dateTimePickerDate.MaximumSize = new System.Drawing.Size(120 - 36, 21);
      this.dateTimePickerDate.MinimumSize = new System.Drawing.Size(120 - 36, 21);
      this.dateTimePickerDate.Size = new System.Drawing.Size(120 - 36, 21);
      this.dateTimePickerDate.TabIndex = 1;
      //
      // checkBoxUnknown
      //
      this.checkBoxUnknown.AutoSize = false;
      this.checkBoxUnknown.Dock = System.Windows.Forms.DockStyle.Left;
      this.checkBoxUnknown.Location = new System.Drawing.Point(0, 0);
      this.checkBoxUnknown.Margin = new System.Windows.Forms.Padding(0);
      this.checkBoxUnknown.MaximumSize = new System.Drawing.Size(15, 21);
      this.checkBoxUnknown.MinimumSize = new System.Drawing.Size(15, 21);
      this.checkBoxUnknown.Size = new System.Drawing.Size(15, 21);
      this.checkBoxUnknown.TabIndex = 0;
      //
      // panelCapture
      //
      this.panelCapture.AutoSize = true;
      this.panelCapture.Dock = System.Windows.Forms.DockStyle.Left;
      this.panelCapture.Location = new System.Drawing.Point(0, 0);
      this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
      this.panelCapture.Size = new System.Drawing.Size(166, 21);
      this.panelCapture.TabIndex = 2;
      //
      // ControlDateTimeSmall
      //
      this.MaximumSize = new Size(0, 21);
      // The minimum width of 70 - 3 = 67 matches the time picker alone. A maximum width of 0
      // leaves the width unlimited while the height stays at 21.
      this.MinimumSize = new Size(70 - 3, 21);
      this.Size = new Size(202, 21);
      // Places the input panel in the base class's right-hand column.
      base.SpecificCaptureControl = this.panelCapture;
      this.panelCapture.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();

      // The manager is assigned last because its setter triggers a full refresh that touches every
      // child control.
      this.Manager = manager;
    }

    public IDateTimeSmallControlManager Manager
    {
      get
      {
        return _manager;
      }
      set
      {
        // Handlers are detached from the old manager first so that it stops updating this control.
        if (this.Manager != null)
        {
          this.Manager.ValueCheckedFailed -= new ValueCheckedFailedEventHandler(Manager_ValueCheckedFailed);
          this.Manager.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);
        }

        _manager = value;

        // Keeps the base class's Manager pointing at the same object.
        base.Manager = _manager;

        if (this.Manager != null)
        {
          this.Manager.ValueCheckedFailed += new ValueCheckedFailedEventHandler(Manager_ValueCheckedFailed);
          this.Manager.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(Manager_PropertyChanged);

          // The name AllProperties makes every branch of the handler run once, which brings the
          // whole control in line with the new manager.
          Manager_PropertyChanged(this.Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
        }
      }
    }

    private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
    {
      if (this.Manager == null)
      {
        return;
      }

      // The incoming flag state is saved so that a nested call does not clear the flag. Such a
      // call happens, for example, if the manager raises PropertyChanged while MinDateTime or
      // MaxDateTime is written back below. Only the outermost call resets the flag at the end.
      bool currentManagerRefreshing = _managerRefreshing;
      if (!currentManagerRefreshing)
      {
        _managerRefreshing = true;
      }

      if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
      {
        this.Enabled = this.Manager.AllowUpdate;
      }

      // DateType and IsMandatory are read up front because the layout branch at the end needs
      // them, whichever property changed.
      DateTypeEnum dateType = this.Manager.DateType;
      if (e.PropertyName == "DateType" || e.PropertyName == "AllProperties")
      {
        // DateType is used as flags, so Date | Time shows both pickers.
        this.dateTimePickerDate.Visible = (dateType & DateTypeEnum.Date) == DateTypeEnum.Date;
        this.dateTimePickerTime.Visible = (dateType & DateTypeEnum.Time) == DateTypeEnum.Time;
      }

      bool isMandatory = this.Manager.IsMandatory;
      if (e.PropertyName == "IsMandatory" || e.PropertyName == "AllProperties")
      {
        this.checkBoxUnknown.Visible = !isMandatory;
      }

      if (e.PropertyName == "Text" || e.PropertyName == "AllProperties")
      {
        string labelText = this.Manager.Text;
        // A non-empty caption gets the localized colon appended, and a null or empty caption
        // clears the label.
        if (!string.IsNullOrEmpty(labelText))
        {
          this.baseLabelText.Text = labelText + LocalizedText.Colon;
        }
        else
        {
          this.baseLabelText.Text = string.Empty;
        }
      }

      // Any change to a bound or to the value recomputes all three, since each depends on the
      // others.
      if (e.PropertyName == "AllProperties" || e.PropertyName == "MaxDateTime" || e.PropertyName == "MinDateTime" || e.PropertyName == "Value")
      {
        DateTime minDateTime = this.Manager.MinDateTime;
        // Bounds outside the picker's supported range are replaced by the picker's own limits. For
        // example, the manager default DateTime.MinValue becomes DateTimePicker.MinimumDateTime,
        // and DateTime.MaxValue becomes DateTimePicker.MaximumDateTime.
        if (minDateTime > DateTimePicker.MaximumDateTime || minDateTime < DateTimePicker.MinimumDateTime)
        {
          minDateTime = DateTimePicker.MinimumDateTime;
        }

        DateTime maxDateTime = this.Manager.MaxDateTime;
        if (maxDateTime > DateTimePicker.MaximumDateTime || maxDateTime < DateTimePicker.MinimumDateTime)
        {
          maxDateTime = DateTimePicker.MaximumDateTime;
        }

        // Reversed bounds are swapped rather than rejected, so the pickers get min ≤ max.
        if (minDateTime > maxDateTime)
        {
          DateTime dummy = minDateTime;
          minDateTime = maxDateTime;
          maxDateTime = dummy;
        }

        // curValue keeps the manager's raw value for the checkbox's null test. dtValue becomes the
        // clamped DateTime shown in the pickers.
        object curValue = this.Manager.Value;
        object dtValue = curValue;
        DateTime now = DateTime.Now;
        if (dtValue != null)
        {
          if (dtValue is DateTime)
          {
            // An out-of-range value is replaced by the current time when now lies strictly between
            // the bounds. Otherwise it is replaced by the bound it crossed.
            if ((DateTime)dtValue > maxDateTime)
            {
              dtValue = now < maxDateTime && now > minDateTime ? now : maxDateTime;
            }
            else if ((DateTime)dtValue < minDateTime)
            {
              dtValue = now < maxDateTime && now > minDateTime ? now : minDateTime;
            }
          }
          else
          {
            DateTime test = DateTime.Now;
            // Values that are not DateTime are parsed from their string form. An unparsable value
            // falls back to now, or to minDateTime when now is outside the range.
            if (DateTime.TryParse(dtValue.ToString(), out test))
            {
              dtValue = test;
              if (test > maxDateTime)
              {
                dtValue = now < maxDateTime && now > minDateTime ? now : maxDateTime;
              }
              else if (test < minDateTime)
              {
                dtValue = now < maxDateTime && now > minDateTime ? now : minDateTime;
              }
            }
            else
            {
              dtValue = now < maxDateTime && now > minDateTime ? now : minDateTime;
            }
          }
        }
        else
        {
          // With no value the pickers still need something to show: now if it lies inside the
          // bounds, otherwise maxDateTime.
          dtValue = now < maxDateTime && now > minDateTime ? now : maxDateTime;
        }

        // For date-only rows, the bounds and the value are cut to midnight, so a 10:30 minimum
        // becomes 00:00 of the same day. Combined Date | Time keeps the full values.
        if (dateType == DateTypeEnum.Date)
        {
          minDateTime = minDateTime.Date;
          maxDateTime = maxDateTime.Date;

          dtValue = ((DateTime)dtValue).Date;
        }
        else if (dateType == DateTypeEnum.Time)
        {
          // For time-only rows, every time of day is moved onto the picker's minimum date so that
          // only times are compared. A value at 14:05 becomes that minimum date plus 14:05.
          minDateTime = DateTimePicker.MinimumDateTime.Date.Add(minDateTime.TimeOfDay);
          maxDateTime = DateTimePicker.MinimumDateTime.Date.Add(maxDateTime.TimeOfDay);

          DateTime d = (DateTime)dtValue;
          dtValue = DateTimePicker.MinimumDateTime.Date.Add(d.TimeOfDay);
        }

        // Writes the normalized bounds back, so after a refresh the manager holds the clamped,
        // swapped and truncated limits rather than the ones the caller set.
        if (this.Manager.MinDateTime != minDateTime)
        {
          this.Manager.MinDateTime = minDateTime;
        }

        if (this.Manager.MaxDateTime != maxDateTime)
        {
          this.Manager.MaxDateTime = maxDateTime;
        }

        if (e.PropertyName == "MaxDateTime" || e.PropertyName == "AllProperties")
        {
          // The bound is rebuilt from its parts to drop fractional seconds, so 23:59:59.999
          // becomes 23:59:59.
          this.dateTimePickerDate.MaxDate = new DateTime(maxDateTime.Year, maxDateTime.Month, maxDateTime.Day, maxDateTime.Hour, maxDateTime.Minute, maxDateTime.Second);
          this.dateTimePickerTime.MaxDate = new DateTime(maxDateTime.Year, maxDateTime.Month, maxDateTime.Day, maxDateTime.Hour, maxDateTime.Minute, maxDateTime.Second);
        }

        if (e.PropertyName == "MinDateTime" || e.PropertyName == "AllProperties")
        {
          this.dateTimePickerDate.MinDate = new DateTime(minDateTime.Year, minDateTime.Month, minDateTime.Day, minDateTime.Hour, minDateTime.Minute, minDateTime.Second);
          this.dateTimePickerTime.MinDate = new DateTime(minDateTime.Year, minDateTime.Month, minDateTime.Day, minDateTime.Hour, minDateTime.Minute, minDateTime.Second);
        }

        if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
        {
          // Setting Checked raises CheckedChanged, and assigning picker values raises
          // ValueChanged. _managerRefreshing keeps both from writing back. A null value also
          // disables both pickers.
          this.checkBoxUnknown.Checked = curValue == null;

          this.dateTimePickerDate.Enabled = !this.checkBoxUnknown.Checked;
          this.dateTimePickerTime.Enabled = !this.checkBoxUnknown.Checked;
          
          if (dtValue != null)
          {
            this.dateTimePickerDate.Value = ((DateTime)dtValue);
            this.dateTimePickerTime.Value = ((DateTime)dtValue);
          }
        }
      }

      // Resizes the capture panel whenever the visibility of the checkbox or the pickers may have
      // changed.
      if (e.PropertyName == "AllProperties" || e.PropertyName == "DateType" || e.PropertyName == "IsMandatory")
      {
        this.panelCapture.SuspendLayout();

        // The checkbox gets side margins only when it is shown, that is, when the value is
        // optional.
        if (!isMandatory)
        {
          this.checkBoxUnknown.Margin = new Padding(3, 0, 3, 0);
        }
        else
        {
          this.checkBoxUnknown.Margin = new Padding(0);
        }

        if (dateType == (DateTypeEnum.Date | DateTypeEnum.Time))
        {
          if (!isMandatory)
          {
            this.dateTimePickerDate.Margin = new Padding(3, 0, 3, 0);
          }
          else
          {
            this.dateTimePickerDate.Margin = new Padding(0, 0, 3, 0);
          }
          this.dateTimePickerTime.Margin = new Padding(3, 0, 0, 0);
        }
        else
        {
          this.dateTimePickerDate.Margin = new Padding(0);
          this.dateTimePickerTime.Margin = new Padding(0);
        }

        // The width taken by the checkbox is 0 when the value is mandatory and the checkbox
        // hidden, otherwise 15 + 3 + 3 = 21.
        int checkBoxMargin = isMandatory ? 0 : this.checkBoxUnknown.Width + this.checkBoxUnknown.Margin.Horizontal;

        // Each case pins the panel to the sum of its visible parts. Not mandatory with Date | Time
        // gives 21 + (84 + 6) + (67 + 3) = 181 wide, and mandatory gives 0 + (84 + 3) + (67 + 3) =
        // 157. The height is the larger of the caption and picker heights plus margins. Any other
        // DateType value leaves the sizes unchanged.
        switch (dateType)
        {
          case DateTypeEnum.Date:
            this.SpecificCaptureControl.MaximumSize = new Size(checkBoxMargin + this.dateTimePickerDate.Width + this.dateTimePickerDate.Margin.Horizontal, Math.Max(this.baseLabelText.Height + baseLabelText.Margin.Vertical, this.dateTimePickerDate.Height + this.dateTimePickerDate.Margin.Vertical));
            this.SpecificCaptureControl.MinimumSize = this.SpecificCaptureControl.MaximumSize;
            break;
          case DateTypeEnum.Time:
            this.SpecificCaptureControl.MaximumSize = new Size(checkBoxMargin + this.dateTimePickerTime.Width + this.dateTimePickerTime.Margin.Horizontal, Math.Max(this.baseLabelText.Height + baseLabelText.Margin.Vertical, this.dateTimePickerTime.Height + this.dateTimePickerTime.Margin.Vertical));
            this.SpecificCaptureControl.MinimumSize = this.SpecificCaptureControl.MaximumSize;
            break;
          case DateTypeEnum.Date | DateTypeEnum.Time:
            this.SpecificCaptureControl.MaximumSize = new Size(checkBoxMargin + this.dateTimePickerDate.Width + this.dateTimePickerDate.Margin.Horizontal + this.dateTimePickerTime.Width + this.dateTimePickerTime.Margin.Horizontal, Math.Max(Math.Max(this.baseLabelText.Height + baseLabelText.Margin.Vertical, this.dateTimePickerDate.Height + this.dateTimePickerDate.Margin.Vertical), this.dateTimePickerTime.Height + this.dateTimePickerTime.Margin.Vertical));
            this.SpecificCaptureControl.MinimumSize = this.SpecificCaptureControl.MaximumSize;
            break;
        }

        this.SpecificCaptureControl.Size = this.MaximumSize;

        this.panelCapture.ResumeLayout(false);
      }

      if (!currentManagerRefreshing && _managerRefreshing)
      {
        _managerRefreshing = false;
      }
    }

    private void Manager_ValueCheckedFailed(object sender, ValueCheckedFailedEventArgs e)
    {
      if (this.Manager == null)
      {
        return;
      }

      // Moves focus to the part the user must fix. That is the checkbox when a mandatory value is
      // missing, the time picker for time-only rows, and the date picker in every other case.
      if (this.Manager.IsMandatory && this.Manager.Value == null)
      {
        this.checkBoxUnknown.Select();
        this.checkBoxUnknown.Focus();
      }
      else
      {
        if (this.Manager.DateType == DateTypeEnum.Time)
        {
          this.dateTimePickerTime.Select();
          this.dateTimePickerTime.Focus();
        }
        else
        {
          this.dateTimePickerDate.Select();
          this.dateTimePickerDate.Focus();
        }
      }
    }

    private void controls_ValueChanged(object sender, EventArgs e)
    {
      if (this.Manager == null)
      {
        return;
      }

      // The two pickers and the checkbox all share this handler. A checked box stores null.
      // Otherwise the stored value combines the day from the date picker with the hour, minute and
      // second from the time picker, dropping milliseconds.
      if (!_managerRefreshing)
      {
        if (this.checkBoxUnknown.Checked)
        {
          this.Manager.Value = null;
        }
        else
        {
          // When only one picker is visible, the hidden one still contributes what the refresh put
          // there. For date-only rows that is midnight, and for time-only rows it is the picker's
          // minimum date.
          DateTime date = this.dateTimePickerDate.Value;
          DateTime time = this.dateTimePickerTime.Value;
          this.Manager.Value = new DateTime(date.Year, date.Month, date.Day, time.Hour, time.Minute, time.Second);
        }
      }
    }

    private void ControlDateTimeSmall_Load(object sender, EventArgs e)
    {
      if (this.Manager == null)
      {
        return;
      }

      // The touch-screen setting is read only when the control loads.
      if (this.Manager.UseTouchScreenExtension)
      {
        TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.dateTimePickerDate, PresentationLayerHelper.PadDateTime);
        TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.dateTimePickerTime, PresentationLayerHelper.PadDateTime);
      }
      else
      {
        TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerDate);
        TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerTime);
      }
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        // The touch-screen registrations are removed before the child pickers are disposed.
        TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerDate);
        TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.dateTimePickerTime);

        if (components != null)
        {
          components.Dispose();
        }
      }

      base.Dispose(disposing);

      // Passing null through the setter unsubscribes from the manager and also clears the base
      // reference.
      this.Manager = null;
    }

    private void InitializeComponent()
    {
      this.dateTimePickerTime = new System.Windows.Forms.DateTimePicker();
      this.dateTimePickerDate = new System.Windows.Forms.DateTimePicker();
      this.panelCapture = new System.Windows.Forms.Panel();
      this.checkBoxUnknown = new System.Windows.Forms.CheckBox();
      this.panelCapture.SuspendLayout();
      this.SuspendLayout();
      //
      // dateTimePickerTime
      //
      this.dateTimePickerTime.Dock = System.Windows.Forms.DockStyle.Left;
      this.dateTimePickerTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
      this.dateTimePickerTime.Location = new System.Drawing.Point(99, 0);
      this.dateTimePickerTime.Margin = new System.Windows.Forms.Padding(0);
      this.dateTimePickerTime.MaximumSize = new System.Drawing.Size(67, 21);
      this.dateTimePickerTime.MinimumSize = new System.Drawing.Size(67, 21);
      this.dateTimePickerTime.Name = "dateTimePickerTime";
      this.dateTimePickerTime.ShowUpDown = true;
      this.dateTimePickerTime.Size = new System.Drawing.Size(67, 21);
      this.dateTimePickerTime.TabIndex = 2;
      this.dateTimePickerTime.ValueChanged += new System.EventHandler(this.controls_ValueChanged);
      //
      // dateTimePickerDate
      //
      this.dateTimePickerDate.Dock = System.Windows.Forms.DockStyle.Left;
      this.dateTimePickerDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
      this.dateTimePickerDate.Location = new System.Drawing.Point(15, 0);
      this.dateTimePickerDate.Margin = new System.Windows.Forms.Padding(0, 0, 3, 0);
      this.dateTimePickerDate.MaximumSize = new System.Drawing.Size(84, 21);
      this.dateTimePickerDate.MinimumSize = new System.Drawing.Size(84, 21);
      this.dateTimePickerDate.Name = "dateTimePickerDate";
      this.dateTimePickerDate.Size = new System.Drawing.Size(84, 21);
      this.dateTimePickerDate.TabIndex = 1;
      this.dateTimePickerDate.ValueChanged += new System.EventHandler(this.controls_ValueChanged);
      //
      // panelCapture
      //
      this.panelCapture.AutoSize = true;
      this.panelCapture.Controls.Add(this.dateTimePickerTime);
      this.panelCapture.Controls.Add(this.dateTimePickerDate);
      this.panelCapture.Controls.Add(this.checkBoxUnknown);
      this.panelCapture.Dock = System.Windows.Forms.DockStyle.Left;
      this.panelCapture.Location = new System.Drawing.Point(0, 0);
      this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
      this.panelCapture.Name = "panelCapture";
      this.panelCapture.Size = new System.Drawing.Size(166, 21);
      this.panelCapture.TabIndex = 2;
      //
      // checkBoxUnknown
      //
      this.checkBoxUnknown.Dock = System.Windows.Forms.DockStyle.Left;
      this.checkBoxUnknown.Location = new System.Drawing.Point(0, 0);
      this.checkBoxUnknown.Name = "checkBoxUnknown";
      this.checkBoxUnknown.Size = new System.Drawing.Size(15, 21);
      this.checkBoxUnknown.TabIndex = 0;
      this.checkBoxUnknown.UseVisualStyleBackColor = true;
      this.checkBoxUnknown.CheckedChanged += new System.EventHandler(this.controls_ValueChanged);
      //
      // ControlDateTimeSmall
      //
      this.MaximumSize = new System.Drawing.Size(0, 21);
      this.MinimumSize = new System.Drawing.Size(67, 21);
      this.Name = "ControlDateTimeSmall";
      this.Size = new System.Drawing.Size(202, 21);
      this.SpecificCaptureControl = this.panelCapture;
      this.Load += new System.EventHandler(this.ControlDateTimeSmall_Load);
      this.panelCapture.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
