/*
 * Shows one of three group boxes, a date and time picker pair, a month calendar or a time picker,
 * chosen by the manager's DateTimeType, and keeps them in step with the manager in both
 * directions. Manager changes arrive in Manager_PropertyChanged, which clamps range and value to
 * what each control accepts and rebuilds the manager's header text. User edits come back through
 * the control event handlers into UpdateSelectedDateTime, which writes SelectedDateTime and so
 * raises PropertyChanged again. Closing copies the dialog result to the manager, and a close
 * request from the manager closes the form.
 */
using System;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using System.ComponentModel;

namespace Torvozo.PresentationLayer
{
  public partial class FormDateTimeSelection : TorvoZo.Windows.Forms.SecondaryWindowForm
  {

    /// <summary>
    /// The cast makes the call pick the interface constructor below.
    /// </summary>
    public FormDateTimeSelection() : this(new DateTimeSelectionWindowManager() as IDateTimeSelectionWindowManager) { }
    public FormDateTimeSelection(IDateTimeSelectionWindowManager manager)
    {
      InitializeComponent();
      // The designer captions are cleared here; the Manager setter then fills all three from
      // GroupBoxHeader.
      groupBoxDateTime.Text = string.Empty;
      groupBoxDate.Text = string.Empty;
      groupBoxTime.Text = string.Empty;

      // Assigning the manager pushes every property into the controls, and those writes fire the
      // change handlers; the flag is still false, so UpdateSelectedDateTime returns without
      // overwriting the manager's selected value, and only then is the flag set.
      Manager = manager;
      _isFirstInitializationDone = true;
    }


    /// <summary>
    /// Created the first time touch support is turned on, reused after that, and disposed with the
    /// form.
    /// </summary>
    private DateTimePickerPad _datePickerPad = null;
    private bool _isFirstInitializationDone = false;
    private IDateTimeSelectionWindowManager _manager;
    public IDateTimeSelectionWindowManager Manager
    {
      get
      {
        return _manager;
      }

      set
      {
        // The old manager is unsubscribed first, so it can no longer close this form or drive its
        // controls.
        if (Manager != null)
        {
          Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
          Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
        }//if

        _manager = value;
        // The base form is given the same object, so its own handling works on this manager too.
        base.Manager = _manager;

        if (Manager != null)
        {
          Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
          Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
          // The "AllProperties" name makes every branch of the handler run, bringing all controls
          // in line with the new manager.
          Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
        } // if
      }
    } // Manager{}



    protected override void OnClosing(CancelEventArgs e)
    {
      base.OnClosing(e);
      if (Manager != null)
      {
        // Runs after the base Closing handling, so the result the manager sees is the form's final
        // DialogResult.
        Manager.DialogResult = this.DialogResult;
      } //if
    } // OnClosing()


    /// <summary>
    /// Stretches the visible box to the panel's width, and only the calendar box to its remaining
    /// height; with a client width of 379, X of 3 and the default right margin of 3, the width
    /// becomes 373.
    /// </summary>
    protected override void OnLayout(LayoutEventArgs levent)
    {
      base.OnLayout(levent);

      if (Manager == null)
      {
        // Layout can happen before a manager is assigned and after Dispose clears it.
        return;
      }//if

      Control data = null;
      // There is no default case, so for any other type nothing is resized.
      switch (Manager.DateTimeType)
      {
        case DateTimeTypeEnum.DateTime:
          data = groupBoxDateTime;
          break;

        case DateTimeTypeEnum.Date:
        case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
        case DateTimeTypeEnum.OnlyDateWithoutConstraints:
        case DateTimeTypeEnum.OnlyDateWithMinMaxConstraints:
          data = groupBoxDate;
          break;

        case DateTimeTypeEnum.Time:
          data = groupBoxTime;
          break;
      }

      if (data != null)
      {
        data.Width = flowLayoutPanel.ClientSize.Width - data.Location.X - data.Margin.Right;
        if (data == groupBoxDate)
        {
          data.Height = flowLayoutPanel.ClientSize.Height - data.Location.Y - data.Margin.Bottom;
        }//if
      } // if
    } // OnLayout()


