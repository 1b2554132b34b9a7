/*
 * Supplies default ILoginService behaviour for the cash desk: each method, when
 * TraceHelper.UseMethodCallTracking is set, passes its own MethodInfo to
 * ServicesHelper.TraceMethodNotImplemented and then returns null. The class implements
 * ILoginService and every member is virtual, so a subclass can override only what it supplies and
 * be added to LoginServiceManager.RegisteredServices, leaving the rest on this null fallback.
 */
using System.Reflection;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	public class LoginService : ILoginService
	{
		/// <summary>
		/// Returns null rather than a ValidationView, so callers that read the result must check
		/// for null first.
		/// </summary>
		public virtual ValidationView GetLoginRight(LoginView login, LoginFunctionEnum function)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual ValidationView SetLoginRight(LoginView login, LoginFunctionEnum function, bool authorized)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Unlike most methods here, this one takes no login, but its default result is still null.
		/// </summary>
		public virtual ValidationView RetrieveKeyLoginParameters()
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// GetKeyLogin and GetAutoLogon return no LoginView by default, so callers get no login to
		/// use.
		/// </summary>
		public virtual LoginView GetKeyLogin()
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual LoginView GetAutoLogon()
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual ValidationView SetAutoLogon(LoginView autoLogon)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// The default is null, not a ValidationView reporting whether a restart is needed.
		/// </summary>
		public virtual ValidationView IsRestartNeededAfterSetAutologon()
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns null, not an empty array, so callers must check before iterating the cultures.
		/// </summary>
		public virtual CultureView[] GetCultures(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual CultureView GetCulture(LoginView login, string cultureId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// As with GetCultures, the default is a null array rather than an empty one.
		/// </summary>
		public virtual CompanyView[] GetCompanies(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual CompanyView GetCompany(LoginView login, string companyId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual AttributeTypeView[] GetLoginAttributeTypes(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns an AttributeTypeView array, not a ValidationView, and the default is null.
		/// </summary>
		public virtual AttributeTypeView[] SetLoginAttribute(LoginView login, AttributeView attribute)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// Returns null instead of the login it was given, so a caller that replaces its login with
		/// the result ends up with null.
		/// </summary>
		public virtual LoginView UpdateLoginFromAttributes(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual SaleProfileView GetSaleProfile(LoginView login, string saleProfileId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual UserView GetUser(LoginView login, string userId)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// The default is a null LoginValidationView, and LoginServiceManager passes that null
		/// straight back when an instance of this class is its only registered service.
		/// </summary>
		public virtual LoginValidationView ValidateLogin(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual ValidationView SetLogin(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual ValidationView LoadCashDeskAfterOnShown(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		public virtual ShortView GetCashDesk(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}

		/// <summary>
		/// The season name defaults to null, not an empty string.
		/// </summary>
		public virtual string GetSeasonName(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				ServicesHelper.TraceMethodNotImplemented(MethodInfo.GetCurrentMethod());
			return null;
		}
	}
}
