using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// This class describes a sale profile.
    /// </summary>
    [Serializable()]
    public class SaleProfileView : BaseView
    {
        /// <summary>
        /// Initializes a new instance of the SaleProfileView class.
        /// </summary>
        public SaleProfileView()
            : this(System.Guid.NewGuid().ToString(), string.Empty)
        {
        }

        /// <summary>
        /// Initializes a new instance of the SaleProfileView class.
        /// </summary>
        /// <param name="id">The unique identifier of the sale profile.</param>
        /// <param name="stringRepresentation">String representation of the sale profile.</param>
        public SaleProfileView(string id, string stringRepresentation)
        {
            // The parameterless constructor passes a new GUID string here, so every default
            // instance has a distinct identifier.
            this.Id = id;
            // The default instance uses an empty string, not null, for its representation.
            this.StringRepresentation = stringRepresentation;
        }
    }
}
