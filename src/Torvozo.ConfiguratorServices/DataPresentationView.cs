using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// Object which contain data and help transfer
	/// </summary>
	[Serializable]
    public class DataPresentationView : BaseView
	{
		/// <summary>
		/// Initialize value
		/// </summary>
        public DataPresentationView()
            : this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		/// <summary>
		/// Initialize value with parameters
		/// </summary>
		/// <param name="id">Primary key</param>
		/// <param name="stringRepresentation">Remarkable data</param>
        public DataPresentationView(string id, string stringRepresentation)
		{
		    // The default constructor gives a new Guid id and an empty representation.
		    Id = id;
		    StringRepresentation = stringRepresentation;
		}
	}
}
