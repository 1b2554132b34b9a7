' Defines the data shapes that XmlSerializer reads and writes for locations, orders, order items,
' contacts and identifications, spread over the contractor, sales, contact and common XML
' namespaces. LocationDescriptor, Contact, Identification and OrderItem list their subclasses with
' XmlInclude. A member typed as one of these bases can therefore carry any listed subclass and
' round-trip it through an xsi:type attribute. Data nests downward: OrderInformation holds an
' Order, an Order holds a Contact and a tree of OrderItem, and contacts hold addresses, customer,
' termination and blocking details and identifications. Optional value-type elements are paired
' with an XmlIgnore'd Boolean Specified property that the serializer consults, so callers must set
' both the value and its flag. Each property only reads or writes its own private field, with no
' checks.
Imports System.Xml.Serialization

Namespace GWSDTACommon

    ''' <summary>
    ''' Abstract base for place descriptors, so it cannot be created. XML for a member typed as
    ''' LocationDescriptor must name one of the three included subclasses in xsi:type, or reading it
    ''' fails. Serializable also exposes these classes to the runtime formatters. Those formatters
    ''' copy the private fields by name, while XmlSerializer goes through the public properties.
    ''' Renaming a field therefore matters only to the former, and renaming a property only to the
    ''' latter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AreaDescriptor)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CheckpointDescriptor)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GateDescriptor))> _
    Public MustInherit Class LocationDescriptor

        Private idField As String

        ''' <summary>
        ''' Name and Description hold several LocalizedText entries rather than one string. A
        ''' Nothing array writes no wrapper element at all, while a zero-length array writes an
        ''' empty wrapper.
        ''' </summary>
        Private nameField() As LocalizedText

        Private descriptionField() As LocalizedText

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' Each entry becomes a child of the Name wrapper in the common namespace rather than this
        ''' type's own, so readers must match item elements there. IsNullable False means a Nothing
        ''' entry inside the array is skipped on write rather than emitted as an xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As LocalizedText())
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same wrapper and item rules as Name. The two arrays are independent, and
        ''' nothing here requires one entry per language in both or equal lengths.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Description() As LocalizedText()
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As LocalizedText())
                Me.descriptionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds no members of its own. A gate differs from the other location kinds only in the
    ''' xsi:type written for it, and readers use that name to tell which kind they received.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
    Public Class GateDescriptor
        Inherits LocationDescriptor

    End Class

    ''' <summary>
    ''' Also empty, like GateDescriptor. Changing this class name or its XmlType changes the type
    ''' name that appears in the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
    Public Class CheckpointDescriptor
        Inherits LocationDescriptor

    End Class

    ''' <summary>
    ''' Third empty location kind. Any data a caller sets comes only from the inherited Id, Name and
    ''' Description.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
    Public Class AreaDescriptor
        Inherits LocationDescriptor
    End Class

    ''' <summary>
    ''' Pairs an order with its seller in the sales namespace. Both members are plain references and
    ''' either may be Nothing; a Nothing member is simply left out of the written XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class OrderInformation

        Private orderField As Order

        Private sellerField As Seller

        Public Property Order() As Order
            Get
                Return Me.orderField
            End Get
            Set(ByVal value As Order)
                Me.orderField = value
            End Set
        End Property

        Public Property Seller() As Seller
            Get
                Return Me.sellerField
            End Get
            Set(ByVal value As Seller)
                Me.sellerField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An order header plus its item tree. String and reference members drop out when Nothing.
    ''' Date, however, is a value type with no Specified partner, so it is always written, and an
    ''' order whose date was never set serializes DateTime.MinValue.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class Order

        Private idField As String

        Private dateField As Date

        ''' <summary>
        ''' Typed as the abstract Contact, so the instance stored here is a B2CContact, GroupContact
        ''' or B2BContact. It is written with the matching xsi:type.
        ''' </summary>
        Private contactField As Contact

        Private paymentTransactionCodeField As String

        Private voucherNumberField As String

        Private confirmationNumberField As String

        ''' <summary>
        ''' Top level of the item tree; each OrderItem in this array may carry its own nested
        ''' OrderItems.
        ''' </summary>
        Private orderItemsField() As OrderItem

        Private attributesField() As Attribute

        Private deliveryModeField As DeliveryModeEnum

        Private deliveryModeFieldSpecified As Boolean

        Private sortOrderField As Short

        Private sortOrderFieldSpecified As Boolean

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' The brackets only escape the VB keyword Date, so the element is still named Date. With
        ''' no DataType it is written as a full date and time, unlike the date-only members in the
        ''' contact classes.
        ''' </summary>
        Public Property [Date]() As Date
            Get
                Return Me.dateField
            End Get
            Set(ByVal value As Date)
                Me.dateField = value
            End Set
        End Property

        Public Property Contact() As Contact
            Get
                Return Me.contactField
            End Get
            Set(ByVal value As Contact)
                Me.contactField = value
            End Set
        End Property

        ''' <summary>
        ''' PaymentTransactionCode, VoucherNumber and ConfirmationNumber are free strings with no
        ''' format check here. A Nothing value omits the element, while an empty string writes an
        ''' empty element, so readers can see the difference.
        ''' </summary>
        Public Property PaymentTransactionCode() As String
            Get
                Return Me.paymentTransactionCodeField
            End Get
            Set(ByVal value As String)
                Me.paymentTransactionCodeField = value
            End Set
        End Property

        Public Property VoucherNumber() As String
            Get
                Return Me.voucherNumberField
            End Get
            Set(ByVal value As String)
                Me.voucherNumberField = value
            End Set
        End Property

        Public Property ConfirmationNumber() As String
            Get
                Return Me.confirmationNumberField
            End Get
            Set(ByVal value As String)
                Me.confirmationNumberField = value
            End Set
        End Property

        ''' <summary>
        ''' Items may be plain OrderItem elements or included subclasses. Unlike Attributes below,
        ''' no namespace override is given for the item elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property OrderItems() As OrderItem()
            Get
                Return Me.orderItemsField
            End Get
            Set(ByVal value As OrderItem())
                Me.orderItemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Items are placed in the common namespace, declared the same way as OrderItem.Attributes,
        ''' so one Attribute shape appears identically at the order and item levels.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Attributes() As Attribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value As Attribute())
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' An enum value type, so it can never be Nothing. Whether it reaches the XML depends
        ''' solely on DeliveryModeSpecified.
        ''' </summary>
        Public Property DeliveryMode() As DeliveryModeEnum
            Get
                Return Me.deliveryModeField
            End Get
            Set(ByVal value As DeliveryModeEnum)
                Me.deliveryModeField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer treats a public Boolean named after a member plus Specified as that
        ''' member's presence flag. While it is False, no DeliveryMode element is written; on read,
        ''' the serializer sets it True when the element is present. XmlIgnore keeps the flag itself
        ''' out of the XML. It defaults to False, so assigning DeliveryMode alone is silently
        ''' dropped on write.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property DeliveryModeSpecified() As Boolean
            Get
                Return Me.deliveryModeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.deliveryModeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' A Short, so it holds -32768 through 32767 and maps to xs:short. A value outside that
        ''' range cannot be stored here at all.
        ''' </summary>
        Public Property SortOrder() As Short
            Get
                Return Me.sortOrderField
            End Get
            Set(ByVal value As Short)
                Me.sortOrderField = value
            End Set
        End Property

        ''' <summary>
        ''' Same presence rule as DeliveryModeSpecified. For example, SortOrder set to 5 with this
        ''' flag left False writes no SortOrder element, and a reader of that XML gets SortOrder 0
        ''' with the flag False.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SortOrderSpecified() As Boolean
            Get
                Return Me.sortOrderFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.sortOrderFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract base for the contact kinds. B2BContact is listed here as well as on GroupContact,
    ''' so a Contact-typed member such as Order.Contact can be read back as a B2BContact even though
    ''' B2BContact derives from GroupContact rather than directly from Contact.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(B2CContact)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GroupContact)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(B2BContact))> _
    Public MustInherit Class Contact

        Private idField As String

        Private externalContactIdField As String

        Private abbreviationField As String

        Private salutationField As String

        Private phoneField As String

        Private mobilePhoneField As String

        Private faxField As String

        Private emailField As String

        Private webSiteField As String

        Private addressesField() As Address

        Private attributesField() As ContactAttribute

        Private customerInfoField As CustomerInfo

        Private terminationInfoField As TerminationInfo

        Private deletedField As Boolean

        Private deletedFieldSpecified As Boolean

        Private blockingInfoField As BlockingInfo

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' The lower-case first letter becomes the element name verbatim. XML names are
        ''' case-sensitive, so renaming this property to match its neighbours would stop existing
        ''' documents from binding to it.
        ''' </summary>
        Public Property externalContactId() As String
            Get
                Return Me.externalContactIdField
            End Get
            Set(ByVal value As String)
                Me.externalContactIdField = value
            End Set
        End Property

        Public Property Abbreviation() As String
            Get
                Return Me.abbreviationField
            End Get
            Set(ByVal value As String)
                Me.abbreviationField = value
            End Set
        End Property

        Public Property Salutation() As String
            Get
                Return Me.salutationField
            End Get
            Set(ByVal value As String)
                Me.salutationField = value
            End Set
        End Property

        Public Property Phone() As String
            Get
                Return Me.phoneField
            End Get
            Set(ByVal value As String)
                Me.phoneField = value
            End Set
        End Property

        Public Property MobilePhone() As String
            Get
                Return Me.mobilePhoneField
            End Get
            Set(ByVal value As String)
                Me.mobilePhoneField = value
            End Set
        End Property

        Public Property Fax() As String
            Get
                Return Me.faxField
            End Get
            Set(ByVal value As String)
                Me.faxField = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set(ByVal value As String)
                Me.emailField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType anyURI only sets the schema type of the element. Nothing in this class checks
        ''' that the string is a well-formed URI before it is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI")> _
        Public Property WebSite() As String
            Get
                Return Me.webSiteField
            End Get
            Set(ByVal value As String)
                Me.webSiteField = value
            End Set
        End Property

        ''' <summary>
        ''' Wrapper elements appear in array order. Address.Position is a separate stored number,
        ''' and nothing here keeps it in step with the index an address has in this array.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property Addresses() As Address()
            Get
                Return Me.addressesField
            End Get
            Set(ByVal value As Address())
                Me.addressesField = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike Order.Attributes, these entries use the contact-specific ContactAttribute
        ''' key/value pair and get no namespace override on their item elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property Attributes() As ContactAttribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value As ContactAttribute())
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' CustomerInfo, TerminationInfo and BlockingInfo are optional sub-records. Each is a
        ''' reference, needs no Specified flag, and is omitted entirely when Nothing.
        ''' </summary>
        Public Property CustomerInfo() As CustomerInfo
            Get
                Return Me.customerInfoField
            End Get
            Set(ByVal value As CustomerInfo)
                Me.customerInfoField = value
            End Set
        End Property

        Public Property TerminationInfo() As TerminationInfo
            Get
                Return Me.terminationInfoField
            End Get
            Set(ByVal value As TerminationInfo)
                Me.terminationInfoField = value
            End Set
        End Property

        ''' <summary>
        ''' Paired with DeletedSpecified. Deleted False with the flag True writes an explicit false,
        ''' whereas the flag False writes nothing, so readers can tell not deleted from not stated.
        ''' </summary>
        Public Property Deleted() As Boolean
            Get
                Return Me.deletedField
            End Get
            Set(ByVal value As Boolean)
                Me.deletedField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property DeletedSpecified() As Boolean
            Get
                Return Me.deletedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.deletedFieldSpecified = value
            End Set
        End Property

        Public Property BlockingInfo() As BlockingInfo
            Get
                Return Me.blockingInfoField
            End Get
            Set(ByVal value As BlockingInfo)
                Me.blockingInfoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One postal address in the contact namespace. Position is a Long with no Specified flag, so
    ''' it is always written, as 0 when never assigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")> _
    Public Class Address

        Private positionField As Long

        Private address1stLineField As String

        Private address2ndLineField As String

        Private address3rdLineField As String

        Private address4thLineField As String

        Private cityField As String

        Private zipCodeField As String

        Private countryCodeField As CountryCodeEnum

        Private countryCodeFieldSpecified As Boolean

        Private regionNameField As String

        Public Property Position() As Long
            Get
                Return Me.positionField
            End Get
            Set(ByVal value As Long)
                Me.positionField = value
            End Set
        End Property

        ''' <summary>
        ''' Four separately named line properties rather than an array, so each line keeps a fixed
        ''' element name. A Nothing line is omitted without shifting the lines after it into its
        ''' place.
        ''' </summary>
        Public Property Address1stLine() As String
            Get
                Return Me.address1stLineField
            End Get
            Set(ByVal value As String)
                Me.address1stLineField = value
            End Set
        End Property

        Public Property Address2ndLine() As String
            Get
                Return Me.address2ndLineField
            End Get
            Set(ByVal value As String)
                Me.address2ndLineField = value
            End Set
        End Property

        Public Property Address3rdLine() As String
            Get
                Return Me.address3rdLineField
            End Get
            Set(ByVal value As String)
                Me.address3rdLineField = value
            End Set
        End Property

        Public Property Address4thLine() As String
            Get
                Return Me.address4thLineField
            End Get
            Set(ByVal value As String)
                Me.address4thLineField = value
            End Set
        End Property

        Public Property City() As String
            Get
                Return Me.cityField
            End Get
            Set(ByVal value As String)
                Me.cityField = value
            End Set
        End Property

        Public Property ZipCode() As String
            Get
                Return Me.zipCodeField
            End Get
            Set(ByVal value As String)
                Me.zipCodeField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only when CountryCodeSpecified is True. City, ZipCode and RegionName are strings
        ''' and drop out when Nothing, so an address can carry any subset of them.
        ''' </summary>
        Public Property CountryCode() As CountryCodeEnum
            Get
                Return Me.countryCodeField
            End Get
            Set(ByVal value As CountryCodeEnum)
                Me.countryCodeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property CountryCodeSpecified() As Boolean
            Get
                Return Me.countryCodeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.countryCodeFieldSpecified = value
            End Set
        End Property

        Public Property RegionName() As String
            Get
                Return Me.regionNameField
            End Get
            Set(ByVal value As String)
                Me.regionNameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A free-form key and value, both strings. Nothing here stops two entries in
    ''' Contact.Attributes from sharing the same key, so readers decide how duplicates are treated.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")> _
    Public Class ContactAttribute

        Private attributeKeyField As String

        Private attributeValueField As String

        Public Property AttributeKey() As String
            Get
                Return Me.attributeKeyField
            End Get
            Set(ByVal value As String)
                Me.attributeKeyField = value
            End Set
        End Property

        Public Property AttributeValue() As String
            Get
                Return Me.attributeValueField
            End Get
            Set(ByVal value As String)
                Me.attributeValueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Customer-level details for a contact. Both value-type members, ContractFrom and Deposit,
    ''' have Specified flags; the three strings and Remark drop out when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")> _
    Public Class CustomerInfo

        Private taxNoField As String

        Private passportNoField As String

        Private contractNoField As String

        Private contractFromField As Date

        Private contractFromFieldSpecified As Boolean

        Private remarkField As String

        Private depositField As Decimal

        Private depositFieldSpecified As Boolean

        Public Property TaxNo() As String
            Get
                Return Me.taxNoField
            End Get
            Set(ByVal value As String)
                Me.taxNoField = value
            End Set
        End Property

        Public Property PassportNo() As String
            Get
                Return Me.passportNoField
            End Get
            Set(ByVal value As String)
                Me.passportNoField = value
            End Set
        End Property

        Public Property ContractNo() As String
            Get
                Return Me.contractNoField
            End Get
            Set(ByVal value As String)
                Me.contractNoField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType date writes only the calendar day, so any time of day on the value is lost on a
        ''' round trip. The element appears only when ContractFromSpecified is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property ContractFrom() As Date
            Get
                Return Me.contractFromField
            End Get
            Set(ByVal value As Date)
                Me.contractFromField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ContractFromSpecified() As Boolean
            Get
                Return Me.contractFromFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.contractFromFieldSpecified = value
            End Set
        End Property

        Public Property Remark() As String
            Get
                Return Me.remarkField
            End Get
            Set(ByVal value As String)
                Me.remarkField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal maps to xs:decimal, so amounts keep their exact digits. Since the element is
        ''' written only when DepositSpecified is True, a genuine zero deposit needs the flag set to
        ''' appear at all.
        ''' </summary>
        Public Property Deposit() As Decimal
            Get
                Return Me.depositField
            End Get
            Set(ByVal value As Decimal)
                Me.depositField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property DepositSpecified() As Boolean
            Get
                Return Me.depositFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.depositFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Termination state of a contact, stored independently of Contact.Deleted and BlockingInfo;
    ''' nothing here keeps those three consistent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")> _
    Public Class TerminationInfo

        Private terminatedField As Boolean

        Private terminationDateField As Date

        Private terminationDateFieldSpecified As Boolean

        Private reasonField As String

        ''' <summary>
        ''' No Specified flag, so Terminated is always written, as false by default, even when the
        ''' record was filled only to carry a Reason.
        ''' </summary>
        Public Property Terminated() As Boolean
            Get
                Return Me.terminatedField
            End Get
            Set(ByVal value As Boolean)
                Me.terminatedField = value
            End Set
        End Property

        ''' <summary>
        ''' Date-only and written only when TerminationDateSpecified is True. Nothing here requires
        ''' a date when Terminated is True, or forbids one when it is False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property TerminationDate() As Date
            Get
                Return Me.terminationDateField
            End Get
            Set(ByVal value As Date)
                Me.terminationDateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property TerminationDateSpecified() As Boolean
            Get
                Return Me.terminationDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.terminationDateFieldSpecified = value
            End Set
        End Property

        Public Property Reason() As String
            Get
                Return Me.reasonField
            End Get
            Set(ByVal value As String)
                Me.reasonField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Blocking details for a contact, holding a date and a free-text reason.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")> _
    Public Class BlockingInfo

        Private dateField As Date

        Private reasonField As String

        ''' <summary>
        ''' Date-only like TerminationDate, but with no Specified flag, so it is always written. A
        ''' BlockingInfo attached without a date therefore writes the day of DateTime.MinValue.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property [Date]() As Date
            Get
                Return Me.dateField
            End Get
            Set(ByVal value As Date)
                Me.dateField = value
            End Set
        End Property

        Public Property Reason() As String
            Get
                Return Me.reasonField
            End Get
            Set(ByVal value As String)
                Me.reasonField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds single Name and Description strings, unlike LocationDescriptor's localized arrays of
    ''' the same names. Its own XmlInclude lets a GroupContact-typed reference hold a B2BContact.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(B2BContact))> _
    Public Class GroupContact
        Inherits Contact

        Private nameField As String

        Private descriptionField As String

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Inherits every Contact and GroupContact member, so its XML carries those elements first,
    ''' followed by AdditionalName, Iban and UID.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")> _
    Public Class B2BContact
        Inherits GroupContact

        Private additionalNameField As String

        Private ibanField As String

        Private uIDField As String

        Public Property AdditionalName() As String
            Get
                Return Me.additionalNameField
            End Get
            Set(ByVal value As String)
                Me.additionalNameField = value
            End Set
        End Property

        ''' <summary>
        ''' Held as a plain string; this class performs no format or checksum validation before it
        ''' is serialized.
        ''' </summary>
        Public Property Iban() As String
            Get
                Return Me.ibanField
            End Get
            Set(ByVal value As String)
                Me.ibanField = value
            End Set
        End Property

        Public Property UID() As String
            Get
                Return Me.uIDField
            End Get
            Set(ByVal value As String)
                Me.uIDField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A person-level contact. Gender, BirthDate, Nationality, Language and AcceptsMailing are
    ''' value types, each paired with its own Specified flag that must be True for the value to
    ''' appear.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/contact")> _
    Public Class B2CContact
        Inherits Contact

        Private titleField As String

        Private firstNameField As String

        Private additionalFirstNameField As String

        Private lastNameField As String

        Private additionalLastNameField As String

        Private middleNameField As String

        Private genderField As GenderTypeEnum

        Private genderFieldSpecified As Boolean

        Private birthDateField As Date

        Private birthDateFieldSpecified As Boolean

        Private nationalityField As CountryCodeEnum

        Private nationalityFieldSpecified As Boolean

        Private languageField As LanguageCodeEnum

        Private languageFieldSpecified As Boolean

        Private photoField As Image

        Private acceptsMailingField As Boolean

        Private acceptsMailingFieldSpecified As Boolean

        Private primaryIdentificationsField() As Identification

        Private secondaryIdentificationsField() As Identification

        ''' <summary>
        ''' Title through MiddleName are independent strings. Nothing here composes a display name
        ''' from them or requires any of them to be set.
        ''' </summary>
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set(ByVal value As String)
                Me.titleField = value
            End Set
        End Property

        Public Property FirstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set(ByVal value As String)
                Me.firstNameField = value
            End Set
        End Property

        Public Property AdditionalFirstName() As String
            Get
                Return Me.additionalFirstNameField
            End Get
            Set(ByVal value As String)
                Me.additionalFirstNameField = value
            End Set
        End Property

        Public Property LastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set(ByVal value As String)
                Me.lastNameField = value
            End Set
        End Property

        Public Property AdditionalLastName() As String
            Get
                Return Me.additionalLastNameField
            End Get
            Set(ByVal value As String)
                Me.additionalLastNameField = value
            End Set
        End Property

        Public Property MiddleName() As String
            Get
                Return Me.middleNameField
            End Get
            Set(ByVal value As String)
                Me.middleNameField = value
            End Set
        End Property

        Public Property Gender() As GenderTypeEnum
            Get
                Return Me.genderField
            End Get
            Set(ByVal value As GenderTypeEnum)
                Me.genderField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property GenderSpecified() As Boolean
            Get
                Return Me.genderFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.genderFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a calendar day only, and only when BirthDateSpecified is True; any time part
        ''' on the value is discarded.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property BirthDate() As Date
            Get
                Return Me.birthDateField
            End Get
            Set(ByVal value As Date)
                Me.birthDateField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property BirthDateSpecified() As Boolean
            Get
                Return Me.birthDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.birthDateFieldSpecified = value
            End Set
        End Property

        Public Property Nationality() As CountryCodeEnum
            Get
                Return Me.nationalityField
            End Get
            Set(ByVal value As CountryCodeEnum)
                Me.nationalityField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property NationalitySpecified() As Boolean
            Get
                Return Me.nationalityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.nationalityFieldSpecified = value
            End Set
        End Property

        Public Property Language() As LanguageCodeEnum
            Get
                Return Me.languageField
            End Get
            Set(ByVal value As LanguageCodeEnum)
                Me.languageField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property LanguageSpecified() As Boolean
            Get
                Return Me.languageFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.languageFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Image is a reference type, so no Specified flag is needed; a Nothing photo is simply
        ''' left out.
        ''' </summary>
        Public Property Photo() As Image
            Get
                Return Me.photoField
            End Get
            Set(ByVal value As Image)
                Me.photoField = value
            End Set
        End Property

        ''' <summary>
        ''' Paired with AcceptsMailingSpecified, so an explicit false and an absent answer are
        ''' distinct in the XML.
        ''' </summary>
        Public Property AcceptsMailing() As Boolean
            Get
                Return Me.acceptsMailingField
            End Get
            Set(ByVal value As Boolean)
                Me.acceptsMailingField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property AcceptsMailingSpecified() As Boolean
            Get
                Return Me.acceptsMailingFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.acceptsMailingFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Entries are of the abstract Identification type, so each one is written with an xsi:type
        ''' naming its concrete subclass. Item elements go into the common namespace, where
        ''' Identification and its subclasses are declared.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property PrimaryIdentifications() As Identification()
            Get
                Return Me.primaryIdentificationsField
            End Get
            Set(ByVal value As Identification())
                Me.primaryIdentificationsField = value
            End Set
        End Property

        ''' <summary>
        ''' Same rules as PrimaryIdentifications. This class treats the two lists alike; the
        ''' difference lies only in which wrapper element an entry sits under.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property SecondaryIdentifications() As Identification()
            Get
                Return Me.secondaryIdentificationsField
            End Get
            Set(ByVal value As Identification())
                Me.secondaryIdentificationsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract and empty; it exists so identification arrays can hold any of the five included
    ''' subclasses. Serializing a subclass not listed here fails with an unexpected-type error, so
    ''' each new subclass needs another XmlInclude on this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DataCarrierDescriptor)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LicensePlateIdentification)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GenericIdentification)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(HashedCreditCard)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BarcodeIdentification))> _
    Public MustInherit Class Identification

    End Class

    ''' <summary>
    ''' Carries only hashed and masked forms of a card number plus a card type string; there is no
    ''' member for the full number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class HashedCreditCard
        Inherits Identification

        Private hashedNoField As String

        Private maskedNoField As String

        Private cardTypeField As String

        Public Property HashedNo() As String
            Get
                Return Me.hashedNoField
            End Get
            Set(ByVal value As String)
                Me.hashedNoField = value
            End Set
        End Property

        Public Property MaskedNo() As String
            Get
                Return Me.maskedNoField
            End Get
            Set(ByVal value As String)
                Me.maskedNoField = value
            End Set
        End Property

        Public Property CardType() As String
            Get
                Return Me.cardTypeField
            End Get
            Set(ByVal value As String)
                Me.cardTypeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A vehicle plate as an identification. Country is an enum with no Specified flag, so it is
    ''' always written, even when only LicenseNo is known.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class LicensePlateIdentification
        Inherits Identification

        Private licenseNoField As String

        Private countryField As CountryCodeEnum

        Private provinceField As String

        Private licenseTypeField As String

        Private vehicleField As String

        Public Property LicenseNo() As String
            Get
                Return Me.licenseNoField
            End Get
            Set(ByVal value As String)
                Me.licenseNoField = value
            End Set
        End Property

        Public Property Country() As CountryCodeEnum
            Get
                Return Me.countryField
            End Get
            Set(ByVal value As CountryCodeEnum)
                Me.countryField = value
            End Set
        End Property

        Public Property Province() As String
            Get
                Return Me.provinceField
            End Get
            Set(ByVal value As String)
                Me.provinceField = value
            End Set
        End Property

        Public Property LicenseType() As String
            Get
                Return Me.licenseTypeField
            End Get
            Set(ByVal value As String)
                Me.licenseTypeField = value
            End Set
        End Property

        Public Property Vehicle() As String
            Get
                Return Me.vehicleField
            End Get
            Set(ByVal value As String)
                Me.vehicleField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A scanned code value with its symbology. Symbology has no Specified flag either, so its enum
    ''' value is written even if never assigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class BarcodeIdentification
        Inherits Identification

        Private identificatorField As String

        Private symbologyField As BarcodeSymbologyEnum

        Public Property Identificator() As String
            Get
                Return Me.identificatorField
            End Get
            Set(ByVal value As String)
                Me.identificatorField = value
            End Set
        End Property

        Public Property Symbology() As BarcodeSymbologyEnum
            Get
                Return Me.symbologyField
            End Get
            Set(ByVal value As BarcodeSymbologyEnum)
                Me.symbologyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Type and SubType are free strings that qualify Identificator. The property named Type is
    ''' written as an ordinary Type element and does not affect the xsi:type attribute the
    ''' serializer adds for the class itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class GenericIdentification
        Inherits Identification

        Private identificatorField As String

        Private typeField As String

        Private subTypeField As String

        Private externalIdField As String

        Public Property Identificator() As String
            Get
                Return Me.identificatorField
            End Get
            Set(ByVal value As String)
                Me.identificatorField = value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As String)
                Me.typeField = value
            End Set
        End Property

        Public Property SubType() As String
            Get
                Return Me.subTypeField
            End Get
            Set(ByVal value As String)
                Me.subTypeField = value
            End Set
        End Property

        Public Property ExternalId() As String
            Get
                Return Me.externalIdField
            End Get
            Set(ByVal value As String)
                Me.externalIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes a data carrier by chip id and serial number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class DataCarrierDescriptor
        Inherits Identification

        Private chipIdField As String

        Private serialNumberField As String

        ''' <summary>
        ''' Stored as supplied. Nothing here computes it or checks it against ChipId or
        ''' SerialNumber. As a Short with no Specified flag it is always written, as 0 when unset.
        ''' </summary>
        Private luhnNumberField As Short

        Public Property ChipId() As String
            Get
                Return Me.chipIdField
            End Get
            Set(ByVal value As String)
                Me.chipIdField = value
            End Set
        End Property

        Public Property SerialNumber() As String
            Get
                Return Me.serialNumberField
            End Get
            Set(ByVal value As String)
                Me.serialNumberField = value
            End Set
        End Property

        Public Property LuhnNumber() As Short
            Get
                Return Me.luhnNumberField
            End Get
            Set(ByVal value As Short)
                Me.luhnNumberField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Not MustInherit, so a plain OrderItem is valid on its own, while PackageOrderItem and
    ''' TicketOrderItem instances get an xsi:type. Items nest through OrderItems into a tree of any
    ''' depth that the serializer walks recursively. An item placed inside its own subtree makes
    ''' serialization fail with a circular-reference error.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PackageOrderItem)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TicketOrderItem))> _
    Public Class OrderItem

        Private idField As String

        Private productIdField As String

        ''' <summary>
        ''' Per-item contact, separate from Order.Contact; nothing links or copies one to the other.
        ''' </summary>
        Private contactField As Contact

        ''' <summary>
        ''' ULong maps to xs:unsignedLong, so a negative quantity cannot be represented. With no
        ''' Specified flag, a never-set quantity is written as 0.
        ''' </summary>
        Private quantityField As ULong

        ''' <summary>
        ''' Price of one unit. No property here multiplies it by Quantity, so a line with Quantity 3
        ''' and a unit price of 2.50 carries no stored 7.50 anywhere in this class.
        ''' </summary>
        Private unitPriceField As Money

        Private consumerCategoryIdField As String

        Private priceCategoryIdField As String

        ''' <summary>
        ''' An enum value type with no Specified flag, so every item writes an OrderType element
        ''' whether or not one was chosen.
        ''' </summary>
        Private orderTypeField As OrderTypeCode

        Private orderItemsField() As OrderItem

        Private attributesField() As Attribute

        Private orderStateHistoriesField() As OrderStateHistory

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        Public Property ProductId() As String
            Get
                Return Me.productIdField
            End Get
            Set(ByVal value As String)
                Me.productIdField = value
            End Set
        End Property

        Public Property Contact() As Contact
            Get
                Return Me.contactField
            End Get
            Set(ByVal value As Contact)
                Me.contactField = value
            End Set
        End Property

        Public Property Quantity() As ULong
            Get
                Return Me.quantityField
            End Get
            Set(ByVal value As ULong)
                Me.quantityField = value
            End Set
        End Property

        Public Property UnitPrice() As Money
            Get
                Return Me.unitPriceField
            End Get
            Set(ByVal value As Money)
                Me.unitPriceField = value
            End Set
        End Property

        Public Property ConsumerCategoryId() As String
            Get
                Return Me.consumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.consumerCategoryIdField = value
            End Set
        End Property

        Public Property PriceCategoryId() As String
            Get
                Return Me.priceCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.priceCategoryIdField = value
            End Set
        End Property

        Public Property OrderType() As OrderTypeCode
            Get
                Return Me.orderTypeField
            End Get
            Set(ByVal value As OrderTypeCode)
                Me.orderTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property OrderItems() As OrderItem()
            Get
                Return Me.orderItemsField
            End Get
            Set(ByVal value As OrderItem())
                Me.orderItemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Attributes() As Attribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value As Attribute())
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' Change entries for this item, kept in array order. Nothing here sorts them by ChangedAt
        ''' or checks that each FieldName is unique.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property OrderStateHistories() As OrderStateHistory()
            Get
                Return Me.orderStateHistoriesField
            End Get
            Set(ByVal value As OrderStateHistory())
                Me.orderStateHistoriesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One recorded change: a field name, a value for it, when the change happened, and up to four
    ''' descriptions of who made it. FieldValue is a string whatever the field's real type, so
    ''' readers must parse it themselves.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class OrderStateHistory

        Private fieldNameField As String

        Private fieldValueField As String

        Private changedAtField As Date

        Private changedByClientNameField As String

        Private changedByClientExternalIdField As String

        Private changedByUserNameField As String

        Private changedByPointOfSaleNameField As String

        Public Property FieldName() As String
            Get
                Return Me.fieldNameField
            End Get
            Set(ByVal value As String)
                Me.fieldNameField = value
            End Set
        End Property

        Public Property FieldValue() As String
            Get
                Return Me.fieldValueField
            End Get
            Set(ByVal value As String)
                Me.fieldValueField = value
            End Set
        End Property

        ''' <summary>
        ''' Full date and time, since no date-only DataType is set, and always written because Date
        ''' is a value type with no Specified flag.
        ''' </summary>
        Public Property ChangedAt() As Date
            Get
                Return Me.changedAtField
            End Get
            Set(ByVal value As Date)
                Me.changedAtField = value
            End Set
        End Property

        ''' <summary>
        ''' The four ChangedBy strings are independent; any combination may be Nothing, and each
        ''' Nothing one is omitted from the written entry.
        ''' </summary>
        Public Property ChangedByClientName() As String
            Get
                Return Me.changedByClientNameField
            End Get
            Set(ByVal value As String)
                Me.changedByClientNameField = value
            End Set
        End Property

        Public Property ChangedByClientExternalId() As String
            Get
                Return Me.changedByClientExternalIdField
            End Get
            Set(ByVal value As String)
                Me.changedByClientExternalIdField = value
            End Set
        End Property

        Public Property ChangedByUserName() As String
            Get
                Return Me.changedByUserNameField
            End Get
            Set(ByVal value As String)
                Me.changedByUserNameField = value
            End Set
        End Property

        Public Property ChangedByPointOfSaleName() As String
            Get
                Return Me.changedByPointOfSaleNameField
            End Get
            Set(ByVal value As String)
                Me.changedByPointOfSaleNameField = value
            End Set
        End Property
    End Class
End Namespace
