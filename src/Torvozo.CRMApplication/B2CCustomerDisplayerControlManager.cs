/*
 * Shows a B2C customer's generic attributes, plus an optional extra attribute, as editable values,
 * and writes the checked values back onto the same customer object. The constructor hands the base
 * class a copied attribute-type dictionary, a name and a source id taken from the customer.
 * ValidateValues caches its result until OnOneValueChanged resets it, so B2CCustomerToSave and
 * AdditionalAttributeToSave only recompute after an edit. In fast group wizard mode, Select
 * searches customer groups matching the current attributes, shows them in a secondary window, and
 * stores the chosen group's id in SelectedId before raising the selection-done event.
 */
using System;
using System.Collections.Generic;

using TorvoZo.Resources;
using TorvoZo.Windows.Forms;

using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;


namespace Torvozo.CRMApplication
{
	class B2CCustomerDisplayerControlManager : Torvozo.Application.GenericDisplayerControlManager
	{
		#region const, enum

		/// <summary>
		/// Localization domain passed together with each LocalizationEnum value to the text lookup
		/// in FindMessage.
		/// </summary>
		private const Int32 _cLocalizationDomain = 8;

		private enum LocalizationEnum
		{
			SearchGroupNoResult,
			SearchGroupResultTitle,
			SearchGroupResultDefinition,
			CustomSelectionToolTipText
		}

		/// <summary>
		/// The enum member is cast to its integer position (SearchGroupNoResult is 0,
		/// CustomSelectionToolTipText is 3), and that number is the text number inside the domain.
		/// </summary>
		private static String FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
		}

		#endregion

		#region attributes

		private IWindowManager _windowManagerOwner;
		private LoginView _login;

		private AttributeTypeView _additionalAttributeToDisplay;

		private Boolean _isFastGroupWizardUsing;
		/// <summary>
		/// Stays false until the last lines of the constructor, so OnOneValueChanged ignores any
		/// value change raised while the base constructor is running.
		/// </summary>
		private Boolean _isInitialized;
		/// <summary>
		/// Cached ValidateValues result; false forces the next call to validate again.
		/// </summary>
		private Boolean _validateValues;

		/// <summary>
		/// The same customer instance given to the constructor; ValidateValues replaces its
		/// GenericAttributes, so the caller's object is changed in place.
		/// </summary>
		private B2CCustomerView _finalB2cCustomerToSave;
		private AttributeView _finalAdditionalAttributeToSave;

		#endregion

		#region constructors

		public B2CCustomerDisplayerControlManager(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomer)
			: this(windowManagerOwner, login, b2cCustomer, null, false, false)
		{
		}

		/// <summary>
		/// Selection is allowed only when isFastGroupWizardUsing is true; otherwise
		/// enabledSelection is ignored and no tooltip text is set.
		/// </summary>
		public B2CCustomerDisplayerControlManager(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomer, AttributeTypeView additionalAttributeToDisplay, Boolean isFastGroupWizardUsing, Boolean enabledSelection)
			: base(windowManagerOwner, GetAttributes(b2cCustomer, additionalAttributeToDisplay), GetName(b2cCustomer), GetSourceId(b2cCustomer))
		{
			_windowManagerOwner = windowManagerOwner;
			_login = login;
			_finalB2cCustomerToSave = b2cCustomer;
			_additionalAttributeToDisplay = additionalAttributeToDisplay;
			_isFastGroupWizardUsing = isFastGroupWizardUsing;
			this.AllowSelection = _isFastGroupWizardUsing;
			this.EnabledSelection = _isFastGroupWizardUsing ? enabledSelection : false;
			this.CustomSelectionToolTipText = _isFastGroupWizardUsing ? FindMessage(LocalizationEnum.CustomSelectionToolTipText) : null;
			_isInitialized = true;
			_validateValues = false;
		}

		#endregion

		#region properties

		/// <summary>
		/// Returns null whenever validation fails, so callers can treat null as the sign that the
		/// entered data is not valid.
		/// </summary>
		public B2CCustomerView B2CCustomerToSave
		{
			get
			{
				if (!ValidateValues())
				{
					return null;
				}
				return _finalB2cCustomerToSave;
			}
			private set
			{
				_finalB2cCustomerToSave = value;
			}
		}

