using System;
using TorvoZo.Diagnostics;

namespace TorvoZo.Communications
{
    // ==============================================================================================
    #region >>>>> class WindowsPrinterProperties <<<<<<

	/// <summary>
	/// Implements <see cref="TorvoZo.Communications.Properties"/> for the <b>Windows Thermal Printer</b>. 
	/// </summary>
    public class WindowsPrinterProperties : Properties
    {
        #region >>>>>> private fields <<<<<<<<

        /// <summary>
        /// Reference to printer name.
        /// </summary>
        private string _printerName = "Default";

        /// <summary>
        /// Reference to printer protocol type / ski370 equivalent type.
        /// </summary>
        private string _ski370EquivalentType = "CO460";

        #endregion

		#region >>>>>> constructors / destructor <<<<<<<<<<<

        /// <summary>
        /// Instantiate properties.
        /// </summary>
        public WindowsPrinterProperties()
        { }

		/// <summary>
		/// Instatiates WinPrinter properties with needed printer name. You can use 
		/// the Ski370EquivalentType property to set an appropiriate thermal printer type which should be emulated.
		/// </summary>
		/// <param name="printerName">Printer name to use.</param>
		public WindowsPrinterProperties(string printerName)
		{
            // The parameterless constructor keeps "Default" and "CO460". This constructor rejects
            // null or empty with ArgumentNullException, while the setter rejects the same input
            // with ArgumentException.
            if (String.IsNullOrEmpty(printerName)) throw new ArgumentNullException("printerName"); 
			_printerName = printerName;
		}

        #endregion
        
        #region >>>>>> properties <<<<<<<<<<<<

        /// <summary>
		/// Gets or sets name of the printer to use.
		/// </summary>
		public string PrinterName 
		{
			get { return _printerName; }
            set { 
                if (String.IsNullOrEmpty(value)) throw new ArgumentException("value");
                _printerName = value;
            }
		}

        /// <summary>
		/// Gets or sets which SKI37 themal printer type should be emulated.
		/// </summary>
		public string Ski370EquivalentType
		{
			get { return _ski370EquivalentType; }
			set
            {
                if (String.IsNullOrEmpty(value)) throw new ArgumentException("value");
                _ski370EquivalentType = value;
            }
		}

        #endregion

        #region >>>>> public methods <<<<<<<<<

        /// <summary>
        /// Return a printable string representation of this object.
        /// </summary>
        /// <returns>A string describing the object.</returns>
        public override string ToString()
        {
            // With the defaults this yields
            // "WindowsPrinterProperties/printer-name=Default/ski370-equivalent-type=CO460".
            // WindowsPrinterCommunication.ToString returns this same text.
            return "WindowsPrinterProperties" +
                "/printer-name=" + _printerName +
                "/ski370-equivalent-type=" + _ski370EquivalentType;
        }
        
        #endregion

        #region >>>>> dispose methods <<<<<<<<

        /// <summary>
        /// Called by <see cref="Dispose()"/> to release ressources.
        /// </summary>
        /// <param name="disposing">false if no unmanaged and managed ressources should be released.</param>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        #endregion
    }
    #endregion
}
