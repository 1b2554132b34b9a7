/*
 * Abstract, memberless base whose XmlInclude attributes let XmlSerializer write and read a
 * ProductionParamsBase-typed value as any of the seven listed derived types.
 */
using System;
using System.Xml.Serialization;

namespace TorvoZo.Devices
{
	/// <summary>
	/// A new derived type must be added here, or XmlSerializer rejects it when it is serialized
	/// through the base type.
	/// </summary>
	[Serializable]
	[XmlInclude(typeof(TicketPrintParams))]
	[XmlInclude(typeof(ProductionParams))]
	[XmlInclude(typeof(TicketEjectParams))]
	[XmlInclude(typeof(DataCarrierWriteParams))]
	[XmlInclude(typeof(DataCarrierReadParams))]
	[XmlInclude(typeof(TicketEraseParams))]
	[XmlInclude(typeof(TicketFeedParams))]
	public abstract class ProductionParamsBase
	{
		protected ProductionParamsBase ()
		{
		}
	}
}
