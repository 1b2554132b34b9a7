using System;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// What a customer is: a person, a company or a group of customers.
    /// </summary>
    public enum B2CCustomerContactTypeEnum
    {
        B2CCustomer = 0,
        B2BCustomer,
        B2CCustomerGroup
    }

    /// <summary>
    /// The gender of a person; the default value (0) tells none.
    /// </summary>
    public enum B2CCustomerKindEnum
    {
        Male = 1,
        Female = 2
    }

    /// <summary>
    /// Rights asked of the customer services beyond those of the object pad.
    /// </summary>
    public enum B2CCustomerFunctionEnum
    {
        GetB2C = 0,
        GetB2B,
        GetGroup,
        GroupCreationWithoutDefinition,
        ReadPassword
    }

    /// <summary>
    /// The choice lists of the customer window.
    /// </summary>
    public enum B2CCustomerDataListEnum
    {
        B2BCustomer = 0,
        B2CCustomerType,
        Country,
        FiliationBond,
        Heading,
        Nationality
    }

    /// <summary>
    /// Which customers a customer pad lists: all, or those tied to the id of the limitation.
    /// </summary>
    public enum B2CCustomerLimitationEnum
    {
        None = 0,
        Account,
        Children,
        FamilyMembers,
        SourceObjectId,
        GroupCreationWithoutDefinition
    }

    /// <summary>
    /// The parts of the customer window a service may hide or disable; several are combined.
    /// </summary>
    [Flags]
    public enum AvailableProperties4B2CCustomerWindow
    {
        None = 0,
        B2BCustomer = 1 << 0,
        CardActions = 1 << 1,
        CardList = 1 << 2,
        ChildrenList = 1 << 3,
        Comment = 1 << 4,
        CustomerKind = 1 << 5,
        ExternalRef = 1 << 6,
        Family = 1 << 7,
        FamilyFiliationBond = 1 << 8,
        FamilyList = 1 << 9,
        FamilyStatus = 1 << 10,
        Feature = 1 << 11,
        Groups = 1 << 12,
        GroupsChildrens = 1 << 13,
        GroupsParents = 1 << 14,
        Heading = 1 << 15,
        InternalRef = 1 << 16,
        MilesAccountList = 1 << 17,
        Nationality = 1 << 18,
        OneCardAllowed = 1 << 19,
        OrdersHistory = 1 << 20,
        ParentsList = 1 << 21,
        Password = 1 << 22,
        RequestSigning = 1 << 23,
        RidesHistory = 1 << 24,
        SaleHistory = 1 << 25,
        SeveralCardsAllowed = 1 << 26
    }

    /// <summary>
    /// The parts of the order window a service may hide or disable; several are combined.
    /// </summary>
    [Flags]
    public enum AvailableProperties4OrderWindow
    {
        None = 0,
        B2BCustomer = 1 << 0,
        Comment = 1 << 1,
        ConformityStatus = 1 << 2,
        DeliveryContactAndAddress = 1 << 3,
        DeliveryDate = 1 << 4,
        DeliveryMode = 1 << 5,
        ExternalRef = 1 << 6,
        Location = 1 << 7,
        OrderComment = 1 << 8,
        OrderDate = 1 << 9,
        OrderDeliveryMode = 1 << 10,
        RejectionReason = 1 << 11,
        Source = 1 << 12
    }

    /// <summary>
    /// How many cards a customer may hold.
    /// </summary>
    public enum CardQuantityEnum
    {
        One = 0,
        Several
    }

    public enum CardFunctionEnum
    {
        ActionAdd = 0,
        ActionDelete,
        ActionGetProperties,
        IsAllowedToBlock,
        IsAllowedToUnblock,
        IsAllowedToChangeContract,
        IsAllowedToChangeType,
        IsAllowedToViewTrsContract
    }

    public enum CardDataListEnum
    {
        BlockingReason = 0,
        BlockingReasons,
        ContractForB2C,
        ContractTypeForB2C,
        Contracts
    }

    public enum FamilyLimitationEnum
    {
        Nolimitation = 0
    }

    public enum FamilyDataListEnum
    {
        Default = 0
    }

    /// <summary>
    /// The state of an order from its capture to its archiving.
    /// </summary>
    public enum OrderStatusEnum
    {
        Captured = 0,
        Pending,
        ConfirmedOrder,
        Validated,
        Processed,
        Produced,
        Closed,
        Archived
    }

    /// <summary>
    /// The result of the conformity check of an order, an operation or an item.
    /// </summary>
    public enum OrderConformityStatusEnum
    {
        UNCHECKED = 0,
        CHECKED,
        BLOCKED,
        INVALID
    }

    /// <summary>
    /// How an order reaches its customer: not chosen yet, sent out, or collected.
    /// </summary>
    public enum OrderDeliveryModeEnum
    {
        NotInitialized = 0,
        DELIVERY,
        COLLECT
    }

    /// <summary>
    /// The documents produced for orders.
    /// </summary>
    public enum OrderLetterAndLabelEnum
    {
        DeliveryLetter = 0,
        NonConformityLetter,
        Label,
        DeliveryMail,
        NonConformityMail,
        DataExport,
        IssuingReport
    }

    public enum OrderFunctionEnum
    {
        Operations = 0,
        FeaturesWrite,
        ConformityManage,
        Checking,
        EditMassOrder,
        OrdersReport
    }

    public enum OrderPaymentFunctionEnum
    {
        EditB2CCustomerId = 0
    }

    public enum OrderDataListEnum
    {
        Country = 0,
        Locations,
        RejectionReason,
        Source,
        B2BCUSTOMER_LIST
    }

    public enum OrderPaymentDataListEnum
    {
        B2BCustomerFromB2CCustomerId = 0,
        CurrencyId,
        PaymentType
    }

    /// <summary>
    /// Which orders an order pad lists.
    /// </summary>
    public enum OrderLimitationEnum
    {
        None = 0,
        start,
        PurchaseOrderProductComplete,
        PurchaseOrderProductCompleteValidationDeadlineReached,
        SaleOrderProductCompleteSubmitted,
        // The orders of one B2C customer, whose id the limitation holds.
        B2CCustomer
    }

    public enum OrderOperationStatusEnum
    {
        PENDING = 0,
        FULFILLED
    }

    public enum OrderOperationProductTypeEnum
    {
        TICKET_PRODUCT = 0,
        PACKAGE,
        MERCHANDISE
    }

    /// <summary>
    /// When letters and labels are produced without being asked for.
    /// </summary>
    public enum AutomaticLetterLabelProductionModeEnum
    {
        AfterEachReservation = 0,
        AtConformityChecking,
        AtTheEndOfTheBatch
    }

    /// <summary>
    /// How the automatic data export splits its files.
    /// </summary>
    public enum AutomaticDataExportProductionModeEnum
    {
        OneFilePerDay = 0,
        OneFilePerDayAndBatch
    }

    /// <summary>
    /// The result of the check of a letter configuration: valid, or the first setting found wrong.
    /// </summary>
    public enum LetterConfigurationValidationValueEnum
    {
        Valid = 0,
        LetterPrinterIsNotValid,
        LabelPrinterIsNotValid,
        ReservationLetterTemplateIsNotValid,
        NonconformityLetterTemplateIsNotValid,
        ReservationMailTemplateIsNotValid,
        LabelTemplateIsNotValid,
        FilePathDataExportIsNotValid,
        NonconformityMailTemplateIsNotValid
    }
}
