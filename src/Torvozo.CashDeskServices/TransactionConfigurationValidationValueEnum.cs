/*
 * Results of checking transaction settings, with AllIsOK at 0. Members 1 to 6 stand for the letter
 * printer, two letter templates, the label printer, the label template and the data export file
 * path.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- TransactionConfigurationValidationValueEnum --------------------------
	public enum TransactionConfigurationValidationValueEnum
	{
		AllIsOK = 0,
		BadLetterPrinter,
		BadReservationLetterTemplate,
		BadNonconformityLetterTemplate,
		BadLabelPrinter,
		BadLabelTemplate,
		BadFilePathdataExport,
	} //TransactionConfigurationValidationValueEnum
}
