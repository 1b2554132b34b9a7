using System;
using System.Drawing;
using Torvozo.Internationalization;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    ///     Contains the information about the state of a cash desk device.
    /// </summary>
    public class Information
    {
        /// <summary>
        ///     Initializes a object.
        /// </summary>
        public Information() : this(Guid.NewGuid().ToString(), String.Empty) { }
        /// <summary>
        ///     Initializes a object.
        /// </summary>
        /// <param name="identifier">Gets the identifier.</param>
        /// <param name="value">Gets the value.</param>
        public Information(string identifier, string value) : this(identifier, null, value) { }
        /// <summary>
        ///     Initializes a object.
        /// </summary>
        /// <param name="identifier">Gets the identifier.</param>
        /// <param name="image">Gets the image.</param>
        /// <param name="value">Gets the value.</param>
        public Information(string identifier, Image image, string value) : this(identifier, image, value, DateTime.Now) { }
        /// <summary>
        ///     Initializes a object.
        /// </summary>
        /// <param name="identifier">Gets the identifier.</param>
        /// <param name="image">Gets the image.</param>
        /// <param name="value">Gets the value.</param>
        /// <param name="timeStamp">Gets the creation time.</param>
        public Information(string identifier, Image image, string value, DateTime timeStamp) : this(identifier, image, String.Empty, value, timeStamp) { }
        /// <summary>
        ///     Initializes a object.
        /// </summary>
        /// <param name="identifier">Gets the identifier.</param>
        /// <param name="image">Gets the image.</param>
        /// <param name="name">Gets the name.</param>
        /// <param name="value">Gets the value.</param>
        public Information(string identifier, Image image, string name, string value) : this(identifier, image, name, value, DateTime.Now) { }
        /// <summary>
        ///     Initializes a object.
        /// </summary>
        /// <param name="identifier">Gets the identifier.</param>
        /// <param name="image">Gets the image.</param>
        /// <param name="name">Gets the name.</param>
        /// <param name="value">Gets the value.</param>
        /// <param name="timeStamp">Gets the creation time.</param>
        public Information(string identifier, Image image, string name, string value, DateTime timeStamp)
        {
            // The properties are set only here, so an Information never changes after it is built.
            Identifier = identifier;
            Image = image;
            Name = name;
            Value = value;
            TimeStamp = timeStamp;
        }

        /// <summary>
        ///     Gets the identifier.
        /// </summary>
        /// <value>Identifier.</value>
        public string Identifier { get; private set; }
        /// <summary>
        ///     Gets the image.
        /// </summary>
        /// <value>Image.</value>
        public Image Image { get; private set; }
        /// <summary>
        ///     Gets the name
        /// </summary>
        /// <value>Name.</value>
        public string Name { get; private set; }
        /// <summary>
        ///     Gets the value.
        /// </summary>
        /// <value>Value.</value>
        public string Value { get; private set; }
        /// <summary>
        ///     Gets the creation time.
        /// </summary>
        /// <value>Creation time.</value>
        public DateTime TimeStamp { get; private set; }
        /// <summary>
        ///     See <see cref="Object.ToString"/>.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // With no name, only the value is shown; a null value gives a null string.
            if(String.IsNullOrEmpty(Name))
            {
                return Value;                
            }
            // Name and value are joined with the localized colon pattern.
            return String.Format(LocalizedText.StringConcatenationColon, Name, Value);                
        }
    }
}
