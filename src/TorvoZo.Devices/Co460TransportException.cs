using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace TorvoZo.Devices {

	///<summary>Represents errors that occur within the ticket transport system</summary>
	[Serializable]
	public class Co460TransportException : Co460DeviceException {
		// private fields #####################################

		private Co460TransportErrorCode	_transportErrorCode;
		/// <summary>
		/// Positions stay Unknown for every constructor except the error-code one.
		/// </summary>
		private Co460.TransportPosition 		_sourcePos = Co460.TransportPosition.Unknown;
		private Co460.TransportPosition 		_targetPos = Co460.TransportPosition.Unknown;

		/// <summary>
		/// No constructor sets this. The thrower sets it through the property after construction,
		/// and it survives serialization.
		/// </summary>
		private bool 			_cleanOutNeeded = false;

		// construct and init #################################
		
		/// <summary>
		/// Default constructor - initializes a new instance of <see cref="Co460TransportException"/> class.
		/// </summary>
		public Co460TransportException() : base() {}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460TransportException"/> class.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public Co460TransportException (string message) : base(message) {}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460TransportException"/> class.
		/// </summary>
		/// <param name="message">The message.</param>
		/// <param name="innerException">The inner exception.</param>
		public Co460TransportException (string message, Exception innerException)
			: base(message, innerException) {}

		/// <summary>
		/// Initializes a new instance of the <see cref="Co460TransportException"/> class.
		/// </summary>
		/// <param name="transportError">The transport error.</param>
		/// <param name="sourcePos">Original position on command execution.</param>
		/// <param name="targetPos">Reached position on command execution.</param>
		public Co460TransportException(Co460TransportErrorCode transportError,
			Co460.TransportPosition sourcePos,
			Co460.TransportPosition targetPos)
		: base(ConvertErrorNumberToString(transportError), null)
		{
			// The message is already built from the code by the base constructor call. No inner
			// exception is passed.
			_transportErrorCode = transportError;
			_sourcePos = sourcePos;
			_targetPos = targetPos;
		}

		/// <summary>
		/// Deserialization/Serialization implementation details.
		/// </summary>
		/// <param name="info">SerializationInfo.</param>
		/// <param name="context">StreamingContext.</param>
		protected Co460TransportException(SerializationInfo info, StreamingContext context)
		: base(info, context) {
			// copy from given serialiization info (get-mode)
			if (info == null) {
				throw new ArgumentNullException("info");
			}
			// These keys must match those written in GetObjectData exactly. Renaming either side
			// breaks deserialization of previously serialized instances.
			_transportErrorCode = (Co460TransportErrorCode)info.GetValue("TransportErrorCode", typeof(Co460TransportErrorCode));
			_sourcePos	= (Co460.TransportPosition)info.GetValue("SourcePosition", typeof(Co460.TransportPosition));
			_targetPos	= (Co460.TransportPosition)info.GetValue("TargetPosition", typeof(Co460.TransportPosition));
			_cleanOutNeeded = (bool)info.GetValue("CleanOutNeeded", typeof(bool));
		}

		// private static methods #############################

		private static string ConvertErrorNumberToString(Co460TransportErrorCode error) {
			// The code is printed as two hex digits of its byte value plus its enum name. For
			// example, a code with numeric value 10 gives "Co460TransportErrorCode 0x0A -
			// '<name>'". An undefined value prints its number as the name.
			return string.Format(CultureInfo.InvariantCulture, "Co460TransportErrorCode 0x{0:X2} - '{1}'", (Byte)error, error.ToString());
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
			// Own fields are written first, then the base class adds its own entries.
			if (info == null) {
				throw new ArgumentNullException("info");
			}
			// copy to serialize data (set-mode)
			info.AddValue("TransportErrorCode", _transportErrorCode);
			info.AddValue("SourcePosition", _sourcePos);
			info.AddValue("TargetPosition", _targetPos);
			info.AddValue("CleanOutNeeded", _cleanOutNeeded);
			// delegate to base class
			base.GetObjectData(info, context);
		}

		#endregion ISerializable Members ##############################

		/// <summary>
		/// Get the CoderTransport error code from device
		/// </summary>
		public Co460TransportErrorCode TransportErrorCode {
			get {
				return _transportErrorCode;
			}
		}

		/// <summary>
		/// Get the source transport device position of transport move
		/// </summary>
		public Co460.TransportPosition SourcePosition {
			get { return _sourcePos; }
		}

		/// <summary>
		/// Get the target transport device position of transport move
		/// </summary>
		public Co460.TransportPosition TargetPosition {
			get { return _targetPos; }
		}

		/// <summary>Specifies if the error condition can be fixed by output tray emptying</summary>
		public bool CleanOutNeeded {
			get { return _cleanOutNeeded; }
			set { _cleanOutNeeded = value; }
		}
	}
}
