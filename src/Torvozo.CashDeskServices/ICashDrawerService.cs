/*
 * Contract to check a cash drawer right and to open the drawer, both reporting through
 * ValidationView.
 */
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	public interface ICashDrawerService
	{
		ValidationView GetCashDrawerRight(LoginView login, ShiftView shift, TransactionView transaction, CashDrawerFunctionEnum function);
		ValidationView OpenCashDrawer(LoginView login, ShiftView shift, TransactionView transaction);
	}
}
