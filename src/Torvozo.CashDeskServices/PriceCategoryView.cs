/*
 * Serializable price category view with an Enabled flag; constructors chain so the parameterless
 * one yields a fresh GUID Id, empty representation and Enabled true.
 */
using System;
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class PriceCategoryView : BaseView
	{
		public PriceCategoryView(): this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		/// <summary>
		/// Defaults Enabled to true when the caller gives only id and representation.
		/// </summary>
		public PriceCategoryView(string id, string stringRepresentation): this(id, stringRepresentation, true)
		{
		}

		public PriceCategoryView(string id, string stringRepresentation, bool enabled)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			Enabled = enabled;
		}

		public bool Enabled { get; set; }
	}
}
