/*
 * Translates between the program's device-independent enums (barcode directions, symbologies,
 * magnetic recording types, read positions, ticket positions, test-card patterns) and the Co460
 * device library's enums and numbers. The GetCo460… methods convert outward to device values and
 * are private, while GetMagnetRecordingType and GetBarcodeDirection convert back and are internal.
 * None of them keeps state. Most are switches with a fallback for values they do not list, so an
 * enum value added later lands on that fallback until a case is added. The read-params overload of
 * GetCo460SensorFlags instead ORs together one flag per requested read position.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Common.Ticketing;
using TorvoZo.Common.Identifications; // BarcodeSymbology

namespace TorvoZo.Devices
{
    public partial class Co460DeviceSO
    {
        /// <summary>
        /// converts the DataCarriers.BarcodeDirection into DeviceLibrary.Co460.BarcodeDirection
        /// </summary>
        /// <param name="direction">the barcode direction to convert</param>
        /// <returns>the converted barcode direction enum value</returns>
        private static Co460.BarcodeDirection GetCo460BarcodeDirection( BarcodeDirection direction )
        {
            // Values with no case, including BarcodeDirection.Unknown, fall through to the
            // LeftToRight return below, so the device always receives a concrete direction.
            switch( direction )
            {
            case BarcodeDirection.BottomToTop: return Co460.BarcodeDirection.BottomToTop;
            case BarcodeDirection.LeftToRight: return Co460.BarcodeDirection.LeftToRight;
            case BarcodeDirection.RightToLeft: return Co460.BarcodeDirection.RightToLeft;
            case BarcodeDirection.TopToBottom: return Co460.BarcodeDirection.TopToBottom;
            }
            return Co460.BarcodeDirection.LeftToRight;
        }

        /// <summary>
        /// converts the BarcodeSymbology into DeviceLibrary.Co460.RecordingType
        /// </summary>
        /// <param name="barcodeType">the barcode type to convert</param>
        /// <returns>the converted recording type enum value</returns>
        private static Co460.RecordingType GetCo460RecordingType( BarcodeSymbology barcodeType )
        {
            // Starts at Unknown, so symbologies without a case map to Unknown; the explicit
            // Undefined case gives the same result.
            Co460.RecordingType recordingTypes = Co460.RecordingType.Unknown;
            switch( barcodeType )
            {
            case BarcodeSymbology.Undefined: recordingTypes = Co460.RecordingType.Unknown; break;
            case BarcodeSymbology.Code128: recordingTypes = Co460.RecordingType.BarcodeCODE128; break;
            case BarcodeSymbology.Code39: recordingTypes = Co460.RecordingType.BarcodeCODE39; break;
            case BarcodeSymbology.Ean: recordingTypes = Co460.RecordingType.BarcodeEAN; break;
            case BarcodeSymbology.Interleaved2Of5: recordingTypes = Co460.RecordingType.BarcodeI2of5; break;
            }
            return recordingTypes;
        }

        /// <summary>
        /// converts the MagnetRecordingType into DeviceLibrary.Co460.RecordingType
        /// </summary>
        /// <param name="magnetType">the magnetic type to convert</param>
        /// <returns>the converted recording type enum value</returns>
        private static Co460.RecordingType GetCo460RecordingType( MagnetRecordingType magnetType )
        {
            // Same pattern as the symbology overload: the device enum holds both barcode and
            // magnetic types, and magnetic types not listed here stay Unknown.
            Co460.RecordingType recordingTypes = Co460.RecordingType.Unknown;
            switch( magnetType )
            {
            case MagnetRecordingType.Unknown: recordingTypes = Co460.RecordingType.Unknown; break;
            case MagnetRecordingType.ISO: recordingTypes = Co460.RecordingType.MagneticIso; break;
            case MagnetRecordingType.Schlumberger: recordingTypes = Co460.RecordingType.MagneticSchlumberger; break;
            case MagnetRecordingType.SD450: recordingTypes = Co460.RecordingType.MagneticSD450; break;
            case MagnetRecordingType.SD440: recordingTypes = Co460.RecordingType.MagneticSD440; break;
            }
            return recordingTypes;
        }


        /// <summary>
        /// converts the DataCarriers ReadWritePosition into DeviceLibrary.Co460 SensorFlags
        /// </summary>
        /// <param name="readPosition">the read write position to convert</param>
        /// <returns>the converted sensor flag values</returns>
        private static Co460.SensorFlags GetCo460SensorFlags( DataCarrierReadWritePosition readPosition )
        {
            // Maps one position to one flag set, and positions with no case yield
            // SensorFlags.None. BarcodeScanner maps to AllBarcodeReaders here, without the
            // configured reader choice that the read-params overload applies.
            Co460.SensorFlags sensorFlags = Co460.SensorFlags.None;
            switch( readPosition )
            {
            case DataCarrierReadWritePosition.MagnetReader:
                sensorFlags = Co460.SensorFlags.MagneticReader;
                break;

            case DataCarrierReadWritePosition.InternalAntenna:
                sensorFlags = Co460.SensorFlags.InternalBllAntenna;
                break;
            case DataCarrierReadWritePosition.ExternalAntenna:
                sensorFlags = Co460.SensorFlags.ExternalBllAntenna;
                break;
            case DataCarrierReadWritePosition.BarcodeScanner:
                sensorFlags = Co460.SensorFlags.AllBarcodeReaders;
                break;
            }

            return sensorFlags;
        }

        /// <summary>
        /// Combines every requested read position into one flag set for a device read, throwing
        /// ArgumentNullException or ArgumentException, both naming readParams, when ReadPositions
        /// is null or empty. The barcode scanner position adds the crosswise and/or lengthwise
        /// reader flag according to the configured BarcodeReaderUsage, while the magnet reader and
        /// both antennas add their own flags; other positions add nothing. Example: positions
        /// {BarcodeScanner, MagnetReader} with usage CrossWise give CrossWiseBarcodeReader |
        /// MagneticReader.
        /// </summary>
        private static Co460.SensorFlags GetCo460SensorFlags( DataCarrierReadParams readParams, Co460Config co460Config )
        {
            if( readParams.ReadPositions == null  )
            {
                throw new ArgumentNullException( "readParams", "the array of read positions must not be null!" );
            }
            if( readParams.ReadPositions.Length == 0 )
            {
                throw new ArgumentException( "The length of the read position array in the readParams must not be 0!", "readParams" );
            }

            Co460.SensorFlags sensorFlags = Co460.SensorFlags.None;

            // A null config leaves usage at All instead of throwing, so both reader bits are
            // tested against All.
            Co460Config.BarcodeReaders barcodeReaderUsage = Co460Config.BarcodeReaders.All;
            if( co460Config != null )
            {
                barcodeReaderUsage = co460Config.BarcodeReaderUsage;
            }

            // If the configured usage has neither reader bit, a request for the barcode scanner
            // adds nothing, so a barcode-only request returns SensorFlags.None.
            if( readParams.ContainsReadPosition( DataCarrierReadWritePosition.BarcodeScanner ) )
            {
                if( (barcodeReaderUsage & Co460Config.BarcodeReaders.CrossWise) != 0 )
                {
                    sensorFlags |= Co460.SensorFlags.CrossWiseBarcodeReader;
                }

                if( (barcodeReaderUsage & Co460Config.BarcodeReaders.LengthWise) != 0 )
                {
                    sensorFlags |= Co460.SensorFlags.LengthWiseBarcodeReader;
                }
            }

            if( readParams.ContainsReadPosition( DataCarrierReadWritePosition.MagnetReader ) )
            {
                sensorFlags |= Co460.SensorFlags.MagneticReader;
            }

            if( readParams.ContainsReadPosition( DataCarrierReadWritePosition.InternalAntenna ) )
            {
                sensorFlags |= Co460.SensorFlags.InternalBllAntenna;
            }

            if( readParams.ContainsReadPosition( DataCarrierReadWritePosition.ExternalAntenna ) )
            {
                sensorFlags |= Co460.SensorFlags.ExternalBllAntenna;
            }
            return sensorFlags;
        }

        /// <summary>
        /// converts the DeviceLibrary.Co460.TransportPosition to a common TicketPosition
        /// </summary>
        /// <param name="co460TransportPos">the Co460.TransportPosition value to convert</param>
        /// <returns>the converted TicketPosition</returns>
        private static TicketPosition GetTicketPosition( Co460.TransportPosition co460TransportPos )
        {
            // Tower and leporello positions map one to one. The front slot maps to Manual and the
            // slot eject position to FrontTray, and any other device value falls to the default
            // and yields Unknown.
            TicketPosition ticketPos = TicketPosition.Unknown;
            switch( co460TransportPos )
            {
            case Co460.TransportPosition.CardTower1:    ticketPos = TicketPosition.Tray1; break;
            case Co460.TransportPosition.CardTower2:    ticketPos = TicketPosition.Tray2; break;
            case Co460.TransportPosition.CardTower3:    ticketPos = TicketPosition.Tray3; break;
            case Co460.TransportPosition.Leporello1:    ticketPos = TicketPosition.Leporello1; break;
            case Co460.TransportPosition.Leporello2:    ticketPos = TicketPosition.Leporello2; break;
            case Co460.TransportPosition.ParkPosition1: ticketPos = TicketPosition.ParkPosition1; break;
            case Co460.TransportPosition.ParkPosition2: ticketPos = TicketPosition.ParkPosition2; break;
            case Co460.TransportPosition.Internal:      ticketPos = TicketPosition.Internal; break;
            case Co460.TransportPosition.Retract:       ticketPos = TicketPosition.Retract; break;
            case Co460.TransportPosition.Slot:          ticketPos = TicketPosition.Manual; break;
            case Co460.TransportPosition.SlotEject:     ticketPos = TicketPosition.FrontTray; break;
            case Co460.TransportPosition.External:      ticketPos = TicketPosition.External; break;
            default:                                    ticketPos = TicketPosition.Unknown; break;
            }
            return ticketPos;
        }

        /// <summary>
        /// converts the Co460.RecordingType into a magnet recording type
        /// </summary>
        /// <param name="co460RecordingType">the recording type to convert</param>
        /// <returns>the converted magnet recording type</returns>
        internal static MagnetRecordingType GetMagnetRecordingType( Co460.RecordingType co460RecordingType )
        {
            // Only the four magnetic device types have cases; barcode recording types and Unknown
            // return MagnetRecordingType.Unknown.
            MagnetRecordingType magnetType = MagnetRecordingType.Unknown;
            switch( co460RecordingType )
            {
            case Co460.RecordingType.MagneticIso: magnetType = MagnetRecordingType.ISO; break;
            case Co460.RecordingType.MagneticSchlumberger: magnetType = MagnetRecordingType.Schlumberger; break;
            case Co460.RecordingType.MagneticSD450: magnetType = MagnetRecordingType.SD450; break;
            case Co460.RecordingType.MagneticSD440: magnetType = MagnetRecordingType.SD440; break;
            }
            return magnetType;
        }

        /// <summary>
        /// converts the Co460.BarcodeDirection into a barcode direction
        /// </summary>
        /// <param name="co460BarcodeDirection">the barcode direction to convert</param>
        /// <returns>the converted barcode direction</returns>
        internal static BarcodeDirection GetBarcodeDirection( Co460.BarcodeDirection co460BarcodeDirection )
        {
            // Device values without a case return BarcodeDirection.Unknown. Sending that back
            // through GetCo460BarcodeDirection produces LeftToRight, not an unknown direction.
            BarcodeDirection barcodeDirection = BarcodeDirection.Unknown;
            switch( co460BarcodeDirection )
            {
            case Co460.BarcodeDirection.LeftToRight: barcodeDirection = BarcodeDirection.LeftToRight; break;
            case Co460.BarcodeDirection.RightToLeft: barcodeDirection = BarcodeDirection.RightToLeft; break;
            case Co460.BarcodeDirection.TopToBottom: barcodeDirection = BarcodeDirection.TopToBottom; break;
            case Co460.BarcodeDirection.BottomToTop: barcodeDirection = BarcodeDirection.BottomToTop; break;
            // The axis-only device values are reported as one concrete direction: Horizontal comes
            // back as LeftToRight and Vertical as BottomToTop.
            case Co460.BarcodeDirection.Horizontal: barcodeDirection = BarcodeDirection.LeftToRight; break;
            case Co460.BarcodeDirection.Vertical: barcodeDirection = BarcodeDirection.BottomToTop; break;
            }
            return barcodeDirection;
        }

        /// <summary>
        /// Produces the device's test-card number for a print request. A set TestPattern wins over
        /// TestPatternNumber; for example, TestPattern Grid with TestPatternNumber 9 yields 5. A
        /// pattern without a case, or neither value set, yields 0, and a TestPatternNumber is
        /// passed through as given.
        /// </summary>
        private static int GetCo460TestCardNumber( TicketTestCardParams printParams )
        {
            int co460TestCardNumber = 0;

            if( printParams.TestPattern != null )
            {
                switch( printParams.TestPattern.Value )
                {
                case TestCardPattern.Black:        co460TestCardNumber = 1; break;
                case TestCardPattern.Eye:          co460TestCardNumber = 2; break;
                case TestCardPattern.Grid:         co460TestCardNumber = 5; break;
                case TestCardPattern.NarrowGrid:   co460TestCardNumber = 3; break;
                case TestCardPattern.Text:         co460TestCardNumber = 4; break;
                case TestCardPattern.Triangles:    co460TestCardNumber = 6; break;
                case TestCardPattern.VerticalLines: co460TestCardNumber = 7; break;
                }
            }
            else if( printParams.TestPatternNumber != null )
            {
                co460TestCardNumber = printParams.TestPatternNumber.Value;
            }

            return co460TestCardNumber;
        }
    }
}
