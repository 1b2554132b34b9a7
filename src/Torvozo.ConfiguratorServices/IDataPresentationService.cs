using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// Services of the data presentations (how each list shows and sorts its objects): only the
	/// object pad questions.
	/// </summary>
	public interface IDataPresentationService : IObjectPadService
	{
	}
}
