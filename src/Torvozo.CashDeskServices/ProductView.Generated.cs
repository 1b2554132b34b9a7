/*
 * Carries one product's identity and classification: the Id and StringRepresentation inherited
 * from BaseView, plus three category ids and a ProductTypeEnum. Every constructor chains into the
 * six-argument one, so all instances are filled by the same assignments.
 */
using System;

namespace Torvozo.CashDeskServices {
    /// <summary>
    /// Lets the runtime's serializers write the instance fields, including the hidden backing
    /// fields of the auto-properties below.
    /// </summary>
    [Serializable]
    public class ProductView : Torvozo.Services.BaseView {
        #region Constructors
        /// <summary>
        /// Gives each default instance its own newly generated GUID string as Id, empty text and
        /// type Ticket.
        /// </summary>
        public ProductView() 
            : this(System.Guid.NewGuid().ToString(), string.Empty, ProductTypeEnum.Ticket) {
        }


        /// <summary>
        /// Passes null, not empty strings, for all three category ids.
        /// </summary>
        public ProductView(string id, string stringRepresentation, ProductTypeEnum type) : 
                this(id, stringRepresentation, null, null, null, type) {
        }

        /// <summary>
        /// Stores every argument as given, with no null or format checks, so a null id or an
        /// unknown category id is kept unchanged.
        /// </summary>
        public ProductView(string id, string stringRepresentation, string productCategoryId, string validityCategoryId, string consumerCategoryId, ProductTypeEnum type) {
            Id = id;
            StringRepresentation = stringRepresentation;
            ProductCategoryId = productCategoryId;
            ValidityCategoryId = validityCategoryId;
            ConsumerCategoryId = consumerCategoryId;
            Type = type;
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Holds only an id string; it is null when the instance was built with the zero- or
        /// three-argument constructor.
        /// </summary>
        public string ProductCategoryId {
            get;
            set;
        }

        public string ValidityCategoryId {
            get;
            set;
        }

        public string ConsumerCategoryId {
            get;
            set;
        }

        public ProductTypeEnum Type {
            get;
            set;
        }
        #endregion
    }
}
