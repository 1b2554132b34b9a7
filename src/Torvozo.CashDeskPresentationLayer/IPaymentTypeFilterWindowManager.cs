namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using TorvoZo.Resources.CashDeskServices;
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;

    /// <summary>
    /// Manages PaymentTypeFilterWindow.
    /// </summary>
    public interface IPaymentTypeFilterWindowManager
        : ISecondaryWindowManager, IWindowManager, INotifyPropertyChanged, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// Gets or sets the payment types.
        /// </summary>
        OneToOneRelationStruct[] PaymentTypes
        {
            // The selected payment type is expected to be one of these entries.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the selected payment type.
        /// </summary>
        OneToOneRelationStruct SelectedPaymentType
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a value which indicates if amount is indifferent or not.
        /// </summary>
        bool IndifferentAmount
        {
            // When set, the Amount value is not used as a filter criterion.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the amount value.
        /// </summary>
        decimal Amount
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the amount label.
        /// </summary>
        string AmountLabel
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the attributes.
        /// </summary>
        OneToOneRelationStruct[] Attributes
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the selected attribute.
        /// </summary>
        OneToOneRelationStruct SelectedAttribute
        {
            // Attribute, attribute value and their selections belong together, so the value list
            // is expected to match the selected attribute.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the attribute values.
        /// </summary>
        OneToOneRelationStruct[] AttributeValues
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the selected attribute value.
        /// </summary>
        OneToOneRelationStruct SelectedAttributeValue
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the enabled control flags.
        /// </summary>
        Controls4PaymentTypeFilterWindowEnum EnabledControls
        {
            // Flag values, so several controls can be enabled at once.
            get;
            set;
        }

        #endregion
    }
}
