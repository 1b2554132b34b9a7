using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Threading;

namespace Torvozo.Internationalization
{
    /// <summary>
    /// Gives the texts of an assembly's catalogue ("&lt;Assembly&gt;.mdb") in the current culture,
    /// falling back on the text of the Undefined culture, then on the given default, then on the key.
    /// </summary>
    public sealed class LocalizedText
    {
        public const string Colon = ":";
        public const string SemiColon = ";";
        public const string StringConcatenationColon = "{0}: {1}";
        public const string StringConcatenationHyphen = "{0} - {1}";
        public const string StringConcatenationCross = "{0} x {1}";
        public const string StringConcatenationArrow = "{0} -> {1}";
        public const string StringConcatenationBrackets = "{0} ({1})";

        private static LocalizedText _myInstance;
        private readonly Dictionary<string, string> _cache = new Dictionary<string, string>();
        private LocalizedCultureEnum? _currentLocalizationCulture;

        private LocalizedText()
        {
        }

        public static LocalizedText MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new LocalizedText();
                }
                return _myInstance;
            }
        }

        public static string None
        {
            get { return MyInstance.GetLocalizedText(OwnFileName, "None", null, "None"); }
        }

        public static string NotYetImplemented
        {
            get { return MyInstance.GetLocalizedText(OwnFileName, "NotYetImplemented", null, "Not yet implemented"); }
        }

        private static string OwnFileName
        {
            get { return Assembly.GetExecutingAssembly().GetName().Name + ".mdb"; }
        }

        /// <summary>
        /// Culture the texts are given in; by default the one of the user interface's language.
        /// </summary>
        public LocalizedCultureEnum CurrentLocalizationCulture
        {
            get
            {
                if (!_currentLocalizationCulture.HasValue)
                {
                    LocalizedCultureEnum culture;
                    string language = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
                    if (!Enum.TryParse<LocalizedCultureEnum>(language, true, out culture))
                    {
                        culture = LocalizedCultureEnum.Undefined;
                    }
                    _currentLocalizationCulture = culture;
                }
                return _currentLocalizationCulture.Value;
            }
            set
            {
                _currentLocalizationCulture = value;
                ResetCache();
            }
        }

        /// <summary>
        /// Text number <paramref name="number"/> of <paramref name="domain"/>; shows "domain number" when missing.
        /// </summary>
        public string GetLocalizedText(string mdbFileName, string domain, int number)
        {
            return Find(mdbFileName, domain, number, null, string.Format(CultureInfo.InvariantCulture, "{0} {1}", domain, number));
        }

        /// <summary>
        /// Text number <paramref name="number"/> of the domain numbered <paramref name="domain"/>.
        /// </summary>
        public string GetLocalizedText(string mdbFileName, int domain, int number)
        {
            return GetLocalizedText(mdbFileName, domain.ToString(CultureInfo.InvariantCulture), number);
        }

        /// <summary>
        /// Text of <paramref name="key"/> in <paramref name="culture"/> (the current one when null);
        /// the default value, or the key when there is none, when the catalogue has no text.
        /// </summary>
        public string GetLocalizedText(string mdbFileName, string key, LocalizedCultureEnum? culture = null, string defaultValue = null)
        {
            return Find(mdbFileName, key, 0, culture, defaultValue ?? key);
        }

        /// <summary>
        /// Name of a culture in the current culture.
        /// </summary>
        public string GetLocalizedText(LocalizedCultureEnum culture)
        {
            return Find(OwnFileName, typeof(LocalizedCultureEnum).Name, (int)culture, null, culture.ToString());
        }

        public void ResetCache()
        {
            _cache.Clear();
        }

        private string Find(string fileName, string domain, int number, LocalizedCultureEnum? culture, string fallBack)
        {
            LocalizedCultureEnum wanted = culture ?? CurrentLocalizationCulture;
            string cacheKey = string.Join("|", fileName, domain, number.ToString(CultureInfo.InvariantCulture), wanted.ToString());
            string text;
            if (!_cache.TryGetValue(cacheKey, out text))
            {
                Dictionary<string, string> texts = ResourceFileManager.MyInstance.ReadTexts(fileName, domain, number);
                if (!texts.TryGetValue(wanted.ToString(), out text) && !texts.TryGetValue(LocalizedCultureEnum.Undefined.ToString(), out text))
                {
                    text = null;
                }
                _cache[cacheKey] = text;
            }
            return string.IsNullOrEmpty(text) ? fallBack : text;
        }
    }
}