    private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      // DateTimeType -------------------------------------------------------
      if ((e.PropertyName == "DateTimeType") || (e.PropertyName == "AllProperties"))
      {
        // Exactly one box is shown for each listed type; any other value hides all three.
        groupBoxDateTime.Visible = Manager.DateTimeType == DateTimeTypeEnum.DateTime;
        groupBoxDate.Visible = (Manager.DateTimeType == DateTimeTypeEnum.Date) ||
                               (Manager.DateTimeType == DateTimeTypeEnum.DateUsingNowInsteadOfToday) ||
                               (Manager.DateTimeType == DateTimeTypeEnum.OnlyDateWithoutConstraints) ||
                               (Manager.DateTimeType == DateTimeTypeEnum.OnlyDateWithMinMaxConstraints);
        groupBoxTime.Visible = Manager.DateTimeType == DateTimeTypeEnum.Time;
      }//if


      // GroupBoxHeader -------------------------------------------------------
      if ((e.PropertyName == "GroupBoxHeader") || (e.PropertyName == "AllProperties"))
      {
        groupBoxDateTime.Text = Manager.GroupBoxHeader;
        groupBoxDate.Text = Manager.GroupBoxHeader;
        groupBoxTime.Text = Manager.GroupBoxHeader;
      }//if


      // MinDateTime ----------------------------------------------------------
      if ((e.PropertyName == "MinDateTime") || (e.PropertyName == "AllProperties"))
      {
        DateTime minDate = Manager.MinDateTime;
        // The value is raised to the lowest date a DateTimePicker accepts, since the manager's
        // default DateTime.MinValue lies below it.
        if (minDate < DateTimePicker.MinimumDateTime)
        {
          minDate = DateTimePicker.MinimumDateTime;
        }//if

        switch (Manager.DateTimeType)
        {
          case DateTimeTypeEnum.DateTime:
            // Raising MaxDate first keeps MinDate from exceeding MaxDate, which the control
            // rejects; only the controls of the current type are updated.
            if (dateTimePickerDateTimeDate.MaxDate < minDate) 
            {
              dateTimePickerDateTimeDate.MaxDate = minDate;
            }//if
            dateTimePickerDateTimeDate.MinDate = minDate;

            if (dateTimePickerDateTimeTime.MaxDate < minDate) 
            {
              dateTimePickerDateTimeTime.MaxDate = minDate;
            }//if
            dateTimePickerDateTimeTime.MinDate = minDate;
            break;

          case DateTimeTypeEnum.Date:
          case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
          case DateTimeTypeEnum.OnlyDateWithoutConstraints:
          case DateTimeTypeEnum.OnlyDateWithMinMaxConstraints:
            if (monthCalendar.MaxDate < minDate) 
            {
              monthCalendar.MaxDate = minDate;
            }//if
            // Replaces the initial calendar minimum set in the designer.
            monthCalendar.MinDate = minDate;
            break;

          case DateTimeTypeEnum.Time:
            if (dateTimePickerTime.MaxDate < minDate) 
            {
              dateTimePickerTime.MaxDate = minDate;
            }//if
            dateTimePickerTime.MinDate = minDate;
            break;

          default:
            break;
        } // switch
      }//if


