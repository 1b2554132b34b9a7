using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// Base of the managers of the capture controls: the caption (Text), the value, whether the
	/// user may change it, the touch screen pad and the keyboard source. A changed value raises
	/// PropertyChanged("Value") and ValueChanged; ValidateValue raises ValueCheckedFailed so the
	/// control can take the focus.
	/// </summary>
	public class BaseControlManager : IBaseControlManager
	{
		private string _text;
		private object _value;
		private bool _allowUpdate;
		private bool _useTouchScreenExtension;
		private string _sourceId;

		public BaseControlManager()
			: this(null, null, false, false, null)
		{
		}

		public BaseControlManager(string text, object value, bool allowUpdate, bool useTouchScreenExtension, string sourceId)
		{
			_text = text;
			_value = value;
			_allowUpdate = allowUpdate;
			_useTouchScreenExtension = useTouchScreenExtension;
			_sourceId = sourceId;
		}

		public virtual string Text
		{
			get
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				return _text;
			}
			set
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				if (Text != value)
				{
					_text = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Text"));
				}
			}
		}

		/// <summary>
		/// Compared with Equals, so assigning an equal boxed value raises nothing.
		/// </summary>
		public virtual object Value
		{
			get
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				return _value;
			}
			set
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				if (!object.Equals(Value, value))
				{
					_value = value;
					OnPropertyChanged(new PropertyChangedEventArgs("Value"));
					OnValueChanged(ValueChangedEventArgs.Empty);
				}
			}
		}

		public virtual bool AllowUpdate
		{
			get
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				return _allowUpdate;
			}
			set
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				if (AllowUpdate != value)
				{
					_allowUpdate = value;
					OnPropertyChanged(new PropertyChangedEventArgs("AllowUpdate"));
				}
			}
		}

		public virtual bool UseTouchScreenExtension
		{
			get
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				return _useTouchScreenExtension;
			}
			set
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				if (UseTouchScreenExtension != value)
				{
					_useTouchScreenExtension = value;
					OnPropertyChanged(new PropertyChangedEventArgs("UseTouchScreenExtension"));
				}
			}
		}

		/// <summary>
		/// The name of the keyboard source the value comes from.
		/// </summary>
		public virtual string SourceId
		{
			get
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				return _sourceId;
			}
			set
			{
				if (Disposed) throw new ObjectDisposedException(GetType().Name);
				if (SourceId != value)
				{
					_sourceId = value;
					OnPropertyChanged(new PropertyChangedEventArgs("SourceId"));
				}
			}
		}

		/// <summary>
		/// A mandatory manager (IsMandatory or DisplayAsMandatory) needs a value that is not null
		/// nor an empty text, and a number must lie between MinValue and MaxValue. A value that
		/// fails raises ValueCheckedFailed and returns false.
		/// </summary>
		public virtual bool ValidateValue()
		{
			if (Disposed) throw new ObjectDisposedException(GetType().Name);
			bool isMandatory = (this is INumericControlManager && ((INumericControlManager)this).IsMandatory)
				|| (this is IDateTimeSmallControlManager && ((IDateTimeSmallControlManager)this).IsMandatory)
				|| (this is IStringControlManager && ((IStringControlManager)this).DisplayAsMandatory)
				|| (this is IPictureControlManager && ((IPictureControlManager)this).DisplayAsMandatory);
			object value = Value;
			bool isValid = !isMandatory || (value != null && !(value is string && ((string)value).Length == 0));
			if (isValid && value != null && this is INumericControlManager)
			{
				INumericControlManager numericManager = (INumericControlManager)this;
				decimal number = Convert.ToDecimal(value);
				isValid = number >= numericManager.MinValue && number <= numericManager.MaxValue;
			}
			if (!isValid)
			{
				OnValueCheckedFailed(ValueCheckedFailedEventArgs.Empty);
			}
			return isValid;
		}

		#region events

		public virtual event PropertyChangedEventHandler PropertyChanged;
		protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
		{
			if (Disposed) throw new ObjectDisposedException(GetType().Name);
			if (PropertyChanged != null)
			{
				PropertyChanged(this, e);
			}
		}

		public virtual event ValueChangedEventHandler ValueChanged;
		protected virtual void OnValueChanged(ValueChangedEventArgs e)
		{
			if (Disposed) throw new ObjectDisposedException(GetType().Name);
			if (ValueChanged != null)
			{
				ValueChanged(this, e);
			}
		}

		public virtual event ValueCheckedFailedEventHandler ValueCheckedFailed;
		protected virtual void OnValueCheckedFailed(ValueCheckedFailedEventArgs e)
		{
			if (Disposed) throw new ObjectDisposedException(GetType().Name);
			if (ValueCheckedFailed != null)
			{
				ValueCheckedFailed(this, e);
			}
		}

		/// <summary>
		/// Raised when the control's capture needs a window of its own (e.g. a picker); the window
		/// that hosts the control shows it.
		/// </summary>
		public virtual event SecondaryWindowEventHandler SecondaryWindowRequired;
		protected virtual void OnSecondaryWindowRequired(SecondaryWindowEventArgs e)
		{
			if (Disposed) throw new ObjectDisposedException(GetType().Name);
			if (SecondaryWindowRequired != null)
			{
				SecondaryWindowRequired(this, e);
			}
		}

		#endregion events

		#region IDisposable

		private bool Disposed { get; set; }

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
			if (!Disposed)
			{
				Disposed = true;
			}
		}

		#endregion
	}
}
