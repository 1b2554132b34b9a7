using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace TorvoZo.Devices {

	/// <summary>
	/// Represents Mechanic errors
	/// </summary>
	[Serializable]
	public class Co460MechanicException : Co460DeviceException {
		// private fields #####################################

		private Co460.Error _errorCode = Co460.Error.NO_ERROR;
		/// <summary>
		/// For constructors without a command this stays at the enum's zero value.
		/// </summary>
		private Co460.DeviceCommand _command;

		// construct and init #################################

		/// <summary>
		/// Default constructor - initializes a new instance of <see cref="Co460MechanicException"/> class.
		/// </summary>
		public Co460MechanicException() : base() {}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460MechanicException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public Co460MechanicException (string message) : base(message) {}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460MechanicException"/> class.
		/// </summary>
		/// <param name="message">The message.</param>
		/// <param name="innerException">The inner exception.</param>
		public Co460MechanicException (string message, Exception innerException)
			: base(message, innerException) {}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460MechanicException"/> class.
		/// </summary>
		/// <param name="mechanicError">The mechanic error.</param>
		/// <param name="command">The command.</param>
		public Co460MechanicException(Co460.Error mechanicError, Co460.DeviceCommand command)
			: base(ConvertErrorNumberToString(mechanicError, command), null)
		{
			// The message is already formatted by the base constructor call. No inner exception is
			// passed.
			_errorCode = mechanicError;
			_command = command;
		}

		/// <summary>
		/// Deserialization/Serialization implementation details.
		/// </summary>
		/// <param name="info">SerializationInfo.</param>
		/// <param name="context">StreamingContext.</param>
		protected Co460MechanicException(SerializationInfo info, StreamingContext context)
		: base(info, context) {
			// copy from given serialiization info (get-mode)
			if (info == null) {
				throw new ArgumentNullException("info");
			}
			// Keys must match GetObjectData exactly, including the dotted "Co460." prefix.
			_errorCode = (Co460.Error)info.GetValue("Co460.Error", typeof(Co460.Error));
			_command = (Co460.DeviceCommand)info.GetValue("Co460.DeviceCommand", typeof(Co460.DeviceCommand));
		}

		// private static methods #############################

		private static string ConvertErrorNumberToString(Co460.Error error, Co460.DeviceCommand command) {
			// The error is printed in decimal, the command in hex as a byte. For example, error
			// value 3 on command value 0x41 gives "... Error '<name>' (3) on command '<name>'
			// (0x41)".
			string retVal = string.Format(CultureInfo.InvariantCulture,
				"Co460MechanicException: Error '{0}' ({1}) on command '{2}' (0x{3:X2})", error.ToString(), (int)error,
				command.ToString(), (byte)command);
			return retVal;
		}

		#region ISerializable Members ################################

		/// <summary>
		/// Receives magic serialization/deserialization data and transfers it to
		/// constructor for restoring.
		/// </summary>
		/// <param name="info">
		/// Magic serialization/deserialization data.
		/// </param>
		/// <param name="context">
		/// Magic serialization/deserialization data.
		/// </param>
		/// <exception cref="System.ArgumentNullException">
		/// info must not be a null reference!
		/// </exception>
		[SecurityPermission(SecurityAction.Demand, SerializationFormatter=true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			if (info == null) {
				throw new ArgumentNullException("info");
			}
			// copy to serialize data (set-mode)
			info.AddValue("Co460.Error", _errorCode);
			// Written before the base entries, mirroring the read order in the deserialization
			// constructor.
			info.AddValue("Co460.DeviceCommand", _command);
			// delegate to base class
			base.GetObjectData(info, context);
		}

		#endregion ISerializable Members ##############################

		/// <summary>
		/// Get the CoderMechanic error code from device
		/// </summary>
		public Co460.Error MechanicErrorCode {
			get { return _errorCode; }
		}

		/// <summary>
		/// Get the device command which cased the error
		/// </summary>
		public Co460.DeviceCommand Command {
			get { return _command; }
		}
	}
}
