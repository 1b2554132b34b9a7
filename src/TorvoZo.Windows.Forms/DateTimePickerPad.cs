/*
 * A touch-oriented date and time picker with 42 day buttons laid out as six weeks, month and year
 * navigation, and separate day, month, year, hour, minute and second buttons that each open an
 * entry pad in a non-activating drop-down form. Every edit, whether from a pad, a day cell, a
 * navigation or spinner button, or a fed DateTimePicker or MonthCalendar, goes through
 * SetDateTimePart into the private Value setter. That setter checks the value against the fed
 * control's range, writes it back to that control, and refreshes every pad, caption and grid cell.
 * The Format setter decides which buttons are shown and where, either as one row (SingleLineMode)
 * or as the calendar with time buttons along its bottom. Holding a navigation or spinner button
 * repeats its step through timerClick, and the interval shrinks on each tick.
 */
namespace TorvoZo.Windows.Forms
{
  using System;
  using System.Collections.Generic;
  using System.Drawing;
  using System.Globalization;
  using System.Reflection;
  using System.Windows.Forms;
  using TorvoZo.Drawing;

  public partial class DateTimePickerPad : UserControl, ITouchScreenControl
  {
    /// <summary>
    /// Names the component that SetDateTimePart replaces; every other component is taken from the
    /// current Value.
    /// </summary>
    private enum DateTimePart
    {
      Year,
      Month,
      Day,
      Hour,
      Minute,
      Second
    }

    /// <summary>
    /// Entry pads shown in the buttons' drop-down forms; their ValueChanged events feed
    /// SetDateTimePart, except the year pad, whose value is committed only when its panel closes.
    /// </summary>
    private ValueEntryPad _padYear = new ValueEntryPad();
    private MonthPickerPad _padMonth = new MonthPickerPad();
    /// <summary>
    /// The day pad's MaxValue is overwritten by SetDateTimePart with the length of the target
    /// month, so MinValue 1 is its only fixed bound.
    /// </summary>
    private ValueEntryPad _padDay = new ValueEntryPad(31) { MinValue = 1 };
    /// <summary>
    /// Only one of the two hour pads is the hour button's drop-down at a time; PlaceHourButton
    /// picks it from an 'h' or 'H' in the format.
    /// </summary>
    private AmPmHourPickerPad _padHourAmPm = new AmPmHourPickerPad();
    private ValueEntryPad _padHour = new ValueEntryPad(23);
    private ValueEntryPad _padMinute = new ValueEntryPad(59);
    private ValueEntryPad _padSecond = new ValueEntryPad(59);
    /// <summary>
    /// Format letters that count as date parts; the calendar layout shows the grid only if the
    /// format contains one, then strips them so only time letters remain.
    /// </summary>
    private readonly char[] DATE_CHARS = new char[] { 'y', 'Y', 'M', 'd', 'D' };

    /// <summary>
    /// These four static fields are shared by every instance and filled once by the first instance
    /// constructed; _timeButtons holds control names that are looked up in Controls, not the
    /// controls themselves.
    /// </summary>
    private static List<string> _timeButtons;
    private static Bitmap _bitmapYearUpDown;
    private static Font _fontPlain;
    private static Font _fontUnderlined;
    /// <summary>
    /// Forms and wrapper panels created by AddDropDownPanel, kept so they can be unhooked and
    /// disposed in Dispose or when a button receives a new drop-down.
    /// </summary>
    private List<NoActivationForm> _noActivationForm = new List<NoActivationForm>();
    private List<ActionPadGui> _actionPadGui = new List<ActionPadGui>();
    /// <summary>
    /// Last drop-down form shown, so that opening another one or navigating months can hide it;
    /// only one drop-down stays open at a time.
    /// </summary>
    private NoActivationForm _formDropDownVisiblePrevious = null;
    private bool _singleLineMode;
    private bool _upDownMonth;
    private bool _upDownYear;
    /// <summary>
    /// Reentrancy guard for the Value setter: writing pad values or the fed control's value can
    /// raise events that call back into Value, and those nested writes are ignored while this is
    /// true.
    /// </summary>
    private bool _updating;
    private DateTime _value;
    /// <summary>
    /// True when the hour is shown in 12-hour form with AM/PM; set by PlaceHourButton and read
    /// whenever buttonHour gets its caption.
    /// </summary>
    private bool _amPmHour = false;
    private string _format;
    /// <summary>
    /// Step of +1 or -1 chosen by which half of a held button was pressed, used by the month and
    /// year spinner clicks; _buttonRepeat is the button currently held.
    /// </summary>
    private int _delta = 0;
    private ActionButton _buttonRepeat;

    /// <summary>
    /// The control this pad mirrors (see ControlToBeFed); the flags record whether its events are
    /// subscribed, so the setter unhooks each one exactly once.
    /// </summary>
    private bool _eventsAddedDateTimePicker = false;
    private DateTimePicker _dateTimePicker = null;
    private bool _eventsAddedMonthCalendar = false;
    private MonthCalendar _monthCalendar = null;

    /// <summary>
    /// The hour button gets no drop-down here; PlaceHourButton attaches one when Format is set.
    /// </summary>
    public DateTimePickerPad()
    {
      InitializeComponent();
      AddRemoveEventHandlers(true);

      this.Font = Fonts.DefaultFont;
      this.BackColor = Colors.Anthracite;

      // Each pad's change is routed to SetDateTimePart, and the pad is then wrapped in a drop-down
      // form on its button.
      _padSecond.ValueChanged += new ValueEntryPad.ValueChangedEventHandler(_padSecond_ValueChanged);
      AddDropDownPanel(this.buttonSecond, _padSecond);

      _padMinute.ValueChanged += new ValueEntryPad.ValueChangedEventHandler(_padMinute_ValueChanged);
      AddDropDownPanel(this.buttonMinute, _padMinute);

      _padHour.ValueChanged += new ValueEntryPad.ValueChangedEventHandler(_padHour_ValueChanged);
      _padHourAmPm.ValueChanged += new AmPmHourPickerPad.ValueChangedEventHandler(_padHourAmPm_ValueChanged);

      _padDay.ValueChanged += new ValueEntryPad.ValueChangedEventHandler(_padDay_ValueChanged);
      AddDropDownPanel(this.buttonDay, _padDay);

      _padMonth.ValueChanged += new MonthPickerPad.ValueChangedEventHandler(_padMonth_ValueChanged);
      AddDropDownPanel(this.buttonMonth, _padMonth);

      // The year pad only updates the caption while open; PanelYearVisibleChanged commits the year
      // when its drop-down hides.
      _padYear.ValueChanged += new ValueEntryPad.ValueChangedEventHandler(_padYear_ValueChanged);
      AddDropDownPanel(this.buttonYear, _padYear);
      this.buttonYear.DropDownPanel.VisibleChanged += new EventHandler(PanelYearVisibleChanged);

      CreateListOfTimeButtons();

      // Assigning Value fills every caption, pad and grid cell; with no fed control yet, no range
      // check applies.
      this.Value = DateTime.Now;

      // Navigation buttons carry their month offset in Tag, which ButtonNavigateClick adds with
      // AddMonths.
      this.buttonNextMonth.Tag = 1;
      this.buttonPreviousMonth.Tag = -1;

      AssignStaticGdiObjects();
    }

