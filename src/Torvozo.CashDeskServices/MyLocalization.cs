using System;
using System.Reflection;

namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// The message file of the cash desk services, which the cash desk's windows share.
	/// </summary>
	public static class MyLocalization
	{
		/// <summary>
		/// The assembly's simple name with ".mdb", i.e. "Torvozo.CashDeskServices.mdb".
		/// </summary>
		public static String MdbFileName
		{
			get { return Assembly.GetExecutingAssembly().GetName().Name + ".mdb"; }
		}
	}
}
