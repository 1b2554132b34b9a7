/*
 * Drives one step of a wizard that defines a fast customer group, either a brand-new one or an
 * existing one the user picks. SetFastGroupAsCurrent loads or creates the group and rebuilds the
 * B2CCustomerDisplayerControlManager and its ControlGenericDisplayer. The manager's events feed
 * back into the same method or into change notification. ValidateValues copies the entered
 * attributes and the requested member count into the group. NextAdditionalData builds the
 * follow-up selector step from that state, and SaveDataOnFinishProcess sends the group and the
 * selector's linked customers to B2CCustomerServiceManager in one update.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using TorvoZo.Resources;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.CRMServices;
using Torvozo.Internationalization;

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// Owns the control, its manager and the next-step selector it creates, and disposes all three.
    /// </summary>
    internal class FastGroupDisplayerAdditionalData : IAdditionalData, INotifyPropertyChanged, IDisposable
    {
        #region Fields

        #region Constants

        /// <summary>
        /// Domain number passed with each LocalizationEnum value to the localized-text lookup in
        /// FindMessage.
        /// </summary>
        private const Int32 _cLocalizationDomain = 5;
        /// <summary>
        /// Default value of the members-quantity attribute that CreateControl adds for new groups.
        /// </summary>
        private const Int32 _cDefaultMembersQuantity = 1;
        /// <summary>
        /// Id of the members-quantity attribute. It is the key checked in GenericAttributeTypes and
        /// the name used to find its sub control manager.
        /// </summary>
        private const String _cFastGroupMembersQuantity = "FastGroupMembersQuantity";

        #endregion

        private B2CCustomerDisplayerControlManager _createdControlManager = null;
        private Control _createdControl = null;
        private FastB2CCustomersSelectorAdditionalData _createdFastSelectorAdditionalData = null;

        private Torvozo.Services.LoginView _login = null;
        private IWindowManager _windowManagerOwner = null;
        private B2CCustomerView _fastB2cCustomerGroup = null;
        /// <summary>
        /// False while SetFastGroupAsCurrent swaps controls, so the manager event handlers ignore
        /// events raised during the swap.
        /// </summary>
        private Boolean _isInitialized = false;
        /// <summary>
        /// Caches a successful ValidateValues result. Any value change, group switch or control
        /// rebuild resets it to false.
        /// </summary>
        private Boolean _validateValues = false;
        /// <summary>
        /// Member count requested for a new group, set by ValidateValues and handed to the selector
        /// step when NextAdditionalData creates it.
        /// </summary>
        private Int32 _quantity = 0;
        private Boolean _isNewCreatedGroup = false;

        #endregion

        #region .Ctors

        /// <summary>
        /// Constructor for the class FastGroupDisplayerAdditionalData
        /// </summary>
        /// <param name="login">Current login for the system session</param>
        /// <param name="windowManagerOwner">Window manager that owns the presented control</param>
        public FastGroupDisplayerAdditionalData(Torvozo.Services.LoginView login, IWindowManager windowManagerOwner)
        {
            // Save login and WindowManagerOwner
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            // A null argument makes SetFastGroupAsCurrent request a new group from the service. If
            // that group has no attribute types, the step is not shown.
            ControlMustBeShow = SetFastGroupAsCurrent(null);
        }

        #endregion

        #region Public area

        #region Properties

        /// <summary>
        /// Creates the selector step lazily, once. It captures the group, _quantity and the
        /// new-group flag at that moment, so ValidateValues should have run first or the quantity
        /// passed is 0. Once it exists, SetFastGroupAsCurrent refuses to switch groups.
        /// </summary>
        public FastB2CCustomersSelectorAdditionalData NextAdditionalData
        {
            get
            {
                if (_createdFastSelectorAdditionalData == null)
                {
                    _createdFastSelectorAdditionalData = new FastB2CCustomersSelectorAdditionalData(_login, _windowManagerOwner, _fastB2cCustomerGroup, _quantity,
                        _isNewCreatedGroup);
                    _createdFastSelectorAdditionalData.CreateControl();
                }

                return _createdFastSelectorAdditionalData;
            }
        }

        /// <summary>
        /// Set only after a successful save, to the Id of the group that was stored.
        /// </summary>
        public String SelectedGroupId { get; private set; }

        #endregion

        #region Methods

        #region Own

        /// <summary>
        /// Returns false without contacting the service if validation fails. Otherwise success
        /// means the service returned no validation result or one whose Value is true, and the user
        /// is shown any message either way.
        /// </summary>
        public Boolean SaveDataOnFinishProcess()
        {
            // Validate Values
            if (!ValidateValues())
            {
                return false;
            }

            B2CCustomerView[] previousLinkedFastB2CCustomers = null;
            B2CCustomerView[] newLinkedFastB2CCustomers = null;

            if (_createdFastSelectorAdditionalData != null)
            {
                // Save additional data
                _createdFastSelectorAdditionalData.SaveDataOnFinishProcess();

                // Load linked after dialog values...
                var previousLinkedFastB2CCustomersCasted = _createdFastSelectorAdditionalData.PreviousLinkedFastB2CCustomers;
                // Empty link lists are passed to the service as null, the same as when no selector
                // step was ever created.
                previousLinkedFastB2CCustomers = (previousLinkedFastB2CCustomersCasted != null) && (previousLinkedFastB2CCustomersCasted.Count > 0)
                    ? previousLinkedFastB2CCustomersCasted.ToArray() : null;
                var newlinkedFastB2CCustomersCasted = _createdFastSelectorAdditionalData.NewLinkedFastB2CCustomers;
                newLinkedFastB2CCustomers = (newlinkedFastB2CCustomersCasted != null) && (newlinkedFastB2CCustomersCasted.Count > 0)
                    ? newlinkedFastB2CCustomersCasted.ToArray() : null;
            }

            // Runs even without a selector step, in which case only the group's own attributes are
            // updated.
            ValidationView validationResult = B2CCustomerServiceManager.MyInstance.UpdateFastB2CCustomers(_login, _fastB2cCustomerGroup, previousLinkedFastB2CCustomers, newLinkedFastB2CCustomers);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationResult);

            if ((validationResult == null) || (validationResult.Value))
            {
                SelectedGroupId = _fastB2cCustomerGroup.Id;
            }

            return ((validationResult == null) || (validationResult.Value));
        }

        #endregion

        #region IAdditionalData methods

        /// <summary>
        /// Icon, Title, DefinitionImage and DefinitionText all read _typeDisplay, which
        /// SetFastGroupAsCurrent assigns only after the group passes its checks.
        /// </summary>
        public Icon Icon
        {
            get 
            { 
                return _typeDisplay.Icon; 
            }
        }

        public String Title
        {
            get 
            { 
                return _typeDisplay.SingularText;
            }
        }

        public String ControlHeader
        {
            get
            {
                // Empty until a group has been set.
                return _fastB2cCustomerGroup == null
                    ? String.Empty
                    : _fastB2cCustomerGroup.StringRepresentation;
            }
        }

        /// <summary>
        /// Image to present in the definition (just the icon)
        /// </summary>
        public Image DefinitionImage
        {
            get 
            {
                return _typeDisplay.Image;
            }
        }

        /// <summary>
        /// Text to present in the definition
        /// </summary>
        public String DefinitionText
        {
            get 
            { 
                return _typeDisplay.GlossaryDefinition;
            }
        }

        public Control Control { get; protected set; }

        /// <summary>
        /// Set from SetFastGroupAsCurrent's result in the constructor, and recomputed whenever a
        /// group with attribute types becomes current.
        /// </summary>
        public Boolean ControlMustBeShow { get; protected set; }

        // Auxiliar member
        private Boolean _firstPresentation = true;

        /// <summary>
        /// When the value goes from true to false, the members-quantity input is locked so the
        /// count cannot change after the first presentation. Setting true, or the same value again,
        /// does nothing extra.
        /// </summary>
        public Boolean FirstPresentation
        {
            get
            {
                return _firstPresentation;
            }
            set
            {
                Boolean modified = FirstPresentation != value;

                _firstPresentation = value;

                if (modified && !FirstPresentation)
                {
                    DisableFastGroupMembersQuantity();
                }
            }
        }

        public Boolean Modified { get; set; }

        public Boolean IsMandatoryDataFilled
        {
            get
            {
                // False when no control has been built, for example when the group has no
                // attribute types.
                return _createdControlManager == null
                    ? false
                    : _createdControlManager.IsMandatoryDataFilled;
            }
        }

        /// <summary>
        /// Builds the control only once per group: SetFastGroupAsCurrent clears Control first so
        /// this can run again after a switch. Groups without attribute types get no control.
        /// </summary>
        public void CreateControl()
        {
            // Check first time creation...
            if ((Control == null) && (_fastB2cCustomerGroup != null) &&
                (_fastB2cCustomerGroup.GenericAttributeTypes != null) && (_fastB2cCustomerGroup.GenericAttributeTypes.Count > 0))
            {
                FirstPresentation = true;

                NumericAttributeTypeView additionalAttributeToShow = null;
                if (_isNewCreatedGroup)
                {
                    // Only new groups get the member-count input, and only if the service did not
                    // already supply that attribute.
                    if (!_fastB2cCustomerGroup.GenericAttributeTypes.ContainsKey(_cFastGroupMembersQuantity))
                    {
                        // Create it
                        additionalAttributeToShow = new NumericAttributeTypeView();
                        additionalAttributeToShow.AttributeValueRestrictions = AttributeValueRestrictionsEnum.MustBeFilled;
                        additionalAttributeToShow.DefaultValue = _cDefaultMembersQuantity;
                        additionalAttributeToShow.Id = _cFastGroupMembersQuantity;
                        additionalAttributeToShow.Image = null;
                        additionalAttributeToShow.ImagePlacement = ImagePlacementEnum.Left;
                        // All three 32-bit parts set to all ones give Decimal.MaxValue, so in
                        // effect only the minimum of 0 applies.
                        additionalAttributeToShow.MaxValue = new Decimal(-1, -1, -1, false, 0);
                        additionalAttributeToShow.MinValue = new Decimal(0);
                        additionalAttributeToShow.NumericType = NumericAttributeTypeEnum.UnsignedInteger;
                        additionalAttributeToShow.StringRepresentation = FindMessage(LocalizationEnum.MembersQuantity);
                    }
                }

                // Selecting an existing group is enabled only for new groups, so after switching
                // to an existing group the selection control is disabled.
                _createdControlManager = new B2CCustomerDisplayerControlManager(_windowManagerOwner, _login, _fastB2cCustomerGroup, 
                    additionalAttributeToShow, isFastGroupWizardUsing: true, enabledSelection: _isNewCreatedGroup);
                _createdControlManager.OneValueChanged += ControlManager_OneValueChanged;
                _createdControlManager.SelectionDone += ControlManager_SelectionDone;

                _createdControl = new ControlGenericDisplayer(_createdControlManager);
                Control = _createdControl;

                // Set internal values
                _validateValues = false;
            }
        }

        /// <summary>
        /// Once a validation succeeds, later calls return true at once until a change resets
        /// _validateValues.
        /// </summary>
        public Boolean ValidateValues()
        {
            if (!_validateValues)
            {
                // Test if all is filled
                _fastB2cCustomerGroup.GenericAttributes = null;
                // The group's attributes and the quantity are cleared first, so a failed
                // validation leaves neither holding stale values.
                _quantity = 0;
                if ((_createdControlManager != null) && (_createdControlManager.IsMandatoryDataFilled))
                {
                    // Validation by the manager runs only when all mandatory data is filled.
                    _validateValues = _createdControlManager.ValidateValues();
                    if (_validateValues)
                    {
                        // Save Data
                        if (_createdControlManager.B2CCustomerToSave != null)
                        {
                            _fastB2cCustomerGroup.GenericAttributes = _createdControlManager.B2CCustomerToSave.GenericAttributes;
                        }

                        if (_isNewCreatedGroup)
                        {
                            // Add aditional number to show in controls
                            if ((_createdControlManager.AdditionalAttributeToSave != null) && 
                                (_createdControlManager.AdditionalAttributeToSave.Value != null))
                            {
                                Object enteredValueContainer = _createdControlManager.AdditionalAttributeToSave.Value;
                                if (enteredValueContainer != null)
                                {
                                    if ((enteredValueContainer is Int32) || (enteredValueContainer is Decimal))
                                    {
                                        // The entered value may arrive as Int32 or Decimal.
                                        // Decimal.ToInt32 truncates toward zero, so 3.7 gives 3,
                                        // and it throws OverflowException beyond the Int32 range.
                                        Int32 enteredValueCasted = (enteredValueContainer is Int32)
                                            ? (Int32)enteredValueContainer
                                            : ((enteredValueContainer is Decimal)
                                                ? Decimal.ToInt32((Decimal)enteredValueContainer)
                                                : 0);

                                        // Set quantity to generate...
                                        if (enteredValueCasted >= 0)
                                        {
                                            // A negative count is ignored and _quantity stays 0.
                                            _quantity = enteredValueCasted;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return _validateValues;
        }

        #endregion

        #region Events

        /// <summary>
        /// Notify an applicable write operation in the fields of glossaryEntry is done.
        /// </summary>
        /// <remarks>
        /// The manner this event is raised is controlled by each <see cref="OnValueChanged"/> implementation.
        /// We recommend this event should be raised when any value or object reference by a public field or property of this class changes.
        /// </remarks>
        /// <seealso cref="OnValueChanged"/>
        public event ValueChangedEventHandler ValueChanged;

        /// <summary>
        /// Raises the ValueChanged event. This method is called whenever
        ///  an applicable value change is done in this class.
        /// </summary>
        /// <param name="e">Data about event</param>
        /// <exception cref="ObjectDisposedException">This instance has already been disposed.</exception>
        protected void OnValueChanged(ValueChangedEventArgs e)
        {
            // Raising after disposal throws, including when a handler fires late.
            if (Disposed)
                throw new ObjectDisposedException(GetType().Name);

            if (ValueChanged != null)
                ValueChanged(this, e);
        }

        public virtual event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (Disposed)
                throw new ObjectDisposedException(GetType().Name);

            if (PropertyChanged != null)
                PropertyChanged(this, e);
        }

        #endregion

        #endregion

        #endregion

        #region Private area

        #region Local methods

        /// <summary>
        /// Values are passed as integers to the localized-text lookup, so MembersQuantity is
        /// message 0 of the domain.
        /// </summary>
        private enum LocalizationEnum
        {
            MembersQuantity
        }

        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
        }

        #endregion

        #region IDisposable methods

        private Boolean Disposed { get; set; }

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// There is no finalizer here, so the disposing flag is true on every call. Repeated calls
        /// do nothing after the first.
        /// </summary>
        protected void Dispose(Boolean disposing)
        {
            if (!Disposed)
            {
                if (disposing)
                {
                    if (_createdControl != null)
                    {
                        _createdControl.Dispose();
                    }

                    // Only the Control property is cleared. The private references stay set but
                    // point to disposed objects.
                    Control = null;

                    if (_createdControlManager != null)
                    {
                        _createdControlManager.OneValueChanged -= ControlManager_OneValueChanged;
                        _createdControlManager.SelectionDone -= ControlManager_SelectionDone;
                        _createdControlManager.Dispose();
                    }

                    if (_createdFastSelectorAdditionalData != null)
                    {
                        _createdFastSelectorAdditionalData.Dispose();
                    }
                }

                Disposed = true;
            }
        }

        #endregion

        #region Own

        /// <summary>
        /// Holds the icon, texts and image for the customer group type that the IAdditionalData
        /// properties return.
        /// </summary>
        private TypeDisplay _typeDisplay = default(TypeDisplay); // field with default value

        /// <summary>
        /// Makes a group current and rebuilds the control for it, returning whether the step should
        /// be shown. A null argument means a new group is created through the service.
        /// </summary>
        private Boolean SetFastGroupAsCurrent(B2CCustomerView currentFastGroup)
        {
            // Check form has no more steps
            if (_createdFastSelectorAdditionalData != null)
            {
                // Once the selector step exists, its data depends on the current group, so
                // switching is refused.
                return false;
            }

            // It is a new one if no group was supplied
            Boolean isNewCreatedGroup = (currentFastGroup == null);
            // isNewCreatedGroup was captured before this replacement, so a group created here
            // still counts as new.
            if (currentFastGroup == null)
            {
                // Retrieve all information
                currentFastGroup = B2CCustomerServiceManager.MyInstance.CreateNewFastB2CCustomerGroup(_login);
            }

            // No restrictions, no possible edition
            if ((currentFastGroup == null) || (currentFastGroup.GenericAttributeTypes == null) || (currentFastGroup.GenericAttributeTypes.Count == 0))
            {
                // Returning here leaves the previous group, control and flags unchanged.
                return false;
            }

            // Set as current...
            _isNewCreatedGroup = isNewCreatedGroup;
            // A container is refreshed only when a group was already shown, so the constructor's
            // first call raises no PropertyChanged.
            Boolean refreshConatainer = _fastB2cCustomerGroup != null;

            // Disable events...
            _isInitialized = false;

            // Destroy sensible fields...
            _fastB2cCustomerGroup = currentFastGroup;

            // The old control and manager are kept until the new ones exist and are then disposed,
            // so the UI is not left without a control in between.
            B2CCustomerDisplayerControlManager oldControlManager = _createdControlManager;
            Control oldControl = _createdControl;

            // Higher given layer fields
            _typeDisplay = HelperClass.B2CCustomerGroupTypeDisplay;
            // Clearing Control is needed because CreateControl only builds when Control is null.
            Control = null;
            ControlMustBeShow = (_fastB2cCustomerGroup != null) 
                && (_fastB2cCustomerGroup.GenericAttributeTypes != null) 
                && (_fastB2cCustomerGroup.GenericAttributeTypes.Count > 0);
            // The group was just validated as having attribute types, so ControlMustBeShow is true
            // on this path and is what the method returns.
            FirstPresentation = true;
            Modified = false;

            // Post process reference clean
            _createdControlManager = null;
            _createdControl = null;

            CreateControl();

            // An empty property name tells listeners that all properties may have changed.
            if (refreshConatainer)
            {
                // Notify container layer refresh...
                OnPropertyChanged(new PropertyChangedEventArgs(String.Empty));
            }

            if (oldControl != null)
            {
                oldControl.Dispose();
            }

            if (oldControlManager != null)
            {
                oldControlManager.OneValueChanged -= ControlManager_OneValueChanged;
                oldControlManager.SelectionDone -= ControlManager_SelectionDone;
                oldControlManager.Dispose();
            }

            // Enable events...
            _isInitialized = true;

            // Auto processing...
            return ControlMustBeShow;
        }

        /// <summary>
        /// Reacts to the user picking an existing group in the new-group screen. It fetches that
        /// group by id and makes it current.
        /// </summary>
        private void ControlManager_SelectionDone(Object sender, EventArgs e)
        {
            // Check if initialized
            if (!_isInitialized || _createdControlManager == null ||
                _fastB2cCustomerGroup == null || 
                (_fastB2cCustomerGroup.GenericAttributeTypes == null) || (_fastB2cCustomerGroup.GenericAttributeTypes.Count == 0))
            {
                return;
            }

            // Change cursor for better UI feedback
            Cursor cursorCopy = _windowManagerOwner.Cursor;
            // The previous cursor is restored once the lookup and any control rebuild are done.
            _windowManagerOwner.Cursor = Cursors.WaitCursor;

            // Try to obtain select one...
            B2CCustomerView selectedFastB2CCustomer = null;
            if (!String.IsNullOrEmpty(_createdControlManager.SelectedId))
            {
                // An empty selected id, or an id the service cannot resolve, leaves the current
                // group unchanged.
                selectedFastB2CCustomer = B2CCustomerServiceManager.MyInstance.GetFastB2CCustomer(_login, _createdControlManager.SelectedId);
            }

            if (selectedFastB2CCustomer != null)
            {
                // The group is passed explicitly, so it is treated as existing: it gets no
                // member-count input and its selection is disabled. The return value is ignored,
                // so if the switch is refused the event below is still raised.
                SetFastGroupAsCurrent(selectedFastB2CCustomer);

                // Notify information changed...
                _validateValues = false;
                Modified = true;
                OnValueChanged(ValueChangedEventArgs.Empty);
            }

            _windowManagerOwner.Cursor = cursorCopy;
        }

        /// <summary>
        /// Forwards value changes from the manager unless a control swap is in progress, and drops
        /// the cached validation so the next ValidateValues checks again.
        /// </summary>
        private void ControlManager_OneValueChanged(object sender, ValueChangedEventArgs e)
        {
            // Check if initialized
            if (!_isInitialized)
            {
                return;
            }

            _validateValues = false;
            Modified = true;
            OnValueChanged(e);
        }

        /// <summary>
        /// Does nothing if there is no control or if the manager has no sub control for the
        /// member-count attribute, as with existing groups.
        /// </summary>
        private void DisableFastGroupMembersQuantity()
        {
            // Search for number of members control for disabling it once steady
            if (_createdControlManager != null)
            {
                IBaseControlManager numberOfFastGroupMembersControlManager = _createdControlManager.GetSpecificSubControlManager(_cFastGroupMembersQuantity);
                if (numberOfFastGroupMembersControlManager != null)
                {
                    numberOfFastGroupMembersControlManager.AllowUpdate = false;
                }
            }
        }

        #endregion

        #endregion
    }
}
