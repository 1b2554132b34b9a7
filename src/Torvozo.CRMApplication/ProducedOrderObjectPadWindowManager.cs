/*
 * Configures the order pad window for submitted, complete sale orders. The constructor passes an
 * OrderLimitationView with SaleOrderProductCompleteSubmitted to BasicOrderObjectPadWindowManager
 * and puts the type list first in the validation layout. The overrides supply
 * HelperClass.ProducedOrderTypeDisplay and an accept button text read from localization domain 20.
 */
using System.Windows.Forms;
using Torvozo.Application;
using TorvoZo.Windows.Forms;
using Torvozo.Internationalization;
using Torvozo.CRMServices;
using Torvozo.Services;
namespace Torvozo.CRMApplication
{
	public class ProducedOrderObjectPadWindowManager : BasicOrderObjectPadWindowManager
	{
		#region LocalizationEnum
		private enum LocalizationEnum
		{
			ProduceReservations = 0
		}
		/// <summary>
		/// Domain 20 and the enum value as int (ProduceReservations is 0) pick the message from
		/// MdbFileName.
		/// </summary>
		private const int _cLocalizationDomain = 20;
		private static string FindMessage(ProducedOrderObjectPadWindowManager.LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}
		#endregion

		private TorvoZo.Windows.Forms.TypeDisplay[] _handledTypes;
		private TorvoZo.Windows.Forms.TypeDisplay _myTypeDisplay;
		private bool _isMyTypeDisplayInitNeeded = true;
		private string _acceptButtonText;

		public ProducedOrderObjectPadWindowManager( LoginView login) : base( login, new OrderLimitationView(OrderLimitationEnum.SaleOrderProductCompleteSubmitted)) 
		{
			// Set after the base constructor has run, so it replaces any layout chosen there.
			ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.TypeListFirst;
		}

		#region implementation of WindowManager
		public override TorvoZo.Windows.Forms.TypeDisplay[] HandledTypes
		{
			get
			{
				// Created on first read and cached, so every later read returns the same array.
				if (_handledTypes == null)
				{
					_handledTypes = new TorvoZo.Windows.Forms.TypeDisplay[] { HelperClass.ProducedOrderTypeDisplay };
				}
				return _handledTypes;
			}
		}
		public override TorvoZo.Windows.Forms.TypeDisplay MyTypeDisplay
		{
			get
			{
				// While the flag is true, each read takes the display again from HelperClass.
				if (_isMyTypeDisplayInitNeeded)
				{
					_myTypeDisplay = HelperClass.ProducedOrderTypeDisplay;
				}
				return _myTypeDisplay;
			}
		}
		public override string AcceptButtonText
		{
			get
			{
				// A null lookup result is not cached and is looked up again on the next read.
				if (_acceptButtonText == null)
				{
					_acceptButtonText = FindMessage(ProducedOrderObjectPadWindowManager.LocalizationEnum.ProduceReservations);
				}
				return _acceptButtonText;
			}
		}
		#endregion
	}
}
