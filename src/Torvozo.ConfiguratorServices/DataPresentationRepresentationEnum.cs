namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// Data representation used on presentation services list and tree
	/// </summary>
	public enum DataPresentationRepresentationEnum
	{
		/// <summary>
		/// Display just name
		/// </summary>
		Name,

		/// <summary>
		/// Display name and code, with name first
		/// </summary>
		NameCode,

		/// <summary>
		/// Display name and code, with code first
		/// </summary>
		CodeName,
	}
}
