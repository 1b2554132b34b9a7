/*
 * A user control for editing one card's status, contract type, contract, delivery and validity end
 * dates, blocking reason and print flag. InitializeProperties must be called first: it snapshots
 * the given card into two copies, fills each picker from CardServiceManager lists and picks
 * defaults from them, and applies per-user rights. The selection-changed handlers write the user's
 * choices into the working copy and refill or reset the dependent pickers. Once the dialog is
 * done, the host reads the result with GetNewCardProperties and CardHasToBeIssued. The constructor
 * registers the editable controls for touch-screen use, and Dispose unregisters them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
	internal class ControlCard : UserControl
	{
		/// <summary>
		/// Domain number passed to the localized-text lookup; each LocalizationEnum value is an
		/// entry index within this domain.
		/// </summary>
		private const int _cLocalizationDomain = 14;
		private enum LocalizationEnum
		{
			Status = 0,
			Contract = 1,
			DeliveryDate = 2,
			ValidityEndDate = 3,
			BlockingReason = 4,
			BlockingDate = 5,
			Issuing = 6,
			Print = 7,
			Blocked = 8,
			Valid = 9,
			Type = 10
		}

		/// <summary>
		/// Looks up one caption from the localization database by its index within this control's
		/// domain.
		/// </summary>
		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		/// <summary>
		/// The two choices shown in the status picker; each one is stored as the RelatedObject of a
		/// OneToOneRelationStruct.
		/// </summary>
		private enum Status
		{
			Valid,
			Blocked
		}

		private IWindowManager _windowManagerOwner;
		private LoginView _login;
		private ShortView _b2cSV;

		/// <summary>
		/// Snapshot of the card as given, never edited afterwards; the status handler reads it to
		/// restore the original dates and blocking date.
		/// </summary>
		private CardView _initCard;
		/// <summary>
		/// Working copy that the handlers edit and that GetNewCardProperties returns.
		/// </summary>
		private CardView _currentCard;

		private bool _isCardCreation;

		/// <summary>
		/// Last status handled by oneToOneStatus_SelectedObjectChanged; the handler resets fields
		/// only when the new selection differs from this value.
		/// </summary>
		private Status _actualStatus;

		/// <summary>
		/// Stays false until InitializeProperties finishes, so the handlers that check it ignore
		/// the change events caused by filling and preselecting the pickers.
		/// </summary>
		private bool _isInitialized;

		private IContainer components;
		private Panel panelValid;
		private DateTimePicker dateTimePickerValidityEndDate;
		private Label labelContract;
		private Label labelValidityEndDate;
		private Label labelDeliveryDate;
		private DateTimePicker dateTimePickerDeliveryDate;
		private Panel panelBlocked;
		private Label labelBlockDateValue;
		private Label labelBlockDate;
		private Label labelBlockReason;
		private Label labelStatus;
		private CheckBox checkBoxPrint;
		private Label labelIssuing;
		private OneToOneRelation oneToOneStatus;
		private OneToOneRelation oneToOneBlockReason;
		private OneToOneRelation oneToOneContract;
		private OneToOneRelation oneToOneContractType;
		private Label labelContractType;

		/// <summary>
		/// Default picker entries found during InitializeProperties; a null RelatedObject means no
		/// entry was available.
		/// </summary>
		private OneToOneRelationStruct _defaultContractTypeToSelect = new OneToOneRelationStruct(null, string.Empty);
		private OneToOneRelationStruct _defaultContractToSelect = new OneToOneRelationStruct(null, string.Empty);
		/// <summary>
		/// Default contract computed after a contract-type change, kept apart from the one computed
		/// at initialization.
		/// </summary>
		private OneToOneRelationStruct _newDefaultContractToSelect = new OneToOneRelationStruct(null, string.Empty);
		private OneToOneRelationStruct _defaultReasonToSelect = new OneToOneRelationStruct(null, string.Empty);

		public ControlCard()
		{
			InitializeComponent();

			// Captions come from the localization database only at run time; in the designer, the
			// texts set in InitializeComponent are kept.
			if (!DesignMode)
			{
				string colon = LocalizedText.Colon;
				labelStatus.Text = FindMessage(LocalizationEnum.Status) + colon;
				labelContractType.Text = FindMessage(LocalizationEnum.Type) + colon;
				labelContract.Text = FindMessage(LocalizationEnum.Contract) + colon;
				labelDeliveryDate.Text = FindMessage(LocalizationEnum.DeliveryDate) + colon;
				labelValidityEndDate.Text = FindMessage(LocalizationEnum.ValidityEndDate) + colon;
				labelBlockDate.Text = FindMessage(LocalizationEnum.BlockingDate) + colon;
				labelBlockReason.Text = FindMessage(LocalizationEnum.BlockingReason) + colon;
				labelIssuing.Text = FindMessage(LocalizationEnum.Issuing) + colon;
				checkBoxPrint.Text = FindMessage(LocalizationEnum.Print);
			}

			// A null right counts as allowed, as it does for every ValidationView check in this
			// control; with the right, the editable controls get Add, otherwise Remove.
			ValidationView tsRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
			if (tsRight == null || tsRight.Value)
			{
				oneToOneStatus.Add();
				oneToOneContractType.Add();
				oneToOneContract.Add();
				dateTimePickerDeliveryDate.Add(PresentationLayerHelper.PadDateTime);
				dateTimePickerValidityEndDate.Add(PresentationLayerHelper.PadDateTime);
				oneToOneBlockReason.Add();
			}
			else
			{
				oneToOneStatus.Remove();
				oneToOneContractType.Remove();
				oneToOneContract.Remove();
				dateTimePickerDeliveryDate.Remove();
				dateTimePickerValidityEndDate.Remove();
				oneToOneBlockReason.Remove();
			}

			oneToOneContract.ResetButtonBrowseImage();
			oneToOneContract.ResetButtonEditImage();
		}

		/// <summary>
		/// Must run before the control is used. It copies initialCard field by field into _initCard
		/// and _currentCard, so editing one never changes the other or the caller's object.
		/// </summary>
		public void InitializeProperties(IWindowManager windowManagerOwner, LoginView login, BasicB2CCustomer b2cCustomer, CardView initialCard, bool isCardCreation)
		{
			_windowManagerOwner = windowManagerOwner;
			_login = login;
			_b2cSV = BasicB2CCustomer.BasicB2CCustomerToShortView(b2cCustomer);

			_isCardCreation = isCardCreation;

			// _initCard has to be a CLONING of initialCard
			_initCard = new CardView();
			_initCard.Id = initialCard.Id;
			_initCard.StringRepresentation = initialCard.StringRepresentation;
			_initCard.BlockingDate = initialCard.BlockingDate;
			_initCard.BlockingReasonId = initialCard.BlockingReasonId;
			_initCard.ContractId = initialCard.ContractId;
			_initCard.ContractTypeId = initialCard.ContractTypeId;
			_initCard.CreationDate = initialCard.CreationDate;
			_initCard.DeliveryDate = initialCard.DeliveryDate;
			_initCard.Favourite = initialCard.Favourite;
			_initCard.ValidityEndDate = initialCard.ValidityEndDate;

			// _currentCard has to be a CLONING of initialCard
			_currentCard = new CardView();
			_currentCard.Id = initialCard.Id;
			_currentCard.StringRepresentation = initialCard.StringRepresentation;
			_currentCard.BlockingDate = initialCard.BlockingDate;
			_currentCard.BlockingReasonId = initialCard.BlockingReasonId;
			_currentCard.ContractId = initialCard.ContractId;
			_currentCard.ContractTypeId = initialCard.ContractTypeId;
			_currentCard.CreationDate = initialCard.CreationDate;
			_currentCard.DeliveryDate = initialCard.DeliveryDate;
			_currentCard.Favourite = initialCard.Favourite;
			_currentCard.ValidityEndDate = initialCard.ValidityEndDate;

			// blocking date
			labelBlockDateValue.Text = DateTime.Now.ToString();

			// issuing
			if (_isCardCreation)
			{
				checkBoxPrint.Checked = true;
				checkBoxPrint.Enabled = false;
			}

			// contract type
			ShortView[] listContractType = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.ContractTypeForB2C);
			if (listContractType != null)
			{
				List<OneToOneRelationStruct> source = new List<OneToOneRelationStruct>();
				foreach (ShortView card in listContractType)
				{
					source.Add(new OneToOneRelationStruct(card, card.StringRepresentation));
					// Prefer the entry whose Id matches the card's contract type; if none matches,
					// the first entry is used. For example, with entries A, B, C and
					// ContractTypeId equal to B's Id, the default is B, and with an unknown Id it
					// is A.
					if (card.Id == _currentCard.ContractTypeId)
					{
						_defaultContractTypeToSelect = source[source.Count - 1];
					}
				}

				if (_defaultContractTypeToSelect.RelatedObject == null && source != null && source.Count > 0)
				{
					_defaultContractTypeToSelect = source[0];
				}
				oneToOneContractType.FillValuesList(source.ToArray());
			}
			else
			{
				oneToOneContractType.FillValuesList(new OneToOneRelationStruct[] { });
				_defaultContractTypeToSelect = default(OneToOneRelationStruct);
			}
			// The picker is usable only if the service returned at least one entry; for an
			// existing card, the change-type right can then disable it.
			oneToOneContractType.Enabled = (listContractType != null && listContractType.Length > 0);
			if (!_isCardCreation && oneToOneContractType.Enabled)
			{
				ValidationView changeTypeRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToChangeType);
				oneToOneContractType.Enabled = (changeTypeRight == null || changeTypeRight.Value);
			}

			// contract
			ShortView[] listContract = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.ContractForB2C);
			if (listContract != null)
			{
				List<OneToOneRelationStruct> source = new List<OneToOneRelationStruct>();
				foreach (ShortView contract in listContract)
				{
					source.Add(new OneToOneRelationStruct(contract, contract.StringRepresentation));
					if (contract.Id == _currentCard.ContractId)
					{
						_defaultContractToSelect = source[source.Count - 1];
					}
				}

				if (_defaultContractToSelect.RelatedObject == null && source != null && source.Count > 0)
				{
					_defaultContractToSelect = source[0];
				}
				oneToOneContract.FillValuesList(source.ToArray());
			}
			else
			{
				oneToOneContract.FillValuesList(new OneToOneRelationStruct[] { });
				_defaultContractToSelect = default(OneToOneRelationStruct);
			}
			// Both buttons start hidden and are shown again only by the rights checks below.
			oneToOneContract.ButtonBrowseVisible = false;
			oneToOneContract.ButtonEditVisible = false;
			oneToOneContract.Enabled = (listContract != null && listContract.Length > 0);
			if (!_isCardCreation && oneToOneContract.Enabled)
			{
				// For an existing card, the contract picker is gated by the same change-type right
				// as the contract type; the change-contract right then decides only whether the
				// browse button is shown.
				ValidationView changeTypeRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToChangeType);
				oneToOneContract.Enabled = (changeTypeRight == null || changeTypeRight.Value);
			}
			if (oneToOneContract.Enabled)
			{
				ValidationView changeContractRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToChangeContract);
				oneToOneContract.ButtonBrowseVisible = (changeContractRight == null || changeContractRight.Value);
			}
			ValidationView viewContractRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToViewTrsContract);
			// At this point no contract is selected yet, so this normally hides the edit button;
			// it is computed again after the status selection at the end of the method.
			oneToOneContract.ButtonEditVisible = (viewContractRight == null || viewContractRight.Value) && oneToOneContract.SelectedObject != null;

			// block reason
			ShortView[] listBlockReason = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.BlockingReason);
			if (listBlockReason != null)
			{
				List<OneToOneRelationStruct> source = new List<OneToOneRelationStruct>();
				foreach (ShortView reason in listBlockReason)
				{
					source.Add(new OneToOneRelationStruct(reason, reason.StringRepresentation));
					if (reason.Id == _currentCard.BlockingReasonId)
					{
						_defaultReasonToSelect = source[source.Count - 1];
					}
				}

				if (_defaultReasonToSelect.RelatedObject == null && source != null && source.Count > 0)
				{
					_defaultReasonToSelect = source[0];
				}
				oneToOneBlockReason.FillValuesList(source.ToArray());
			}
			else
			{
				oneToOneBlockReason.FillValuesList(new OneToOneRelationStruct[] { });
				_defaultReasonToSelect = default(OneToOneRelationStruct);
			}
			// Block reasons follow the same pattern of matching Id, falling back to the first
			// entry, and leaving the picker empty on null, but no right is checked here.
			oneToOneBlockReason.Enabled = (listBlockReason != null && listBlockReason.Length > 0);

			// status
			OneToOneRelationStruct statusValid = new OneToOneRelationStruct(Status.Valid, FindMessage(LocalizationEnum.Valid));
			OneToOneRelationStruct statusBlocked = new OneToOneRelationStruct(Status.Blocked, FindMessage(LocalizationEnum.Blocked));

			List<OneToOneRelationStruct> source2 = new List<OneToOneRelationStruct>();
			// A new card can only be Valid. An existing unblocked card offers Valid and, if
			// blocking is allowed, Blocked. A blocked card offers Blocked and, if unblocking is
			// allowed, Valid.
			if (isCardCreation == true)
			{
				source2.Add(statusValid);
				oneToOneStatus.Enabled = false;
			}
			else
			{
				if (string.IsNullOrEmpty(_currentCard.BlockingReasonId))
				{
					source2.Add(statusValid);
					ValidationView blockRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToBlock);
					if (blockRight == null || blockRight.Value)
					{
						source2.Add(statusBlocked);
					}
				}
				else
				{
					source2.Add(statusBlocked);
					ValidationView unblockRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToUnblock);
					if (unblockRight == null || unblockRight.Value)
					{
						source2.Add(statusValid);
					}
				}
			}

			// Set to the opposite of the status selected just below. When the status handler runs
			// for that selection, its comparison then does not return early, and the default
			// contract type, contract, dates and reason get applied.
			if (string.IsNullOrEmpty(_currentCard.BlockingReasonId))
			{
				_actualStatus = Status.Blocked;
			}
			else
			{
				_actualStatus = Status.Valid;
			}

			oneToOneStatus.FillValuesList(source2.ToArray());
			if (string.IsNullOrEmpty(_currentCard.BlockingReasonId))
			{
				oneToOneStatus.SelectedObject = statusValid;
			}
			else
			{
				oneToOneStatus.SelectedObject = statusBlocked;
			}
			// Computed again because the status handler may have just selected the default
			// contract.
			oneToOneContract.ButtonEditVisible = (viewContractRight == null || viewContractRight.Value) && oneToOneContract.SelectedObject != null;

			_isInitialized = true;
		}

		/// <summary>
		/// Returns the working card itself, not a copy. If Blocked is selected, it first stores the
		/// chosen reason, and the displayed blocking date when there is a reason. For Valid, any
		/// clearing of BlockingReasonId is left to the block-reason handler.
		/// </summary>
		public CardView GetNewCardProperties()
		{
			Status status = Status.Valid;
			if (oneToOneStatus.SelectedObject != null)
			{
				status = (Status)((OneToOneRelationStruct)oneToOneStatus.SelectedObject).RelatedObject;
			}
			else
			{
				status = Status.Valid;
			}

			if (status == Status.Blocked)
			{
				if (oneToOneBlockReason.SelectedObject != null)
				{
					_currentCard.BlockingReasonId = ((ShortView)((OneToOneRelationStruct)oneToOneBlockReason.SelectedObject).RelatedObject).Id;
				}
				else
				{
					_currentCard.BlockingReasonId = null;
				}
				if (!string.IsNullOrEmpty(_currentCard.BlockingReasonId))
				{
					_currentCard.BlockingDate = DateTime.Parse(labelBlockDateValue.Text);
				}
			}

			return _currentCard;
		}

		/// <summary>
		/// Reports whether the card should be printed. The status handler unchecks the box on a
		/// switch to Blocked, and it stays checked and disabled for a new card.
		/// </summary>
		public bool CardHasToBeIssued()
		{
			return checkBoxPrint.Checked;
		}

		/// <summary>
		/// This handler does not check _isInitialized, so it also runs during InitializeProperties.
		/// Panels are enabled on every call, but the resets below run only when the status really
		/// changes.
		/// </summary>
		private void oneToOneStatus_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (oneToOneStatus.SelectedObject != null && oneToOneStatus.SelectedObject is OneToOneRelationStruct)
			{
				Status newStatus = (Status)((OneToOneRelationStruct)oneToOneStatus.SelectedObject).RelatedObject;

				panelValid.Enabled = newStatus == Status.Valid;
				panelBlocked.Enabled = !(newStatus == Status.Valid);

				if (_actualStatus == newStatus)
				{
					return;
				}

				_actualStatus = newStatus;

				// contract type
				if (_defaultContractTypeToSelect.RelatedObject != null)
				{
					oneToOneContractType.SelectedObject = _defaultContractTypeToSelect;
				}
				else
				{
					oneToOneContractType.SelectedObject = null;
				}
				// contract
				if (_defaultContractToSelect.RelatedObject != null)
				{
					oneToOneContract.SelectedObject = _defaultContractToSelect;
				}
				else
				{
					oneToOneContract.SelectedObject = null;
				}
				// delivery date
				if (dateTimePickerDeliveryDate.MinDate <= _initCard.DeliveryDate && dateTimePickerDeliveryDate.MaxDate >= _initCard.DeliveryDate)
				{
					dateTimePickerDeliveryDate.Value = _initCard.DeliveryDate;
				}
				else
				{
					dateTimePickerDeliveryDate.Value = dateTimePickerDeliveryDate.MinDate;
				}
				// validity date
				if (dateTimePickerValidityEndDate.MinDate <= _initCard.ValidityEndDate && dateTimePickerValidityEndDate.MaxDate >= _initCard.ValidityEndDate)
				{
					dateTimePickerValidityEndDate.Value = _initCard.ValidityEndDate;
				}
				else
				{
					dateTimePickerValidityEndDate.Value = dateTimePickerValidityEndDate.MinDate;
				}
				// blocking date
				if (!string.IsNullOrEmpty(_initCard.BlockingReasonId))
				{
					labelBlockDateValue.Text = _initCard.BlockingDate.ToString();
				}

				if (newStatus == Status.Valid)
				{
					oneToOneBlockReason.SelectedObject = null;
				}
				else
				{
					// not issuable again because of any change in ContractType, Contract, DeliveryDate or ValidityEndDate
					checkBoxPrint.Checked = false;

					if (_defaultReasonToSelect.RelatedObject != null)
					{
						oneToOneBlockReason.SelectedObject = _defaultReasonToSelect;
					}
					else
					{
						oneToOneBlockReason.SelectedObject = null;
					}
				}
			}
		}

		/// <summary>
		/// On a real contract-type change, it clears the card's contract, reloads the contracts
		/// allowed for the new type, and reapplies the contract picker rights, the same way
		/// InitializeProperties does.
		/// </summary>
		private void oneToOneContractType_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (!_isInitialized)
			{
				return;
			}

			string contractTypeId = null;
			if (oneToOneContractType.SelectedObject != null && oneToOneContractType.SelectedObject is OneToOneRelationStruct)
			{
				contractTypeId = ((ShortView)((OneToOneRelationStruct)oneToOneContractType.SelectedObject).RelatedObject).Id;
			}

			if (contractTypeId != _currentCard.ContractTypeId)
			{
				_currentCard.ContractTypeId = contractTypeId;
				_currentCard.ContractId = null;
				_newDefaultContractToSelect = new OneToOneRelationStruct(null, string.Empty);

				// contract
				ShortView[] listContract = CardServiceManager.MyInstance.GetListItem(_login, _currentCard, CardDataListEnum.ContractForB2C);
				if (listContract != null)
				{
					List<OneToOneRelationStruct> source = new List<OneToOneRelationStruct>();
					foreach (ShortView contract in listContract)
					{
						source.Add(new OneToOneRelationStruct(contract, contract.StringRepresentation));
						// ContractId was just cleared, so this matches only an entry with a null
						// Id; otherwise the first entry becomes the default and is selected below.
						if (contract.Id == _currentCard.ContractId)
						{
							_newDefaultContractToSelect = source[source.Count - 1];
						}
					}

					if (_newDefaultContractToSelect.RelatedObject == null && source != null && source.Count > 0)
					{
						_newDefaultContractToSelect = source[0];
					}
					oneToOneContract.FillValuesList(source.ToArray());
					if (_newDefaultContractToSelect.RelatedObject != null)
					{
						oneToOneContract.SelectedObject = _newDefaultContractToSelect;
					}
				}
				else
				{
					oneToOneContract.FillValuesList(new OneToOneRelationStruct[] { });
					_newDefaultContractToSelect = default(OneToOneRelationStruct);
				}
				oneToOneContract.ButtonBrowseVisible = false;
				oneToOneContract.ButtonEditVisible = false;
				oneToOneContract.Enabled = (listContract != null && listContract.Length > 0);
				if (!_isCardCreation && oneToOneContract.Enabled)
				{
					ValidationView changeTypeRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToChangeType);
					oneToOneContract.Enabled = (changeTypeRight == null || changeTypeRight.Value);
				}
				if (oneToOneContract.Enabled)
				{
					ValidationView changeContractRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToChangeContract);
					oneToOneContract.ButtonBrowseVisible = (changeContractRight == null || changeContractRight.Value);
				}
				ValidationView viewContractRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToViewTrsContract);
				oneToOneContract.ButtonEditVisible = (viewContractRight == null || viewContractRight.Value) && oneToOneContract.SelectedObject != null;
			}
		}

		#region managing managed contract

		/// <summary>
		/// Opens the account picker window under a wait cursor. If exactly one item is chosen with
		/// OK, the contract list is replaced by that single item.
		/// </summary>
		private void oneToOneContract_BrowseButtonClicked(object sender, EventArgs e)
		{
			Cursor cachedCursor = ParentForm == null ? null : ParentForm.Cursor;
			if (ParentForm != null)
			{
				ParentForm.Cursor = Cursors.WaitCursor;
			}

			IWindowManager ownerToUse = GetWindowManagerToUse();

			string currentB2CId = null;
			if (_b2cSV != null)
			{
				currentB2CId = _b2cSV.Id;
			}

			using (B2CAccountObjectPadWindowManager contractObjectPadWindowManager = new B2CAccountObjectPadWindowManager(_login, currentB2CId))
			{
				PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(contractObjectPadWindowManager, null));

				if (contractObjectPadWindowManager.DialogResult == DialogResult.OK && contractObjectPadWindowManager.SelectedIds != null && contractObjectPadWindowManager.SelectedIds.Length == 1)
				{
					ShortView selectedItem = B2CCustomerServiceManager.MyInstance.GetShortView(_login, (string)contractObjectPadWindowManager.SelectedIds[0]);
					oneToOneContract.FillValuesList(new OneToOneRelationStruct[] { new OneToOneRelationStruct(selectedItem, selectedItem.StringRepresentation) });
				}
			}

			if (ParentForm != null)
			{
				ParentForm.Cursor = cachedCursor;
			}
		}

		/// <summary>
		/// Opens the property sheet of the selected contract, found by its Id, under a wait cursor;
		/// nothing happens if there is no selected ShortView, its Id is empty, or no full view is
		/// returned.
		/// </summary>
		private void oneToOneContract_EditButtonClicked(object sender, EventArgs e)
		{
			Cursor cachedCursor = ParentForm == null ? null : ParentForm.Cursor;
			if (ParentForm != null)
			{
				ParentForm.Cursor = Cursors.WaitCursor;
			}

			if (oneToOneContract.SelectedObject is OneToOneRelationStruct && ((OneToOneRelationStruct)oneToOneContract.SelectedObject).RelatedObject is ShortView)
			{
				string contractId = ((ShortView)((OneToOneRelationStruct)oneToOneContract.SelectedObject).RelatedObject).Id;
				if (!string.IsNullOrEmpty(contractId))
				{
					B2CCustomerView contractCompleteView = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, contractId.ToString());
					if (contractCompleteView != null)
					{
						using (B2CCustomerPropertySheetWindowManager contractPropertysheetWindowManager = new B2CCustomerPropertySheetWindowManager(_login, contractCompleteView, true, false))
						{
							PresentationLayerHelper.OnSecondaryWindowRequired(FindForm(), new SecondaryWindowEventArgs(contractPropertysheetWindowManager, null));
						}
					}
				}
			}

			if (ParentForm != null)
			{
				ParentForm.Cursor = cachedCursor;
			}
		}

		/// <summary>
		/// Stores the selected contract Id, or null, and computes the browse and edit button
		/// visibility again, because the rights are checked against the updated card.
		/// </summary>
		private void oneToOneContract_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (!_isInitialized)
			{
				return;
			}

			if (oneToOneContract.SelectedObject != null && oneToOneContract.SelectedObject is OneToOneRelationStruct)
			{
				_currentCard.ContractId = ((ShortView)((OneToOneRelationStruct)oneToOneContract.SelectedObject).RelatedObject).Id;
			}
			else
			{
				_currentCard.ContractId = null;
			}

			ValidationView changeContractRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToChangeContract);
			oneToOneContract.ButtonBrowseVisible = (changeContractRight == null || changeContractRight.Value);
			ValidationView viewContractRight = CardServiceManager.MyInstance.GetCardRight(_login, _b2cSV, _currentCard, CardFunctionEnum.IsAllowedToViewTrsContract);
			oneToOneContract.ButtonEditVisible = (viewContractRight == null || viewContractRight.Value) && oneToOneContract.SelectedObject != null;
		}

		#endregion

		#region managing delivery and validity date

		/// <summary>
		/// The date handlers copy the picker value into the working card only after initialization,
		/// so filling the pickers does not overwrite the card's dates.
		/// </summary>
		private void dateTimePickerDeliveryDate_ValueChanged(object sender, EventArgs e)
		{
			if (!_isInitialized)
			{
				return;
			}

			_currentCard.DeliveryDate = dateTimePickerDeliveryDate.Value;
		}
		private void dateTimePickerValidityEndDate_ValueChanged(object sender, EventArgs e)
		{
			if (!_isInitialized)
			{
				return;
			}

			_currentCard.ValidityEndDate = dateTimePickerValidityEndDate.Value;
		}
		/// <summary>
		/// While Blocked is selected, it stores the chosen reason and, if there is one, the
		/// displayed blocking date; while Valid is selected, the reason is cleared.
		/// </summary>
		private void oneToOneBlockReason_SelectedObjectChanged(object sender, EventArgs e)
		{
			if (!_isInitialized)
			{
				return;
			}

			Status status = Status.Valid;
			if (oneToOneStatus.SelectedObject != null && oneToOneStatus.SelectedObject is OneToOneRelationStruct)
			{
				status = (Status)((OneToOneRelationStruct)oneToOneStatus.SelectedObject).RelatedObject;
			}
			else
			{
				status = Status.Valid;
			}

			if (status == Status.Blocked)
			{
				if (oneToOneBlockReason.SelectedObject != null && oneToOneBlockReason.SelectedObject is OneToOneRelationStruct)
				{
					_currentCard.BlockingReasonId = ((ShortView)((OneToOneRelationStruct)oneToOneBlockReason.SelectedObject).RelatedObject).Id;
				}
				else
				{
					_currentCard.BlockingReasonId = null;
				}
				if (!string.IsNullOrEmpty(_currentCard.BlockingReasonId))
				{
					_currentCard.BlockingDate = DateTime.Parse(labelBlockDateValue.Text);
				}
			}
			else
			{
				_currentCard.BlockingReasonId = null;
			}
		}

		#endregion

		/// <summary>
		/// Uses the manager of the hosting SecondaryWindowForm if there is one; otherwise it uses
		/// the owner given to InitializeProperties.
		/// </summary>
		private IWindowManager GetWindowManagerToUse()
		{
			IWindowManager ownerToUse = _windowManagerOwner;
			Form form = FindForm();
			if (form is SecondaryWindowForm)
			{
				ownerToUse = ((SecondaryWindowForm)form).Manager;
			}
			return ownerToUse;
		}

		# region override

		/// <summary>
		/// Unregisters the same six controls that the constructor may have registered with Add,
		/// before the designer components are disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				oneToOneStatus.Remove();
				oneToOneContractType.Remove();
				oneToOneContract.Remove();
				dateTimePickerDeliveryDate.Remove();
				dateTimePickerValidityEndDate.Remove();
				oneToOneBlockReason.Remove();
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		/// <summary>
		/// Designer layout: the status picker at the top, the Valid panel at y 30 (124 high) and
		/// the Blocked panel at y 154. The caption texts set here are replaced by localized ones at
		/// run time.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(ControlCard));
			panelValid = new Panel();
			oneToOneContractType = new OneToOneRelation();
			labelContractType = new Label();
			oneToOneContract = new OneToOneRelation();
			checkBoxPrint = new CheckBox();
			labelIssuing = new Label();
			dateTimePickerValidityEndDate = new DateTimePicker();
			labelContract = new Label();
			labelValidityEndDate = new Label();
			labelDeliveryDate = new Label();
			dateTimePickerDeliveryDate = new DateTimePicker();
			panelBlocked = new Panel();
			oneToOneBlockReason = new OneToOneRelation();
			labelBlockDateValue = new Label();
			labelBlockDate = new Label();
			labelBlockReason = new Label();
			labelStatus = new Label();
			oneToOneStatus = new OneToOneRelation();
			panelValid.SuspendLayout();
			panelBlocked.SuspendLayout();
			SuspendLayout();
			// 
			// panelValid
			// 
			panelValid.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			panelValid.Controls.Add(oneToOneContractType);
			panelValid.Controls.Add(labelContractType);
			panelValid.Controls.Add(oneToOneContract);
			panelValid.Controls.Add(checkBoxPrint);
			panelValid.Controls.Add(labelIssuing);
			panelValid.Controls.Add(dateTimePickerValidityEndDate);
			panelValid.Controls.Add(labelContract);
			panelValid.Controls.Add(labelValidityEndDate);
			panelValid.Controls.Add(labelDeliveryDate);
			panelValid.Controls.Add(dateTimePickerDeliveryDate);
			panelValid.Location = new Point(0, 30);
			panelValid.Name = "panelValid";
			panelValid.Size = new Size(417, 124);
			panelValid.TabIndex = 1;
			// 
			// oneToOneContractType
			// 
			oneToOneContractType.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			oneToOneContractType.ButtonBrowseImage = (Image)resources.GetObject("oneToOneContractType.ButtonBrowseImage");
			oneToOneContractType.ButtonBrowseVisible = false;
			oneToOneContractType.ButtonEditImage = (Image)resources.GetObject("oneToOneContractType.ButtonEditImage");
			oneToOneContractType.ButtonEditVisible = false;
			oneToOneContractType.Font = new Font("Tahoma", 8.25F);
			oneToOneContractType.Location = new Point(110, 0);
			oneToOneContractType.Name = "oneToOneContractType";
			oneToOneContractType.SelectedObject = null;
			oneToOneContractType.Size = new Size(304, 21);
			oneToOneContractType.TabIndex = 1;
			oneToOneContractType.WithNullObject = false;
			oneToOneContractType.SelectedObjectChanged += new EventHandler(oneToOneContractType_SelectedObjectChanged);
			// 
			// labelContractType
			// 
			labelContractType.AutoSize = true;
			labelContractType.Location = new Point(7, 4);
			labelContractType.Name = "labelContractType";
			labelContractType.Size = new Size(77, 13);
			labelContractType.TabIndex = 0;
			labelContractType.Text = "Contract Type:";
			labelContractType.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// oneToOneContract
			// 
			oneToOneContract.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			oneToOneContract.ButtonBrowseImage = (Image)resources.GetObject("oneToOneContract.ButtonBrowseImage");
			oneToOneContract.ButtonEditImage = (Image)resources.GetObject("oneToOneContract.ButtonEditImage");
			oneToOneContract.ButtonEditVisible = false;
			oneToOneContract.Font = new Font("Tahoma", 8.25F);
			oneToOneContract.Location = new Point(110, 27);
			oneToOneContract.Name = "oneToOneContract";
			oneToOneContract.SelectedObject = null;
			oneToOneContract.Size = new Size(304, 21);
			oneToOneContract.TabIndex = 3;
			oneToOneContract.WithNullObject = false;
			oneToOneContract.BrowseButtonClicked += new EventHandler(oneToOneContract_BrowseButtonClicked);
			oneToOneContract.EditButtonClicked += new EventHandler(oneToOneContract_EditButtonClicked);
			oneToOneContract.SelectedObjectChanged += new EventHandler(oneToOneContract_SelectedObjectChanged);
			// 
			// checkBoxPrint
			// 
			checkBoxPrint.AutoSize = true;
			checkBoxPrint.Location = new Point(110, 106);
			checkBoxPrint.Name = "checkBoxPrint";
			checkBoxPrint.Size = new Size(46, 17);
			checkBoxPrint.TabIndex = 9;
			checkBoxPrint.Text = "print";
			checkBoxPrint.UseVisualStyleBackColor = true;
			// 
			// labelIssuing
			// 
			labelIssuing.AutoSize = true;
			labelIssuing.Location = new Point(7, 108);
			labelIssuing.Name = "labelIssuing";
			labelIssuing.Size = new Size(43, 13);
			labelIssuing.TabIndex = 8;
			labelIssuing.Text = "Issuing:";
			labelIssuing.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// dateTimePickerValidityEndDate
			// 
			dateTimePickerValidityEndDate.Format = DateTimePickerFormat.Short;
			dateTimePickerValidityEndDate.Location = new Point(110, 80);
			dateTimePickerValidityEndDate.Name = "dateTimePickerValidityEndDate";
			dateTimePickerValidityEndDate.Size = new Size(89, 20);
			dateTimePickerValidityEndDate.TabIndex = 7;
			dateTimePickerValidityEndDate.ValueChanged += new EventHandler(dateTimePickerValidityEndDate_ValueChanged);
			// 
			// labelContract
			// 
			labelContract.AutoSize = true;
			labelContract.Location = new Point(7, 31);
			labelContract.Name = "labelContract";
			labelContract.Size = new Size(50, 13);
			labelContract.TabIndex = 2;
			labelContract.Text = "Contract:";
			labelContract.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// labelValidityEndDate
			// 
			labelValidityEndDate.AutoSize = true;
			labelValidityEndDate.Location = new Point(7, 84);
			labelValidityEndDate.Name = "labelValidityEndDate";
			labelValidityEndDate.Size = new Size(91, 13);
			labelValidityEndDate.TabIndex = 6;
			labelValidityEndDate.Text = "Validity End Date:";
			labelValidityEndDate.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// labelDeliveryDate
			// 
			labelDeliveryDate.AutoSize = true;
			labelDeliveryDate.Location = new Point(7, 58);
			labelDeliveryDate.Name = "labelDeliveryDate";
			labelDeliveryDate.Size = new Size(74, 13);
			labelDeliveryDate.TabIndex = 4;
			labelDeliveryDate.Text = "Delivery Date:";
			labelDeliveryDate.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// dateTimePickerDeliveryDate
			// 
			dateTimePickerDeliveryDate.Format = DateTimePickerFormat.Short;
			dateTimePickerDeliveryDate.Location = new Point(110, 54);
			dateTimePickerDeliveryDate.Name = "dateTimePickerDeliveryDate";
			dateTimePickerDeliveryDate.Size = new Size(89, 20);
			dateTimePickerDeliveryDate.TabIndex = 5;
			dateTimePickerDeliveryDate.ValueChanged += new EventHandler(dateTimePickerDeliveryDate_ValueChanged);
			// 
			// panelBlocked
			// 
			panelBlocked.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			panelBlocked.Controls.Add(oneToOneBlockReason);
			panelBlocked.Controls.Add(labelBlockDateValue);
			panelBlocked.Controls.Add(labelBlockDate);
			panelBlocked.Controls.Add(labelBlockReason);
			panelBlocked.Location = new Point(0, 154);
			panelBlocked.Name = "panelBlocked";
			panelBlocked.Size = new Size(417, 53);
			panelBlocked.TabIndex = 2;
			// 
			// oneToOneBlockReason
			// 
			oneToOneBlockReason.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			oneToOneBlockReason.ButtonBrowseImage = (Image)resources.GetObject("oneToOneBlockReason.ButtonBrowseImage");
			oneToOneBlockReason.ButtonBrowseVisible = false;
			oneToOneBlockReason.ButtonEditImage = (Image)resources.GetObject("oneToOneBlockReason.ButtonEditImage");
			oneToOneBlockReason.ButtonEditVisible = false;
			oneToOneBlockReason.Font = new Font("Tahoma", 8.25F);
			oneToOneBlockReason.Location = new Point(110, 23);
			oneToOneBlockReason.Name = "oneToOneBlockReason";
			oneToOneBlockReason.SelectedObject = null;
			oneToOneBlockReason.Size = new Size(304, 21);
			oneToOneBlockReason.TabIndex = 3;
			oneToOneBlockReason.WithNullObject = false;
			oneToOneBlockReason.SelectedObjectChanged += new EventHandler(oneToOneBlockReason_SelectedObjectChanged);
			// 
			// labelBlockDateValue
			// 
			labelBlockDateValue.AutoSize = true;
			labelBlockDateValue.Location = new Point(107, 3);
			labelBlockDateValue.Name = "labelBlockDateValue";
			labelBlockDateValue.Size = new Size(110, 13);
			labelBlockDateValue.TabIndex = 1;
			labelBlockDateValue.Text = "05/07/2007 12:32:56";
			labelBlockDateValue.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// labelBlockDate
			// 
			labelBlockDate.AutoSize = true;
			labelBlockDate.Location = new Point(7, 3);
			labelBlockDate.Name = "labelBlockDate";
			labelBlockDate.Size = new Size(61, 13);
			labelBlockDate.TabIndex = 0;
			labelBlockDate.Text = "Block date:";
			labelBlockDate.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// labelBlockReason
			// 
			labelBlockReason.AutoSize = true;
			labelBlockReason.Location = new Point(7, 27);
			labelBlockReason.Name = "labelBlockReason";
			labelBlockReason.Size = new Size(72, 13);
			labelBlockReason.TabIndex = 2;
			labelBlockReason.Text = "Block reason:";
			labelBlockReason.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// labelStatus
			// 
			labelStatus.AutoSize = true;
			labelStatus.Location = new Point(7, 7);
			labelStatus.Name = "labelStatus";
			labelStatus.Size = new Size(40, 13);
			labelStatus.TabIndex = 0;
			labelStatus.Text = "Status:";
			labelStatus.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// oneToOneStatus
			// 
			oneToOneStatus.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			oneToOneStatus.ButtonBrowseImage = (Image)resources.GetObject("oneToOneStatus.ButtonBrowseImage");
			oneToOneStatus.ButtonBrowseVisible = false;
			oneToOneStatus.ButtonEditImage = (Image)resources.GetObject("oneToOneStatus.ButtonEditImage");
			oneToOneStatus.ButtonEditVisible = false;
			oneToOneStatus.Font = new Font("Tahoma", 8.25F);
			oneToOneStatus.Location = new Point(110, 3);
			oneToOneStatus.Name = "oneToOneStatus";
			oneToOneStatus.SelectedObject = null;
			oneToOneStatus.Size = new Size(304, 21);
			oneToOneStatus.TabIndex = 1;
			oneToOneStatus.WithNullObject = false;
			oneToOneStatus.SelectedObjectChanged += new EventHandler(oneToOneStatus_SelectedObjectChanged);
			// 
			// ControlCard
			// 
			AutoScaleMode = AutoScaleMode.Inherit;
			Controls.Add(oneToOneStatus);
			Controls.Add(labelStatus);
			Controls.Add(panelBlocked);
			Controls.Add(panelValid);
			Name = "ControlCard";
			Size = new Size(417, 210);
			panelValid.ResumeLayout(false);
			panelValid.PerformLayout();
			panelBlocked.ResumeLayout(false);
			panelBlocked.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
