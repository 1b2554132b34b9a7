// Layer codings: Handshake-2 (application 30), privilege/monetic (26), loyalty (27), rental.
using System;
using System.Globalization;
using System.Text;

namespace GKDLibCS.Coding.Handshake
{
    /// <summary>
    /// The Handshake-2 ticket data, also printed as a 22-digit hexadecimal barcode: 88 bits of
    /// issuer (4), company (16), cash desk (8), ticket (32) and the four 7-bit categories.
    /// </summary>
    public class bm_HS2
    {
        public byte IssuerID;
        public short CompanyID;
        public byte CashDeskID;
        public int TicketID;
        public byte ProductCategory;
        public byte PersonCategory;
        public byte ValidityType;
        public byte ValidityTypeNumber;

        public string ToBarcodeString()
        {
            var v = new System.Numerics.BigInteger(IssuerID & 0xF);
            v = (v << 16) | (ushort)CompanyID;
            v = (v << 8) | CashDeskID;
            v = (v << 32) | (uint)TicketID;
            foreach (var b in new[] { ProductCategory, PersonCategory, ValidityType, ValidityTypeNumber })
                v = (v << 7) | (b & 0x7F);
            return v.ToString("X23", CultureInfo.InvariantCulture).Substring(1);
        }

        public static bm_HS2 FromBarcodeString(string barcode)
        {
            if (barcode == null || barcode.Length != 22)
                throw new FormatException("A Handshake-2 barcode has 22 hexadecimal digits");
            var v = System.Numerics.BigInteger.Parse("0" + barcode, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            var bm = new bm_HS2();
            bm.ValidityTypeNumber = (byte)(v & 0x7F); v >>= 7;
            bm.ValidityType = (byte)(v & 0x7F); v >>= 7;
            bm.PersonCategory = (byte)(v & 0x7F); v >>= 7;
            bm.ProductCategory = (byte)(v & 0x7F); v >>= 7;
            bm.TicketID = (int)(uint)(v & 0xFFFFFFFF); v >>= 32;
            bm.CashDeskID = (byte)(v & 0xFF); v >>= 8;
            bm.CompanyID = (short)(ushort)(v & 0xFFFF); v >>= 16;
            bm.IssuerID = (byte)(v & 0xF);
            return bm;
        }
    }

    public static class CodeHandshake
    {
        public const int ApplicationNumber = 30;

        /// <summary>Adds the HS2 layer (the barcode data) of a company to the carrier.</summary>
        public static RFLayer MakeNewLayer(RFDataCarrier dataCarrier, int companyNumber, bool singleUse, bm_HS2 data, DateTime expiryDate)
        {
            var layer = new RFLayer
            {
                ApplicationNumber = ApplicationNumber,
                CompanyNumber = companyNumber,
                IsSingleUse = singleUse,
                ExpiryDate = expiryDate,
                Data = Encoding.ASCII.GetBytes(data.ToBarcodeString())
            };
            dataCarrier.Layers.Add(layer);
            return layer;
        }
    }
}

namespace GKDLibCS.Coding.Privilege
{
    /// <summary>The privilege (monetic) layer holds its data as text.</summary>
    public static class CodePrivilege
    {
        public const int ApplicationNumber = 26;
        public const int CompanyNumber = 1399;

        public static string DecodeLayer(RFLayer layer)
        {
            return Encoding.UTF8.GetString(layer.Data);
        }

        public static void UpdateLayer(RFLayer layer, string data)
        {
            layer.Data = Encoding.UTF8.GetBytes(data ?? "");
        }

        public static RFLayer MakeNewLayer(RFDataCarrier dataCarrier, bool singleUse, string data)
        {
            var layer = new RFLayer { ApplicationNumber = ApplicationNumber, CompanyNumber = CompanyNumber, IsSingleUse = singleUse, ExpiryDate = DateTime.MaxValue.Date };
            UpdateLayer(layer, data);
            dataCarrier.Layers.Add(layer);
            return layer;
        }
    }
}

namespace GKDLibCS.Coding.Loyalty
{
    public class bm_client
    {
        public int nClientCode;
        public byte nCardType;
        public string ContractCode;
    }

    /// <summary>The loyalty layer: client code (4 bytes), card type (1 byte), contract code (text).</summary>
    public static class CodeLoyalty
    {
        public const int ApplicationNumber = 27;

        public static bm_client DecodeLayer(RFLayer layer)
        {
            var d = layer.Data;
            return new bm_client
            {
                nClientCode = BitConverter.ToInt32(d, 0),
                nCardType = d[4],
                ContractCode = Encoding.UTF8.GetString(d, 5, d.Length - 5)
            };
        }

        public static RFLayer MakeNewLayer(RFDataCarrier dataCarrier, int companyNumber, bool singleUse, bm_client client, DateTime expiryDate)
        {
            var contract = Encoding.UTF8.GetBytes(client.ContractCode ?? "");
            var data = new byte[5 + contract.Length];
            BitConverter.GetBytes(client.nClientCode).CopyTo(data, 0);
            data[4] = client.nCardType;
            contract.CopyTo(data, 5);
            var layer = new RFLayer { ApplicationNumber = ApplicationNumber, CompanyNumber = companyNumber, IsSingleUse = singleUse, ExpiryDate = expiryDate, Data = data };
            dataCarrier.Layers.Add(layer);
            return layer;
        }
    }
}

namespace GKDLibCS.Coding.Rental
{
    public enum DIVISION_STATE
    {
        FREE = 0,
        RENTED = 1,
        RETURNED = 2
    }
}
