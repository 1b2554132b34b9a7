using System;

namespace Torvozo.Services
{
    /// <summary>
    /// Levels at which settings are kept, from the most general to the most personal.
    /// </summary>
    public enum SettingsLevelEnum
    {
        Unknown = 0,
        General = 1,
        Company = 2,
        CashDesk = 3,
        SaleProfile = 4,
        User = 5
    }

    /// <summary>
    /// Which condition on an attribute's value applies; several may be combined.
    /// </summary>
    [Flags]
    public enum AttributeValueRestrictionsEnum
    {
        None = 0,
        Mandatory = 1,
        Readonly = 2,
        Fixed = 4,
        Skip = 8,
        ListFilter = 16,
        VisibleReadOnly = 32,
        MustBeFilled = 64,
        DelimitatesLength = 128,
        OnlyAttributesOfCashDesk = 0x0100,
        NoUserChange = 0x0200,
        IDemand = 0x0400,
        ReadOnly = Readonly,
        NotNull = 0x0800,
        Unchangeable = 0x1000,
        LimitedToValues = 0x2000,
        Read = Readonly,
        FixValue = Fixed,
        NonOptional = Mandatory,
        Protected = 0x4000,
        Unique = 0x8000,
        ParsingOfLineBarCode = 0x10000,
        UseDefaultValue = 0x20000,
        NotApplicableValue = 0x40000,
        DisplayedOnly = 0x80000,
    }

    /// <summary>
    /// Which numbers a numeric attribute takes.
    /// </summary>
    public enum NumericAttributeTypeEnum
    {
        Integer = 0,
        Decimal,
        Float,
        PositiveInteger,
        UnsignedInteger
    }

    /// <summary>
    /// Where the image of an attribute stands beside its value.
    /// </summary>
    public enum ImagePlacementEnum
    {
        Left = 0,
        Above,
        Before
    }

    [Serializable]
    public class CompanyView : BaseView
    {
        public CompanyView()
        {
        }

        public CompanyView(string id, string stringRepresentation)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
        }
    }

    [Serializable]
    public class UserView : ShortView
    {
        public UserView()
        {
        }

        /// <summary>
        /// A user: its id, its code (the short name typed at login) and its label.
        /// </summary>
        public UserView(string id, string shortName, string stringRepresentation)
            : base(id, shortName, stringRepresentation)
        {
        }
    }

    [Serializable]
    public class CultureView : BaseView
    {
        /// <summary>
        /// The culture's IETF language tag (e.g. "fr-CH").
        /// </summary>
        public string IetfLanguageTag { get; set; }
    }

    /// <summary>
    /// A choice of a list: its id and text.
    /// </summary>
    [Serializable]
    public class ListItemView : BaseView
    {
        public ListItemView()
        {
        }

        public ListItemView(string id, string stringRepresentation)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
        }
    }

    /// <summary>
    /// Settings kept at a level.
    /// </summary>
    [Serializable]
    public class ConfigurationView : BaseView
    {
        public ConfigurationView(string id, string stringRepresentation, SettingsLevelEnum level)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
            Level = level;
        }

        public SettingsLevelEnum Level { get; set; }
    }

    /// <summary>
    /// What an additional datum is: its default value and the conditions on its value.
    /// </summary>
    [Serializable]
    public class AttributeTypeView : BaseView
    {
        public object DefaultValue { get; set; }
        public AttributeValueRestrictionsEnum AttributeValueRestrictions { get; set; }
    }

    [Serializable]
    public class ListAttributeTypeView : AttributeTypeView
    {
        public ListAttributeTypeView()
        {
        }

        public ListAttributeTypeView(string id, string stringRepresentation, object defaultValue, AttributeValueRestrictionsEnum attributeValueRestrictions,
            ListItemView[] list, bool valueOutsideListAuthorized, bool multiSelectionAllowed, StringAttributeTypeView valueOutsideList)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
            DefaultValue = defaultValue;
            AttributeValueRestrictions = attributeValueRestrictions;
            List = list;
            ValueOutsideListAuthorized = valueOutsideListAuthorized;
            MultiSelectionAllowed = multiSelectionAllowed;
            ValueOutsideList = valueOutsideList;
        }

        public bool ValueOutsideListAuthorized { get; set; }
        public bool MultiSelectionAllowed { get; set; }
        public ListItemView[] List { get; set; }
        public StringAttributeTypeView ValueOutsideList { get; set; }
    }

    [Serializable]
    public class DateAttributeTypeView : AttributeTypeView
    {
        public DateAttributeTypeEnum DateType { get; set; }
        public DateTime MinValue { get; set; }
        public DateTime MaxValue { get; set; }
    }

    [Serializable]
    public class NumericAttributeTypeView : AttributeTypeView
    {
        public decimal MinValue { get; set; }
        public decimal MaxValue { get; set; }
        public NumericAttributeTypeEnum NumericType { get; set; }
    }

    [Serializable]
    public class StringAttributeTypeView : AttributeTypeView
    {
        public StringAttributeTypeView()
        {
        }

        public StringAttributeTypeView(string id, string stringRepresentation, object defaultValue, AttributeValueRestrictionsEnum attributeValueRestrictions,
            int minLength, int maxLength, CharacterCasingEnum characterCasing)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
            DefaultValue = defaultValue;
            AttributeValueRestrictions = attributeValueRestrictions;
            MinLength = minLength;
            MaxLength = maxLength;
            CharacterCasing = characterCasing;
        }

        public int Length { get; set; }
        public int MinLength { get; set; }
        public int MaxLength { get; set; }
        public CharacterCasingEnum CharacterCasing { get; set; }
    }

    [Serializable]
    public class MultilineStringAttributeTypeView : StringAttributeTypeView
    {
    }

    [Serializable]
    public class EMailAttributeTypeView : StringAttributeTypeView
    {
    }

    /// <summary>
    /// An additional datum: its type and value.
    /// </summary>
    [Serializable]
    public class AttributeView : BaseView
    {
        public AttributeView()
        {
        }

        public AttributeView(string id, string stringRepresentation, string attributeTypeId, object value, int index)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
            AttributeTypeId = attributeTypeId;
            Value = value;
            Index = index;
        }

        public int Index { get; set; }
        public string AttributeTypeId { get; set; }
        public object Value { get; set; }
    }
}

namespace Torvozo.Services
{
    public enum ReportTypeEnum
    {
        None = 0,
        Any,
        Receipt,
        Preview,
        RoundCopy,
        ShiftReport,
        OrderReport,
        OrderRelated,
        WorkShopRelated,
        CashDrawerReport,
        CashChange,
        CashFigures,
        Sales
    }

    /// <summary>
    /// What a detail of a validation tells.
    /// </summary>
    public enum ValidationViewDetailType
    {
        None = 0
    }

    /// <summary>
    /// A report a service can produce.
    /// </summary>
    [Serializable]
    public class ReportView : BaseView
    {
    }

    [Serializable]
    public class EMailView : BaseView
    {
        public string DisplayNameFrom { get; set; }
        public string AddressTo { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public bool IsBodyHtml { get; set; }
        public string[] Attachments { get; set; }
    }
}
