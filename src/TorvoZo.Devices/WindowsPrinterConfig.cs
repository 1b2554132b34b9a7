using System;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
    // ==============================================================================================
    #region >>>>> class WindowsPrinterConfig <<<<<<

	/// <summary>
	/// Represents configuration of a windows printer.
	/// </summary>
	[Serializable]
	public class WindowsPrinterConfig : DeviceConfig
	{
        #region >>>>>> private fields <<<<<<<<<<

        /// <summary>
        /// Reference to printer name.
        /// </summary>
        private string _printerName = "Default";

        /// <summary>
        /// Reference to printer protocol type / ski370 equivalent type.
        /// </summary>
        private string _ski370EquivalentType = "WindowsPrinter";

        /// <summary>
        /// Whether to print a border on the ticket or not, by default borders will be printed.
        /// </summary>
        private bool _printTicketBorder = true;

        /// <summary>
        /// A value indicating whether to show the printer dialog.
        /// </summary>
        private bool _showPrinterDialog;

        /// <summary>
        /// A value indicating whether to show the preview dialog during printing.
        /// </summary>
        private bool _showPrintPreviewDialog = true;

        /// <summary>
        /// A reference to the print preview dialo caption.
        /// </summary>
        private string _printPreviewDialogCaption = String.Empty;

        /// <summary>
        /// A reference to the print preview dialog size.
        /// </summary>
        private Size _printPreviewDialogSize = new Size(410, 640);

        /// <summary>
        /// A reference to the resolution limit. 600 is the default.
        /// </summary>
        private int _resolutionLimit = 600;

        #endregion

		#region >>>>>> constructors / destructor <<<<<<<<<<<

        /// <summary>
        /// Instantiates the configuration with default name.
        /// </summary>
        public WindowsPrinterConfig()
            : base("Windows Printer")
        {
            // Field initializers run before this body, so the collection is built from the
            // defaults "Default" and "WindowsPrinter". All three constructors do the same.
            this.CommConfigs = CreateCommConfigCollection(_printerName, _ski370EquivalentType);
        }

        /// <summary>
        /// Instantiates the configuration with specified name.
        /// </summary>
        /// <param name="name">Appropriate name.</param>
        public WindowsPrinterConfig(string name)
            : base(name)
        {
            this.CommConfigs = CreateCommConfigCollection(_printerName, _ski370EquivalentType);
        }

        /// <summary>
        /// Instantiates the configuration with specified name and description.
        /// </summary>
        /// <param name="name">Appropriate name.</param>
        /// <param name="description">Appropriate description.</param>
        public WindowsPrinterConfig(string name, string description)
            : base(name, description)
        {
            this.CommConfigs = CreateCommConfigCollection(_printerName, _ski370EquivalentType);
        }

        #endregion

        #region >>>>> communication confgis collection <<<<<<<<<<

        /// <summary>
        /// Creates the default <see cref="CommunicationConfigCollection"/>.
        /// </summary>
        /// <returns>A new <see cref="CommunicationConfigCollection"/> instance.</returns>
        static private CommunicationConfigCollection CreateCommConfigCollection(
            string printerName, string ski370EquivalentType)
        {
            // The collection always holds exactly one WindowsPrinterCommunicationConfig, built
            // from the current printer name and equivalent type. It is replaced as a whole, so
            // anything else put into CommConfigs is lost on the next rebuild.
            return new CommunicationConfigCollection { 
                new WindowsPrinterCommunicationConfig(printerName, ski370EquivalentType)
            };
        }

        #endregion 

        #region >>>>>> properties <<<<<<<<<<<<

        /// <summary>
        /// Gets or sets a value indicating the printer name. It can be a physical or a logical name.
        /// </summary>
		public string PrinterName
		{
			get { return _printerName; }
			set
            {
                // Both null and empty names are rejected with ArgumentNullException. The field is
                // set before the rebuild so that the new collection carries the new name.
                if (String.IsNullOrEmpty(value)) throw new ArgumentNullException("value");
                _printerName = value;
                this.CommConfigs = CreateCommConfigCollection(_printerName, _ski370EquivalentType);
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
                // Null or empty input is rejected with ArgumentException. On rejection both the
                // field and CommConfigs keep their old values.
                if (String.IsNullOrEmpty(value)) throw new ArgumentException("value");
                _ski370EquivalentType = value;
                this.CommConfigs = CreateCommConfigCollection(_printerName, _ski370EquivalentType);
            }
		}

        /// <summary>
        /// Gets or sets whether a border should printed on the ticket (normaly not - wasted space...). 
        /// </summary>
		public bool PrintTicketBorder
		{
			get { return _printTicketBorder; }
			set { _printTicketBorder = value; }
		}

        /// <summary>
        /// Gets or sets a value indicating whether to show the printer dialog.
        /// </summary>
        public bool ShowPrinterDialog
        {
            get { return _showPrinterDialog; }
            set { _showPrinterDialog = value; }
        }

        /// <summary>
        /// A value indicating whether to show the preview dialog during printing.
        /// </summary>
        public bool ShowPrintPreviewDialog
        {
            get { return _showPrintPreviewDialog; }
            set { _showPrintPreviewDialog = value; }
        }

        /// <summary>
        /// A reference to the print preview dialo caption.
        /// </summary>
        public string PrintPreviewDialogCaption
        {
            get { return _printPreviewDialogCaption; }
            set 
            {
                // Only null is rejected; an empty caption is allowed and is the default.
                if (value == null) throw new ArgumentNullException("value");
                _printPreviewDialogCaption = value;
            }
        }

        /// <summary>
        /// A reference to the print preview dialog size.
        /// </summary>
        public Size PrintPreviewDialogSize
        {
            get { return _printPreviewDialogSize; }
            set { _printPreviewDialogSize = value; }
        }

        /// <summary>
        /// A value indicating the upper resolution limit.
        /// </summary>
        public int PrintResolutionUpperLimit
        {
            get { return _resolutionLimit; }
            set
            {
                // Zero and negative limits are rejected, while any positive value, even 1, is
                // accepted.
                if (value <= 0) throw new ArgumentException("PrintResolutionUpperLimit");
                _resolutionLimit = value;
            }
        }

        #endregion
    }
    #endregion
}