      // MaxDateTime ----------------------------------------------------------
      if ((e.PropertyName == "MaxDateTime") || (e.PropertyName == "AllProperties"))
      {
        DateTime maxDate = Manager.MaxDateTime;
        // Mirrors the minimum case: the manager's default DateTime.MaxValue lies above the
        // picker's upper limit.
        if (maxDate > DateTimePicker.MaximumDateTime)
        {
          maxDate = DateTimePicker.MaximumDateTime;
        }//if

        switch (Manager.DateTimeType)
        {
          case DateTimeTypeEnum.DateTime:
            // Lowering MinDate first keeps MaxDate from falling below it.
            if (dateTimePickerDateTimeDate.MinDate > maxDate) 
            {
              dateTimePickerDateTimeDate.MinDate = maxDate;
            }//if
            dateTimePickerDateTimeDate.MaxDate = maxDate;

            if (dateTimePickerDateTimeTime.MinDate > maxDate) 
            {
              dateTimePickerDateTimeTime.MinDate = maxDate;
            }//if
            dateTimePickerDateTimeTime.MaxDate = maxDate;
            break;

          case DateTimeTypeEnum.Date:
          case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
          case DateTimeTypeEnum.OnlyDateWithoutConstraints:
          case DateTimeTypeEnum.OnlyDateWithMinMaxConstraints:
            if (monthCalendar.MinDate > maxDate) 
            {
              monthCalendar.MinDate = maxDate;
            }//if
            monthCalendar.MaxDate = maxDate;
            break;

          case DateTimeTypeEnum.Time:
            if (dateTimePickerTime.MinDate > maxDate) 
            {
              dateTimePickerTime.MinDate = maxDate;
            }//if
            dateTimePickerTime.MaxDate = maxDate;
            break;

          default:
            break;
        } // switch
      }//if


      // SelectedDateTime -----------------------------------------------------
      if ((e.PropertyName == "SelectedDateTime") || (e.PropertyName == "AllProperties"))
      {
        DateTime selectedDateTime = Manager.SelectedDateTime;
        
        switch (Manager.DateTimeType)
        {
          case DateTimeTypeEnum.DateTime:
            // Value is clamped to the control's range because a value outside MinDate..MaxDate is
            // rejected by the picker.
            if (selectedDateTime < dateTimePickerDateTimeDate.MinDate)
            {
              dateTimePickerDateTimeDate.Value = dateTimePickerDateTimeDate.MinDate;
            } else if (selectedDateTime > dateTimePickerDateTimeDate.MaxDate)
            {
              dateTimePickerDateTimeDate.Value = dateTimePickerDateTimeDate.MaxDate;
            } else
            {
              dateTimePickerDateTimeDate.Value = selectedDateTime;
            }//if

            if (selectedDateTime < dateTimePickerDateTimeTime.MinDate)
            {
              dateTimePickerDateTimeTime.Value = dateTimePickerDateTimeTime.MinDate;
            } else if (selectedDateTime > dateTimePickerDateTimeTime.MaxDate)
            {
              dateTimePickerDateTimeTime.Value = dateTimePickerDateTimeTime.MaxDate;
            } else
            {
              dateTimePickerDateTimeTime.Value = selectedDateTime;
            }//if
            break;

          case DateTimeTypeEnum.Date:
          case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
          case DateTimeTypeEnum.OnlyDateWithoutConstraints:
          case DateTimeTypeEnum.OnlyDateWithMinMaxConstraints:
            // Only the date part is compared and set, since the calendar selects whole days.
            if (selectedDateTime.Date < monthCalendar.MinDate)
            {
              monthCalendar.SetDate(monthCalendar.MinDate);
            } else if (selectedDateTime.Date > monthCalendar.MaxDate)
            {
              monthCalendar.SetDate(monthCalendar.MaxDate);
            } else
            {
              monthCalendar.SetDate(selectedDateTime.Date);
            }//if
            break;

          case DateTimeTypeEnum.Time:
            if (selectedDateTime < dateTimePickerTime.MinDate)
            {
              dateTimePickerTime.Value = dateTimePickerTime.MinDate;
            } else if (selectedDateTime > dateTimePickerTime.MaxDate)
            {
              dateTimePickerTime.Value = dateTimePickerTime.MaxDate;
            } else
            {
              dateTimePickerTime.Value = selectedDateTime;
            }//if
            break;
        } // switch

        // Header
        if (Manager.DateTimeType == DateTimeTypeEnum.Time)
        {
          // The header uses the manager's value, not the possibly clamped control value.
          Manager.ControlHeader = Manager.SelectedDateTime.ToLongTimeString();
        } else if (Manager.SelectedDateTime.TimeOfDay == TimeSpan.Zero)
        {
          Manager.ControlHeader = Manager.SelectedDateTime.ToShortDateString();
        } else
        {
          Manager.ControlHeader = Manager.SelectedDateTime.ToString();
        }//if

      }//if