    public DateTimePickerPad(DateTime dateTime)
      : this()
    {
      // Runs after the default constructor, so the grid is rebuilt for the given date.
      Value = dateTime;
    }

    public DateTimePickerPad(DateTime dateTime, string format)
      : this(dateTime)
    {
      // Format is applied after Value, so layout captions such as the hour text reflect the
      // requested date.
      Format = format;
    }

    /// <summary>
    /// Adds or removes the click handlers of the day and navigation buttons and the repeat timer.
    /// </summary>
    private void AddRemoveEventHandlers(bool add)
    {
      // Removal with freshly created delegates works because delegates to the same method on the
      // same instance compare equal; called with false from Dispose.
      if (add)
      {
        buttonDay01.Click += new EventHandler(DateClick);
        buttonDay02.Click += new EventHandler(DateClick);
        buttonDay03.Click += new EventHandler(DateClick);
        buttonDay04.Click += new EventHandler(DateClick);
        buttonDay05.Click += new EventHandler(DateClick);
        buttonDay06.Click += new EventHandler(DateClick);
        buttonDay07.Click += new EventHandler(DateClick);
        buttonDay09.Click += new EventHandler(DateClick);
        buttonDay08.Click += new EventHandler(DateClick);
        buttonDay10.Click += new EventHandler(DateClick);
        buttonDay11.Click += new EventHandler(DateClick);
        buttonDay12.Click += new EventHandler(DateClick);
        buttonDay13.Click += new EventHandler(DateClick);
        buttonDay14.Click += new EventHandler(DateClick);
        buttonDay15.Click += new EventHandler(DateClick);
        buttonDay16.Click += new EventHandler(DateClick);
        buttonDay17.Click += new EventHandler(DateClick);
        buttonDay18.Click += new EventHandler(DateClick);
        buttonDay19.Click += new EventHandler(DateClick);
        buttonDay20.Click += new EventHandler(DateClick);
        buttonDay21.Click += new EventHandler(DateClick);
        buttonDay22.Click += new EventHandler(DateClick);
        buttonDay23.Click += new EventHandler(DateClick);
        buttonDay24.Click += new EventHandler(DateClick);
        buttonDay25.Click += new EventHandler(DateClick);
        buttonDay26.Click += new EventHandler(DateClick);
        buttonDay27.Click += new EventHandler(DateClick);
        buttonDay28.Click += new EventHandler(DateClick);
        buttonDay29.Click += new EventHandler(DateClick);
        buttonDay30.Click += new EventHandler(DateClick);
        buttonDay31.Click += new EventHandler(DateClick);
        buttonDay32.Click += new EventHandler(DateClick);
        buttonDay33.Click += new EventHandler(DateClick);
        buttonDay34.Click += new EventHandler(DateClick);
        buttonDay35.Click += new EventHandler(DateClick);
        buttonDay36.Click += new EventHandler(DateClick);
        buttonDay37.Click += new EventHandler(DateClick);
        buttonDay38.Click += new EventHandler(DateClick);
        buttonDay39.Click += new EventHandler(DateClick);
        buttonDay40.Click += new EventHandler(DateClick);
        buttonDay41.Click += new EventHandler(DateClick);
        buttonDay42.Click += new EventHandler(DateClick);
        buttonToday.Click += new EventHandler(DateClick);

        // Navigation buttons step once on Click and again on each timer tick while held; MouseDown
        // starts timerClick and MouseUp stops it.
        buttonNextMonth.Click += new EventHandler(ButtonNavigateClick);
        buttonNextMonth.MouseDown += new MouseEventHandler(ButtonNavigateMouseDown);
        buttonNextMonth.MouseUp += new MouseEventHandler(ButtonNavigateMouseUp);
        buttonPreviousMonth.Click += new EventHandler(ButtonNavigateClick);
        buttonPreviousMonth.MouseDown += new MouseEventHandler(ButtonNavigateMouseDown);
        buttonPreviousMonth.MouseUp += new MouseEventHandler(ButtonNavigateMouseUp);
        timerClick.Tick += new EventHandler(TimerClickTick);
      }
      else
      {
        buttonDay01.Click -= new EventHandler(DateClick);
        buttonDay02.Click -= new EventHandler(DateClick);
        buttonDay03.Click -= new EventHandler(DateClick);
        buttonDay04.Click -= new EventHandler(DateClick);
        buttonDay05.Click -= new EventHandler(DateClick);
        buttonDay06.Click -= new EventHandler(DateClick);
        buttonDay07.Click -= new EventHandler(DateClick);
        buttonDay08.Click -= new EventHandler(DateClick);
        buttonDay09.Click -= new EventHandler(DateClick);
        buttonDay10.Click -= new EventHandler(DateClick);
        buttonDay11.Click -= new EventHandler(DateClick);
        buttonDay12.Click -= new EventHandler(DateClick);
        buttonDay13.Click -= new EventHandler(DateClick);
        buttonDay14.Click -= new EventHandler(DateClick);
        buttonDay15.Click -= new EventHandler(DateClick);
        buttonDay16.Click -= new EventHandler(DateClick);
        buttonDay17.Click -= new EventHandler(DateClick);
        buttonDay18.Click -= new EventHandler(DateClick);
        buttonDay19.Click -= new EventHandler(DateClick);
        buttonDay20.Click -= new EventHandler(DateClick);
        buttonDay21.Click -= new EventHandler(DateClick);
        buttonDay22.Click -= new EventHandler(DateClick);
        buttonDay23.Click -= new EventHandler(DateClick);
        buttonDay24.Click -= new EventHandler(DateClick);
        buttonDay25.Click -= new EventHandler(DateClick);
        buttonDay26.Click -= new EventHandler(DateClick);
        buttonDay27.Click -= new EventHandler(DateClick);
        buttonDay28.Click -= new EventHandler(DateClick);
        buttonDay29.Click -= new EventHandler(DateClick);
        buttonDay30.Click -= new EventHandler(DateClick);
        buttonDay31.Click -= new EventHandler(DateClick);
        buttonDay32.Click -= new EventHandler(DateClick);
        buttonDay33.Click -= new EventHandler(DateClick);
        buttonDay34.Click -= new EventHandler(DateClick);
        buttonDay35.Click -= new EventHandler(DateClick);
        buttonDay36.Click -= new EventHandler(DateClick);
        buttonDay37.Click -= new EventHandler(DateClick);
        buttonDay38.Click -= new EventHandler(DateClick);
        buttonDay39.Click -= new EventHandler(DateClick);
        buttonDay40.Click -= new EventHandler(DateClick);
        buttonDay41.Click -= new EventHandler(DateClick);
        buttonDay42.Click -= new EventHandler(DateClick);
        buttonToday.Click -= new EventHandler(DateClick);

        buttonNextMonth.Click -= new EventHandler(ButtonNavigateClick);
        buttonNextMonth.MouseDown -= new MouseEventHandler(ButtonNavigateMouseDown);
        buttonNextMonth.MouseUp -= new MouseEventHandler(ButtonNavigateMouseUp);
        buttonPreviousMonth.Click -= new EventHandler(ButtonNavigateClick);
        buttonPreviousMonth.MouseDown -= new MouseEventHandler(ButtonNavigateMouseDown);
        buttonPreviousMonth.MouseUp -= new MouseEventHandler(ButtonNavigateMouseUp);
        timerClick.Tick -= new EventHandler(TimerClickTick);
      }
    }

