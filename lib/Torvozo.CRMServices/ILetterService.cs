using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// The configuration of the letters, labels, mails and data export produced for orders:
    /// reading, checking and storing it, and the templates it starts from.
    /// </summary>
    public interface ILetterService
    {
        LetterConfigurationView GetLetterConfiguration();
        AttributeTypeView[] GetLetterConfigurationDefaultTemplates();
        ValidationView IsLetterConfigurationModificationAllowed(LoginView login);
        ValidationView SetLetterConfiguration(LetterConfigurationView letterConfiguration);
        LetterConfigurationValidationView ValidateLetterConfiguration(LetterConfigurationView letterConfiguration);
    }
}
