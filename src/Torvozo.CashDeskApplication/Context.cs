/*
 * Holds the login, shift, transaction and product operation together, so one object can pass them
 * to a window manager. Startup builds it with only login and shift.
 */
using Torvozo.CashDeskServices;
using Torvozo.Services;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace Torvozo.CashDeskApplication
{
	/// <summary>
	/// Plain mutable holder. Any value may be null, and no property is checked.
	/// </summary>
	public class Context
	{
		private LoginView									_login;
		private ShiftView									_shift;
		private TransactionView								_transaction;
		private ProductOperationView						_productOperation;

		public Context(LoginView login, ShiftView shift, 
					   TransactionView transaction, ProductOperationView productOperation)
		{
			Login = login;
			Shift = shift;
			Transaction = transaction;
			ProductOperation = productOperation;
		}

		public LoginView Login
		{
			get { return _login; }
			set { _login = value; }
		}

		public ShiftView Shift
		{
			get { return _shift; }
			set { _shift = value; }
		}

		public TransactionView Transaction
		{
			get { return _transaction; }
			set { _transaction = value; }
		}

		public ProductOperationView ProductOperation
		{
			get { return _productOperation; }
			set { _productOperation = value; }
		}
	}
}