    /// <summary>
    /// The pads report doubles; the cast truncates toward zero before the value replaces one
    /// component.
    /// </summary>
    private void _padSecond_ValueChanged(double value)
    {
      SetDateTimePart((int)value, DateTimePart.Second);
    }

    private void _padMinute_ValueChanged(double value)
    {
      SetDateTimePart((int)value, DateTimePart.Minute);
    }

    private void _padHour_ValueChanged(double value)
    {
      SetDateTimePart((int)value, DateTimePart.Hour);
    }

    private void _padHourAmPm_ValueChanged(int value)
    {
      SetDateTimePart(value, DateTimePart.Hour);
    }

    private void _padDay_ValueChanged(double value)
    {
      SetDateTimePart((int)value, DateTimePart.Day);
    }

    private void _padMonth_ValueChanged(int value)
    {
      SetDateTimePart(value, DateTimePart.Month);
    }

    /// <summary>
    /// No value is committed here, only the caption while the pad is open; the year is applied when
    /// the pad closes.
    /// </summary>
    private void _padYear_ValueChanged(double value)
    {
      if (_padYear.Visible)
      {
        this.buttonYear.Text = String.Format("{0}", value);
      }
    }

    private void CreateListOfTimeButtons()
    {
      // Runs once per process because the list is static; the names come from the designer and are
      // identical across instances.
      if (_timeButtons == null)
      {
        _timeButtons = new List<string>(3);
        _timeButtons.Add(this.buttonHour.Name);
        _timeButtons.Add(this.buttonMinute.Name);
        _timeButtons.Add(this.buttonSecond.Name);
      }
    }

    private void AssignStaticGdiObjects()
    {
      // Created once and shared: _fontPlain is the first instance's buttonYear font, and
      // _fontUnderlined its underlined variant, which marks today's cell in the grid.
      if (_bitmapYearUpDown == null)
      {
        _bitmapYearUpDown = TorvoZo.Resources.UniversalResourceAccessor.GetBitmap(Assembly.GetExecutingAssembly(), "YearUpDown.png");
      }
      if (_fontPlain == null)
      {
        _fontPlain = this.buttonYear.Font;
      }
      if (_fontUnderlined == null)
      {
        _fontUnderlined = new Font(this.buttonYear.Font, this.buttonYear.Font.Style | FontStyle.Underline);
      }
    }

    /// <summary>
    /// A pad that is already an ActionPadGui is hosted directly; any other control is wrapped in a
    /// new ActionPadGui with activation off, placed at (3,3) with 2 pixels beyond its far edges, so
    /// a 200x150 pad ending at 203,153 gives a 205x155 wrapper.
    /// </summary>
    private void AddDropDownPanel(ActionButton button, Control dropDownPanel)
    {
      ActionPadGui actionPadGui = null;
      if (dropDownPanel is ActionPadGui)
      {
        actionPadGui = (ActionPadGui)dropDownPanel;
      }
      else
      {
        actionPadGui = new ActionPadGui();
        actionPadGui.AllowActivation = false;
        dropDownPanel.Location = new Point(3, 3);
        actionPadGui.Controls.Add(dropDownPanel);
        actionPadGui.Size = new Size(dropDownPanel.Right + 2, dropDownPanel.Bottom + 2);
        _actionPadGui.Add(actionPadGui);
      }

      // The form is sized to the wrapper and joins the one-open-at-a-time rule through
      // FormDropDownVisibleChanged.
      NoActivationForm form = new NoActivationForm();
      form.Controls.Add(actionPadGui);
      form.ClientSize = actionPadGui.Size;
      form.VisibleChanged += new EventHandler(FormDropDownVisibleChanged);
      _noActivationForm.Add(form);

      // If the button already had a form created by this method, that form and its wrapper leave
      // the tracking lists and are disposed, so repeated calls for one button (PlaceHourButton on
      // each Format) replace forms instead of accumulating them; forms not in _noActivationForm
      // are left alone.
      if (button.DropDownPanel != null && button.DropDownPanel is NoActivationForm)
      {
        NoActivationForm formForDispose = (NoActivationForm)button.DropDownPanel;
        if (_noActivationForm.Contains(formForDispose))
        {
          List<Control> itemsForDispose = new List<Control>();
          _noActivationForm.Remove(formForDispose);
          itemsForDispose.Add(formForDispose);
          if (formForDispose.Controls.Count > 0)
          {
            foreach (Control item in formForDispose.Controls)
            {
              ActionPadGui actionPadGuiForDispose = item as ActionPadGui;
              if (actionPadGuiForDispose != null && _actionPadGui.Contains(actionPadGuiForDispose))
              {
                _actionPadGui.Remove(actionPadGuiForDispose);
                itemsForDispose.Add(actionPadGuiForDispose);
              }
            }
          }
          foreach (Control item in itemsForDispose)
          {
            item.Dispose();
          }
        }
      }

      button.DropDownPanel = form;
    }

    /// <summary>
    /// When a drop-down becomes visible, any other one still open is hidden, and the new one is
    /// brought to the front and remembered; hiding a form changes nothing here.
    /// </summary>
    private void FormDropDownVisibleChanged(object sender, EventArgs e)
    {
      NoActivationForm thisForm = (NoActivationForm)sender;
      if (thisForm.Visible)
      {
        if (_formDropDownVisiblePrevious != null && _formDropDownVisiblePrevious.Visible && thisForm != _formDropDownVisiblePrevious)
        {
          _formDropDownVisiblePrevious.Hide();
        }
        thisForm.BringToFront();
        _formDropDownVisiblePrevious = thisForm;
      }
    }

