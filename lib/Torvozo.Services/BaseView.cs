using System;

namespace Torvozo.Services
{
    /// <summary>
    /// An object exchanged with the services: its id and the text that represents it.
    /// </summary>
    [Serializable]
    public class BaseView
    {
        public string Id { get; set; }
        public string StringRepresentation { get; set; }

        /// <summary>
        /// The image that shows the object on a button, and where it stands beside the text.
        /// </summary>
        public System.Drawing.Image Image { get; set; }
        public ImagePlacementEnum ImagePlacement { get; set; }

        public override string ToString()
        {
            return StringRepresentation;
        }
    }

    /// <summary>
    /// The short form of an object, as lists show it.
    /// </summary>
    [Serializable]
    public class ShortView : BaseView
    {
        public ShortView()
        {
        }

        public ShortView(string id, string stringRepresentation)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
        }

        public ShortView(string id, string shortName, string stringRepresentation)
            : this(id, stringRepresentation)
        {
            ShortName = shortName;
        }

        public string ShortName { get; set; }
    }

    /// <summary>
    /// The answer of a check: valid or not, and the message that tells why.
    /// </summary>
    [Serializable]
    public class ValidationView : BaseView
    {
        public ValidationView()
            : this(false, string.Empty)
        {
        }

        public ValidationView(bool value)
            : this(value, string.Empty)
        {
        }

        public ValidationView(bool value, string message)
        {
            Value = value;
            Message = message;
        }

        public bool Value { get; set; }
        public string Message { get; set; }
    }

    /// <summary>
    /// Who uses the services: company, culture and user.
    /// </summary>
    [Serializable]
    public class LoginView : BaseView
    {
        public string CompanyId { get; set; }
        public string CultureId { get; set; }
        public string UserId { get; set; }
    }
}
