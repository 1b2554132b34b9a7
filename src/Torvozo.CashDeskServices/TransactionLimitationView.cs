/*
 * Limitation tied to at most one shift id: a null id gives the base a null list, and any other id
 * gives a one-element array.
 */
using System;

using Torvozo.Services;
using Torvozo.Helpers;

namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class TransactionLimitationView : ObjectPadLimitationView
	{
		public TransactionLimitationView(TransactionLimitationEnum limitation, String shiftId)
			: base(limitation, shiftId == null ? null : new String[] { shiftId })
		{ }

		/// <summary>
		/// Declared with new, so code holding an ObjectPadLimitationView reference reads the base
		/// property, not this TransactionLimitationEnum cast.
		/// </summary>
		new public TransactionLimitationEnum LimitationType
		{
			get { return (TransactionLimitationEnum)base.LimitationType; }
		}
	}
}
