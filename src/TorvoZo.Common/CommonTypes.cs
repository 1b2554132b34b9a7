using System;
using System.Runtime.Serialization;

namespace TorvoZo.Common
{
    /// <summary>
    /// Storage format of a <see cref="Photo"/>.
    /// </summary>
    public enum PhotoType
    {
        Bitmap,
        Jpeg
    }

    /// <summary>
    /// Details of an exception raised on the server, passed to the client.
    /// </summary>
    [Serializable]
    public class ServerExceptionDetails
    {
        private string _exceptionName;
        private string _errorMessage;
        private string _errorNumber;

        public ServerExceptionDetails()
        {
        }

        public ServerExceptionDetails(string exceptionName, string errorMessage, string errorNumber)
        {
            _exceptionName = exceptionName;
            _errorMessage = errorMessage;
            _errorNumber = errorNumber;
        }

        public string ExceptionName
        {
            get { return _exceptionName; }
            set { _exceptionName = value; }
        }

        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }

        public string ErrorNumber
        {
            get { return _errorNumber; }
            set { _errorNumber = value; }
        }
    }

    /// <summary>
    /// A text in one language.
    /// </summary>
    [Serializable]
    public class LocalizedText
    {
        private string _languageCode;
        private string _text;

        public LocalizedText()
        {
        }

        public LocalizedText(string languageCode, string text)
        {
            _languageCode = languageCode;
            _text = text;
        }

        public string LanguageCode
        {
            get { return _languageCode; }
            set { _languageCode = value; }
        }

        public string Text
        {
            get { return _text; }
            set { _text = value; }
        }
    }
}

namespace TorvoZo.Common.QRCode.ExceptionHandler
{
    /// <summary>
    /// Base of the exceptions about the version information of a QR code.
    /// </summary>
    [Serializable]
    public class VersionInformationException : ArgumentException
    {
    }
}

namespace TorvoZo.Common.Attributes
{
    using System.Collections.Generic;

    public enum RangeType
    {
        RegularExpression
    }

    /// <summary>
    /// Range of allowed values of an attribute.
    /// </summary>
    public interface IRange<T> where T : IComparable
    {
        bool Contains(T value);
        bool IsRestricted(IRange<T> range);
        string[] GetDisplayRange();
        IList<LocalizedText>[] GetLocalizedDisplayRange();
        RangeType RangeType { get; }
    }

    /// <summary>
    /// Type of an attribute, identified by its Id; types may derive from a base type.
    /// </summary>
    [Serializable]
    public class AttributeType
    {
        private Guid _id;
        private string _name;
        private AttributeType _baseType;

        public AttributeType(Guid id, string name, AttributeType baseType)
        {
            _id = id;
            _name = name;
            _baseType = baseType;
        }

        public Guid Id
        {
            get { return _id; }
        }

        public AttributeType BaseType
        {
            get { return _baseType; }
        }

        /// <summary>
        /// True when type is this type or derives from it.
        /// </summary>
        public bool IsAssignableFrom(AttributeType type)
        {
            for (AttributeType t = type; t != null; t = t._baseType)
            {
                if (t._id == _id)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// True when both types derive from the same base type.
        /// </summary>
        public bool HasSameBaseType(AttributeType type)
        {
            return type != null && _baseType != null && type._baseType != null && _baseType._id == type._baseType._id;
        }

        public override string ToString()
        {
            return _name;
        }
    }

    /// <summary>
    /// A named attribute of a given type.
    /// </summary>
    [Serializable]
    public class AttributeInstance
    {
        private AttributeType _attributeType;
        private string _name;

        public AttributeInstance(AttributeType attributeType, string name)
        {
            _attributeType = attributeType;
            _name = name;
        }

        public AttributeType AttributeType
        {
            get { return _attributeType; }
        }

        public string Name
        {
            get { return _name; }
        }
    }
}