    /// <summary>
    /// Reassigning Format reruns the whole layout for the new mode; the month caption switches
    /// between abbreviated and full names on the next Value or visibility update.
    /// </summary>
    public bool SingleLineMode
    {
      get { return _singleLineMode; }
      set
      {
        _singleLineMode = value;
        Format = Format;
      }
    }

    /// <summary>
    /// Entries below 100 are treated as two-digit years and expanded by the current culture's
    /// calendar, so 24 becomes 2024 under a typical two-digit window; larger entries are used as
    /// typed and must lie in 1..9999 for SetDateTimePart.
    /// </summary>
    private void PanelYearVisibleChanged(object sender, EventArgs e)
    {
      if (!_padYear.Visible)
      {
        SetDateTimePart(_padYear.Value < 100 ? Application.CurrentCulture.Calendar.ToFourDigitYear((int)_padYear.Value) : (int)_padYear.Value, DateTimePart.Year);
      }
    }

    /// <summary>
    /// Switches the month button between a spinner (left half -1, right half +1, hold to repeat)
    /// and a drop-down of the month pad; the setter acts only on a change, so the default false
    /// needs no work.
    /// </summary>
    public bool UpDownMonth
    {
      get { return _upDownMonth; }
      set
      {
        if (_upDownMonth != value)
        {
          _upDownMonth = value;
          if (_upDownMonth)
          {
            // The drop-down is removed, so a tap steps the month instead of opening the pad.
            this.buttonMonth.Image = _bitmapYearUpDown;
            this.buttonMonth.MouseDown += new MouseEventHandler(ButtonNavigateMouseDown);
            this.buttonMonth.MouseUp += new MouseEventHandler(ButtonNavigateMouseUp);
            this.buttonMonth.Click += new EventHandler(ButtonMonthClick);
            _padMonth.ValueChanged -= new MonthPickerPad.ValueChangedEventHandler(delegate(int theValue) { });
            this.buttonMonth.DropDownPanel = null;
          }
          else
          {
            // The timer is stopped first so a held repeat cannot continue, then the month pad
            // receives a fresh tracked drop-down form.
            timerClick.Stop();
            this.buttonMonth.Image = null;
            this.buttonMonth.MouseDown -= new MouseEventHandler(ButtonNavigateMouseDown);
            this.buttonMonth.MouseUp -= new MouseEventHandler(ButtonNavigateMouseUp);
            this.buttonMonth.Click -= new EventHandler(ButtonMonthClick);
            _padMonth.ValueChanged += new MonthPickerPad.ValueChangedEventHandler(delegate(int theValue) { SetDateTimePart(theValue, DateTimePart.Month); });
            AddDropDownPanel(this.buttonMonth, _padMonth);
            ((Form)this.buttonMonth.DropDownPanel).AddFormToBeTracked();
          }
        }
      }
    }

    /// <summary>
    /// Does the same switch for the year button; the VisibleChanged hook that commits a typed year
    /// moves along with the year pad's drop-down.
    /// </summary>
    public bool UpDownYear
    {
      get { return _upDownYear; }
      set
      {
        if (_upDownYear != value)
        {
          _upDownYear = value;
          if (_upDownYear)
          {
            this.buttonYear.Image = _bitmapYearUpDown;
            this.buttonYear.MouseDown += new MouseEventHandler(ButtonNavigateMouseDown);
            this.buttonYear.MouseUp += new MouseEventHandler(ButtonNavigateMouseUp);
            this.buttonYear.Click += new EventHandler(ButtonYearClick);
            _padYear.ValueChanged -= new ValueEntryPad.ValueChangedEventHandler(delegate(double theValue) { });
            // This is unhooked before the panel reference is dropped, so the commit handler does
            // not remain on the old form.
            this.buttonYear.DropDownPanel.VisibleChanged -= new EventHandler(PanelYearVisibleChanged);
            this.buttonYear.DropDownPanel = null;
          }
          else
          {
            timerClick.Stop();
            this.buttonYear.Image = null;
            this.buttonYear.MouseDown -= new MouseEventHandler(ButtonNavigateMouseDown);
            this.buttonYear.MouseUp -= new MouseEventHandler(ButtonNavigateMouseUp);
            this.buttonYear.Click -= new EventHandler(ButtonYearClick);
            _padYear.ValueChanged += new ValueEntryPad.ValueChangedEventHandler(delegate(double theValue)
            {
              //when the PanelYear is visible the up-down-button are used. On the button the year should not be changed, 
              //because on the first digit every year above 1900 (for example entering the numbers "19") is truncated to 1000.
              if (_padYear.Visible)
              {
                this.buttonYear.Text = String.Format("{0}", theValue);
              }
            });
            AddDropDownPanel(this.buttonYear, _padYear);
            ((Form)this.buttonYear.DropDownPanel).AddFormToBeTracked();
            // Hooked after AddDropDownPanel, because that call replaces the form the handler must
            // sit on.
            this.buttonYear.DropDownPanel.VisibleChanged += new EventHandler(PanelYearVisibleChanged);
          }
        }
      }
    }

    /// <summary>
    /// Rebuilds the whole DateTime with one component replaced and the rest taken from Value, then
    /// assigns it. The day is clamped to the target month, so from 31 Jan 2023, month 2 gives
    /// DaysInMonth 28 and the result 28 Feb 2023. Milliseconds are dropped. Year must be 1..9999
    /// and month 1..12, or DaysInMonth throws.
    /// </summary>
    private void SetDateTimePart(int value, DateTimePart dateTimePart)
    {
      int year = dateTimePart == DateTimePart.Year ? value : Value.Year;
      int month = dateTimePart == DateTimePart.Month ? value : Value.Month;
      // As a side effect, the day pad's upper bound is kept at the length of the target month.
      _padDay.MaxValue = DateTime.DaysInMonth(year, month);
      int day = Math.Min(dateTimePart == DateTimePart.Day ? value : Value.Day, (int)_padDay.MaxValue);
      int hour = dateTimePart == DateTimePart.Hour ? value : Value.Hour;
      int minute = dateTimePart == DateTimePart.Minute ? value : Value.Minute;
      int second = dateTimePart == DateTimePart.Second ? value : Value.Second;
      Value = new DateTime(year, month, day, hour, minute, second);
    }

