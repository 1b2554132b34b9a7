/*
 * Declares magnetic reader flags and a one-choice enum built from their values.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace TorvoZo.Devices
{
    [Flags]
    public enum MagneticReaders
    {
        Standard = 0x0001,
        HICO = 0x0002,
        All = Standard | HICO
    }

    /// <summary>
    /// Casting a single MagneticReaders bit to MagneticOption keeps its name; All (0x3) has no
    /// MagneticOption member.
    /// </summary>
    public enum MagneticOption
    {
        Standard = (int)MagneticReaders.Standard,
        HICO = (int)MagneticReaders.HICO
    }

}
