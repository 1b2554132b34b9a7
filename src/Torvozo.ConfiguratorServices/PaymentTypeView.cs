using System;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Object which contain data and help transfer
    /// </summary>
    [Serializable]
    public class PaymentTypeView : BaseView
    {
        /// <summary>
        /// Initialize value
        /// </summary>
        public PaymentTypeView()
            : this(Guid.NewGuid().ToString(), string.Empty)
        {
        }

        /// <summary>
        /// Initialize value with parameters
        /// </summary>
        /// <param name="id">Primary key</param>
        /// <param name="stringRepresentation">Remarkable data</param>
        public PaymentTypeView(string id, string stringRepresentation)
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
            // Left null until it is set.
            get;
            set;
        }
    }
}
