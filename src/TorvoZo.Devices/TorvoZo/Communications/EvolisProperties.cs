using System;


namespace TorvoZo.Communications {

    
    public class EvolisProperties : Properties {

        /// <summary>Initializes a new instance of the EvolisProperties class. </summary>
        public EvolisProperties() {
        }

        /// <summary>Initializes a new instance of the EvolisProperties class with the specified printer name. </summary>
        public EvolisProperties(string printerName) {
            this._printerName = printerName;
        }


        /// <summary>
        /// "(auto)" is the default. ToString treats it, in any letter case, as meaning any Evolis
        /// printer.
        /// </summary>
        private string _printerName = "(auto)";

        /// <summary>Gets or sets a printer name. </summary>
        /// <value>The printer name (default: (auto)). </value>
        /// <exception cref="ArgumentNullException">thrown when attempting to set a null reference. </exception>
        public string PrinterName {
            get { return _printerName; }
            set {
                // Empty strings are rejected too, although the exception reported is
                // ArgumentNullException.
                if (string.IsNullOrEmpty(value)) {
                    throw new ArgumentNullException("value");
                }
                _printerName = value;
            }
        }


        public override string ToString() {
            // This must use the same "(auto)" text and case-insensitive comparison as the default
            // value.
            if (_printerName.Equals("(auto)", StringComparison.OrdinalIgnoreCase)) {
                return "EvolisPrinterProperties/printer-name=(any evolis)";
            }
            else {
                return "EvolisPrinterProperties/printer-name=" + _printerName;
            }
        }

        /// <summary>Releases the unmanaged resources used by an instance of the Properties class and optionally releases the managed resources. </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources. </param>
        protected override void Dispose(bool disposing) {
            base.Dispose(disposing);
        }

    }

}
