using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// Default services above the ObjectPadService class
	/// </summary>
	public class DataPresentationService : ObjectPadService, IDataPresentationService
	{
	}
}
