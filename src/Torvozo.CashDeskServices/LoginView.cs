/*
 * Holds the login choices for the cash desk and can copy part of them onto a
 * Torvozo.Services.LoginView.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable()]
	public class LoginView : BaseView
	{
		public LoginView()
			: this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		/// <summary>
		/// Each instance has one services-side login, which GetServicesLogin reuses instead of
		/// creating a new one on each call.
		/// </summary>
		private Torvozo.Services.LoginView _servicesLogin = new Torvozo.Services.LoginView();

		public LoginView(string id, string stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}

		public LoginModeEnum LoginMode { get; set; }
		public string CultureId { get; set; }
		public string CompanyId { get; set; }
		public string SaleProfileId { get; set; }
		public string SaleProfilePassword { get; set; }
		public string UserId { get; set; }
		public string UserPassword { get; set; }

		/// <summary>
		/// Copies only CompanyId, CultureId and UserId before returning; the login mode, the sale
		/// profile and both passwords are not carried over.
		/// </summary>
		public Torvozo.Services.LoginView GetServicesLogin()
		{
			_servicesLogin.CompanyId = CompanyId;
			_servicesLogin.CultureId = CultureId;
			_servicesLogin.UserId = UserId;
			return _servicesLogin;
		}
	}
}
