using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the data carrier application window manager</summary>
    public interface IDataCarrierApplicationWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets a minimal start date</summary>
        DateTime MinStartDate { get; set; }

        /// <summary>gets or sets a maximal start date</summary>
        DateTime MaxStartDate { get; set; }

        /// <summary>gets or sets a start date</summary>
        DateTime StartDate { get; set; }

        /// <summary>gets or sets a minimal end date</summary>
        DateTime MinEndDate { get; set; }

        /// <summary>gets or sets a maximal end date</summary>
        DateTime MaxEndDate { get; set; }

        /// <summary>gets or sets an end date</summary>
        DateTime EndDate { get; set; }

        /// <summary>gets or sets a message</summary>
        string Message { get; set; }
        
        /// <summary>gets or sets available messages</summary>
        OneToOneRelationStruct[] Messages { get; set; }

        /// <summary>gets or sets a selected message</summary>
        OneToOneRelationStruct SelectedMessage { get; set; }

        /// <summary>gets or sets a value indicating whether or not a value outside the list is allowed</summary>
        bool ValueOutSideListAllowed { get; set; }

        /// <summary>gets or sets a maximal allowed length</summary>
        int MaxLength { get; set; }

        /// <summary>gets or sets a minimal requered length</summary>
        int MinLength { get; set; }
    }
}
