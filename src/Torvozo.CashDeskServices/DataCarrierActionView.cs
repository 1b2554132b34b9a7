/*
 * Serializable view for a data carrier action whose constructors chain to the three-argument form.
 * With no arguments, StringRepresentation is empty. Whenever the id is not supplied, a new GUID
 * string becomes Id and Type defaults to DataCarrierActionTypeEnum.Immediate.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class DataCarrierActionView : BaseView
    {
        #region constructor

        public DataCarrierActionView()
            : this(String.Empty)
        {

        }

        public DataCarrierActionView(String stringRepresentation)
            : this(Guid.NewGuid().ToString(), stringRepresentation, DataCarrierActionTypeEnum.Immediate)
        {

        }

        public DataCarrierActionView(String id, String stringRepresentation, DataCarrierActionTypeEnum type)
        {
            Id = id;
            StringRepresentation = stringRepresentation;
            Type = type;
        }

        #endregion

        #region public properties

        public DataCarrierActionTypeEnum Type { get; set; }

        #endregion
    }
}