      // use touch
      if ((e.PropertyName == "UseTouchScreenExtension") || (e.PropertyName == "AllProperties"))
      {
        // Each picker is registered directly, while the calendar gets the shared pad as an
        // overlay.
        if (Manager.UseTouchScreenExtension)
        {
          if (_datePickerPad == null)
          {
            _datePickerPad = new DateTimePickerPad();
          }//if

          TouchScreenExtension.Add(dateTimePickerDateTimeDate);
          TouchScreenExtension.Add(dateTimePickerDateTimeTime);
          TouchScreenExtension.AddOverlay(monthCalendar, _datePickerPad);
          TouchScreenExtension.Add(dateTimePickerTime);
        } else
        {
          TouchScreenExtension.Remove(dateTimePickerDateTimeDate);
          TouchScreenExtension.Remove(dateTimePickerDateTimeTime);
          TouchScreenExtension.RemoveOverlay(monthCalendar);
          TouchScreenExtension.Remove(dateTimePickerTime);
        }//if
      }//if
    } // Manager_PropertyChanged()


    private void UpdateSelectedDateTime()
    {
      // Control events fired by InitializeComponent and by the first Manager assignment must not
      // write back to the manager.
      if (!_isFirstInitializationDone)
      {
        return;
      }//if

      // Now is kept only if DateTimeType matches none of the cases below.
      DateTime selectedDateTime = DateTime.Now;
      switch (Manager.DateTimeType)
      {
        case DateTimeTypeEnum.DateTime:
          // The date part comes from the date picker and the time of day from the time picker; a
          // date picker on day D plus a time picker at 14:30 gives D at 14:30.
          selectedDateTime = dateTimePickerDateTimeDate.Value.Date.Add(dateTimePickerDateTimeTime.Value.TimeOfDay);
          break;

        case DateTimeTypeEnum.Date:
        case DateTimeTypeEnum.DateUsingNowInsteadOfToday:
        case DateTimeTypeEnum.OnlyDateWithoutConstraints:
        case DateTimeTypeEnum.OnlyDateWithMinMaxConstraints:
          // Only with DateUsingNowInsteadOfToday does choosing today keep the current time; any
          // other date, or any other type, yields midnight.
          if ((monthCalendar.SelectionStart.Date == DateTime.Today) && (Manager.DateTimeType == DateTimeTypeEnum.DateUsingNowInsteadOfToday))
          {
            selectedDateTime = DateTime.Now;
          } else
          {
            selectedDateTime = monthCalendar.SelectionStart.Date;
          }//if
          break;

        case DateTimeTypeEnum.Time:
          // A time-only value is anchored to today's date.
          selectedDateTime = DateTime.Now.Date.Add(dateTimePickerTime.Value.TimeOfDay);
          break;
      }//switch

      // If the value differs, the setter raises PropertyChanged, which pushes the value back into
      // the controls and rebuilds the header.
      Manager.SelectedDateTime = selectedDateTime;
    } // UpdateSelectedDateTime()


    private void Manager_CloseWindowRequired(object sender, EventArgs e)
    {
      // Closing runs OnClosing, which copies DialogResult to the manager.
      this.Close();
    } // Manager_CloseWindowRequired()


    /// <summary>
    /// All four control handlers do the same thing: rebuild the whole value from the controls of
    /// the current type, whichever control changed.
    /// </summary>
    private void dateTimePickerDateTimeDate_ValueChanged(object sender, EventArgs e)
    {
      UpdateSelectedDateTime();
    } // dateTimePickerDateTimeDate_ValueChanged()


    private void dateTimePickerDateTimeTime_ValueChanged(object sender, EventArgs e)
    {
      UpdateSelectedDateTime();
    } // dateTimePickerDateTimeTime_ValueChanged()


    private void monthCalendar_DateChanged(object sender, DateRangeEventArgs e)
    {
      UpdateSelectedDateTime();
    } // monthCalendar_DateChanged()


    private void dateTimePickerTime_ValueChanged(object sender, EventArgs e)
    {
      UpdateSelectedDateTime();
    } // dateTimePickerTime_ValueChanged()


  } // class
} // namespace