    /// <summary>
    /// Single point where the date changes: store, then check against the fed control's range or
    /// write back, then refresh pads, captions, tooltips and the grid; nested assignments during
    /// this refresh are dropped through _updating.
    /// </summary>
    private DateTime Value
    {
      get { return _value; }
      set
      {
        if (!_updating)
        {
          _updating = true;

          _value = value;

          if (_dateTimePicker != null)
          {
            // A value outside the picker's MinDate..MaxDate is replaced by the picker's current
            // value, not clamped to the bound; an in-range value is pushed to the picker, and any
            // ValueChanged this raises comes back here and is ignored.
            if (_value.CompareTo(_dateTimePicker.MinDate) < 0 || _value.CompareTo(_dateTimePicker.MaxDate) > 0)
            {
              _value = _dateTimePicker.Value;
            }
            else
            {
              _dateTimePicker.Value = _value;
            }
          }

          if (_monthCalendar != null)
          {
            // The same rule applies to a MonthCalendar, with SelectionStart as both the fallback
            // and the target.
            if (_value.CompareTo(_monthCalendar.MinDate) < 0 || _value.CompareTo(_monthCalendar.MaxDate) > 0)
            {
              _value = _monthCalendar.SelectionStart;
            }
            else
            {
              _monthCalendar.SelectionStart = _value;
            }
          }

          // Pads are set while _updating is true, so any ValueChanged they raise cannot loop back
          // into Value.
          _padYear.Value = _value.Year;
          buttonYear.Text = _value.ToString("yyyy");
          _padMonth.Value = _value.Month;
          buttonMonth.Text = _value.ToString(SingleLineMode ? "MMM" : "MMMM");

          buttonPreviousMonth.ToolTipText = _value.AddMonths(-1).ToString("MMMM");
          buttonNextMonth.ToolTipText = _value.AddMonths(1).ToString("MMMM");

          _padDay.Value = _value.Day;
          buttonDay.Text = _value.ToString("dd");
          _padHour.Value = _value.Hour;
          _padHourAmPm.Value = _value.Hour;
          buttonHour.Text = _value.ToString(_amPmHour ? "hh tt" : "HH");
          _padMinute.Value = _value.Minute;
          buttonMinute.Text = _value.ToString("mm");
          _padSecond.Value = _value.Second;
          buttonSecond.Text = _value.ToString("ss");

          // The grid puts Monday in column 1 and Sunday in 7, since Sunday maps to 7; startIndex
          // is the cell showing the 1st, moved to 8 for a Monday so the first row always shows
          // days of the previous month. March 2024 starts on Friday, so startIndex is 5 and
          // endIndex 5+31-1=35; cell 01 shows 26 Feb and cell 42 shows 7 Apr.
          DateTime daysBefore = new DateTime(_value.Year, _value.Month, 1);
          int daysInMonth = DateTime.DaysInMonth(daysBefore.Year, daysBefore.Month);
          int startIndex = daysBefore.DayOfWeek == DayOfWeek.Sunday ? 7 : (int)daysBefore.DayOfWeek;
          if (startIndex == 1)
          {
            startIndex = 8; //if branch in case DateTimePicker should start with mondays
          }
          int endIndex = startIndex + daysInMonth - 1;
          for (int index = 1; index < 43; index++)
          {
            // Cells are found by their designer Name strings, so buttonDay01 to buttonDay42 must
            // keep their two-digit names.
            ActionButton actualButton = (ActionButton)this.Controls[String.Format("buttonDay{0:D2}", index)];
            DateTime day = daysBefore.AddDays(index - startIndex);
            actualButton.Text = day.Day.ToString();
            // The tooltip holds the cell's full short date, which DateClick parses back, so the
            // tooltip decides what a cell selects.
            actualButton.ToolTipText = day.ToShortDateString();
            // Today's cell is underlined and coloured like the Today button; other cells outside
            // the month take the control's background colour, and cells inside the month are
            // black.
            if (day.Date.CompareTo(DateTime.Today.Date) == 0)
            {
              actualButton.Font = _fontUnderlined;
              actualButton.ForeColor = buttonToday.ForeColor;
            }
            else
            {
              actualButton.Font = _fontPlain;
              actualButton.ForeColor = (index < startIndex || index > endIndex) ? Colors.Anthracite : Color.Black;
            }
            // The cell matching the selected date is shown pressed; at most one cell can match.
            actualButton.Pressed = day.Date.CompareTo(_value.Date) == 0;
          }

          _updating = false;
        }
      }
    }

    /// <summary>
    /// Runs the same setup as a visibility change, so headers, captions and drop-down tracking are
    /// ready on first show.
    /// </summary>
    protected override void OnLoad(EventArgs e)
    {
      base.OnLoad(e);
      OnVisibleChanged(EventArgs.Empty);
    }

    protected override void OnVisibleChanged(EventArgs e)
    {
      base.OnVisibleChanged(e);

      // Any held-button repeat ends whenever visibility changes.
      timerClick.Stop();

      if (this.Visible)
      {
        //DayOfWeek labels
        foreach (Control control in this.Controls)
        {
          // Every Label child is a weekday header whose Tag holds a DayOfWeek name; Enum.Parse
          // would throw for a Label without one. Its text becomes the current culture's shortest
          // day name.
          if (control is Label)
          {
            control.Text = Application.CurrentCulture.DateTimeFormat.GetShortestDayName((DayOfWeek)Enum.Parse(typeof(DayOfWeek), (string)control.Tag));
          }
        }

        //update some items - depending on single line or large version
        buttonMonth.Text = Value.ToString(SingleLineMode ? "MMM" : "MMMM");
        buttonPreviousMonth.ToolTipText = Value.AddMonths(-1).ToString("MMMM");
        buttonNextMonth.ToolTipText = Value.AddMonths(1).ToString("MMMM");
        buttonHour.Text = Value.ToString(_amPmHour ? "hh tt" : "HH");
        // The caption comes from whichever translation mechanism is configured; buttonToday shows
        // it plus today's short date, and the same date becomes its tooltip, so a tap on it
        // selects today and keeps the time of day.
        string buttonTodayText = String.Empty;
        if (TorvoZo.Resources.UniversalResourceAccessor.TranslateMethod != null)
        {
          buttonTodayText = TorvoZo.Resources.UniversalResourceAccessor.GetLocalizedText(Properties.Resources.Today, "HEUTE");
        }
        else
        {
          buttonTodayText = TorvoZo.Resources.Localization.GetText(Properties.Resources.Today, "DateTimePickerPad_ButtonToday_Text");
        }
        buttonToday.Text = buttonTodayText + ":\n" + (buttonToday.ToolTipText = DateTime.Now.ToShortDateString());

        ((Form)this.buttonSecond.DropDownPanel).AddFormToBeTracked();
        ((Form)this.buttonMinute.DropDownPanel).AddFormToBeTracked();
        ((Form)this.buttonHour.DropDownPanel).AddFormToBeTracked();
        ((Form)this.buttonDay.DropDownPanel).AddFormToBeTracked();
        ((Form)this.buttonMonth.DropDownPanel).AddFormToBeTracked();
        ((Form)this.buttonYear.DropDownPanel).AddFormToBeTracked();

        // In overlay mode, drop-downs close when the host form loses activation; the handler is
        // removed again when this control is hidden.
        if (IsInOverlayMode && this.ParentForm != null)
        {
          this.ParentForm.Deactivate += new EventHandler(ParentFormDeactivate);
        }
      }
      else
      {
        // Open drop-downs close when this control is hidden.
        HideAllDropDownPanels();
        if (IsInOverlayMode && this.ParentForm != null)
        {
          this.ParentForm.Deactivate -= new EventHandler(ParentFormDeactivate);
        }
      }
    }

