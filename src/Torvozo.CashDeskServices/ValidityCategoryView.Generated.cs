/*
 * Describes one validity category: the Id and StringRepresentation from BaseView, plus a long
 * SortOrder and an IsTimeBased flag. Every constructor ends in the three-argument one, which sets
 * IsTimeBased to false, so the flag can only become true through its setter.
 */
using System;

namespace Torvozo.CashDeskServices {
    [Serializable]
    public class ValidityCategoryView : Torvozo.Services.BaseView {
        #region Constructors
        /// <summary>
        /// A new GUID string as Id and empty text, with SortOrder 0 supplied through the
        /// two-argument constructor.
        /// </summary>
        public ValidityCategoryView() 
            : this(System.Guid.NewGuid().ToString(), string.Empty) {
        }

        public ValidityCategoryView(string id, string stringRepresentation) :
                this(id, stringRepresentation, 0) {
        }


        /// <summary>
        /// IsTimeBased is not a parameter, so it is false after every constructor.
        /// </summary>
        public ValidityCategoryView(string id, string stringRepresentation, long sortOrder) {
            Id = id;
            StringRepresentation = stringRepresentation;
            SortOrder = sortOrder;
            IsTimeBased = false;
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Ordering key held as a long; 0 unless this three-argument constructor or the setter
        /// gives another value.
        /// </summary>
        public long SortOrder {
            get;
            set;
        }

        public bool IsTimeBased {
            get;
            set;
        }
        #endregion
    }
}
