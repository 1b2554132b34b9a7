/*
 * Serializable order view with the same shape as the payment view: a B2C and a B2B customer id,
 * fixed outside the class once the constructor sets them.
 */
using System;

using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Summary description for OrderView.
    /// </summary>
    [Serializable]
    public class OrderView : BaseView
    {
        #region constructors
        public OrderView()
            : this(Guid.NewGuid().ToString(), String.Empty)
        {
        }

        /// <summary>
        /// Leaves both customer ids null; the parameterless constructor additionally assigns a new
        /// GUID string id and an empty representation.
        /// </summary>
        public OrderView(string id, string stringRepresentation)
            : this(id, stringRepresentation, null, null)
        {
        }

        public OrderView(string id, string stringRepresentation, string b2cCustomerId, string b2bCustomerId)
        {
            this.Id = id;
            this.StringRepresentation = stringRepresentation;

            B2CCustomerId = b2cCustomerId;
            B2BCustomerId = b2bCustomerId;
        }
        #endregion


        #region properties
        public string B2CCustomerId { get; private set; }
        public string B2BCustomerId { get; private set; }
        #endregion
    }
}