    private void ParentFormDeactivate(object sender, EventArgs e)
    {
      HideAllDropDownPanels();
    }

    private void HideAllDropDownPanels()
    {
      if (this.buttonSecond.DropDownPanel != null)
      {
        this.buttonSecond.DropDownPanel.Hide();
      }
      if (this.buttonMinute.DropDownPanel != null)
      {
        this.buttonMinute.DropDownPanel.Hide();
      }
      if (this.buttonHour.DropDownPanel != null)
      {
        this.buttonHour.DropDownPanel.Hide();
      }
      if (this.buttonDay.DropDownPanel != null)
      {
        this.buttonDay.DropDownPanel.Hide();
      }
      if (this.buttonMonth.DropDownPanel != null)
      {
        this.buttonMonth.DropDownPanel.Hide();
      }
      if (this.buttonYear.DropDownPanel != null)
      {
        this.buttonYear.DropDownPanel.Hide();
      }
    }

    /// <summary>
    /// True when the pad sits in an ordinary form rather than inside a NoActivationForm drop-down.
    /// </summary>
    private bool IsInOverlayMode
    {
      get { return this.ParentForm != null && !(this.ParentForm is NoActivationForm); }
    }

    /// <summary>
    /// The date is parsed from the cell tooltip with the current culture. Year, month and day are
    /// set in turn, each step clamping the day, so from 31 Jan 2024 a tap on 15 Feb first gives 29
    /// Feb, then 15 Feb. The time of day is kept.
    /// </summary>
    private void DateClick(object sender, EventArgs e)
    {
      DateTime day = DateTime.Parse(((ActionButton)sender).ToolTipText);
      SetDateTimePart(day.Year, DateTimePart.Year);
      SetDateTimePart(day.Month, DateTimePart.Month);
      SetDateTimePart(day.Day, DateTimePart.Day);

      //close dropdown/noActivationForm when direct changing with one touch
      if (this.ParentForm is NoActivationForm)
      {
        // When the pad itself is a drop-down, one tap on a day closes it.
        this.ParentForm.Hide();
      }
    }

    /// <summary>
    /// A Left of -1 means not yet placed in this layout pass, so a repeated letter such as the
    /// second 'd' in "dd" is skipped. A placed button is shown, marked with Tag true, put at x, and
    /// x moves to its right edge: x=0 and a 48-wide button give Left 0 and x=48.
    /// </summary>
    private void PlaceButton(ActionButton button, ref int x)
    {
      if (button.Left == -1)
      {
        button.Tag = button.Visible = true;
        button.Left = x;
        x = button.Right;
      }
    }

    /// <summary>
    /// Sets 12- or 24-hour mode, sizes the hour button and gives it the matching pad as a fresh
    /// drop-down; this runs for every 'h' or 'H', so the last one sets the mode while only the
    /// first positions the button.
    /// </summary>
    private void PlaceHourButton(bool amPmHour, ref int x)
    {
      _amPmHour = amPmHour;
      if (_amPmHour)
      {
        this.buttonHour.PredefinedSize = ActionButton.SizeType.Double;
        this.buttonHour.Text = Value.ToString("hh tt");
        AddDropDownPanel(this.buttonHour, _padHourAmPm);
      }
      else
      {
        this.buttonHour.PredefinedSize = ActionButton.SizeType.Single;
        this.buttonHour.Text = Value.ToString("HH");
        AddDropDownPanel(this.buttonHour, _padHour);
      }
      ((Form)this.buttonHour.DropDownPanel).AddFormToBeTracked();
      PlaceButton(this.buttonHour, ref x);
    }

    /// <summary>
    /// A null or empty format falls back to the culture's short date pattern; the stored string is
    /// kept, and a working copy is reduced for each layout mode.
    /// </summary>
    public string Format
    {
      get { return _format; }
      set
      {
        _format = value;
        if (string.IsNullOrEmpty(_format))
        {
          _format = Application.CurrentCulture.DateTimeFormat.ShortDatePattern;
        }
        string format = _format;

        this.SuspendLayout();

        // In single-line mode everything is hidden, weekday names are removed from the pattern,
        // and the six component buttons are reset to x=-1, so they are laid out left to right in
        // the order of their letters; other letters and separators are ignored, and only lowercase
        // 'y' counts.
        if (SingleLineMode)
        {
          foreach (Control control in this.Controls)
          {
            control.Visible = false;
          }
          format = format.Replace("dddd", string.Empty).Replace("ddd", string.Empty);
          Point zeroLocation = new Point(-1, 0);
          this.buttonDay.Location = zeroLocation;
          this.buttonMonth.Location = zeroLocation;
          // The month button is two day-button widths; the designer fixes day buttons at 48x48, so
          // this is 96.
          this.buttonMonth.Width = 2 * this.buttonDay.Width;
          this.buttonYear.Location = zeroLocation;
          this.buttonHour.Location = zeroLocation;
          this.buttonMinute.Location = zeroLocation;
          this.buttonSecond.Location = zeroLocation;
          int x = 0;
          // For "dd.MM.yyyy" the day goes at 0, the month at 48 and the year at 144, and the
          // control ends at the year's right edge, one button high.
          for (int index = 0; index < format.Length; index++)
          {
            switch (format[index])
            {
              case 'd':
                PlaceButton(this.buttonDay, ref x);
                break;
              case 'M':
                PlaceButton(this.buttonMonth, ref x);
                break;
              case 'y':
                PlaceButton(this.buttonYear, ref x);
                break;
              case 'h':
                PlaceHourButton(true, ref x);
                break;
              case 'H':
                PlaceHourButton(false, ref x);
                break;
              case 'm':
                PlaceButton(this.buttonMinute, ref x);
                break;
              case 's':
                PlaceButton(this.buttonSecond, ref x);
                break;
            }
          }
          this.Size = new Size(x, this.buttonDay.Height);
        }
        else
        {
          // The calendar is shown only when the format contains a date letter; removing those
          // letters leaves just time letters and separators for the placement loop below.
          bool showDate = format.IndexOfAny(DATE_CHARS) >= 0;
          foreach (char character in DATE_CHARS)
          {
            format = format.Replace(character.ToString(), string.Empty);
          }
          // Time buttons are parked at x=-1, hidden and marked unplaced, in the Today button's row
          // or the top row; all other controls follow showDate.
          foreach (Control control in this.Controls)
          {
            if (_timeButtons.Contains(control.Name))
            {
              control.Location = new Point(-1, showDate ? this.buttonToday.Top : 0);
              control.Tag = control.Visible = false;
            }
            else
            {
              control.Visible = showDate;
            }
          }
          // buttonDay stays hidden here because the grid picks the day; the month spans three day
          // widths between the previous-month button and the year.
          this.buttonDay.Visible = false;
          this.buttonMonth.Width = 3 * this.buttonDay.Width;
          this.buttonMonth.Left = this.buttonPreviousMonth.Right;
          this.buttonYear.Left = this.buttonMonth.Right;
          if (showDate)
          {
            this.Size = new Size(this.buttonDay42.Right, this.buttonToday.Bottom);
          }
          else
          {
            this.Height = this.buttonHour.Height;
          }
          // Time buttons are first placed from x=0, then shifted as a block.
          int x = 0;
          foreach (char character in format.ToCharArray())
          {
            switch (character)
            {
              case 'h':
                PlaceHourButton(true, ref x);
                break;
              case 'H':
                PlaceHourButton(false, ref x);
                break;
              case 'm':
                PlaceButton(this.buttonMinute, ref x);
                break;
              case 's':
                PlaceButton(this.buttonSecond, ref x);
                break;
            }
          }
          // With the grid shown, placed time buttons move right by buttonDay42.Right - x, so they
          // end flush with the grid, and endX becomes the leftmost new Left. With a grid edge at
          // 336 and Hour plus Minute filling 0..96, they move to 240..336, and the Today button is
          // stretched to end at 240.
          int endX = this.buttonDay42.Right;
          if (x > 0)
          {
            if (showDate)
            {
              foreach (string name in _timeButtons)
              {
                Control control = this.Controls[name];
                if ((bool)control.Tag)
                {
                  int oldEndX = endX;
                  endX = Math.Min(oldEndX, control.Left = control.Left + (this.buttonDay42.Right - x));
                }
              }
            }
            else
            {
              this.Width = x;
            }
          }
          this.buttonToday.Width = endX - this.buttonToday.Left;
        }

        this.ResumeLayout();

        // As an overlay over a fed control, the pad is resized after layout to that control's size
        // minus 6 pixels each way, overriding the computed size.
        if (this.ControlToBeFed != null && this.ParentForm != null && !(this.ParentForm is NoActivationForm))
        {
          this.Size = new Size(this.ControlToBeFed.Width - 6, this.ControlToBeFed.Height - 6);
        }
      }
    }

