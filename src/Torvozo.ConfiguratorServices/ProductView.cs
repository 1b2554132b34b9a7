using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class ProductView : BaseView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public ProductView()
            : this(Guid.NewGuid().ToString(), string.Empty)
        {
        }

        /// <summary>
        /// Initialize value with parameters
        /// </summary>
        /// <param name="id">Primary key</param>
        /// <param name="stringRepresentation">Remarkable data</param>
        public ProductView(string id, string stringRepresentation)
        {
            // The default constructor supplies a new Guid id.
            Id = id;
            StringRepresentation = stringRepresentation;
        }

        /// <summary>
        /// Get or set the internal reference
        /// </summary>
        public string InternalReference
        {
            // Null until it is set.
            get;
            set;
        }
    }
}
