using System;

namespace SelraLia
{
    /// <summary>
    /// Gives the English text of a message enum member and what the text is used for. The values
    /// stay in the assembly's metadata (CustomAttributeData) for the tools that gather texts.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field)]
    public class GTranslation : Attribute
    {
        public enum Usage
        {
            Data
        }

        public GTranslation(string text, Usage usage)
        {
        }
    }
}
