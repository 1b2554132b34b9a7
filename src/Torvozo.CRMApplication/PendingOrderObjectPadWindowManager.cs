/*
 * Configures the order pad window for pending purchase orders. Each constructor hands the base
 * class an OrderLimitationView, either with PurchaseOrderProductComplete or, when a deadline is
 * given, with PurchaseOrderProductCompleteValidationDeadlineReached and that deadline. The
 * overrides supply the HelperClass.PendingOrderTypeDisplay and an accept button text read from
 * localization domain 25.
 */
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.Internationalization;
using Torvozo.CRMServices;
using Torvozo.Services;
namespace Torvozo.CRMApplication
{
	public class PendingOrderObjectPadWindowManager : OrderObjectPadWindowManager
	{
		#region LocalizationEnum
		private enum LocalizationEnum
		{
			ProduceReservations = 0
		}
		/// <summary>
		/// Domain 25 and the enum value as int (ProduceReservations is 0) together pick the message
		/// from MdbFileName.
		/// </summary>
		private const int _cLocalizationDomain = 25;
		private static string FindMessage(PendingOrderObjectPadWindowManager.LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}
		#endregion


		private TorvoZo.Windows.Forms.TypeDisplay[] _handledTypes;
		private TorvoZo.Windows.Forms.TypeDisplay _myTypeDisplay;
		private bool _isMyTypeDisplayInitNeeded = true;
		private string _acceptButtonText;

		public PendingOrderObjectPadWindowManager( LoginView login) : base( login, new OrderLimitationView(OrderLimitationEnum.PurchaseOrderProductComplete)) {}
		/// <summary>
		/// The deadline travels with the limitation to the base class.
		/// </summary>
		public PendingOrderObjectPadWindowManager( LoginView login, System.TimeSpan deadline) : base( login, new OrderLimitationView(OrderLimitationEnum.PurchaseOrderProductCompleteValidationDeadlineReached, deadline)) {}

		#region implementation of WindowManager
		public override TorvoZo.Windows.Forms.TypeDisplay[] HandledTypes
		{
			get
			{
				// Built once and cached, so later reads return the same array instance.
				if (_handledTypes == null)
				{
					_handledTypes = new TorvoZo.Windows.Forms.TypeDisplay[] { HelperClass.PendingOrderTypeDisplay };
				}
				return _handledTypes;
			}
		}
		public override TorvoZo.Windows.Forms.TypeDisplay MyTypeDisplay
		{
			get
			{
				// While the flag is true, each read reloads the display from HelperClass.
				if (_isMyTypeDisplayInitNeeded)
				{
					_myTypeDisplay = HelperClass.PendingOrderTypeDisplay;
				}
				return _myTypeDisplay;
			}
		}
		public override string AcceptButtonText
		{
			get
			{
				// Looked up on first read; a null result from the lookup makes the next read look
				// it up again.
				if (_acceptButtonText == null)
				{
					_acceptButtonText = FindMessage(PendingOrderObjectPadWindowManager.LocalizationEnum.ProduceReservations);
				}
				return _acceptButtonText;
			}
		}
		#endregion
	}
}
