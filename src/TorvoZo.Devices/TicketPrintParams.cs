using System;
using System.Text;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Specifies parameters for the printing of ticket cards and the eventual subsequent ejecting.
	/// </summary>
	/// <remarks>
	/// The <see cref="TicketPrintResult"/> type is used to specify the result of the print operation together with its parameters.
	/// The <see cref="TicketData.ProductionTag"/> property can be used to specify additional custom production parameters.
	/// </remarks>
	[Serializable]
	public class TicketPrintParams : ProductionParamsBase
	{
		private bool _eject;
		/// <summary>
		/// Null intensity or pressure means the configured value is used. The default action prints
		/// everything.
		/// </summary>
		private float? _printIntensity = null;
		private int? _pressure = null;
		private TicketPrintAction _printAction = TicketPrintAction.All;


		/// <summary>
		/// Initializes the class.
		/// </summary>
		public TicketPrintParams ()
		{
		}

		/// <summary>
		/// Initializes the class and sets the <see cref="Eject"/> property.
		/// </summary>
		public TicketPrintParams (bool eject)
		{
			// Intensity and pressure stay null (configured), and the action stays All.
			_eject = eject;
		}

		/// <summary>
		/// Initializes the class and sets the <see cref="PrintIntensity"/> property.
		/// </summary>
		public TicketPrintParams (int printIntensity)
		{
			// The int widens implicitly to float. Eject stays false and the action stays All.
			_printIntensity = printIntensity;
		}

		/// <summary>
		/// Gets or sets the print intensity.
		/// </summary>
		/// <remarks>
		/// A <c>null</c> value uses the configured intensity.
		/// </remarks>
		/// <exception cref="ArgumentException">If value is less than 0.</exception>
		public float? PrintIntensity
		{
			get
			{
				return _printIntensity;
			}
			set
			{
				// Comparing null with 0 gives false, so assigning null always passes and restores
				// the configured value. Zero is accepted.
				if (value < 0 && value != null)
				{
					throw new ArgumentException ("The print intensity value must not be less than 0", "value");
				}
				_printIntensity = value;
			}
		}

		/// <summary>
		/// Gets or sets the print head pressure.
		/// </summary>
		/// <exception cref="ArgumentException">If value is less than 0.</exception>
		public int? PrintHeadPressure
		{
			get
			{
				return _pressure;
			}
			set
			{
				// Same rule as intensity: null reverts to the configured pressure, zero is
				// allowed, and only negatives throw.
				if (value < 0 && value != null)
				{
					throw new ArgumentException ("The print head pressure value must not be less than 0", "value");
				}
				_pressure = value;
			}
		}

		/// <summary>
		/// Gets or sets the print action to perform.
		/// </summary>
		public TicketPrintAction PrintAction
		{
			get
			{
				return _printAction;
			}
			set
			{
				_printAction = value;
			}
		}

		/// <summary>
		/// Gets or sets whether the ticket is ejected after the operation.
		/// </summary>
		public bool Eject
		{
			get
			{
				return _eject;
			}
			set
			{
				_eject = value;
			}
		}

		/// <summary>
		/// Returns a <see cref="String"/> that represents the current <see cref="Object"/>.
		/// </summary>
		/// <returns>A <see cref="String"/> that represents the current <see cref="Object"/>.</returns>
		public override string ToString ()
		{
			// Example with defaults: "TicketPrintParams {Action=All, Intensity=(as configured),
			// Pressure=(as configured), Eject=False} ", including the trailing space.
			StringBuilder builder = new StringBuilder ();
			builder.Append ("TicketPrintParams {");
			builder.Append ("Action=");
			builder.Append (_printAction.ToString ());
			builder.Append (", Intensity=");
			if (_printIntensity.HasValue)
			{
				// Float formatting follows the current culture, so 1.5 may appear as "1,5".
				builder.Append (_printIntensity.ToString());
			}
			else
			{
				builder.Append ("(as configured)");
			}
			builder.Append (", Pressure=");
			if (_pressure.HasValue)
			{
				builder.Append (_pressure.ToString());
			}
			else
			{
				builder.Append ("(as configured)");
			}
			builder.Append (", Eject=");
			builder.Append (_eject.ToString());
			builder.Append ("} ");
			return builder.ToString ();
		}

	}

	/// <summary>
	/// Specifies parameters for the printing of test cards.
	/// </summary>
	[Serializable]
	public class TicketTestCardParams : TicketPrintParams
	{
		/// <summary>
		/// Both stay null unless set. Nothing here stops a caller from setting both a pattern and a
		/// number.
		/// </summary>
		private TestCardPattern? _pattern = null;
		private int? _patternNumber = null;

		/// <summary>
		/// Gets or sets the test card pattern to be printed on a test card.
		/// </summary>
		/// <remarks>
		/// If test card mode is not activated the <see cref="TicketPrintResult.Status"/> returned in the <see cref="TicketPrintResult"/> class  will indicate a warning.
		/// </remarks>
		/// <seealso cref="TorvoZo.Devices.TicketPrintResult"/>
		public TestCardPattern? TestPattern
		{
			get
			{
				return _pattern;
			}
			set
			{
				_pattern = value;
			}
		}

		/// <summary>
		/// Gets or sets the test card number to be printed on a test card.
		/// </summary>
		/// <remarks>
		/// If test card mode is not activated the <see cref="TicketPrintResult.Status"/> returned in the <see cref="TicketPrintResult"/> class  will indicate a warning.
		/// </remarks>
		/// <seealso cref="TorvoZo.Devices.TicketPrintResult"/>
		public int? TestPatternNumber
		{
			get
			{
				return _patternNumber;
			}
			set
			{
				_patternNumber = value;
			}
		}

		/// <summary>
		/// Initializes the class without specifying a pattern or pattern number.
		/// </summary>
		public TicketTestCardParams ()
		{
		}

		/// <summary>
		/// Initializes the class to specify a pattern to be printed on a test card.
		/// </summary>
		/// <seealso cref="TorvoZo.Devices.TestCardPattern"/>
		public TicketTestCardParams (TestCardPattern pattern)
		{
			// The pattern number stays null.
			_pattern = pattern;
		}

		/// <summary>
		/// Initializes the class to specify a pattern number to be printed on a test card.
		/// </summary>
		/// <seealso cref="TorvoZo.Devices.TicketPrintResult"/>
		public TicketTestCardParams (int patternNumber)
		{
			// The pattern stays null.
			_patternNumber = patternNumber;
		}

		/// <summary>
		/// Returns a <see cref="String"/> that represents the current <see cref="Object"/>.
		/// </summary>
		/// <returns>A <see cref="String"/> that represents the current <see cref="Object"/>.</returns>
		public override string ToString ()
		{
			// Unlike the base version, Action and Eject are not written. Unset test values print
			// as "null", while unset intensity and pressure print as "(as configured)".
			StringBuilder builder = new StringBuilder ();
			builder.Append ("TicketTestCardParams {");
			builder.Append ("Pattern=");
			if (TestPattern != null)
			{
				builder.Append (_pattern.ToString ());
			}
			else
			{
				builder.Append ("null");
			}
			builder.Append (", PatternNumber=");
			if (TestPatternNumber != null)
			{
				builder.Append (_patternNumber.ToString ());
			}
			else
			{
				builder.Append ("null");
			}
			builder.Append (", Intensity=");
			if (PrintIntensity != null)
			{
				builder.Append (PrintIntensity.ToString ());
			}
			else
			{
				builder.Append ("(as configured)");
			}
			builder.Append (", Pressure=");
			if (PrintHeadPressure != null)
			{
				builder.Append (PrintHeadPressure.ToString ());
			}
			else
			{
				builder.Append ("(as configured)");
			}
			builder.Append ("} ");
			return builder.ToString ();
		}
	}
}
