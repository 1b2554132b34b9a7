using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Globalization;

namespace TorvoZo.Devices
{
	/// <summary>Exception for errors in BLL4 communication.</summary>
	[Serializable()]
	public class Bll4DeviceException : DeviceException
	{
		#region construction

		/// <summary>Converts a Bll4 error number into a message string.</summary>
		/// <param name="error">Bll4 error number.</param>
		private static string ConvertErrorNumberToString(Bll4ErrorCode error) 
			{
			// The byte cast keeps only the low eight bits and X2 pads to two hex digits, so a code
			// with value 5 reads "Bll4ErrorCode 0x05 - '<enum name>'".
			return String.Format(CultureInfo.InvariantCulture, "Bll4ErrorCode 0x{0:X2} - '{1}'", (byte) error, error.ToString());
			}

		/// <summary>Construction zero.</summary>
		public Bll4DeviceException () {}
		/// <summary>Construction one with setting of message string.</summary>
		/// <param name="message">Exception message for GetMessage().</param>
		public Bll4DeviceException (String message) :
			base(message) {}
		/// <summary>Construction two with setting of all instance variables.</summary>
		/// <param name="message">Exception message for GetMessage().</param>
		/// <param name="innerException">Inner Exception.</param>
		public Bll4DeviceException (
			String   message,
			Exception innerException) :
			base (message, innerException) {}
		/// <summary>Construction one with setting of Bll4 error number.</summary>
		/// <param name="errorCode">Bll4 error number.</param>
		public Bll4DeviceException(Bll4ErrorCode errorCode) :
			base(ConvertErrorNumberToString(errorCode), (Exception) null)
			{
			_bll4ErrorCode = errorCode;
			}
		/// <summary>Construction one with setting of Bll4 error number.</summary>
		/// <param name="errorCode">Bll4 error number.</param>
		/// <param name="innerExc">Inner Exception.</param>
		public Bll4DeviceException(Bll4ErrorCode errorCode, Exception innerExc) :
			base(ConvertErrorNumberToString(errorCode), innerExc)
			{
			_bll4ErrorCode = errorCode;
			}

		/// <summary>Constructor used by .NET Remoting to deserialize this exception.</summary>
		protected Bll4DeviceException (
			SerializationInfo info,
			StreamingContext context ) : base(info, context)
			{
			if (info == null)
				{
				throw new ArgumentNullException("info");
				}
			// The key must match the one written in GetObjectData, otherwise deserialization fails
			// with a SerializationException.
			_bll4ErrorCode = (Bll4ErrorCode)info.GetValue("Bll4ErrorCode", typeof(Bll4ErrorCode));
			}

		#endregion construction

		#region properties
		/// <summary>Bll4 error number.</summary>
		public Bll4ErrorCode Bll4ErrorCode
			{
			get { return _bll4ErrorCode; }
			}
		#endregion properties

		#region overrides
		/// <summary> Sets the System.Runtime.Serialization.SerializationInfo with information about the exception.<p></p>This member overrides System.Exception.GetObjectData.</summary>
		/// <param name="info">The System.Runtime.Serialization.SerializationInfo that holds the serialized object data about the exception being thrown.</param>
		/// <param name="context">The System.Runtime.Serialization.StreamingContext that contains contextual information about the source or destination.</param>
		[SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter=true)]
		public override void GetObjectData (
			SerializationInfo info,
			StreamingContext context)
			{
			if (info == null)
				{
				throw new ArgumentNullException("info");
				}
			// Written under the same key the deserialization constructor reads; rename both
			// together or old streams stop loading.
			info.AddValue("Bll4ErrorCode", _bll4ErrorCode);
			base.GetObjectData(info, context);
			}
		#endregion overrides

		#region fields
		/// <summary>
		/// Stays NoError for the constructors that take only a message, so callers cannot tell
		/// those apart from a real success code.
		/// </summary>
		private Bll4ErrorCode _bll4ErrorCode = Bll4ErrorCode.NoError;
		#endregion fields
		}
	}
