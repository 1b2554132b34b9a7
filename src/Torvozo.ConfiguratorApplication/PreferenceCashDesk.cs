namespace Torvozo.ConfiguratorApplication
{
	using Torvozo.Services;
	using Torvozo.ConfiguratorPresentationLayer;
	using Torvozo.ConfiguratorServices;
	using TorvoZo.Windows.Forms;

	/// <summary>
	/// Class : PréférenceCashDesk.
	/// </summary>
	class PreferenceCashDesk : Preference
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="preferenceView">Preference view.</param>
		/// <param name="windowManagerOwner">Owner's window manager.</param>
		/// <param name="login">Login view.</param>
		public PreferenceCashDesk( IWindowManager windowManagerOwner, LoginView login, PreferenceView preferenceView )
			: base( windowManagerOwner, login, preferenceView )
		{
		}

		/// <summary>
		/// Content : niveau de l'objet
		/// </summary>
		public new SettingsLevelEnum Level { get { return SettingsLevelEnum.CashDesk; } }
	}
}
