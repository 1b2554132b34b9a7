/*
 * Presents one ILoginService backed by the services held in RegisteredServices. Callers reach it
 * through MyInstance, register services by adding them to that list, and then call methods as they
 * would on a single login service. Each method passes ServicesHelper the list, its own MethodInfo
 * and an argument array in parameter order, using CallMethod, CallMethodWithIntersection or
 * CallMethodWithUnion depending on the method. ValidateLogin and SetLogin handle the empty and
 * single-service cases themselves.
 */
using System.Reflection;
using System.Collections.Generic;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	public sealed class LoginServiceManager : ILoginService
	{
		/// <summary>
		/// MyInstance creates this lazily, and the private constructor stops other code from making
		/// a second manager.
		/// </summary>
		private static LoginServiceManager _myInstance;
		/// <summary>
		/// Stays null until RegisteredServices is first read; ValidateLogin and SetLogin test this
		/// field directly so that they do not create the list.
		/// </summary>
		private List<ILoginService> _registeredServices;

		private LoginServiceManager()
		{
		}

		public static LoginServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
					_myInstance = new LoginServiceManager();
				return _myInstance;
			}
		}

		/// <summary>
		/// Returns the list itself, so adding or removing entries changes what every later call
		/// passes to ServicesHelper.
		/// </summary>
		public List<ILoginService> RegisteredServices
		{
			get
			{
				if (_registeredServices == null)
					_registeredServices = new List<ILoginService>();
				return _registeredServices;
			}
		}

		/// <summary>
		/// Queries and updates of rights go through CallMethodWithIntersection, with the login and
		/// the function packed in that order.
		/// </summary>
		public ValidationView GetLoginRight(LoginView login, LoginFunctionEnum function)
		{
			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, function });
		}

		public ValidationView SetLoginRight(LoginView login, LoginFunctionEnum function, bool authorized)
		{
			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, function, authorized });
		}

		/// <summary>
		/// This method takes no arguments, so it passes null as the argument array rather than an
		/// empty array.
		/// </summary>
		public ValidationView RetrieveKeyLoginParameters()
		{
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), null);
		}

		public LoginView GetKeyLogin()
		{
			return (LoginView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), null);
		}

		public LoginView GetAutoLogon()
		{
			return (LoginView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), null);
		}

		public ValidationView SetAutoLogon(LoginView autoLogon)
		{
			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { autoLogon });
		}

		public ValidationView IsRestartNeededAfterSetAutologon()
		{
			return (ValidationView)ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodInfo.GetCurrentMethod(), null);
		}

		/// <summary>
		/// The culture and company lists use CallMethodWithIntersection, while the single-item
		/// lookups by id use CallMethod.
		/// </summary>
		public CultureView[] GetCultures(LoginView login)
		{
			return (CultureView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		public CultureView GetCulture(LoginView login, string cultureId)
		{
			return (CultureView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, cultureId });
		}

		public CompanyView[] GetCompanies(LoginView login)
		{
			return (CompanyView[])ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		public CompanyView GetCompany(LoginView login, string companyId)
		{
			return (CompanyView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, companyId });
		}

		/// <summary>
		/// Attribute type arrays use plain CallMethod, unlike the culture and company lists.
		/// </summary>
		public AttributeTypeView[] GetLoginAttributeTypes(LoginView login)
		{
			return (AttributeTypeView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		public AttributeTypeView[] SetLoginAttribute(LoginView login, AttributeView attribute)
		{
			return (AttributeTypeView[])ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, attribute });
		}

		public LoginView UpdateLoginFromAttributes(LoginView login)
		{
			return (LoginView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		public SaleProfileView GetSaleProfile(LoginView login, string saleProfileId)
		{
			return (SaleProfileView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, saleProfileId });
		}

		public UserView GetUser(LoginView login, string userId)
		{
			return (UserView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login, userId });
		}

		/// <summary>
		/// With nothing registered, this returns null without calling the helper; with one service,
		/// it calls that service's ValidateLogin directly and returns its result unchanged; only
		/// with two or more services does the call go through CallMethod.
		/// </summary>
		public LoginValidationView ValidateLogin(LoginView login)
		{
			if (_registeredServices == null || _registeredServices.Count == 0)
				return null;

			if (_registeredServices.Count == 1)
				return _registeredServices[0].ValidateLogin(login);

			return (LoginValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		/// <summary>
		/// Uses the same three-way split as ValidateLogin: null for no services, a direct call for
		/// exactly one, and CallMethod otherwise.
		/// </summary>
		public ValidationView SetLogin(LoginView login)
		{
			if (_registeredServices == null || _registeredServices.Count == 0)
				return null;

			if (_registeredServices.Count == 1)
				return _registeredServices[0].SetLogin(login);

			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		public ValidationView LoadCashDeskAfterOnShown(LoginView login)
		{
			return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		public ShortView GetCashDesk(LoginView login)
		{
			return (ShortView)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}

		/// <summary>
		/// The helper's result is cast to string, so whatever it yields must be a string or null,
		/// or the cast throws InvalidCastException.
		/// </summary>
		public string GetSeasonName(LoginView login)
		{
			return (string)ServicesHelper.CallMethod(RegisteredServices, MethodInfo.GetCurrentMethod(), new object[] { login });
		}
	}
}
