using System.Drawing;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the issuing configuration window manager</summary>
    public interface IIssuingConfigurationWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets a value indicating whether or not the printer has its own connection</summary>
        bool UseLocalPrinter { get; set; }
        
        /// <summary>gets or sets available printer types</summary>
        OneToOneRelationStruct[] AvailablePrinterTypes { get; set; }

        /// <summary>gets or sets a printer type</summary>
        OneToOneRelationStruct PrinterType { get; set; }

        /// <summary>gets or sets the printer type image</summary>
        Image PrinterTypeImage { get; set; }
        
        /// <summary>gets or sets available printer ports</summary>
        OneToOneRelationStruct[] AvailablePrinterPorts { get; set; }

        /// <summary>gets or sets a printer port</summary>
        OneToOneRelationStruct PrinterPort { get; set; }

        /// <summary>gets or sets the printer server</summary>
        string PrinterServer { get; set; }

        /// <summary>gets or sets available chips</summary>
        OneToOneRelationStruct[] AvailableChips { get; set; }

        /// <summary>gets or sets keycard print intensity in % range [0, 100]</summary>
        int KeycardPrintIntensity { get; set; }

        /// <summary>gets or sets keycard erase intensity in % range [0, 100]</summary>
        int KeycardEraseIntensity { get; set; }
        
        /// <summary>gets or sets barcode print intensity in % range [0, 100]</summary>
        int BarcodePrintIntensity { get; set; }

        /// <summary>gets or sets a value indicating whether or not to use tickets with soft eject</summary>
        bool TicketSoftEject { get; set; }

        /// <summary>gets or sets a value indicating whether or not to read only serial number</summary>
        bool ReadSerialNumberOnly { get; set; }

        /// <summary>gets or sets a value indicating whether or not to erase imprint before issuing</summary>
        bool EraseImprintBeforeIssuing { get; set; }

        /// <summary>gets or sets a value indicating for batch print cut</summary>
        BatchPrintCutEnum BatchPrintCut { get; set; }

        /// <summary>gets or sets a value indicating whether or not barcode infrared is read</summary>
        bool BarcodeInfraredRead { get; set; }

        /// <summary>gets or sets a value indicating whether or not the printed bar code will be verified</summary>
        bool BarcodeVerification { get; set; }

        /// <summary>gets or sets available ticket media types</summary>
        OneToOneRelationStruct[] AvailableTicketMediaTypes { get; set; }

        /// <summary>gets or sets available feed positions</summary>
        OneToOneRelationStruct[] AvailableFeedPositions { get; set; }

        /// <summary>gets or sets the feed position for keycards</summary>
        OneToOneRelationStruct FeedPositionsForKeycards { get; set; }

        /// <summary>gets or sets the feed position for barcodes</summary>
        OneToOneRelationStruct FeedPositionsForBarcodes { get; set; }

        /// <summary>gets or sets available issuing medias</summary>
        OneToOneRelationStruct[] AvailableIssuingMedias { get; set; }

        /// <summary>gets or sets issuing media trays and their media</summary>
        IssuingMediaConfiguration[] IssuingMediaTrayConfigurations { get; set; }

        /// <summary>gets or sets a enum value of a control which should be focued on</summary>
        Controls4IssuingConfigurationWindowEnum FocusedControl { get; set; }

        /// <summary>gets or sets the print media storages</summary>
        IssuingMediaPrintConfiguration[] IssuingPrintMedias { get; set; }

        /// <summary>Determines if the issuing configuration is valid. For this method all printer configurations will be checked.</summary>
        /// <returns>A enum value describing the validity of the check.</returns>
        IssuingConfigurationValidityEnum IsIssuingConfigurationValid();
    }
}
