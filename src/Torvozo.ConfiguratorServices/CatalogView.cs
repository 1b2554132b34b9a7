using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class CatalogView : BaseView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public CatalogView()
            : this(Guid.NewGuid().ToString(), string.Empty)
        {
        }

        /// <summary>
        /// Initialize value with parameters
        /// </summary>
        /// <param name="id">Primary key</param>
        /// <param name="stringRepresentation">Remarkable data</param>
        public CatalogView(string id, string stringRepresentation)
        {
            // The default constructor gives a new Guid id, so default catalogs never share an id.
            Id = id;
            StringRepresentation = stringRepresentation;
        }

        /// <summary>
        /// Get or set the internal reference
        /// </summary>
        public string InternalReference
        {
            // Not initialised here, so it stays null until set.
            get;
            set;
        }
    }
}
