using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// class that contains issuing media configuration information
    /// </summary>
    public class IssuingMediaConfiguration
    {
        /// <summary>
        /// stores the issuing media object
        /// </summary>
        public OneToOneRelationStruct IssuingMedia { get; set; }

        /// <summary>
        /// stores the feed position object
        /// </summary>
        public OneToOneRelationStruct FeedPositions { get; set; }
    }

    /// <summary>
    /// class that contains issuing media print configuration information
    /// </summary>
    public class IssuingMediaPrintConfiguration
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="IssuingMediaPrintConfiguration"/> class.
        /// </summary>
        public IssuingMediaPrintConfiguration()
        {
            // Both intensities default to 100, the middle of the dialog's 50 to 150 slider range,
            // so a new configuration opens the sliders at their center.
            PrintIntensity = 100;
            EraseIntensity = 100;
        }

        /// <summary>
        /// stores the issuing media object
        /// </summary>
        public OneToOneRelationStruct IssuingMedia { get; set; }

        /// <summary>
        /// stores the Print Intensity value
        /// </summary>
        public int PrintIntensity { get; set; }

        /// <summary>
        /// stroes the Erase Intensity value
        /// </summary>
        public int EraseIntensity { get; set; }
    }
}
