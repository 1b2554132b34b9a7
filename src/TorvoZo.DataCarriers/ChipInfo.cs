using System;

namespace TorvoZo.DataCarriers
{
    /// <summary>
    /// Chip technology encoded in a chip id: the low 5 bits name the chip family
    /// (0x1F = ISO 14443A Mifare, 0x1E = 125 kHz), the bits above hold the chip type.
    /// </summary>
    public static class ChipInfo
    {
        private const uint FamilyMask = 0x1F;
        private const uint FamilyIso14443AMifare = 0x1F;
        private const uint Family125kHz = 0x1E;

        public static bool IsIso14443AMifare(uint chipId)
        {
            return (chipId & FamilyMask) == FamilyIso14443AMifare;
        }

        public static bool Is125kHz(uint chipId)
        {
            return (chipId & FamilyMask) == Family125kHz;
        }
    }

    /// <summary>
    /// Type of an ISO 14443A Mifare chip (chip id shifted right by 5 bits).
    /// </summary>
    public enum Iso14443AMifareType
    {
        Unknown = 0,
        Classic1K = 1,
        Classic4K = 2,
        Ultralight = 3,
        DESFire = 4
    }
}
