namespace Torvozo.ConfiguratorServices
{
	public enum PaymentTypeLimitationEnum : int
  {
    /// <summary>
    /// None is 0, the default value of any unset field of this type.
    /// </summary>
    None,
    /// <summary>
    /// Only the payment types authorized (those whose ids the limitation gives, all when none).
    /// </summary>
    Authorized,
  }
}
