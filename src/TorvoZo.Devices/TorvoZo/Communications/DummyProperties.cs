using System;

namespace TorvoZo.Communications
{
	/// <summary>
	/// Describes the underlying properties of <see cref="DummyCommunication"/> communication.
	/// </summary>
	public class DummyProperties : Properties {
		/// <summary>
		/// Internal member variable.
		/// </summary>
		private string _identification = String.Empty;
		/// <summary>
		/// Standard constructor.
		/// </summary>
		public DummyProperties() {
		}
		/// <summary>
		/// Constructor to create instance with some specific values.
		/// </summary>
		/// <param name="identification">Identification string: COM1, /dev/usb/lp0, ...</param>
		/// <exception cref="System.ArgumentNullException"><c>identification</c> is null or String.Empty.</exception>
		public DummyProperties(string identification) 
		{
			// Empty is refused here and in the setter. Only the parameterless constructor leaves
			// the value empty.
			if (String.IsNullOrEmpty(identification)) 
			{
				throw new ArgumentNullException("identification");
			}

			_identification = identification;
		}
		/// <summary>
		/// Identification string as COM1, /dev/usb/lp0, ...
		/// </summary>
		/// <exception cref="System.ArgumentNullException"><c>value</c> is null or empty string.</exception>
		public string Identification 
		{
			get 
			{
				return _identification;
			}
			set 
			{
				if (String.IsNullOrEmpty(value)) 
				{
					throw new ArgumentNullException("value");
				}
				_identification = value;
			}
		}
		/// <summary>
		/// Implements string representation of communication properties.
		/// </summary>
		/// <returns>A string.</returns>
		public override string ToString() 
		{
			// E.g. "DummyProperties/identification=COM1".
			return "DummyProperties/identification=" + _identification;
		}
		/// <summary>
		/// See <see cref="Properties.Dispose(bool)"/> for details.
		/// </summary>
		/// <param name="disposing">True when called from Dispose; otherwise false.</param>
		protected override void Dispose(bool disposing) {
			// There is nothing of its own to release, so disposal goes straight to base.
			base.Dispose(disposing);
		}
	}
}
