using System;
using System.Reflection;

namespace TorvoZo.Devices
{
    /// <summary>The text sent to the device for an enum value.</summary>
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    public sealed class CommandTextAttribute : Attribute
    {
        private readonly string _text;

        public CommandTextAttribute(string text)
        {
            _text = text;
        }

        public string Text
        {
            get { return _text; }
        }

        /// <summary>Returns the command text of an enum value, or its name when it has none.</summary>
        public static string GetText(Enum value)
        {
            FieldInfo field = value.GetType().GetField(value.ToString());
            if (field != null)
            {
                CommandTextAttribute[] attributes = (CommandTextAttribute[])field.GetCustomAttributes(typeof(CommandTextAttribute), false);
                if (attributes.Length > 0)
                    return attributes[0].Text;
            }
            return value.ToString();
        }
    }
}
