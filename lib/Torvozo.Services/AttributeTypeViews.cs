using System;

namespace Torvozo.Services
{
    /// <summary>
    /// Which part of a date a date attribute holds, in the order the cash desk first names them.
    /// </summary>
    public enum DateAttributeTypeEnum
    {
        Time = 0,
        Date,
        DateTime
    }

    /// <summary>
    /// How the letters typed into a string attribute are cased.
    /// </summary>
    public enum CharacterCasingEnum
    {
        None = 0,
        Upper,
        Lower
    }

    /// <summary>
    /// A yes/no attribute.
    /// </summary>
    [Serializable]
    public class BooleanAttributeTypeView : AttributeTypeView
    {
    }

    /// <summary>
    /// A performance attribute: chosen in the list of the performances offered.
    /// </summary>
    [Serializable]
    public class PerformanceAttributeTypeView : ListAttributeTypeView
    {
    }

    /// <summary>
    /// A picture attribute: the path of the picture file.
    /// </summary>
    [Serializable]
    public class PictureAttributeTypeView : AttributeTypeView
    {
        public string PicturePath { get; set; }
    }

    /// <summary>
    /// A string attribute whose value follows a format.
    /// </summary>
    [Serializable]
    public class FormatedStringAttributeTypeView : StringAttributeTypeView
    {
        public string Format { get; set; }
    }

    /// <summary>
    /// A string attribute whose value matches a regular expression.
    /// </summary>
    [Serializable]
    public class RegularStringAttributeTypeView : StringAttributeTypeView
    {
        public System.Text.RegularExpressions.Regex Expression { get; set; }
    }
}
