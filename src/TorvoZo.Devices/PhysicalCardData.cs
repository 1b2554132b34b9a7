using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>
    /// <para>Abstract class, base for specific card data containers.
    /// Derived class shall hold data, which will be transfer from RW
    /// to RFID device and vice versa.</para>
    /// </summary>
    public abstract class PhysicalCardData
    {
        /// <summary>
        /// Protected, so instances exist only as derived card data containers.
        /// </summary>
        protected PhysicalCardData()
        {
        }
    }
}
