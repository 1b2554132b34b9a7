/*
 * Wraps a B2CCustomerView as an editable, storable customer record. Every public property reads
 * from and writes to that one view. Each setter that changes a value raises PropertyChanged and
 * then tells the base StorableObject that a save is needed. Save, Delete, Retrieve and Clone go
 * through B2CCustomerServiceManager.MyInstance with the login given at construction; Save and
 * Delete first ask for the object right and show each returned ValidationView through the
 * application HelperClass. After a successful save the record's Id goes into a static table keyed
 * by window manager, so that window manager can later ask which record to select. Static helpers
 * flatten a customer or a view into a B2CCustomerView or a ShortView.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

#endregion

namespace Torvozo.CRMApplication
{
    /// <summary>
    /// This class serves as an abstract basis for all B2CCustomer classes (e.g. B2BCustomer, B2CCustomer or B2CCustomerGroup)
    /// </summary>
    internal abstract class BasicB2CCustomer : StorableObject, INotifyPropertyChanged
    {
        #region private/local fields

        /// <summary>
        /// Save last saved id to select in base control
        /// </summary>
        private static Dictionary<IWindowManager, string> _lastSavedObjectIdsToSelect =
            new Dictionary<IWindowManager, string>();

        /// <summary>
        /// Contains an actual login
        /// </summary>
        private readonly LoginView _login;

        /// <summary>
        /// Contains the windows manager owner, or main application which uses this B2CCustomer
        /// </summary>
        private readonly IWindowManager _windowManagerOwner;

        /// <summary>
        /// Contains a typeDisplay which depends on the ":ContactType" property.
        /// </summary>
        private TypeDisplay _typeDisplay;

        /// <summary>
        /// Contains the transport entity of the actual B2CCustomer.
        /// </summary>
        private B2CCustomerView _b2cCustomerView;

        /// <summary>
        /// Indicates whether the object is being created
        /// </summary>
        private bool _isObjectCreating;

        #endregion

        #region Local members

        /// <summary>
        /// Gets the last saved object id to select.
        /// </summary>
        /// <param name="managerOwner">The manager owner.</param>
        /// <returns></returns>
        internal static string GetLastSavedObjectIdToSelect(IWindowManager managerOwner)
        {
            // Returns null when the manager is null or nothing is stored for it, so callers must
            // treat null as "no record to select". The table is static, so every customer instance
            // that used the same window manager shares this value.
            if (managerOwner != null && _lastSavedObjectIdsToSelect.ContainsKey(managerOwner))
            {
                return _lastSavedObjectIdsToSelect[managerOwner];
            }
            return null;
        }

        /// <summary>
        /// Sets the last saved object id to select.
        /// </summary>
        /// <param name="managerOwner">The manager owner.</param>
        /// <param name="value">The id.</param>
        internal static void SetLastSavedObjectIdToSelect(IWindowManager managerOwner, string value)
        {
            // A null manager makes the call do nothing, so the table never holds a null key.
            if (managerOwner != null)
            {
                // Null or empty clears this manager's entry instead of storing an empty id, so a
                // later GetLastSavedObjectIdToSelect returns null for it.
                if ((value == null) || String.IsNullOrEmpty(value))
                {
                    if (_lastSavedObjectIdsToSelect.ContainsKey(managerOwner))
                    {
                        _lastSavedObjectIdsToSelect.Remove(managerOwner);
                    }
                }
                else
                {
                    // Indexer assignment adds a new entry or overwrites the earlier one, so each
                    // manager keeps only its latest id. Example: saving record "A" and then record
                    // "B" under the same manager leaves "B".
                    _lastSavedObjectIdsToSelect[managerOwner] = value;
                }
            }
        }

        /// <summary>
        /// Contains the Saving Validation value
        /// </summary>
        internal ValidationView SavingValidation { get; set; }

        #endregion

        #region Constructors

        /// <summary>
        /// The order of steps matters: the view must be assigned before the switch, because
        /// ContactType is read from it.
        /// </summary>
        public BasicB2CCustomer(IWindowManager windowManagerOwner, LoginView login, B2CCustomerView b2cCustomerView,
            bool isObjectCreating)
        {
            _login = login;
            _windowManagerOwner = windowManagerOwner;
            // A null view is replaced by a fresh one, so every property getter below can
            // dereference _b2cCustomerView without a null check. Retrieve keeps the same rule.
            _b2cCustomerView = b2cCustomerView ?? new B2CCustomerView();
            IsObjectCreating = isObjectCreating;
            // Clears any earlier validation; Save sets it again only when it actually calls the
            // update service.
            SavingValidation = null;

            // ContactType is not virtual, so this switch reads the base property, which comes from
            // the view. A property a subclass hides with new, such as the one in B2BCustomer, is
            // not used here. The display therefore follows the contact type stored on the view.
            switch (ContactType)
            {
                case B2CCustomerContactTypeEnum.B2CCustomer:
                    TypeDisplay = HelperClass.B2CCustomerSimpleTypeDisplay;
                    break;
                case B2CCustomerContactTypeEnum.B2BCustomer:
                    TypeDisplay = HelperClass.B2BCustomerTypeDisplay;
                    break;
                // Every value other than the two cases above falls to the group display.
                default:
                    TypeDisplay = HelperClass.B2CCustomerGroupTypeDisplay;
                    break;
            }
        }

        #endregion

        #region Public properties

        /// <summary>
        /// There is no setter, so the id changes only when the whole view is replaced, as Retrieve
        /// does.
        /// </summary>
        public string Id
        {
            get { return _b2cCustomerView.Id; }
        }

        //Identity fields

        public string FirstName
        {
            get { return _b2cCustomerView.FirstName; }

            set
            {
                // Every setter follows this pattern: it writes and notifies only when the value
                // differs. Assigning the same value raises no PropertyChanged and does not mark
                // the object as needing a save. For strings, != compares contents, so assigning
                // "Ann" over an equal "Ann" does nothing, while null over an empty string counts
                // as a change.
                if (value != FirstName)
                {
                    _b2cCustomerView.FirstName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FirstName"));
                }
            }
        }

        public string LastName
        {
            get { return _b2cCustomerView.LastName; }

            set
            {
                if (value != LastName)
                {
                    _b2cCustomerView.LastName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("LastName"));
                }
            }
        }

        public bool BirthDateUnknown
        {
            get { return _b2cCustomerView.BirthDateUnknown; }

            set
            {
                if (value != BirthDateUnknown)
                {
                    _b2cCustomerView.BirthDateUnknown = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("BirthDateUnknown"));
                }
            }
        }

        public DateTime BirthDate
        {
            get { return _b2cCustomerView.BirthDate; }

            set
            {
                // DateTime comparison includes the time part, so the same date with a different
                // time of day counts as a change.
                if (value != BirthDate)
                {
                    _b2cCustomerView.BirthDate = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("BirthDate"));
                }
            }
        }

        public string NationalityId
        {
            get { return _b2cCustomerView.NationalityId; }

            set
            {
                if (value != NationalityId)
                {
                    _b2cCustomerView.NationalityId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("NationalityId"));
                }
            }
        }

        public B2CCustomerKindEnum Kind
        {
            get { return _b2cCustomerView.Kind; }

            set
            {
                if (value != Kind)
                {
                    _b2cCustomerView.Kind = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Kind"));
                }
            }
        }

        //Communication fields

        public string PhoneNumber
        {
            get { return _b2cCustomerView.PhoneNumber; }

            set
            {
                if (value != PhoneNumber)
                {
                    _b2cCustomerView.PhoneNumber = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("PhoneNumber"));
                }
            }
        }

        public string MobilePhoneNumber
        {
            get { return _b2cCustomerView.MobilePhoneNumber; }

            set
            {
                if (value != MobilePhoneNumber)
                {
                    _b2cCustomerView.MobilePhoneNumber = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MobilePhoneNumber"));
                }
            }
        }

        public string FaxNumber
        {
            get { return _b2cCustomerView.FaxNumber; }

            set
            {
                if (value != FaxNumber)
                {
                    _b2cCustomerView.FaxNumber = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FaxNumber"));
                }
            }
        }

        public string EMail
        {
            get { return _b2cCustomerView.EMail; }

            set
            {
                if (value != EMail)
                {
                    _b2cCustomerView.EMail = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("EMail"));
                }
            }
        }

        public bool MailingAllowed
        {
            get { return _b2cCustomerView.MailingAllowed; }

            set
            {
                if (value != MailingAllowed)
                {
                    _b2cCustomerView.MailingAllowed = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("MailingAllowed"));
                }
            }
        }

        public bool CommercialMailingAllowed
        {
            get { return _b2cCustomerView.CommercialMailingAllowed; }

            set
            {
                if (value != CommercialMailingAllowed)
                {
                    _b2cCustomerView.CommercialMailingAllowed = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CommercialMailingAllowed"));
                }
            }
        }

        public bool ThirdPartMailingAllowed
        {
            get { return _b2cCustomerView.ThirdPartMailingAllowed; }

            set
            {
                if (value != ThirdPartMailingAllowed)
                {
                    _b2cCustomerView.ThirdPartMailingAllowed = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ThirdPartMailingAllowed"));
                }
            }
        }

        public string HeadingId
        {
            get { return _b2cCustomerView.HeadingId; }

            set
            {
                if (value != HeadingId)
                {
                    _b2cCustomerView.HeadingId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("HeadingId"));
                }
            }
        }

        public Image Photo
        {
            get { return _b2cCustomerView.Photo; }

            set
            {
                // Image has no value equality operator, so this compares references: a different
                // Image object with identical pixels still raises the change.
                if (value != Photo)
                {
                    _b2cCustomerView.Photo = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Photo"));
                }
            }
        }

        public string B2BCustomerId
        {
            get { return _b2cCustomerView.B2BCustomerId; }

            set
            {
                if (value != B2BCustomerId)
                {
                    _b2cCustomerView.B2BCustomerId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2BCustomerId"));
                }
            }
        }

        public string B2CCustomerTypeId
        {
            get { return _b2cCustomerView.B2CCustomerTypeId; }

            set
            {
                if (value != B2CCustomerTypeId)
                {
                    _b2cCustomerView.B2CCustomerTypeId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("B2CCustomerTypeId"));
                }
            }
        }

        public string InternalReference
        {
            get { return _b2cCustomerView.InternalReference; }

            set
            {
                if (value != InternalReference)
                {
                    _b2cCustomerView.InternalReference = value;                    
                    OnPropertyChanged(new PropertyChangedEventArgs("InternalReference"));
                }
            }
        }

        /// <summary>
        /// Read-only here: the external reference can only come in with the view.
        /// </summary>
        public string ExternalReference
        {
            get { return _b2cCustomerView.ExternalReference; }
        }

        public string GuaranteeDocumentTypeId
        {
            get { return _b2cCustomerView.GuaranteeDocumentTypeId; }

            set
            {
                if (value != GuaranteeDocumentTypeId)
                {
                    _b2cCustomerView.GuaranteeDocumentTypeId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("GuaranteeDocumentTypeId"));
                }
            }
        }

        public string GuaranteeDocumentTypeNumber
        {
            get { return _b2cCustomerView.GuaranteeDocumentTypeNumber; }

            set
            {
                if (value != GuaranteeDocumentTypeNumber)
                {
                    _b2cCustomerView.GuaranteeDocumentTypeNumber = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("GuaranteeDocumentTypeNumber"));
                }
            }
        }

        //Address fields

        public string Address1
        {
            get { return _b2cCustomerView.Address1; }

            set
            {
                if (value != Address1)
                {
                    _b2cCustomerView.Address1 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address1"));
                }
            }
        }

        public string Address2
        {
            get { return _b2cCustomerView.Address2; }

            set
            {
                if (value != Address2)
                {
                    _b2cCustomerView.Address2 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address2"));
                }
            }
        }

        public string Address3
        {
            get { return _b2cCustomerView.Address3; }

            set
            {
                if (value != Address3)
                {
                    _b2cCustomerView.Address3 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address3"));
                }
            }
        }

        public string Address4
        {
            get { return _b2cCustomerView.Address4; }

            set
            {
                if (value != Address4)
                {
                    _b2cCustomerView.Address4 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Address4"));
                }
            }
        }

        public string ZipCode
        {
            get { return _b2cCustomerView.ZipCode; }

            set
            {
                if (value != ZipCode)
                {
                    _b2cCustomerView.ZipCode = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("ZipCode"));
                }
            }
        }

        public string Town
        {
            get { return _b2cCustomerView.Town; }

            set
            {
                if (value != Town)
                {
                    _b2cCustomerView.Town = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Town"));
                }
            }
        }


        public string CountryId
        {
            get { return _b2cCustomerView.CountryId; }

            set
            {
                if (value != CountryId)
                {
                    _b2cCustomerView.CountryId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CountryId"));
                }
            }
        }

        public bool BadAddress
        {
            get { return _b2cCustomerView.BadAddress; }

            set
            {
                if (value != BadAddress)
                {
                    _b2cCustomerView.BadAddress = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("BadAddress"));
                }
            }
        }

        //Attributes
        public CardQuantityEnum CardsQuantityAllowed
        {
            get { return _b2cCustomerView.CardsQuantityAllowed; }

            set
            {
                if (value != CardsQuantityAllowed)
                {
                    _b2cCustomerView.CardsQuantityAllowed = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("CardsQuantityAllowed"));
                }
            }
        }

        public string FamilyId
        {
            get { return _b2cCustomerView.FamilyId; }

            set
            {
                if (value != FamilyId)
                {
                    _b2cCustomerView.FamilyId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FamilyId"));
                }
            }
        }

        public bool FamilyHead
        {
            get { return _b2cCustomerView.FamilyHead; }

            set
            {
                if (value != FamilyHead)
                {
                    _b2cCustomerView.FamilyHead = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FamilyHead"));
                }
            }
        }

        public string FiliationBondId
        {
            get { return _b2cCustomerView.FiliationBondId; }

            set
            {
                if (value != FiliationBondId)
                {
                    _b2cCustomerView.FiliationBondId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("FiliationBondId"));
                }
            }
        }

        public string Comment
        {
            get { return _b2cCustomerView.Comment; }

            set
            {
                if (value != Comment)
                {
                    _b2cCustomerView.Comment = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Comment"));
                }
            }
        }

        /// <summary>
        /// Returns the view's own dictionary, so callers that edit its entries change the view
        /// directly without raising PropertyChanged.
        /// </summary>
        public Dictionary<string, AttributeTypeView> GenericAttributeTypes
        {
            get { return _b2cCustomerView.GenericAttributeTypes; }
        }

        public Dictionary<string, AttributeView> GenericAttributes
        {
            get { return _b2cCustomerView.GenericAttributes; }

            set
            {
                // Compares dictionary references, not contents, so only assigning a different
                // dictionary instance raises GenericAttributes.
                if (value != _b2cCustomerView.GenericAttributes)
                {
                    _b2cCustomerView.GenericAttributes = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("GenericAttributes"));
                }
            }
        }

        //Contact type property

        /// <summary>
        /// Contient le type d'un B2CCustomer (e.g. B2CCustomerGroupe, B2Ccustomer ou B2BCustomer)
        /// </summary>
        public B2CCustomerContactTypeEnum ContactType
        {
            // Comes from the view, not from a field on this object. A subclass may hide it with
            // new, but code typed as BasicB2CCustomer, including the constructor and Clone, still
            // reads this version.
            get { return _b2cCustomerView.ContactType; }
        }

        #endregion

        #region INotifyPropertyChanged Members

        /// <summary>
        /// Raised for single property names by the setters, and with the name "AllProperties" after
        /// Save.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }

            // Runs even when nobody subscribes to PropertyChanged, so every real change also tells
            // the base StorableObject that a save is needed.
            OnSaveRequired(EventArgs.Empty);
        }

        #endregion

        #region StorableObject overriden generic members

        /// <summary>
        /// Gets the unique id of this instance.
        /// </summary>
        /// <value>The unique ID.</value>
        public override object UniqueId
        {
            // The StorableObject identity is the view id, so it follows whichever view is current
            // after Retrieve.
            get { return Id; }
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            // The service builds the copy from the login and the current view. A null result falls
            // back to an empty view instead of failing.
            B2CCustomerView newB2CCustomerView =
                (B2CCustomerView)B2CCustomerServiceManager.MyInstance.DuplicateObject(_login, _b2cCustomerView);

            if (newB2CCustomerView == null)
            {
                newB2CCustomerView = new B2CCustomerView();
            }
            // The subclass is chosen from the base ContactType, which reads the view. B2CCustomer
            // and B2CCustomerGroup are matched explicitly.
            if (ContactType == B2CCustomerContactTypeEnum.B2CCustomer)
            {
                return new B2CCustomer(_windowManagerOwner, _login, newB2CCustomerView, false);
            }

            if (ContactType == B2CCustomerContactTypeEnum.B2CCustomerGroup)
            {
                return new B2CCustomerGroup(_windowManagerOwner, _login, newB2CCustomerView, false);
            }

            // Every other contact type yields a B2BCustomer. Each clone is built with
            // isObjectCreating set to false.
            return new B2BCustomer(_windowManagerOwner, _login, newB2CCustomerView, false);
        }

        /// <summary>
        /// Saves this instance.
        /// </summary>
        public override void Save()
        {
            // Cleared before any service call, so the object no longer counts as being created
            // even when the right check or the update then fails.
            IsObjectCreating = false;
            SavingValidation = null;

            //Call the persistence service
            // test if user has the right
            ValidationView validationView;
            // Asks for the Create right whether the record is new or existing; the ShortView
            // passed comes from the current view.
            validationView = B2CCustomerServiceManager.MyInstance.GetObjectRight(_login, B2CCustomerViewToShortView(_b2cCustomerView), ObjectFunctionEnum.Create);

            ValidationView retValue = null;
            // A null answer is treated as permission, the same rule used in the later check and in
            // Delete.
            if (validationView == null || validationView.Value)
            {
                // SavingValidation holds the update result and stays null when the right was
                // refused.
                retValue = B2CCustomerServiceManager.MyInstance.UpdateObject(_login, _b2cCustomerView);
                SavingValidation = retValue;
            }

            // Raised whatever the outcome, so bound controls reread all fields. Because it goes
            // through OnPropertyChanged, this also calls OnSaveRequired again.
            OnPropertyChanged(new PropertyChangedEventArgs("AllProperties"));

            // Both results are shown, right check first; retValue is still null here when the
            // update was skipped.
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationView);
            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, retValue);

            // The id is stored for selection only when the right was granted and the update
            // returned null or a true Value. Example: validationView.Value true with
            // retValue.Value false stores nothing and leaves any previous entry for this manager
            // in place.
            if (validationView == null || validationView.Value)
            {
                if ((retValue == null) || retValue.Value)
                {
                    SetLastSavedObjectIdToSelect(_windowManagerOwner, Id);
                }
            }
        }

        /// <summary>
        /// Deletes this instance.
        /// </summary>
        public override void Delete()
        {
            // Checks the Delete right and shows its result before trying to remove the record;
            // Save, by contrast, shows both messages at the end.
            ValidationView validationView;
            validationView = B2CCustomerServiceManager.MyInstance.GetObjectRight(_login, B2CCustomerViewToShortView(_b2cCustomerView), ObjectFunctionEnum.Delete);

            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, validationView);

            ValidationView retValue = null;
            // A null right answer counts as permission. When the right is refused, retValue stays
            // null and RemoveObject is never called.
            if (validationView == null || validationView.Value)          
                retValue = B2CCustomerServiceManager.MyInstance.RemoveObject(_login, _b2cCustomerView);
            

            Torvozo.Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, retValue);
        }

        /// <summary>
        /// Retrieves this instance.
        /// </summary>
        public override void Retrieve()
        {
            // Id is read from the current view before the field is replaced, so the lookup uses
            // the id held until now. No PropertyChanged is raised, so bound controls are not told
            // the data was reloaded.
            _b2cCustomerView = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(_login, Id);
            // A null service result leaves an empty view, which keeps the field non-null for every
            // getter.
            if (_b2cCustomerView == null)
            {
                _b2cCustomerView = new B2CCustomerView();
            }
        }

        /// <summary>
        /// Returns a <see cref="T:System.String"></see> that represents the current <see cref="T:System.Object"></see>.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.String"></see> that represents the current <see cref="T:System.Object"></see>.
        /// </returns>
        public override string ToString()
        {
            // Uses the text stored on the view instead of building one from the name fields.
            return _b2cCustomerView.StringRepresentation;
        }

        #endregion

        #region Local members

        /// <summary>
        /// Set only in the constructor, by the contact type switch.
        /// </summary>
        internal TypeDisplay TypeDisplay
        {
            get { return _typeDisplay; }
            private set { _typeDisplay = value; }
        }

        /// <summary>
        /// True only from a construction with isObjectCreating set until the first call to Save;
        /// Clone always builds objects with it false.
        /// </summary>
        internal bool IsObjectCreating
        {
            get { return _isObjectCreating; }
            private set { _isObjectCreating = value; }
        }

        /// <summary>
        /// Hides the inherited OnSaveRequired with new and forwards to it. Code that holds a
        /// BasicB2CCustomer reference, such as OnPropertyChanged, calls this method.
        /// </summary>
        internal new void OnSaveRequired(EventArgs e)
        {
            base.OnSaveRequired(e);
        }

        /// <summary>
        /// Converts a BasicB2CCustomer into a B2CCustomerView item.
        /// </summary>
        /// <param name="b2cCustomer">The B2C customer.</param>
        /// <returns></returns>
        internal static B2CCustomerView BasicB2CCustomerToB2CCustomerView(
            BasicB2CCustomer b2cCustomer)
        {
            // Null in gives null out, as in both ShortView converters below.
            if (b2cCustomer == null)
            {
                return null;
            }

            // Builds a new view instead of handing out the wrapped one. Reference-typed values
            // such as Photo are shared between the two views.
            var retValue = new B2CCustomerView();

            // CardsQuantityAllowed, CommercialMailingAllowed, ThirdPartMailingAllowed and the two
            // generic attribute dictionaries are not copied onto the new view.
            retValue.Address1 = b2cCustomer.Address1;
            retValue.Address2 = b2cCustomer.Address2;
            retValue.Address3 = b2cCustomer.Address3;
            retValue.Address4 = b2cCustomer.Address4;
            retValue.B2BCustomerId = b2cCustomer.B2BCustomerId;
            retValue.B2CCustomerTypeId = b2cCustomer.B2CCustomerTypeId;
            retValue.BadAddress = b2cCustomer.BadAddress;
            retValue.BirthDate = b2cCustomer.BirthDate;
            retValue.BirthDateUnknown = b2cCustomer.BirthDateUnknown;
            retValue.Comment = b2cCustomer.Comment;
            // Read through the BasicB2CCustomer property, so this copies the view's stored contact
            // type even for a B2BCustomer.
            retValue.ContactType = b2cCustomer.ContactType;
            retValue.CountryId = b2cCustomer.CountryId;
            retValue.EMail = b2cCustomer.EMail;
            // ExternalReference and Id have no public setter on the customer, but they are still
            // carried over to the new view here.
            retValue.ExternalReference = b2cCustomer.ExternalReference;
            retValue.FamilyHead = b2cCustomer.FamilyHead;
            retValue.FamilyId = b2cCustomer.FamilyId;
            retValue.FaxNumber = b2cCustomer.FaxNumber;
            retValue.FiliationBondId = b2cCustomer.FiliationBondId;
            retValue.FirstName = b2cCustomer.FirstName;
            retValue.GuaranteeDocumentTypeId = b2cCustomer.GuaranteeDocumentTypeId;
            retValue.GuaranteeDocumentTypeNumber = b2cCustomer.GuaranteeDocumentTypeNumber;
            retValue.HeadingId = b2cCustomer.HeadingId;
            retValue.Id = b2cCustomer.Id;
            retValue.InternalReference = b2cCustomer.InternalReference;
            retValue.Kind = b2cCustomer.Kind;
            retValue.LastName = b2cCustomer.LastName;
            retValue.MailingAllowed = b2cCustomer.MailingAllowed;
            retValue.MobilePhoneNumber = b2cCustomer.MobilePhoneNumber;
            retValue.NationalityId = b2cCustomer.NationalityId;
            retValue.PhoneNumber = b2cCustomer.PhoneNumber;
            retValue.Photo = b2cCustomer.Photo;
            // ToString returns the view's StringRepresentation, so that text is copied unchanged.
            retValue.StringRepresentation = b2cCustomer.ToString();
            retValue.Town = b2cCustomer.Town;
            retValue.ZipCode = b2cCustomer.ZipCode;

            return retValue;
        }

        /// <summary>
        /// Converts a BasicB2CCustomer into a ShortView item.
        /// </summary>
        /// <param name="b2cCustomer">The B2C customer.</param>
        /// <returns></returns>
        internal static ShortView BasicB2CCustomerToShortView(BasicB2CCustomer b2cCustomer)
        {
            if (b2cCustomer == null)
            {
                return null;
            }

            var retValue = new ShortView();

            retValue.Id = b2cCustomer.Id;
            // The short name is the internal reference, not a person's name.
            retValue.ShortName = b2cCustomer.InternalReference;
            // The display text is this customer's ToString, which is the wrapped view's
            // StringRepresentation.
            retValue.StringRepresentation = b2cCustomer.ToString();

            return retValue;
        }

        /// <summary>
        /// Converts a B2CCustomerView into a ShortView.
        /// </summary>
        /// <param name="b2cCustomer">The B2C customer.</param>
        /// <returns></returns>
        internal static ShortView B2CCustomerViewToShortView(B2CCustomerView b2cCustomer)
        {
            // Save and Delete call this with the wrapped view, which the constructor and Retrieve
            // keep non-null.
            if (b2cCustomer == null)
            {
                return null;
            }

            var retValue = new ShortView();

            retValue.Id = b2cCustomer.Id;
            retValue.ShortName = b2cCustomer.InternalReference;
            // Calls ToString on the view itself instead of reading StringRepresentation, so the
            // text comes from B2CCustomerView's own ToString.
            retValue.StringRepresentation = b2cCustomer.ToString();

            return retValue;
        }

        #endregion
    }
}
