/*
 * Abstract kind of Incident that passes its code and info to the base.
 */
using System;

namespace TorvoZo.Devices
{
    [Serializable]
    public abstract class Irregularity : Incident
    {
        protected Irregularity(int code, string info)
            : base(code, info)
        {
        }
    }
}
