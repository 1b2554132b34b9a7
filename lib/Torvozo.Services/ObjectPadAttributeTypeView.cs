using System;

namespace Torvozo.Services
{
    /// <summary>
    /// The object pads an additional datum can be chosen from.
    /// </summary>
    public enum ObjectPadAttributeTypeEnum
    {
        B2C = 0,
        B2CFamily
    }

    /// <summary>
    /// An additional datum whose value is an object chosen in an object pad.
    /// </summary>
    [Serializable]
    public class ObjectPadAttributeTypeView : AttributeTypeView
    {
        public ObjectPadAttributeTypeEnum ObjectPadType { get; set; }
    }
}