		public AttributeView AdditionalAttributeToSave
		{
			get
			{
				if (!ValidateValues())
				{
					return null;
				}
				return _finalAdditionalAttributeToSave;
			}
			private set
			{
				_finalAdditionalAttributeToSave = value;
			}
		}

		public String SelectedId { get; private set; }

		#endregion

		/// <summary>
		/// Any edit after construction drops the cached validation, so the save properties validate
		/// again on their next read.
		/// </summary>
		protected override void OnOneValueChanged(ValueChangedEventArgs e)
		{
			if (!_isInitialized)
			{
				return;
			}
			_validateValues = false;
			base.OnOneValueChanged(e);
		}

		/// <summary>
		/// Both outputs are cleared before validating, so a failed check leaves no stale attributes
		/// on the customer. The base check runs only when mandatory data is filled. On success the
		/// extra attribute is moved out of the dictionary: with values {A, B, X} and X as the extra
		/// type, GenericAttributes becomes {A, B} and AdditionalAttributeToSave becomes X.
		/// Selection is then switched off.
		/// </summary>
		public override bool ValidateValues()
		{
			if (!_validateValues)
			{
				if (_finalB2cCustomerToSave != null)
				{
					_finalB2cCustomerToSave.GenericAttributes = null;
				}
				_finalAdditionalAttributeToSave = null;
				if (IsMandatoryDataFilled)
				{
					_validateValues = base.ValidateValues();
					if (_validateValues && _finalB2cCustomerToSave != null)
					{
						Dictionary<String, AttributeView> tempDic = GetAttributeViews();
						if (_additionalAttributeToDisplay != null && !String.IsNullOrEmpty(_additionalAttributeToDisplay.Id) && tempDic != null && tempDic.ContainsKey(_additionalAttributeToDisplay.Id))
						{
							_finalAdditionalAttributeToSave = tempDic[_additionalAttributeToDisplay.Id];
							tempDic.Remove(_additionalAttributeToDisplay.Id);
						}
						_finalB2cCustomerToSave.GenericAttributes = tempDic;
						this.EnabledSelection = false;
					}
				}
			}
			return _validateValues;
		}

		/// <summary>
		/// Set only while the group list window is shown, so the double-click handler knows which
		/// window to mark as OK.
		/// </summary>
		private SecondaryWindowManager _currentDisplayedWindowManagerForSelection;

