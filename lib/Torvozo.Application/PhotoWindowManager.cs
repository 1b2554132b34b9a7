using System.Reflection;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// Window in which a photo is taken: its title and definition are those of the photo
    /// capture.
    /// </summary>
    public class PhotoWindowManager : SecondaryWindowManager
    {
        /// <summary>
        /// Localization domain of these texts; the order of the enum values must match the stored
        /// texts.
        /// </summary>
        private const int _cLocalizationDomain = 1;
        private enum LocalizationEnum
        {
            Title,
            Definition
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(Assembly.GetExecutingAssembly().GetName().Name + ".mdb", _cLocalizationDomain, (int)localizationNumber);
        }

        public PhotoWindowManager()
            : base(null, FindMessage(LocalizationEnum.Title), string.Empty, null, FindMessage(LocalizationEnum.Definition))
        {
        }
    }
}
