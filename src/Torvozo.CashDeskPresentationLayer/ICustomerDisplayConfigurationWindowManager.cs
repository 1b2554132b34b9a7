using System.Windows.Forms;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the customer display configuration window manager</summary>
    public interface ICustomerDisplayConfigurationWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets a value indicating whether or not the customer display is available</summary>
        bool CustomerDisplayEnabled { get; set; }

        /// <summary>gets or sets available display types</summary>
        OneToOneRelationStruct[] AvailableDisplayTypes { get; set; }

        /// <summary>gets or sets a display type</summary>
        OneToOneRelationStruct DisplayType { get; set; }

        /// <summary>gets or sets available communication channels</summary>
        OneToOneRelationStruct[] AvailableCommunicationChannels { get; set; }

        /// <summary>gets or sets a communication channel</summary>
        OneToOneRelationStruct CommunicationChannel { get; set; }

        /// <summary>gets or sets the first line of the message to display after the transaction is finished</summary>
        string EndTransactionMessageLine1 { get; set; }

        /// <summary>gets or sets the second line of the message to display after the transaction is finished</summary>
        string EndTransactionMessageLine2 { get; set; }

        /// <summary>gets or sets the duration in seconds during which the message is displayed after the transaction is finished</summary>
        int DisplayTimeEndTransactionMessage { get; set; }

        /// <summary>Determines if the detail information of the customer display are valid.</summary>
        /// <returns>A enum value describing the validity of the configuration.</returns>
        CustomerDisplayConfigurationValidityEnum IsCustomerDisplayConfigurationValid();
    }
}
