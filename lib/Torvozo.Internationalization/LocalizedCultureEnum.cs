namespace Torvozo.Internationalization
{
    /// <summary>
    /// Cultures a text can be localized in. Undefined is the culture of the texts that serve
    /// every culture (the fall-back).
    /// </summary>
    public enum LocalizedCultureEnum
    {
        Undefined = 0,
        AboveMinimum = 1,
        De = 2,
        En = 3,
        Fr = 4,
        It = 5
    }
}
