using System;
using TorvoZo.Windows.Forms;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class B2BCustomerView : BaseView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public B2BCustomerView()
            : this(Guid.NewGuid().ToString(), string.Empty)
        {
        }

        /// <summary>
        /// Initialize value with parameters
        /// </summary>
        /// <param name="id">Primary key</param>
        /// <param name="stringRepresentation">Remarkable data</param>
        public B2BCustomerView(string id, string stringRepresentation)
        {
            // The default constructor supplies a fresh Guid id and an empty representation.
            Id = id;
            StringRepresentation = stringRepresentation;
        }

        /// <summary>
        /// Get or set the internal reference
        /// </summary>
        public string InternalReference
        {
            // Left null by both constructors.
            get;
            set;
        }

    }
}
