/*
 * A serializable view holding only the id and string representation inherited from BaseView; the
 * parameterless constructor assigns a new GUID string and an empty representation.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// Summary description for FamilyView.
    /// </summary>
    [Serializable]
    public class FamilyView : BaseView
    {
        #region constructors
        public FamilyView()
            : this(Guid.NewGuid().ToString(), String.Empty)
        {
        }

        public FamilyView(string id, string stringRepresentation)
        {
            this.Id = id;
            this.StringRepresentation = stringRepresentation;
        }

        #endregion

    }
}
