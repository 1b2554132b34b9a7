/*
 * Serializable view of a data carrier whose constructors chain down to the two-argument one: with
 * no argument the string representation is empty, and unless an id is given a new Guid string
 * becomes the Id.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class DataCarrierView : BaseView
    {
        public DataCarrierView()
            : this(String.Empty)
        {
        }

        public DataCarrierView(string stringRepresentation)
            : this(Guid.NewGuid().ToString(), stringRepresentation)
        {
        }

        public DataCarrierView(string id, string stringRepresentation)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
        }
    }
}
