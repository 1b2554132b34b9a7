/*
 * String keys for logo images, each built by appending a file name with a 16 or 32 suffix to one
 * shared prefix.
 */
namespace TorvoZo.Resources.Manual
{
	public static class Logo
	{
		/// <summary>
		/// The trailing dot keeps the joined name dotted, e.g. KEY + "ManualCash_16.png".
		/// </summary>
		private const string KEY = "TorvoZo.Resources.Manual.Logos.";

		public const string ManualCash16 = KEY + "ManualCash_16.png";
		public const string ManualCash32 = KEY + "ManualCash_32.png";

		public const string ManualCashBackOffice16 = KEY + "ManualCashBO_16.png";
		public const string ManualCashBackOffice32 = KEY + "ManualCashBO_32.png";

		public const string ManualCashFrontOffice16 = KEY + "ManualCashFO_16.png";		
		public const string ManualCashFrontOffice32 = KEY + "ManualCashFO_32.png";
	}
}
