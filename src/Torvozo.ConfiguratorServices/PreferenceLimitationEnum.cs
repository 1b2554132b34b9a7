/*
 * Has only None (0), so any default value already means no limitation.
 */
namespace Torvozo.ConfiguratorServices
{
	public enum PreferenceLimitationEnum : int
  {
    None,
  }
}
