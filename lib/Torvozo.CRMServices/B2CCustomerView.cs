using System;
using System.Collections.Generic;
using System.Drawing;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// A customer (person, company or group): identity, contact and address, mailing consents,
    /// family, cards allowed, photo and the additional data of its type.
    /// </summary>
    [Serializable]
    public class B2CCustomerView : BaseView
    {
        public B2CCustomerContactTypeEnum ContactType { get; set; }
        public string InternalReference { get; set; }
        public string ExternalReference { get; set; }
        public string B2CCustomerTypeId { get; set; }
        public string B2BCustomerId { get; set; }
        public B2CCustomerKindEnum Kind { get; set; }
        public string HeadingId { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public DateTime BirthDate { get; set; }
        public bool BirthDateUnknown { get; set; }
        public string NationalityId { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Address3 { get; set; }
        public string Address4 { get; set; }
        public string ZipCode { get; set; }
        public string Town { get; set; }
        public string CountryId { get; set; }
        public bool BadAddress { get; set; }
        public string PhoneNumber { get; set; }
        public string MobilePhoneNumber { get; set; }
        public string FaxNumber { get; set; }
        public string EMail { get; set; }
        public bool MailingAllowed { get; set; }
        public bool CommercialMailingAllowed { get; set; }
        public bool ThirdPartMailingAllowed { get; set; }
        public string FamilyId { get; set; }
        public bool FamilyHead { get; set; }
        public string FiliationBondId { get; set; }
        public string GuaranteeDocumentTypeId { get; set; }
        public string GuaranteeDocumentTypeNumber { get; set; }
        public CardQuantityEnum CardsQuantityAllowed { get; set; }
        public string Comment { get; set; }
        public Image Photo { get; set; }
        public Dictionary<string, AttributeTypeView> GenericAttributeTypes { get; set; }
        public Dictionary<string, AttributeView> GenericAttributes { get; set; }
    }

    /// <summary>
    /// A card of a customer: its contract type and contract, dates, blocking and whether it is the
    /// favourite one.
    /// </summary>
    [Serializable]
    public class CardView : BaseView
    {
        public string ContractTypeId { get; set; }
        public string ContractId { get; set; }
        public DateTime CreationDate { get; set; }
        public DateTime DeliveryDate { get; set; }
        public DateTime ValidityEndDate { get; set; }
        public string BlockingReasonId { get; set; }
        public DateTime BlockingDate { get; set; }
        public bool Favourite { get; set; }
    }

    [Serializable]
    public class FamilyView : BaseView
    {
        public string Name { get; set; }
        public string InternalReference { get; set; }
        public string ExternalReference { get; set; }
        public string FamilyTypeId { get; set; }
        public bool MailingAllowed { get; set; }
    }

    [Serializable]
    public class CurrencyView : BaseView
    {
    }
}
