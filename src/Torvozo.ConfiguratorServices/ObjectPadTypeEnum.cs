using System;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// Members carry implicit values 0 to 6 in declaration order, so ActionPad is 0 and also the
	/// value of an unset field. Appending new members keeps the existing numbers stable; inserting
	/// one shifts all that follow.
	/// </summary>
	public enum ObjectPadTypeEnum : int
	{
    /// <summary>
    /// Action Pad for activationg a solution.
    /// </summary>
    ActionPad,
    /// <summary>
    /// Contains all configuration settings for a B2B Customer.
    /// </summary>
    B2BCustomer,
    /// <summary>
    /// Presents a list of data of one kind.
    /// </summary>
    DataPresentation,
    /// <summary>
    /// Contains all configuration settings for a Payment Type.
    /// </summary>
    PaymentType,
    /// <summary>
    /// Mainly contains all settings that apply to the device it is assigned to.
    /// It is also used as a template for the user preferences 
    /// and the sales profiles preferences.
    /// </summary>
    Preference,
    /// <summary>
    /// Contains all configuration settings for a Price Category.
    /// </summary>
    PriceCategory,
    /// <summary>
    /// Contains all configuration settings for a products.
    /// </summary>
    Product,
    /// <summary>
    /// Contains all configuration settings for a catalog.
    /// </summary>
    Catalog,
    /// <summary>
    /// A pad whose kind the topic does not tell; the topic service provides it.
    /// </summary>
    Undefined,
	}
}
