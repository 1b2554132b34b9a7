/*
 * Shows a pad of twelve month buttons and keeps the chosen month number, 1 to 12, in Value. Each
 * button's Tag holds its month number as a string. A click sets Value, which marks only the
 * matching button as pressed, raises ValueChanged and then hides the parent form. Captions are
 * rewritten from the current culture each time the pad becomes visible.
 */
using System;
using System.Windows.Forms;


namespace TorvoZo.Windows.Forms
{
	public partial class MonthPickerPad : ActionPadGui
	{
		/// <summary>
		/// Zero matches no button Tag, which run from 1 to 12, so the pad starts with no month
		/// pressed.
		/// </summary>
		int _value = 0;


		public MonthPickerPad()
		{
			InitializeComponent();
			AddRemoveEventHandlers(true);
			AllowActivation = false;
		}


		private void AddRemoveEventHandlers(bool add)
		{
			if (add)
			{
				buttonJanuary.Click += new EventHandler(MonthClick);
				buttonFebruary.Click += new EventHandler(MonthClick);
				buttonMarch.Click += new EventHandler(MonthClick);
				buttonApril.Click += new EventHandler(MonthClick);
				buttonMay.Click += new EventHandler(MonthClick);
				buttonJune.Click += new EventHandler(MonthClick);
				buttonJuly.Click += new EventHandler(MonthClick);
				buttonAugust.Click += new EventHandler(MonthClick);
				buttonSeptember.Click += new EventHandler(MonthClick);
				buttonOctober.Click += new EventHandler(MonthClick);
				buttonNovember.Click += new EventHandler(MonthClick);
				buttonDecember.Click += new EventHandler(MonthClick);
			}
			else
			{
				buttonJanuary.Click -= new EventHandler(MonthClick);
				buttonFebruary.Click -= new EventHandler(MonthClick);
				buttonMarch.Click -= new EventHandler(MonthClick);
				buttonApril.Click -= new EventHandler(MonthClick);
				buttonMay.Click -= new EventHandler(MonthClick);
				buttonJune.Click -= new EventHandler(MonthClick);
				buttonJuly.Click -= new EventHandler(MonthClick);
				buttonAugust.Click -= new EventHandler(MonthClick);
				buttonSeptember.Click -= new EventHandler(MonthClick);
				buttonOctober.Click -= new EventHandler(MonthClick);
				buttonNovember.Click -= new EventHandler(MonthClick);
				buttonDecember.Click -= new EventHandler(MonthClick);
			}
		}


		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);

			if (Visible)
				foreach (ActionButton month in Controls)
				{
					// The Tag is one-based and the name array is zero-based: Tag "3" reads index
					// 2, the culture's third abbreviated month.
					month.Text = Application.CurrentCulture.DateTimeFormat.AbbreviatedMonthNames[int.Parse(month.Tag as string) - 1];
				}
		}


		public delegate void ValueChangedEventHandler(int value);

		public event ValueChangedEventHandler ValueChanged;

		public int Value
		{
			get { return _value; }
			set
			{
				_value = value;
				// Every button is compared, so setting Value clears the previous selection without
				// tracking it separately.
				foreach (ActionButton month in Controls)
					month.Pressed = int.Parse(month.Tag as string) == _value;

				// The event fires on every set, even if the value did not change.
				if (ValueChanged != null)
					ValueChanged(_value);
			}
		}


		private void MonthClick(object sender, EventArgs e)
		{
			Value = int.Parse((sender as ActionButton).Tag as string);
			// Value is assigned first, so ValueChanged subscribers get the new month before the
			// form hides.
			ParentForm.Hide();
		}


		#region dispose


		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				AddRemoveEventHandlers(false);

				if (components != null)
				{
					components.Dispose();
				}
			}

			base.Dispose(disposing);
		}


		#endregion
	}
}
