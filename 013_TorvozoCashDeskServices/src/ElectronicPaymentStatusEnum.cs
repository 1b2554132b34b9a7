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
		Success,
		Pending = ElectronicPaymentPending,
		Cancelled,
		Failed = ElectronicPaymentFailed,
		Complete,
		AlreadyPending = PreviousPaymentPending,
	}
}