		/// <summary>
		/// Does nothing beyond clearing SelectedId unless fast group wizard mode is on.
		/// </summary>
		public override void Select()
		{
			this.SelectedId = null;
			if (_isFastGroupWizardUsing)
			{
				System.Windows.Forms.Cursor oldCursor = _windowManagerOwner.Cursor;
				_windowManagerOwner.Cursor = System.Windows.Forms.Cursors.WaitCursor;
				// The extra attribute is left out, so only the customer's own attributes are used
				// as group search criteria.
				Dictionary<String, AttributeView> attributes = GetAttributeViews();
				if (_additionalAttributeToDisplay != null && !String.IsNullOrEmpty(_additionalAttributeToDisplay.Id) && attributes != null && attributes.ContainsKey(_additionalAttributeToDisplay.Id))
				{
					attributes.Remove(_additionalAttributeToDisplay.Id);
				}
				ListItemView[] possibleGroups = B2CCustomerServiceManager.MyInstance.GetB2CCustomerGroups(_login, attributes);
				if (possibleGroups == null || possibleGroups.Length == 0)
				{
					Torvozo.Application.HelperClass.ShowInformationMessageBox(_windowManagerOwner, FindMessage(LocalizationEnum.SearchGroupNoResult), String.Empty);
				}
				else
				{
					// The first group found is preselected, and a new Guid serves as the list
					// attribute's id.
					ListAttributeTypeView listAttributeType = new ListAttributeTypeView(Guid.NewGuid().ToString(), null, possibleGroups[0],
																						AttributeValueRestrictionsEnum.VisibleReadOnly, possibleGroups, false, false, null);
					using (IListDataControlManager managerGroup = Torvozo.Application.HelperClass.GetListAttributeTypeViewControlManager(listAttributeType))
					{
						using (ControlListData control = new ControlListData(managerGroup))
						{
							using (SecondaryWindowManager window_manager = new SecondaryWindowManager(ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Family"),
																										FindMessage(LocalizationEnum.SearchGroupResultTitle), String.Empty,
																										ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Family", 32, 32),
																										FindMessage(LocalizationEnum.SearchGroupResultDefinition)))
							{
								window_manager.Size = PresentationLayerHelper.cSecondaryWindowBigSize;
								// The handler is attached only for the time the window is shown.
								control.SelectByDoubleClick += new EventHandler(control_SelectByDoubleClick);
								_currentDisplayedWindowManagerForSelection = window_manager;
								PresentationLayerHelper.ShowSecondaryWindow(_windowManagerOwner, new SecondaryWindowEventArgs(window_manager, control));
								// SelectedId is set only when the dialog ended with OK and the
								// chosen value is a ListItem.
								if (window_manager.DialogResult == System.Windows.Forms.DialogResult.OK && managerGroup.Value != null && managerGroup.Value is Torvozo.PresentationLayer.ListItem)
								{
									this.SelectedId = ((Torvozo.PresentationLayer.ListItem)managerGroup.Value).Id;
								}
								// Removing through a new delegate works because delegates with the
								// same target and method compare equal.
								control.SelectByDoubleClick -= new EventHandler(control_SelectByDoubleClick);
								_currentDisplayedWindowManagerForSelection = null;
								// The icon and bitmap loaded for the window are disposed here,
								// after the window is no longer shown.
								if (window_manager.TitleIcon != null)
								{
									window_manager.TitleIcon.Dispose();
								}
								if (window_manager.DefinitionImage != null)
								{
									window_manager.DefinitionImage.Dispose();
								}
							}
						}
					}
				}
				_windowManagerOwner.Cursor = oldCursor;
				// Listeners are notified only when a group id was actually chosen.
				if (!String.IsNullOrEmpty(this.SelectedId))
				{
					this.OnSelectionDone(EventArgs.Empty);
				}
			}
		}

		/// <summary>
		/// Marks the shown window's result as OK, the same condition Select checks before reading
		/// the chosen group.
		/// </summary>
		private void control_SelectByDoubleClick(Object sender, EventArgs e)
		{
			if (_currentDisplayedWindowManagerForSelection != null)
			{
				_currentDisplayedWindowManagerForSelection.DialogResult = System.Windows.Forms.DialogResult.OK;
			}
		}

		/// <summary>
		/// Returns null when the customer is null or has no attribute types, and then the extra
		/// attribute is not shown either. The customer's dictionary is copied so adding the extra
		/// type does not change it. The extra type is added only when its id is not already a key.
		/// </summary>
		private static Dictionary<String, AttributeTypeView> GetAttributes(B2CCustomerView fastB2cCustomer, AttributeTypeView additionalAttributeToDisplay)
		{
			Dictionary<String, AttributeTypeView> dicToDisplay = null;
			if (fastB2cCustomer != null && fastB2cCustomer.GenericAttributeTypes != null && fastB2cCustomer.GenericAttributeTypes.Count > 0)
			{
				dicToDisplay = new Dictionary<String, AttributeTypeView>(fastB2cCustomer.GenericAttributeTypes);
				if (additionalAttributeToDisplay != null && !String.IsNullOrEmpty(additionalAttributeToDisplay.Id) && !fastB2cCustomer.GenericAttributeTypes.ContainsKey(additionalAttributeToDisplay.Id))
				{
					dicToDisplay[additionalAttributeToDisplay.Id] = additionalAttributeToDisplay;
				}
				return dicToDisplay;
			}
			return null;
		}

		/// <summary>
		/// Null-safe, so the constructor chain also works for a null customer.
		/// </summary>
		private static String GetName(B2CCustomerView fastB2cCustomer)
		{
			if (fastB2cCustomer == null)
			{
				return null;
			}
			return fastB2cCustomer.StringRepresentation;
		}

		private static String GetSourceId(B2CCustomerView fastB2cCustomer)
		{
			if (fastB2cCustomer == null)
			{
				return null;
			}
			return fastB2cCustomer.Id;
		}
	}
}
