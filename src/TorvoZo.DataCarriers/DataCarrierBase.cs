using System;
using System.Diagnostics.CodeAnalysis;

namespace TorvoZo.DataCarriers
{
    /// <summary>
    /// Type of Barcode.
    /// </summary>
    public enum BarcodeDirection : int
    {
        /// <summary>
        /// Position of barcode is not known
        /// </summary>
        Unknown = 0,
        /// <summary>
        /// Position of barcode is left to right
        /// </summary>
        LeftToRight = 1,
        /// <summary>
        /// Position of barcode is top to bottom
        /// </summary>
        TopToBottom,
        /// <summary>
        /// Position of barcode is right to left
        /// </summary>
        RightToLeft,
        /// <summary>
        /// Position of barcode is bottom to top
        /// </summary>
        BottomToTop
    }

    /// <summary>
    /// Flags which enumerating device read/write positions related to a data carrier.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1027:MarkEnumsWithFlags")]
    public enum DataCarrierReadWritePosition : int
    {
        /// <summary>
        /// No read/write position specified
        /// </summary>
        None = 0x00,
        /// <summary>
        /// Device has an internal antenna
        /// </summary>
        InternalAntenna = 0x01,
        /// <summary>
        /// Device has an external antenna
        /// </summary>
        ExternalAntenna = 0x02,
        /// <summary>
        /// Device has an barcode reader
        /// </summary>
        BarcodeScanner = 0x04,
        /// <summary>
        /// Device has an magnet reader
        /// </summary>
        MagnetReader = 0x08
    }

    /// <summary>
    /// Enumeration of layers action
    /// </summary>
    public enum LayerAction
    {
        ///<summary>
        ///Undefined layer action flag.
        ///</summary>
        Unspecified = 0x00,

        ///<summary>
        ///Layer specific action that should create a new layer on a medium.
        ///</summary>
        Create = 0x01,

        ///<summary>
        ///Layer specific action that should be used for reading a layer from medium.
        ///</summary>
        Read = 0x02,

        ///<summary>
        ///Layer specific action that may be used for updating a layer (partially) firstly 
        ///read from medium to finally replace the extisting layer (over write).
        ///</summary>
        Update = 0x03,

        ///<summary>
        ///Layer specific action that should delete a layer previous written to a medium to free its storage.
        ///</summary>
        Delete = 0x04,

        ///<summary>
        ///Layer specific action that should only create a layer if the layer have changed. 
        ///Thus return of create action indicates the layer has really written to medium - else not.
        ///</summary>
        ConditionalCreate = 0x05
    }

    /// <summary>
    /// Describes the physical ticket side respectivly tray unit holder cell of the decoding unit
    /// to which the ticket printer magnetic encoding/reading head belongs to.
    /// </summary>
    public enum TicketSide
    {
        ///<summary>
        ///Undefined ticket side.
        ///</summary>
        Unknown = 0x00,

        ///<summary>
        ///The magnetic encoding/reading head which encodes/reads the front side of a ticket.
        ///</summary>
        Front = 0x01,

        ///<summary>
        ///The magnetic encoding/reading head which encodes/reads the rear side of a ticket.
        ///</summary>
        Back = 0x02,
    }
}
