/*
 * Declares reading, validating and saving the trace configuration, reading the trace file,
 * building an e-mail body and clearing trace data.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.ITraceService --------------------------
	public interface ITraceService
	{
		TraceConfigurationView GetTraceConfiguration();
		TraceConfigurationView GetTraceConfiguration(Torvozo.Services.SettingsLevelEnum levelToUpdate);
		TraceConfigurationValidationView ValidateTraceConfiguration(TraceConfigurationView traceConfigurationView);
		Torvozo.Services.ValidationView SetTraceConfiguration(TraceConfigurationView traceConfigurationView);
		Torvozo.Services.ValidationView IsTraceConfigurationModificationAllowed(LoginView login);
		/// <summary>
		/// The trace file is returned in two forms: raw bytes here, and its path as HTML text in
		/// GetTraceFilePathInHtml.
		/// </summary>
		byte[] GetTraceFileInBytes(LoginView login);
		string GetTraceFilePathInHtml(LoginView login);
		string GetEMailBody(LoginView login);
		/// <summary>
		/// Takes only the login and reports the outcome as a ValidationView.
		/// </summary>
		Torvozo.Services.ValidationView ClearTraceData(LoginView login);
	}
}
