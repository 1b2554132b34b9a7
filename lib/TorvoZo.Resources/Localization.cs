namespace TorvoZo.Resources
{
    /// <summary>
    /// Localizes the texts of the controls library through the method the application registers
    /// (code of the text, default text) -> text; without one the default text is kept.
    /// </summary>
    public delegate string LocalizeMethodHandler(string textCode, string defaultText);

    public static class Localization
    {
        public static LocalizeMethodHandler LocalizeMethod { get; set; }

        public static string GetText(string defaultText, string textCode)
        {
            return (LocalizeMethod == null) ? defaultText : LocalizeMethod(textCode, defaultText);
        }
    }
}
