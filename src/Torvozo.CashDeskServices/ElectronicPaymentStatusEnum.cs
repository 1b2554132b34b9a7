namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// ElectronicPaymentStatusEnum.
	/// </summary>
	public enum ElectronicPaymentStatusEnum
	{
		/// <summary>
		/// NotHandled is 0, the default for an unset status.
		/// </summary>
		NotHandled,
		PreviousPaymentPending,
		ElectronicPaymentDone,
		ElectronicPaymentPending,
		ElectronicPaymentFailed,
		ElectronicPaymentFailedWithPaymentValidation,
		// The same statuses under the names the callers give them.
		Success = ElectronicPaymentDone,
		Pending = ElectronicPaymentPending,
		Cancelled = NotHandled,
		Failed = ElectronicPaymentFailed,
		Complete = ElectronicPaymentFailedWithPaymentValidation,
		AlreadyPending = PreviousPaymentPending,
	}
}
