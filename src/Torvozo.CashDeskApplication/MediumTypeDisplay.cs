/*
 * Supplies three shared TypeDisplay objects that describe data carrier media for writing, reading
 * and recycling. Each has localized singular, plural and glossary texts from domain 32, plus the
 * same medium icon and 32 by 32 image. All three are built once during static initialization and
 * are afterwards only read through the properties.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;
using Torvozo.CashDeskServices;

namespace Torvozo.CashDeskApplication
{
    /// <summary> Returns displayable texts for data carrier media. </summary>
    public static class MediumTypeDisplay
    {
        #region Localization text

        private const int _cLocalizationDomain = 32;

        /// <summary>
        /// Values 0 to 8 are the text numbers in domain 32, three for each use, in singular, plural
        /// and glossary order. Inserting or reordering members shifts every later lookup.
        /// </summary>
        private enum LocalizationEnum
        {
            TypeSingularTextForWriting,
            TypePluralTextForWriting,
            TypeGlossaryDefinitionForWriting,

            TypeSingularTextForReading,
            TypePluralTextForReading,
            TypeGlossaryDefinitionForReading,

            TypeSingularTextForRecycling,
            TypePluralTextForRecycling,
            TypeGlossaryDefinitionForRecycling,
        }

        private static string FindMessage(LocalizationEnum localizationNumber) { return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber); }

        #endregion


        /// <summary>
        /// Static initializers run in declaration order, so the icon and image fields must stay
        /// above the TypeDisplay fields that read them; otherwise those fields would receive null.
        /// </summary>
        private static System.Drawing.Icon _iconMedium = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Medium");

        private static System.Drawing.Image _imgMedium32 = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Medium", 32, 32);

        /// <summary> Represents a TypeDisplay for writing media. </summary>
        public static TypeDisplay MyInstanceForWriting
        {
            get { return _myInstanceForWriting; }
        }
        /// <summary>
        /// The texts are fetched once here, so later changes to the localized texts do not reach
        /// these instances.
        /// </summary>
        private static TypeDisplay _myInstanceForWriting = new TypeDisplay(null, FindMessage(LocalizationEnum.TypeSingularTextForWriting), FindMessage(LocalizationEnum.TypePluralTextForWriting), _iconMedium, _imgMedium32, FindMessage(LocalizationEnum.TypeGlossaryDefinitionForWriting));

        /// <summary> Represents a TypeDisplay for reading media. </summary>
        public static TypeDisplay MyInstanceForReading
        {
            get { return _myInstanceForReading; }
        }
        private static TypeDisplay _myInstanceForReading = new TypeDisplay(null, FindMessage(LocalizationEnum.TypeSingularTextForReading), FindMessage(LocalizationEnum.TypePluralTextForReading), _iconMedium, _imgMedium32, FindMessage(LocalizationEnum.TypeGlossaryDefinitionForReading));

        /// <summary> Represents a TypeDisplay for recycling media. </summary>
        public static TypeDisplay MyInstanceForRecycling
        {
            get { return _myInstanceForRecycling; }
        }
        private static TypeDisplay _myInstanceForRecycling = new TypeDisplay(null, FindMessage(LocalizationEnum.TypeSingularTextForRecycling), FindMessage(LocalizationEnum.TypePluralTextForRecycling), _iconMedium, _imgMedium32, FindMessage(LocalizationEnum.TypeGlossaryDefinitionForRecycling));
    }
}