    /// <summary>
    /// Closes an open drop-down, then moves by the Tag's month offset; AddMonths clamps the day, so
    /// 31 Jan 2024 plus one month gives 29 Feb 2024. TimerClickTick also calls this while the
    /// button is held.
    /// </summary>
    private void ButtonNavigateClick(object sender, EventArgs e)
    {

      if (_formDropDownVisiblePrevious != null && ((Form)_formDropDownVisiblePrevious).Visible)
      {
        ((Form)_formDropDownVisiblePrevious).Hide();
        _formDropDownVisiblePrevious = null;
      }

      Value = Value.AddMonths((int)((ActionButton)sender).Tag);
    }

    /// <summary>
    /// The month is clamped to 1..12 and does not wrap into another year, so December +1 stays
    /// December.
    /// </summary>
    private void ButtonMonthClick(object sender, EventArgs e)
    {
      SetDateTimePart(Math.Min(12, Math.Max(1, Value.Month + _delta)), DateTimePart.Month);
    }

    /// <summary>
    /// No bound is applied here; SetDateTimePart needs the resulting year in 1..9999.
    /// </summary>
    private void ButtonYearClick(object sender, EventArgs e)
    {
      SetDateTimePart(Value.Year + _delta, DateTimePart.Year);
    }

    /// <summary>
    /// Takes +1 for a press right of the button's middle and -1 otherwise (width 96: X=60 gives
    /// +1), then restarts the timer at 300 ms; MouseDown fires before Click, so the spinner Click
    /// handlers see this _delta.
    /// </summary>
    private void ButtonNavigateMouseDown(object sender, MouseEventArgs e)
    {
      _buttonRepeat = (ActionButton)sender;
      _delta = e.X > _buttonRepeat.Width / 2 ? 1 : -1;
      timerClick.Interval = 300;
      timerClick.Start();
    }

    private void ButtonNavigateMouseUp(object sender, MouseEventArgs e)
    {
      timerClick.Stop();
    }

    /// <summary>
    /// Repeats the held button's action on each tick and speeds up by 50 ms per tick down to 50 ms
    /// (300, 250, 200, 150, 100, 50); the repeat stops if the button becomes disabled.
    /// </summary>
    private void TimerClickTick(object sender, EventArgs e)
    {
      if (_buttonRepeat == buttonMonth)
      {
        ButtonMonthClick(this.buttonMonth, EventArgs.Empty);
      }
      else if (_buttonRepeat == buttonYear)
      {
        ButtonYearClick(this.buttonYear, EventArgs.Empty);
      }
      else
      {
        ButtonNavigateClick(_buttonRepeat, EventArgs.Empty);
      }
      timerClick.Interval = timerClick.Interval > 50 ? timerClick.Interval - 50 : 50;
      if (!_buttonRepeat.Enabled)
      {
        timerClick.Stop();
      }
    }

    /// <summary>
    /// The getter returns the picker before the calendar. Assigning a MonthCalendar clears the
    /// picker field, but assigning a DateTimePicker leaves _monthCalendar as it was.
    /// </summary>
    public Control ControlToBeFed
    {
      get
      {
        if (_dateTimePicker != null)
        {
          return _dateTimePicker;
        }
        if (_monthCalendar != null)
        {
          return _monthCalendar;
        }
        return null;
      }
      set
      {
        // Both old subscriptions are checked and removed on every assignment, before the new
        // control is taken.
        if (_eventsAddedDateTimePicker)
        {
          _dateTimePicker.ValueChanged -= new EventHandler(DateTimePickerValueChanged);
          _dateTimePicker.FormatChanged -= new EventHandler(DateTimePickerFormatChanged);
          _eventsAddedDateTimePicker = false;
        }
        if (value is DateTimePicker)
        {
          _dateTimePicker = (DateTimePicker)value;
          // Format and the year limit are set before Value, so the layout and year pad fit the
          // adopted value; Value's range check already runs against this picker, since the field
          // is set.
          SetFormat(_dateTimePicker);
          _padYear.MaxValue = _dateTimePicker.MaxDate.Year;
          Value = _dateTimePicker.Value;
          _dateTimePicker.ValueChanged += new EventHandler(DateTimePickerValueChanged);
          _dateTimePicker.FormatChanged += new EventHandler(DateTimePickerFormatChanged);
          _eventsAddedDateTimePicker = true;
        }
        if (_eventsAddedMonthCalendar)
        {
          _monthCalendar.DateChanged -= new DateRangeEventHandler(MonthCalendarDateChanged);
          _eventsAddedMonthCalendar = false;
        }
        if (value is MonthCalendar)
        {
          _dateTimePicker = null;
          _monthCalendar = (MonthCalendar)value;
          Format = Application.CurrentCulture.DateTimeFormat.ShortDatePattern;
          _padYear.MaxValue = _monthCalendar.MaxDate.Year;
          Value = _monthCalendar.SelectionStart;
          _monthCalendar.DateChanged += new DateRangeEventHandler(MonthCalendarDateChanged);
          _eventsAddedMonthCalendar = true;
        }
      }
    }

