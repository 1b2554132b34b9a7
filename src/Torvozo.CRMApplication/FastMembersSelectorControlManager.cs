/*
 * Builds and manages the editable list of member customers shown for a group customer, and works
 * out which members to keep, add, unlink or delete. The static CreateControlManagers runs as an
 * argument of the base constructor call: it loads the group's current members, creates any
 * requested new ones, builds one displayer per member, and leaves all three lists in static
 * fields. The constructor body then moves those lists into per-instance dictionaries keyed by
 * customer Id and clears the static fields. AddNewControlManagers and DeleteControlManager keep
 * the dictionaries and the displayer list in step, and each change clears the cached validation.
 * ValidateValues then fills the four public result lists from that state.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CRMApplication
{
    internal class FastMembersSelectorControlManager : Torvozo.Application.GenericSelectorControlManager
    {
        #region Private Fields

        /// <summary>
        /// Domain number that FindMessage passes, together with a LocalizationEnum value, to the
        /// localized-text lookup.
        /// </summary>
        private const int _cLocalizationDomain = 7;
        private IWindowManager _windowManagerOwner;
        private LoginView _login;
        /// <summary>
        /// Displayers owned by this manager and disposed by it. After every add or delete, the base
        /// ControlManagers property is rebuilt as a new list copied from this one.
        /// </summary>
        private List<B2CCustomerDisplayerControlManager> _createdDisplayerControlManagers = new List<B2CCustomerDisplayerControlManager>();
        private B2CCustomerView _ownerGroup;
        private bool _isInitialized;
        private bool _validateValues;
        /// <summary>
        /// These dictionaries are keyed by customer Id, so adding the same customer twice
        /// overwrites its entry instead of adding a second one. The to-link set holds every member
        /// that should remain in the group.
        /// </summary>
        private Dictionary<string, B2CCustomerView> _b2cCustomersToLink;
        private Dictionary<string, B2CCustomerView> _b2cCustomersToUnlink;
        private Dictionary<string, B2CCustomerView> _b2cCustomersToDelete;
        private Dictionary<string, B2CCustomerView> _createdB2cCustomers;
        /// <summary>
        /// Customers that already existed before this editor touched them: members loaded at
        /// construction or customers picked by search. Deleting one of these asks whether the
        /// customer itself should be deleted.
        /// </summary>
        private Dictionary<string, B2CCustomerView> _existingB2cCustomers;
        /// <summary>
        /// Members loaded at construction, never changed afterwards. ValidateValues uses this set
        /// to separate previous links from new ones, and a "No" answer on delete uses it to decide
        /// whether an unlink is needed.
        /// </summary>
        private Dictionary<string, B2CCustomerView> _previousLinkedB2cCustomers;
        /// <summary>
        /// The four final lists are filled only by ValidateValues and are reset to null whenever it
        /// recomputes.
        /// </summary>
        private List<B2CCustomerView> _finalPreviousLinkedFastB2cCustomers;
        private List<B2CCustomerView> _finalNewLinkedFastB2cCustomers;
        private List<B2CCustomerView> _finalB2cCustomersToUnlink;
        private List<B2CCustomerView> _finalB2cCustomersToDelete;
        /// <summary>
        /// These static lists carry results from CreateControlManagers, which runs before the
        /// constructor body, into that body. They are set to null once read.
        /// </summary>
        private static List<B2CCustomerView> _staticExistingMembers;
        private static List<B2CCustomerView> _staticNewMembers;
        private static List<B2CCustomerDisplayerControlManager> _staticCreatedControlManagers;

        #endregion

        #region Constructor

        /// <summary>
        /// By the time the body runs, CreateControlManagers has already been evaluated for the base
        /// call and has filled the static lists. The body copies them into instance state in that
        /// order.
        /// </summary>
        public FastMembersSelectorControlManager(
            IWindowManager windowManagerOwner,
            LoginView login,
            B2CCustomerView ownerGroup,
            int newMembersQuantity,
            bool isNewCreatedGroup)
            : base(
                windowManagerOwner,
                CreateControlManagers(windowManagerOwner, login, ownerGroup, newMembersQuantity, isNewCreatedGroup),
                FindMessage(LocalizationEnum.DefaultGroupText))
        {
            this._windowManagerOwner = windowManagerOwner;
            this._login = login;
            this._ownerGroup = ownerGroup;
            this._b2cCustomersToLink = new Dictionary<string, B2CCustomerView>();
            this._b2cCustomersToUnlink = new Dictionary<string, B2CCustomerView>();
            this._b2cCustomersToDelete = new Dictionary<string, B2CCustomerView>();
            this._createdB2cCustomers = new Dictionary<string, B2CCustomerView>();
            this._existingB2cCustomers = new Dictionary<string, B2CCustomerView>();
            this._previousLinkedB2cCustomers = new Dictionary<string, B2CCustomerView>();
            // Loaded members go into to-link, existing and previous-linked. This means that
            // deleting one asks the delete question, and validation reports it as a previous link.
            if (_staticExistingMembers != null && _staticExistingMembers.Count > 0)
            {
                foreach (B2CCustomerView existingMember in _staticExistingMembers)
                {
                    this._b2cCustomersToLink[existingMember.Id] = existingMember;
                    this._existingB2cCustomers[existingMember.Id] = existingMember;
                    this._previousLinkedB2cCustomers[existingMember.Id] = existingMember;
                }
            }
            // The static list is cleared straight after use so that a later construction cannot
            // pick up these members. CreateControlManagers also resets it at its start.
            _staticExistingMembers = null;
            // Members created at construction go into to-link and created but not previous-linked,
            // so ValidateValues reports them as new links.
            if (_staticNewMembers != null && _staticNewMembers.Count > 0)
            {
                foreach (B2CCustomerView newMember in _staticNewMembers)
                {
                    this._b2cCustomersToLink[newMember.Id] = newMember;
                    this._createdB2cCustomers[newMember.Id] = newMember;
                }
            }
            _staticNewMembers = null;
            if (_staticCreatedControlManagers != null && _staticCreatedControlManagers.Count > 0)
            {
                this._createdDisplayerControlManagers.AddRange(_staticCreatedControlManagers);
            }
            _staticCreatedControlManagers = null;
            // The displayer list includes only members whose GenericAttributeTypes was non-empty,
            // as filtered in CreateControlManagers. The to-link set holds every loaded and created
            // member.
            List<IGenericDisplayerControlManager> existingB2cCustomerDisplayerControlManagers = new List<IGenericDisplayerControlManager>();
            if (this._createdDisplayerControlManagers.Count > 0)
            {
                foreach (B2CCustomerDisplayerControlManager createdDisplayerControlManager in this._createdDisplayerControlManagers)
                {
                    existingB2cCustomerDisplayerControlManagers.Add(createdDisplayerControlManager);
                }
            }
            this.ControlManagers = existingB2cCustomerDisplayerControlManagers;
            this.AllowManagement = true;
            this.CustomAddWithSearchToolTipText = FindMessage(LocalizationEnum.CustomAddWithSearchToolTipText);
            this.CustomAddFastToolTipText = FindMessage(LocalizationEnum.CustomAddFastToolTipText);
            this.CustomDeleteToolTipText = FindMessage(LocalizationEnum.CustomDeleteToolTipText);
            // _isInitialized is set last so that OnOneValueChanged calls raised while the base and
            // this constructor set properties are ignored. A false _validateValues makes the first
            // ValidateValues call compute the results.
            this._isInitialized = true;
            this._validateValues = false;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// This getter and the three below it run ValidateValues first. They return null when
        /// validation fails. Otherwise they return the list from the latest computation, which is
        /// itself null when it would be empty.
        /// </summary>
        public List<B2CCustomerView> PreviousLinkedFastB2CCustomers
        {
            get
            {
                if (!this.ValidateValues())
                {
                    return null;
                }
                return this._finalPreviousLinkedFastB2cCustomers;
            }
            private set
            {
                this._finalPreviousLinkedFastB2cCustomers = value;
            }
        }

        public List<B2CCustomerView> NewLinkedFastB2CCustomers
        {
            get
            {
                if (!this.ValidateValues())
                {
                    return null;
                }
                return this._finalNewLinkedFastB2cCustomers;
            }
            private set
            {
                this._finalNewLinkedFastB2cCustomers = value;
            }
        }

        public List<B2CCustomerView> B2CCustomersToUnlink
        {
            get
            {
                if (!this.ValidateValues())
                {
                    return null;
                }
                return this._finalB2cCustomersToUnlink;
            }
            private set
            {
                this._finalB2cCustomersToUnlink = value;
            }
        }

        public List<B2CCustomerView> B2CCustomersToDelete
        {
            get
            {
                if (!this.ValidateValues())
                {
                    return null;
                }
                return this._finalB2cCustomersToDelete;
            }
            private set
            {
                this._finalB2cCustomersToDelete = value;
            }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Adds members in one of two ways. With search, it opens a picker window and links every
        /// customer chosen there. Without search, it asks the service to create one new customer.
        /// The displayer list is rebuilt and a change is raised only if at least one displayer was
        /// added.
        /// </summary>
        public override void AddNewControlManagers(bool withSearch)
        {
            Cursor originalCursor = this._windowManagerOwner.Cursor;

            this._windowManagerOwner.Cursor = Cursors.WaitCursor;
            // Displayer count before the add. Comparing it with the count afterwards shows whether
            // anything was added.
            int quantityBefore = this._createdDisplayerControlManagers.Count;
            List<B2CCustomerDisplayerControlManager> tobeRemovedControlManagers = new List<B2CCustomerDisplayerControlManager>();
            if (withSearch)
            {
                // The picker window is created for the owner group's Id and is disposed when the
                // using block ends, after its selection has been read.
                using (B2CChildrenObjectPadWindowManager b2cChildrenObjectPadWindowManager = new B2CChildrenObjectPadWindowManager(this._login, this._ownerGroup.Id))
                {
                    PresentationLayerHelper.ShowSecondaryWindow(this._windowManagerOwner,
                        new SecondaryWindowEventArgs(b2cChildrenObjectPadWindowManager));
                    if (b2cChildrenObjectPadWindowManager.DialogResult == DialogResult.OK
                        && b2cChildrenObjectPadWindowManager.SelectedIds != null
                        && b2cChildrenObjectPadWindowManager.SelectedIds.Length > 0)
                    {
                        foreach (object selectedId in b2cChildrenObjectPadWindowManager.SelectedIds)
                        {
                            if (!string.IsNullOrEmpty((string)selectedId))
                            {
                                // The group's own Id is skipped so the group is never added as one
                                // of its own members.
                                if (this._ownerGroup != null && this._ownerGroup.Id == (string)selectedId)
                                {
                                    continue;
                                }
                                B2CCustomerView b2cCustomerToLink = B2CCustomerServiceManager.MyInstance.GetFastB2CCustomer(this._login, (string)selectedId);
                                if (b2cCustomerToLink != null)
                                {
                                    // If a displayer already shows this customer, the old one is
                                    // queued for removal. The new displayer added below, at the
                                    // end of the list, replaces it.
                                    B2CCustomerDisplayerControlManager b2cCustomerDisplayerControlManager =
                                        (B2CCustomerDisplayerControlManager)
                                        this.GetSpecificSubControlManager(b2cCustomerToLink.Id);
                                    if (b2cCustomerDisplayerControlManager != null)
                                    {
                                        tobeRemovedControlManagers.Add(b2cCustomerDisplayerControlManager);
                                    }
                                    // A customer picked by search counts as existing, so removing
                                    // it later asks the delete question. Taking it out of the
                                    // pending delete and unlink sets cancels an earlier removal of
                                    // the same customer.
                                    this._existingB2cCustomers[b2cCustomerToLink.Id] = b2cCustomerToLink;
                                    this._b2cCustomersToLink[b2cCustomerToLink.Id] = b2cCustomerToLink;
                                    if (this._b2cCustomersToDelete.ContainsKey(b2cCustomerToLink.Id))
                                    {
                                        this._b2cCustomersToDelete.Remove(b2cCustomerToLink.Id);
                                    }
                                    if (this._b2cCustomersToUnlink.ContainsKey(b2cCustomerToLink.Id))
                                    {
                                        this._b2cCustomersToUnlink.Remove(b2cCustomerToLink.Id);
                                    }
                                    B2CCustomerDisplayerControlManager newCreatedB2C =
                                        new B2CCustomerDisplayerControlManager(
                                            this._windowManagerOwner,
                                            this._login,
                                            b2cCustomerToLink);
                                    this._createdDisplayerControlManagers.Add(newCreatedB2C);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // The fast path asks the service for exactly one new customer and uses the result
                // only if exactly one comes back. Any other result adds nothing.
                B2CCustomerView[] newCreatedFastB2CCustomers =
                B2CCustomerServiceManager.MyInstance.CreateNewFastB2CCustomers(this._login, this._ownerGroup, 1);
                if (newCreatedFastB2CCustomers != null && newCreatedFastB2CCustomers.Length == 1)
                {
                    // The new customer is marked as created but not as existing, so
                    // DeleteControlManager removes its displayer without asking the delete
                    // question.
                    this._createdB2cCustomers[newCreatedFastB2CCustomers[0].Id] = newCreatedFastB2CCustomers[0];
                    this._b2cCustomersToLink[newCreatedFastB2CCustomers[0].Id] = newCreatedFastB2CCustomers[0];
                    if (this._b2cCustomersToDelete.ContainsKey(newCreatedFastB2CCustomers[0].Id))
                    {
                        this._b2cCustomersToDelete.Remove(newCreatedFastB2CCustomers[0].Id);
                    }
                    if (this._b2cCustomersToUnlink.ContainsKey(newCreatedFastB2CCustomers[0].Id))
                    {
                        this._b2cCustomersToUnlink.Remove(newCreatedFastB2CCustomers[0].Id);
                    }
                    this._createdDisplayerControlManagers.Add(new B2CCustomerDisplayerControlManager(
                        this._windowManagerOwner,
                        this._login,
                        newCreatedFastB2CCustomers[0]));
                }
            }
            // Example: three displayers, and the user re-picks one already shown. The count goes
            // from 3 to 4, so this branch runs. The old displayer is removed, leaving 3, with the
            // re-picked customer now last.
            if (quantityBefore != this._createdDisplayerControlManagers.Count)
            {
                if (tobeRemovedControlManagers.Count > 0)
                {
                    foreach (B2CCustomerDisplayerControlManager removedControlManager in tobeRemovedControlManagers)
                    {
                        this._createdDisplayerControlManagers.Remove(removedControlManager);
                    }
                }
                List<IGenericDisplayerControlManager> newControlManagers = new List<IGenericDisplayerControlManager>();
                foreach (IGenericDisplayerControlManager createdDisplayerControlManager in this._createdDisplayerControlManagers)
                {
                    newControlManagers.Add(createdDisplayerControlManager);
                }
                // ControlManagers is replaced before the replaced displayers are disposed, so the
                // base never holds a disposed displayer.
                this.ControlManagers = new List<IGenericDisplayerControlManager>(newControlManagers);
                if (tobeRemovedControlManagers.Count > 0)
                {
                    foreach (B2CCustomerDisplayerControlManager removedControlManager in tobeRemovedControlManagers)
                    {
                        removedControlManager.Dispose();
                    }
                }
                // Raising a change clears the cached validation, so the next result read
                // recomputes.
                OnOneValueChanged(ValueChangedEventArgs.Empty);
            }            
            this._windowManagerOwner.Cursor = originalCursor;

        }

        /// <summary>
        /// Removes one member's displayer. For an existing customer it first asks whether to delete
        /// the customer itself, only unlink it, or neither.
        /// </summary>
        public override void DeleteControlManager(IGenericDisplayerControlManager controlManager)
        {
            // Only displayers this manager created, for customers still in the to-link set, are
            // handled. Any other argument is ignored.
            if (controlManager == null
                || string.IsNullOrEmpty(controlManager.SourceId)
                || !this._b2cCustomersToLink.ContainsKey(controlManager.SourceId)
                || !(controlManager is B2CCustomerDisplayerControlManager)
                || !this._createdDisplayerControlManagers.Contains((B2CCustomerDisplayerControlManager)controlManager))
            {
                return;
            }
            Cursor originalCursor = this._windowManagerOwner.Cursor;

            this._windowManagerOwner.Cursor = Cursors.WaitCursor;
            if (this._existingB2cCustomers.ContainsKey(controlManager.SourceId))
            {
                // The question is asked only for existing customers. Other customers skip the
                // question and keep their dictionary entries, and only their displayer is removed
                // below.
                StandardMessageBoxButtons yesNoCancelButton = Torvozo.Application.HelperClass.ShowQuestionMessageBox(
                    this._windowManagerOwner,
                    FindMessage(LocalizationEnum.DeleteLinkAndConfirmDeleteB2CCustomer),
                    string.Empty);
                string mfatKeyToDeleteLink = controlManager.SourceId;
                B2CCustomerView b2CCustomerToDeleteLink = this._b2cCustomersToLink[mfatKeyToDeleteLink];
                // The customer leaves the to-link set whatever the answer is.
                this._b2cCustomersToLink.Remove(mfatKeyToDeleteLink);
                // Yes marks the customer for deletion. No marks it for unlinking only if it was
                // linked when the editor opened. A customer added by search in this session is
                // simply dropped. Any other answer adds it to neither set.
                if (yesNoCancelButton == StandardMessageBoxButtons.Yes)
                {
                    this._b2cCustomersToDelete[mfatKeyToDeleteLink] = b2CCustomerToDeleteLink;
                }
                else if (yesNoCancelButton == StandardMessageBoxButtons.No)
                {
                    if (this._previousLinkedB2cCustomers.ContainsKey(mfatKeyToDeleteLink))
                    {
                        this._b2cCustomersToUnlink[mfatKeyToDeleteLink] = b2CCustomerToDeleteLink;
                    }
                }
                if (this._createdB2cCustomers.ContainsKey(mfatKeyToDeleteLink))
                {
                    this._createdB2cCustomers.Remove(mfatKeyToDeleteLink);
                }
                if (this._existingB2cCustomers.ContainsKey(mfatKeyToDeleteLink))
                {
                    this._existingB2cCustomers.Remove(mfatKeyToDeleteLink);
                }
            }
            // The displayer is taken out and ControlManagers is rebuilt before Dispose runs,
            // following the same order as in AddNewControlManagers.
            this._createdDisplayerControlManagers.Remove((B2CCustomerDisplayerControlManager)controlManager);
            List<IGenericDisplayerControlManager> newControlManagers = new List<IGenericDisplayerControlManager>();
            foreach (B2CCustomerDisplayerControlManager createdDisplayerControlManager in this._createdDisplayerControlManagers)
            {
                newControlManagers.Add(createdDisplayerControlManager);
            }
            this.ControlManagers = new List<IGenericDisplayerControlManager>(newControlManagers);
            controlManager.Dispose();
            this.OnOneValueChanged(ValueChangedEventArgs.Empty);
            this._windowManagerOwner.Cursor = originalCursor;
        }

        /// <summary>
        /// Calls that arrive before the constructor finishes are ignored. After that, every change
        /// clears the cached result so the next ValidateValues call recomputes.
        /// </summary>
        protected override void OnOneValueChanged(ValueChangedEventArgs e)
        {
            if (!this._isInitialized)
            {
                return;
            }
            this._validateValues = false;
            base.OnOneValueChanged(e);
        }

        /// <summary>
        /// Returns the cached result until a change clears it. When recomputing, it requires the
        /// mandatory data and the base validation to pass, then builds the four result lists.
        /// </summary>
        public override bool ValidateValues()
        {
            if (!this._validateValues)
            {
                // The old results are cleared first, so a failed validation leaves every result
                // list null.
                this.PreviousLinkedFastB2CCustomers = null;
                this.NewLinkedFastB2CCustomers = null;
                this.B2CCustomersToUnlink = null;
                this.B2CCustomersToDelete = null;
                if (this.IsMandatoryDataFilled)
                {
                    this._validateValues = base.ValidateValues();
                    if (this._validateValues)
                    {
                        // The lists are built from the current displayers and not from the to-link
                        // set, so customers whose displayer was deleted do not appear. A displayer
                        // whose B2CCustomerToSave is null is skipped.
                        if (this._createdDisplayerControlManagers != null
                            && this._createdDisplayerControlManagers.Count > 0)
                        {
                            List<B2CCustomerView> currentPreviousLinkedValues = new List<B2CCustomerView>();
                            List<B2CCustomerView> currentNewLinkedValues = new List<B2CCustomerView>();
                            foreach (B2CCustomerDisplayerControlManager createdDisplayerControlManager in this._createdDisplayerControlManagers)
                            {
                                B2CCustomerView currentValueToSave = createdDisplayerControlManager.B2CCustomerToSave;
                                if (currentValueToSave != null)
                                {
                                    // Example: one displayer for a member loaded at construction
                                    // and one for a customer created by the fast add. The
                                    // previous-linked list gets 1 customer and the new-linked list
                                    // gets 1 customer.
                                    if (this._previousLinkedB2cCustomers.ContainsKey(currentValueToSave.Id))
                                    {
                                        currentPreviousLinkedValues.Add(currentValueToSave);
                                    }
                                    else
                                    {
                                        currentNewLinkedValues.Add(currentValueToSave);
                                    }
                                }
                            }
                            // An empty list is stored as null, so callers see null both for
                            // "nothing" and for "invalid".
                            this.PreviousLinkedFastB2CCustomers = currentPreviousLinkedValues.Count > 0 ? currentPreviousLinkedValues : null;
                            this.NewLinkedFastB2CCustomers = currentNewLinkedValues.Count > 0 ? currentNewLinkedValues : null;
                        }
                        if (this._b2cCustomersToUnlink != null
                            && this._b2cCustomersToUnlink.Count > 0)
                        {
                            // These are snapshot copies of the dictionary values, so later edits
                            // do not change lists that have already been handed out.
                            this.B2CCustomersToUnlink = new List<B2CCustomerView>(this._b2cCustomersToUnlink.Values);
                        }
                        if (this._b2cCustomersToDelete != null
                            && this._b2cCustomersToDelete.Count > 0)
                        {
                            this.B2CCustomersToDelete = new List<B2CCustomerView>(this._b2cCustomersToDelete.Values);
                        }
                    }
                }
            }
            return this._validateValues;
        }


        #endregion

        #region Protected methods

        /// <summary>
        /// Disposes every owned displayer before the base cleanup runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (this._createdDisplayerControlManagers != null
                && this._createdDisplayerControlManagers.Count > 0)
            {
                foreach (B2CCustomerDisplayerControlManager createdDisplayerControlManager in this._createdDisplayerControlManagers)
                {
                    createdDisplayerControlManager.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Private methods

        #region Localization methodss

        /// <summary>
        /// Looks up text in the shared message file by this class's domain number and the enum's
        /// integer value.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion

        #region Searching methods

        /// <summary>
        /// Runs before the instance exists, during the base constructor call. It loads the current
        /// members unless the group is new, creates newMembersQuantity new customers, and builds a
        /// displayer for each customer with non-empty GenericAttributeTypes. The lists are left in
        /// the static fields for the constructor body.
        /// </summary>
        private static List<IGenericDisplayerControlManager> CreateControlManagers(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView ownerGroup, int newMembersQuantity, bool isNewCreatedGroup)
        {
            // The static fields are reset first so that a failed load cannot reuse lists from an
            // earlier construction.
            _staticExistingMembers = null;
            _staticNewMembers = null;
            _staticCreatedControlManagers = null;
            Cursor originalCursor = windowManagerOwner.Cursor;

            windowManagerOwner.Cursor = Cursors.WaitCursor;
            // Existing members are loaded only for a group that already exists. A null group or a
            // newly created group starts with none.
            if (ownerGroup != null && !isNewCreatedGroup)
            {
                B2CCustomerView[] loadedExistingMembers =
                    B2CCustomerServiceManager.MyInstance.GetExistingFastChildren((LoginView)login, ownerGroup);
                if (loadedExistingMembers != null
                    && loadedExistingMembers.Length > 0)
                {
                    _staticExistingMembers = new List<B2CCustomerView>(loadedExistingMembers);
                }
            }
            // If the quantity is zero or negative, no customers are created.
            if (newMembersQuantity > 0)
            {
                B2CCustomerView[] newCreatedFastB2CCustomers =
                    B2CCustomerServiceManager.MyInstance.CreateNewFastB2CCustomers((LoginView)login, ownerGroup, newMembersQuantity);
                if (newCreatedFastB2CCustomers != null
                    && newCreatedFastB2CCustomers.Length > 0)
                {
                    _staticNewMembers = new List<B2CCustomerView>(newCreatedFastB2CCustomers);
                }
            }
            _staticCreatedControlManagers = new List<B2CCustomerDisplayerControlManager>();
            if (_staticExistingMembers != null
                    && _staticExistingMembers.Count > 0)
            {
                foreach (B2CCustomerView loadedExistingMember in _staticExistingMembers)
                {
                    // Customers without attribute types get no displayer, although the constructor
                    // still records them as members to link.
                    if (loadedExistingMember.GenericAttributeTypes != null
                        && loadedExistingMember.GenericAttributeTypes.Count > 0)
                    {
                        _staticCreatedControlManagers.Add(
                            new B2CCustomerDisplayerControlManager(
                                windowManagerOwner,
                                login,
                                loadedExistingMember));
                    }
                }
            }
            if (_staticNewMembers != null
                && _staticNewMembers.Count > 0)
            {
                foreach (B2CCustomerView newCreatedFastB2CCustomer in _staticNewMembers)
                {
                    if (newCreatedFastB2CCustomer.GenericAttributeTypes != null
                        && newCreatedFastB2CCustomer.GenericAttributeTypes.Count > 0)
                    {
                        _staticCreatedControlManagers.Add(
                            new B2CCustomerDisplayerControlManager(
                                windowManagerOwner,
                                login,
                                newCreatedFastB2CCustomer));
                    }
                }
            }

            List<IGenericDisplayerControlManager> allControlManagers = new List<IGenericDisplayerControlManager>();
            foreach (B2CCustomerDisplayerControlManager createdB2CCustomerDisplayerControlManager in _staticCreatedControlManagers )
            {
                allControlManagers.Add(createdB2CCustomerDisplayerControlManager);
            }
            windowManagerOwner.Cursor = originalCursor;
            // An empty result is passed to the base as null instead of an empty list.
            return allControlManagers.Count <= 0 ? null : allControlManagers;
        }

        #endregion

        #endregion

        #region Nested type: LocalizationEnum

        /// <summary>
        /// The integer values follow declaration order, from 0 to 4, and FindMessage uses them as
        /// message numbers. Reordering the members therefore changes which text is loaded.
        /// </summary>
        private enum LocalizationEnum
        {
            DefaultGroupText,
            DeleteLinkAndConfirmDeleteB2CCustomer,
            CustomAddWithSearchToolTipText,
            CustomAddFastToolTipText,
            CustomDeleteToolTipText     
        }

        #endregion
    }
}
