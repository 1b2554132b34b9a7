using System;
using TorvoZo.Common.Identifications;
using TorvoZo.DataCarriers;
using Xunit;

namespace TorvoZo.Devices.Tests
{
    public class DataCarrierRulesTests
    {
        [Fact]
        public void FreeSpaceDatePacksMonthsSince1996AboveDayAndReadsBack()
        {
            byte[] bytes = DataCarrierHelper.CreateFreeSpaceDateBytes(new DateTime(2017, 4, 16));
            Assert.Equal((ushort)0x1FF0, BitConverter.ToUInt16(bytes, 0));
            Assert.Equal(new DateTime(2017, 4, 16), DataCarrierHelper.CreateFreeSpaceDate(bytes));
        }

        [Fact]
        public void FreeSpaceDateBefore1996IsRefused()
        {
            Assert.Throws<ArgumentException>(() => DataCarrierHelper.CreateFreeSpaceDateBytes(new DateTime(1995, 12, 31)));
        }

        [Fact]
        public void ExpiryDateAndInvalidatedFlagRoundTripForStandardAndOccLayers()
        {
            DateTime expiry = new DateTime(2024, 2, 29);
            byte[] standard = DataCarrierHelper.CreateFixDataPrefix(expiry, true);
            Assert.Equal(expiry, DataCarrierHelper.ExpiryDateFromLayerData(1, standard));
            Assert.True(DataCarrierHelper.InvalidatedFlagFromLayerData(1, standard));

            byte[] occ = DataCarrierHelper.CreateFixDataPrefixOCC(expiry, false);
            Assert.Equal(expiry, DataCarrierHelper.ExpiryDateFromLayerData(32, occ));
            Assert.False(DataCarrierHelper.InvalidatedFlagFromLayerData(32, occ));
        }

        [Fact]
        public void DataCarrierNumberWithoutLuhnGetsTheCheckDigit()
        {
            uint chipId;
            ulong serial;
            uint luhn;
            Assert.True(DataCarrierHelper.TryParseDataCarrierNumber("799-2739871", out chipId, out serial, out luhn));
            Assert.Equal(799u, chipId);
            Assert.Equal(2739871UL, serial);
            Assert.Equal(3u, luhn);
            Assert.False(DataCarrierHelper.TryParseDataCarrierNumber("1-2-3-4", out chipId, out serial, out luhn));
        }

        [Fact]
        public void CardFlagsAreDecodedFromChipBytes()
        {
            CardFlags flags = CardFlags.Create(1, new byte[] { 0x41, 0x23, 0x93, 0x0A });
            Assert.Equal(CardFlags.CardInfo.OneTimeCodable | CardFlags.CardInfo.HybridCard, flags.CardInformation);
            Assert.Equal(CardFlags.ThermalType.ThermoReWritePartialSize, flags.ThermalTypeInfo);
            Assert.Equal(CardFlags.Structure.IsoId1Paper, flags.StructureInfo);
            Assert.Equal(CardFlags.Manufacturer.AxessE, flags.ManufacturerInfo);
            Assert.Equal(CardFlags.ManufacturerCategory.Axxess, flags.ManufacturerCategoryInfo);
            Assert.Equal(CardFlags.Format.FlexSpace, flags.FormatInfo);
            Assert.Null(CardFlags.Create(1, new byte[0]));
        }

        [Fact]
        public void DataCarrierXmlNamesIdentificationAndLayers()
        {
            DataCarrier dc = new DataCarrier(IdentificationHelper.CreateTicketIdentification(3, 1234567, false));
            string xml = dc.Xml;
            Assert.StartsWith("<DC ID=\"3-1234567-", xml);
            Assert.Equal(new DataCarrierDescriptor(3, 1234567, IdentificationHelper.CalculateLuhnNumber(3, 1234567)), dc.Identification);
        }
    }
}
