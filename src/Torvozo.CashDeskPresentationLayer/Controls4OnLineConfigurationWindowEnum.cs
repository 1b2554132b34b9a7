/*
 * Bit flags naming the online configuration window's controls, one bit each, up to 0x40000, which
 * still fits the int base type.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4OnLineConfigurationWindowEnum : int
    {
        None = 0,

        /// <summary>
        /// Bits 0x0001 to 0x0020 cover the standard server group, so ORing them all gives 0x003F;
        /// the extended group repeats the pattern from 0x0040 to 0x0800.
        /// </summary>
        UseStandardConfiguration = 0x0001,

        StandardConfigurationServer = 0x0002,

        StandardConfigurationUseSecuredProtocol = 0x0004, 

        StandardConfigurationPortNumber = 0x0008, 

        StandardConfigurationTimeoutInSeconds = 0x0010, 

        StandardConfigurationOnLineServices = 0x0020, 

        UseExtendedConfiguration = 0x0040,  

        ExtendedConfigurationServer = 0x0080,

        ExtendedConfigurationUseSecuredProtocol = 0x0100,

        ExtendedConfigurationPortNumber = 0x0200,

        ExtendedConfigurationTimeoutInSeconds = 0x0400,

        ExtendedConfigurationOnLineServices = 0x0800, 

        ClientShortName = 0x1000,
        
        ClientUserShortName = 0x2000,
        
        ClientUserPassword = 0x4000,
        
        PointOfSaleShortName = 0x8000,
        
        UseKeyLogin = 0x10000,
        
        KeyLoginReaderType = 0x20000,
        
        KeyLoginPort = 0x40000
    }
}