    /// <summary>
    /// A change made on the calendar updates the year limit and is mirrored into the pad.
    /// </summary>
    private void MonthCalendarDateChanged(object sender, DateRangeEventArgs e)
    {
      _padYear.MaxValue = _monthCalendar.MaxDate.Year;
      Value = _monthCalendar.SelectionStart;
    }

    /// <summary>
    /// Long and Short map to the culture's date patterns, Time to the long time pattern, and
    /// anything else to CustomFormat; a null CustomFormat falls back to the short date pattern in
    /// the Format setter.
    /// </summary>
    private void SetFormat(DateTimePicker dateTimePicker)
    {
      if (dateTimePicker != null)
      {
        switch (dateTimePicker.Format)
        {
          case DateTimePickerFormat.Long:
            Format = Application.CurrentCulture.DateTimeFormat.LongDatePattern;
            break;
          case DateTimePickerFormat.Short:
            Format = Application.CurrentCulture.DateTimeFormat.ShortDatePattern;
            break;
          case DateTimePickerFormat.Time:
            Format = Application.CurrentCulture.DateTimeFormat.LongTimePattern;
            break;
          default:
            Format = dateTimePicker.CustomFormat;
            break;
        }
      }
    }

    private void DateTimePickerFormatChanged(object sender, EventArgs e)
    {
      SetFormat(_dateTimePicker);
    }

    /// <summary>
    /// When the picker change came from Value itself, _updating makes this nested assignment a
    /// no-op.
    /// </summary>
    private void DateTimePickerValueChanged(object sender, EventArgs e)
    {
      _padYear.MaxValue = _dateTimePicker.MaxDate.Year;
      this.Value = _dateTimePicker.Value;
    }

    #region ITouchScreenControl Members

    /// <summary>
    /// Always allows overlay; the location is never custom, and ApplyCustomLocation does nothing.
    /// </summary>
    public bool MayOverlay
    {
      get { return true; }
    }

    public bool CustomLocation
    {
      get { return false; }
      set { }
    }

    public void ApplyCustomLocation()
    {
    }

    #endregion

    /// <summary>
    /// The control detaches its handlers, leaves spinner modes, drops its drop-downs, then unhooks
    /// and disposes its pads. It also detaches from the host form, unhooks its drop-down forms and
    /// disposes the fed control, then the wrappers and forms. It therefore disposes the
    /// DateTimePicker or MonthCalendar it was fed.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        AddRemoveEventHandlers(false);

        // If a spinner mode was on, turning it off stops timerClick and detaches its mouse
        // handlers.
        UpDownMonth = false;
        UpDownYear = false;

        this.buttonSecond.DropDownPanel = null;
        this.buttonMinute.DropDownPanel = null;
        this.buttonHour.DropDownPanel = null;
        this.buttonDay.DropDownPanel = null;
        this.buttonMonth.DropDownPanel = null;
        // The year drop-down's commit handler is removed before its reference is cleared.
        if (this.buttonYear.DropDownPanel != null)
        {
          this.buttonYear.DropDownPanel.VisibleChanged -= new EventHandler(PanelYearVisibleChanged);
          this.buttonYear.DropDownPanel = null;
        }

        if (_padSecond != null)
        {
          _padSecond.ValueChanged -= new ValueEntryPad.ValueChangedEventHandler(_padSecond_ValueChanged);
          _padSecond.Dispose();
          _padSecond = null;
        }
        if (_padMinute != null)
        {
          _padMinute.ValueChanged -= new ValueEntryPad.ValueChangedEventHandler(_padMinute_ValueChanged);
          _padMinute.Dispose();
          _padMinute = null;
        }
        if (_padHour != null)
        {
          _padHour.ValueChanged -= new ValueEntryPad.ValueChangedEventHandler(_padHour_ValueChanged);
          _padHour.Dispose();
          _padHour = null;
        }
        if (_padHourAmPm != null)
        {
          _padHourAmPm.ValueChanged -= new AmPmHourPickerPad.ValueChangedEventHandler(_padHourAmPm_ValueChanged);
          _padHourAmPm.Dispose();
          _padHourAmPm = null;
        }
        if (_padDay != null)
        {
          _padDay.ValueChanged -= new ValueEntryPad.ValueChangedEventHandler(_padDay_ValueChanged);
          _padDay.Dispose();
          _padDay = null;
        }
        if (_padMonth != null)
        {
          _padMonth.ValueChanged -= new MonthPickerPad.ValueChangedEventHandler(_padMonth_ValueChanged);
          _padMonth.Dispose();
          _padMonth = null;
        }
        if (_padYear != null)
        {
          _padYear.ValueChanged -= new ValueEntryPad.ValueChangedEventHandler(_padYear_ValueChanged);
          _padYear.Dispose();
          _padYear = null;
        }

        if (this.ParentForm != null)
        {
          this.ParentForm.Deactivate -= new EventHandler(ParentFormDeactivate);
        }

        if (_noActivationForm.Count > 0)
        {
          foreach (NoActivationForm item in _noActivationForm)
          {
            item.VisibleChanged -= new EventHandler(FormDropDownVisibleChanged);
          }
        }

        // The fed controls are disposed here, not only unhooked.
        if (_dateTimePicker != null)
        {
          _dateTimePicker.ValueChanged -= new EventHandler(DateTimePickerValueChanged);
          _dateTimePicker.FormatChanged -= new EventHandler(DateTimePickerFormatChanged);
          _dateTimePicker.Dispose();
          _dateTimePicker = null;
        }

        if (_monthCalendar != null)
        {
          _monthCalendar.DateChanged -= new DateRangeEventHandler(MonthCalendarDateChanged);
          _monthCalendar.Dispose();
          _monthCalendar = null;
        }

        // Wrappers and forms created by AddDropDownPanel are owned by this control and disposed
        // with it.
        if (_actionPadGui.Count > 0)
        {
          foreach (ActionPadGui item in _actionPadGui)
          {
            item.Dispose();
          }
          _actionPadGui.Clear();
        }

        if (_noActivationForm.Count > 0)
        {
          foreach (NoActivationForm item in _noActivationForm)
          {
            item.Dispose();
          }
          _noActivationForm.Clear();
        }

        //disconnect from the fed control
        if (this.ControlToBeFed != null)
        {
          this.ControlToBeFed = null;
        }

        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }
  }
}
