using System;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Defines the data type for incidents.
	/// </summary>
	[Serializable]
	public abstract class Incident
	{
		private int _code;
		private string _info = String.Empty;

		/// <exclude />
		private Incident() { }

		/// <summary>
		/// Creates a new instance of an incident.
		/// </summary>
		protected Incident(int code, string info)
		{
			_code = code;
			// Info is stored as given and may be null.
			_info = info;
		}

		/// <summary>
		/// Gets the code of this incident.
		/// </summary>
		public int Code
		{
			get { return _code; }
		}

		/// <summary>
		/// Gets an extra information to this incident.
		/// </summary>
		public virtual string Info
		{
			get { return _info; }
		}

		/// <summary>
		/// Gets the corrsponding message to the <see cref="Incident.Code"/>.
		/// </summary>
		public virtual string Message
		{
			// Only the type name and code appear here, never Info.
			get { return String.Format("Incident of type {0} with code {1}", GetType().Name, _code); }
		}

		/// <exclude/>
		public override bool Equals(object obj)
		{
			if(obj == null)
			{
				return false;
			}

			// Exact runtime types are compared, so a warning and a fault with the same code are
			// never equal, and equality stays symmetric between subclasses.
			if(GetType() != obj.GetType())
			{
				return false;
			}

			// Info is deliberately left out, so two incidents of the same type and code are equal
			// even when their extra text differs. The cast cannot fail because the runtime types
			// matched above.
			return _code == ((Incident)obj)._code;
		}

		/// <exclude/>
		public override int GetHashCode()
		{
			// Uses the same type and code as Equals, so equal incidents always hash alike.
			return GetType().GetHashCode()^_code;
		}

		/// <exclude/>
		public override string ToString()
		{
			return String.Format("Incident type={0}; code={1}; comment={2}", GetType().FullName, _code, _info);
		}

		/// <exclude/>
		public static bool operator==(Incident incident1, Incident incident2)
		{
			// Object.Equals returns true for two nulls and false for one null before calling the
			// virtual Equals.
			return Object.Equals(incident1, incident2);
		}

		/// <exclude/>
		public static bool operator!=(Incident incident1, Incident incident2)
		{
			return !Object.Equals(incident1, incident2);
		}
	}

	/// <summary>
	/// Base class for warnings.
	/// </summary>
	[Serializable]
	public abstract class Warning : Incident
	{
		/// <summary>
		/// Creates a new instance of a warnig.
		/// </summary>
		protected Warning(int code, string info) : base(code, info) { }
	}

	/// <summary>
	/// Defines the incidents of the Printer Driver.
	/// </summary>
	public class EvolisPrinterWarning : Warning
	{
		// Creates the message for certain incident code.
		private static string CreateMessage(EvolisPrinterWarningCode code)
		{
			// The enum's ToString gives the member name, or the bare number for a value with no
			// named member.
			return "Warning on 'Evolis Printer': " + code.ToString();
		}

		/// <summary>
		/// Creates a new warning with a message derived from the code.
		/// </summary>
		public EvolisPrinterWarning(EvolisPrinterWarningCode code) : base((int)code, CreateMessage(code)) { }

		/// <summary>
		/// Creates a new warning with the given extra information.
		/// </summary>
		public EvolisPrinterWarning(EvolisPrinterWarningCode code, string info) : base((int)code, info) { }

		/// <summary>
		/// Gets the warning code.
		/// </summary>
		public EvolisPrinterWarningCode WarningCode { get { return (EvolisPrinterWarningCode)Code; } }
	}

	/// <summary>
	/// Base class for faults.
	/// </summary>
	[Serializable]
	public abstract class Fault : Incident
	{
		/// <summary>
		/// Creates a new instance of a fault.
		/// </summary>
		protected Fault(int code, string info) : base(code, info) { }
	}

	/// <summary>
	/// Defines the faults of the Printer Driver.
	/// </summary>
	public class EvolisPrinterFault : Fault
	{
		// Creates the message for certain incident code.
		private static string CreateMessage(EvolisPrinterFaultCode code)
		{
			return "Fault on 'Evolis Printer': " + code.ToString();
		}

		/// <summary>
		/// Creates a new fault with a message derived from the code.
		/// </summary>
		public EvolisPrinterFault(EvolisPrinterFaultCode code) : base((int)code, CreateMessage(code)) { }

		/// <summary>
		/// Creates a new fault with the given extra information.
		/// </summary>
		public EvolisPrinterFault(EvolisPrinterFaultCode code, string info) : base((int)code, info) { }

		/// <summary>
		/// Gets the fault code.
		/// </summary>
		public EvolisPrinterFaultCode FaultCode { get { return (EvolisPrinterFaultCode)Code; } }
	}
}
