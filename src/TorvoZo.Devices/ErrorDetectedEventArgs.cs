using System;
using System.Windows.Forms;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Specifies arguments for an error detected event.
	/// </summary>
	public class ErrorDetectedEventArgs : EventArgs
	{
		private readonly DateTime _timestamp;

		private readonly object _source;
		private readonly Exception _exception;
		private readonly string _message;
		/// <summary>
		/// Constructors without a buttons argument leave this at MessageBoxButtons.OK, the enum's
		/// zero value.
		/// </summary>
		private MessageBoxButtons _buttons;
		/// <summary>
		/// Writable so a handler can record the user's answer. Until one does, it stays
		/// DialogResult.None.
		/// </summary>
		private System.Windows.Forms.DialogResult _dialogResult;

		/// <summary>
		/// Gets or sets the result returned from a message box
		/// displayed for this error.
		/// </summary>
		public System.Windows.Forms.DialogResult DialogResult
		{
			get
			{
				return _dialogResult;
			}
			set
			{
				_dialogResult = value;
			}
		}

		/// <summary>
		/// Initializes the class.
		/// </summary>
		public ErrorDetectedEventArgs (string message, object source, Exception exc)
		{
			// Local time, taken when the arguments are constructed rather than when they are
			// handled.
			_timestamp = DateTime.Now;
			_message = message;
			_source = source;
			_exception = exc;
		}

		/// <summary>
		/// Initializes the class.
		/// </summary>
		public ErrorDetectedEventArgs (string message, object source, Exception exc, MessageBoxButtons buttons)
		{
			_timestamp = DateTime.Now;
			_message = message;
			_source = source;
			_exception = exc;
			_buttons = buttons;
		}


		/// <summary>
		/// Initializes the class.
		/// </summary>
		public ErrorDetectedEventArgs (object source, Exception exc, MessageBoxButtons buttons)
		{
			// The message is built from the source's type, so a null source would fail there. The
			// message-taking constructors accept a null source.
			if (source == null)
			{
				throw new ArgumentNullException ("source");
			}
			_timestamp = DateTime.Now;
			// Example: "Error on TorvoZo.Devices.TicketPrintParams", using the full type name.
			_message = "Error on " + source.GetType ().ToString ();
			_source = source;
			// The exception is not checked and may be null.
			_exception = exc;
			_buttons = buttons;
		}

		/// <summary>
		/// Initializes the class.
		/// </summary>
		public ErrorDetectedEventArgs (object source, Exception exc)
		{
			if (source == null)
			{
				throw new ArgumentNullException ("source");
			}
			_timestamp = DateTime.Now;
			_message = "Error on " + source.GetType ().ToString ();
			_source = source;
			_exception = exc;
		}

		/// <summary>
		/// Gets the timestamp of when the error was detected.
		/// </summary>
		public DateTime Time
		{
			get
			{
				return _timestamp;
			}
		}
		/// <summary>
		/// Gets the human readable message associated with this event.
		/// </summary>
		public string Message
		{
			get
			{
				return _message;
			}
		}

		/// <summary>
		/// Gets the originator of this message.
		/// </summary>
		public object Source
		{
			get
			{
				return _source;
			}
		}

		/// <summary>
		/// Gets the device exception.
		/// </summary>
		public Exception Exception
		{
			get
			{
				return _exception;
			}

		}

		/// <summary>
		/// Gets what buttons to show on the message box.
		/// </summary>
		public MessageBoxButtons Buttons
		{
			get
			{
				return _buttons;
			}
		}

	}
}
