' Holds the XML-serializable data types for ticket and package orders, order confirmations, error
' details, cancellation identifiers, identification blocking requests and consumption records.
' Each type keeps its data in private fields behind plain get/set properties with no validation,
' so any value, including Nothing, is accepted as given, and nested objects and arrays are stored
' by reference. An optional value-type element is paired with an XmlIgnore'd ...Specified flag,
' which XmlSerializer checks before writing the element and sets when reading it. Abstract and
' base types carry XmlInclude lists, so derived instances are written with an xsi:type and read
' back as the same subclass.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports GData
Imports GDta

Namespace GWSDTACommon
    ''' <summary>
    ''' Ticket-specific order item that adds a validity start, a depot flag, a value object and the
    ''' individual tickets to what OrderItem already carries. XmlSerializer writes the inherited
    ''' OrderItem members together with these. XmlTypeAttribute places the type's content in the
    ''' sales schema namespace.
    ''' </summary>
    <Serializable(),
     GeneratedCode("xsd", "4.0.30319.1"),
     DesignerCategory("code"),
     DebuggerStepThrough,
     XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")>
    Public Class TicketOrderItem
        Inherits OrderItem

        ''' <summary>
        ''' Holds Date.MinValue until assigned. That default is never put on the wire unless
        ''' ValidFromSpecified is also set to True.
        ''' </summary>
        Private validFromField As Date
        ''' <summary>
        ''' False on a new instance, so an order item that nobody marks explicitly carries no
        ''' ValidFrom element.
        ''' </summary>
        Private validFromFieldSpecified As Boolean
        Private isDepotTicketField As Boolean
        ''' <summary>
        ''' Nothing until assigned, and the serializer leaves a Nothing reference out of the XML
        ''' instead of writing an empty element.
        ''' </summary>
        Private valueField As Value
        ''' <summary>
        ''' When the array is Nothing, the wrapper element is omitted. An empty array instead
        ''' produces an empty TicketItems wrapper, so the two cases differ in the output.
        ''' </summary>
        Private ticketItemsField() As TicketItem

        Public Property ValidFrom() As Date
            Get
                Return Me.validFromField
            End Get
            Set(ByVal value As Date)
                Me.validFromField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer finds it by the
        ''' &lt;Member&gt;Specified naming pattern and uses it as the gate for ValidFrom. For
        ''' example, ValidFrom set to a date with this flag left False serializes with no ValidFrom
        ''' element, and reading XML that contains ValidFrom sets this flag to True.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ValidFromSpecified() As Boolean
            Get
                Return Me.validFromFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validFromFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Has no Specified partner, so the element is written on every serialization: an unset
        ''' item sends False rather than leaving the element out.
        ''' </summary>
        Public Property IsDepotTicket() As Boolean
            Get
                Return Me.isDepotTicketField
            End Get
            Set(ByVal value As Boolean)
                Me.isDepotTicketField = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands back the stored object itself, so any change made through the returned
        ''' reference alters this order item directly.
        ''' </summary>
        Public Property Value() As [Value]
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As [Value])
                Me.valueField = value
            End Set
        End Property

        ''' <summary>
        ''' IsNullable False makes the serializer skip Nothing entries instead of writing nil
        ''' elements. An array {a, Nothing, b} is written as two TicketItem elements and reads back
        ''' with length 2, so positions in the array are not preserved through a round trip.
        ''' </summary>
        <XmlArrayItem([IsNullable]:=False)> _
        Public Property TicketItems() As TicketItem()
            Get
                ' Returns the field array without copying it, so replacing an element in the
                ' result changes this instance's ticket list.
                Return Me.ticketItemsField
            End Get
            Set(ByVal value As TicketItem())
                Me.ticketItemsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One ticket inside a TicketOrderItem. It holds its own Id, the identifications and contact it
    ''' belongs to, free attributes, and the order state history; all properties are unvalidated
    ''' pass-throughs.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class TicketItem

        Private idField As String

        Private identificationsField() As Identification

        ''' <summary>
        ''' Plain Boolean without a Specified flag, so it is serialized every time and defaults to
        ''' False.
        ''' </summary>
        Private isBookingWithoutDatacarrierField As Boolean

        Private permissionSerialNumberField As String

        Private contactField As Contact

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

        ''' <summary>
        ''' The array items are qualified with the common schema namespace rather than the sales
        ''' namespace used by this type, and Nothing entries are dropped during serialization.
        ''' </summary>
        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property Identifications() As Identification()
            Get
                Return Me.identificationsField
            End Get
            Set(ByVal value As Identification())
                Me.identificationsField = value
            End Set
        End Property

        Public Property IsBookingWithoutDatacarrier() As Boolean
            Get
                Return Me.isBookingWithoutDatacarrierField
            End Get
            Set(ByVal value As Boolean)
                Me.isBookingWithoutDatacarrierField = value
            End Set
        End Property

        Public Property PermissionSerialNumber() As String
            Get
                Return Me.permissionSerialNumberField
            End Get
            Set(ByVal value As String)
                Me.permissionSerialNumberField = value
            End Set
        End Property

        ''' <summary>
        ''' Reference to a Contact object; a Nothing value causes the element to be omitted.
        ''' </summary>
        Public Property Contact() As Contact
            Get
                Return Me.contactField
            End Get
            Set(ByVal value As Contact)
                Me.contactField = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same rules as Identifications: items go into the common namespace and
        ''' Nothing entries are skipped.
        ''' </summary>
        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property Attributes() As [Attribute]()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value As [Attribute]())
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' No item namespace is given here, so the history entries take this type's sales
        ''' namespace; Nothing entries are skipped as with the other arrays.
        ''' </summary>
        <XmlArrayItem([IsNullable]:=False)> _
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
    ''' Order item that bundles other order items. The sub-items are typed as the base OrderItem, so
    ''' TicketOrderItem or another PackageOrderItem instance can be nested. The serializer can only
    ''' write a derived instance whose type it has been made aware of.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class PackageOrderItem
        Inherits OrderItem

        Private packageOrderSubItemsField() As OrderItem

        ''' <summary>
        ''' Nothing entries are skipped. A nested PackageOrderItem is serialized recursively with
        ''' its own PackageOrderSubItems.
        ''' </summary>
        <XmlArrayItem([IsNullable]:=False)> _
        Public Property PackageOrderSubItems() As OrderItem()
            Get
                Return Me.packageOrderSubItemsField
            End Get
            Set(ByVal value As OrderItem())
                Me.packageOrderSubItemsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes who sold an item and where, by ID, display names and point-of-sale type. Several
    ''' ItemIdentifier and TicketItemIdentifier instances can share it.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class Seller

        Private ticketSellerIDField As String

        Private ticketSellerNameField As String

        Private pointOfSaleNameField As String

        ''' <summary>
        ''' Holds the enum's zero value until set. It is only written when PosTypeSpecified is True.
        ''' </summary>
        Private posTypeField As PosTypeEnum

        Private posTypeFieldSpecified As Boolean

        Public Property TicketSellerID() As String
            Get
                Return Me.ticketSellerIDField
            End Get
            Set(ByVal value As String)
                Me.ticketSellerIDField = value
            End Set
        End Property

        Public Property TicketSellerName() As String
            Get
                Return Me.ticketSellerNameField
            End Get
            Set(ByVal value As String)
                Me.ticketSellerNameField = value
            End Set
        End Property

        Public Property PointOfSaleName() As String
            Get
                Return Me.pointOfSaleNameField
            End Get
            Set(ByVal value As String)
                Me.pointOfSaleNameField = value
            End Set
        End Property

        Public Property PosType() As PosTypeEnum
            Get
                Return Me.posTypeField
            End Get
            Set(ByVal value As PosTypeEnum)
                Me.posTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Acts as the serializer's switch for PosType: leaving it False omits the element even
        ''' after PosType has been assigned, and reading XML with a PosType element sets it to True.
        ''' </summary>
        <XmlIgnore()> _
        Public Property PosTypeSpecified() As Boolean
            Get
                Return Me.posTypeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.posTypeFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Confirmation for a whole order. It carries the order ID, a transaction contact ID and one
    ''' confirmation entry per order item, which may be a plain or a ticket confirmation.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class OrderConfirmation

        ''' <summary>
        ''' Element type is the MustInherit base, so every stored instance is an
        ''' OrderItemConfirmation or a TicketOrderItemConfirmation.
        ''' </summary>
        Private orderItemConfirmationsField() As AbstractOrderItemConfirmation

        Private orderIDField As String

        Private transactionContactIDField As String

        ''' <summary>
        ''' Each entry is written as an element named OrderItemConfirmation whatever its runtime
        ''' class, and the serializer adds xsi:type to tell the classes apart. For example, a
        ''' TicketOrderItemConfirmation entry becomes &lt;OrderItemConfirmation
        ''' xsi:type="TicketOrderItemConfirmation"&gt;, and the same attribute picks the class when
        ''' reading.
        ''' </summary>
        <XmlArrayItem("OrderItemConfirmation", IsNullable:=False)> _
        Public Property OrderItemConfirmations() As AbstractOrderItemConfirmation()
            Get
                Return Me.orderItemConfirmationsField
            End Get
            Set(ByVal value As AbstractOrderItemConfirmation())
                Me.orderItemConfirmationsField = value
            End Set
        End Property

        Public Property OrderID() As String
            Get
                Return Me.orderIDField
            End Get
            Set(ByVal value As String)
                Me.orderIDField = value
            End Set
        End Property

        Public Property TransactionContactID() As String
            Get
                Return Me.transactionContactIDField
            End Get
            Set(ByVal value As String)
                Me.transactionContactIDField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Empty MustInherit base that exists only to type OrderConfirmation.OrderItemConfirmations.
    ''' The two XmlInclude entries are the complete list of subclasses the serializer will accept
    ''' here, so a new confirmation subclass needs another XmlInclude before it can be sent or
    ''' received.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    <XmlInclude(GetType(OrderItemConfirmation)), _
     XmlInclude(GetType(TicketOrderItemConfirmation))> _
    Public MustInherit Class AbstractOrderItemConfirmation
    End Class

    ''' <summary>
    ''' Confirmation for one ticket order item. It groups the per-ticket results under the order
    ''' item's ID and contact ID, and it is written with xsi:type inside OrderConfirmation.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class TicketOrderItemConfirmation
        Inherits AbstractOrderItemConfirmation

        Private ticketOrderItemIDField As String

        Private contactIDField As String

        Private ticketItemConfirmationsField() As TicketItemConfirmation

        Public Property TicketOrderItemID() As String
            Get
                Return Me.ticketOrderItemIDField
            End Get
            Set(ByVal value As String)
                Me.ticketOrderItemIDField = value
            End Set
        End Property

        Public Property ContactID() As String
            Get
                Return Me.contactIDField
            End Get
            Set(ByVal value As String)
                Me.contactIDField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing entries are skipped, so the array read back can be shorter than the one
        ''' serialized.
        ''' </summary>
        <XmlArrayItem(IsNullable:=False)> _
        Public Property TicketItemConfirmations() As TicketItemConfirmation()
            Get
                Return Me.ticketItemConfirmationsField
            End Get
            Set(ByVal value As TicketItemConfirmation())
                Me.ticketItemConfirmationsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Result for one ticket: its reservation number, ticket item ID, contact ID and an optional
    ''' OrderError.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class TicketItemConfirmation

        Private reservationNumberField As String

        Private ticketItemIDField As String

        Private contactIDField As String

        ''' <summary>
        ''' Nothing until assigned; the OrderError element is then left out of the XML.
        ''' </summary>
        Private orderErrorField As OrderError

        Public Property ReservationNumber() As String
            Get
                Return Me.reservationNumberField
            End Get
            Set(ByVal value As String)
                Me.reservationNumberField = value
            End Set
        End Property

        Public Property TicketItemID() As String
            Get
                Return Me.ticketItemIDField
            End Get
            Set(ByVal value As String)
                Me.ticketItemIDField = value
            End Set
        End Property

        Public Property ContactID() As String
            Get
                Return Me.contactIDField
            End Get
            Set(ByVal value As String)
                Me.contactIDField = value
            End Set
        End Property

        Public Property OrderError() As OrderError
            Get
                Return Me.orderErrorField
            End Get
            Set(ByVal value As OrderError)
                Me.orderErrorField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Error detail for order processing that adds a success flag to the code and message inherited
    ''' from ErrorInformation. It is declared in the sales namespace while its base is in the common
    ''' namespace.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class OrderError
        Inherits ErrorInformation

        ''' <summary>
        ''' Serialized on every write because it has no Specified flag; it reads as False when never
        ''' set.
        ''' </summary>
        Private successfulFlagField As Boolean

        Public Property SuccessfulFlag() As Boolean
            Get
                Return Me.successfulFlagField
            End Get
            Set(ByVal value As Boolean)
                Me.successfulFlagField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete base for error payloads. Through the four XmlInclude entries, a member declared as
    ''' ErrorInformation can hold an OrderError, CancelationError, IdentificationError or
    ''' PermissionError, each written with its xsi:type. A plain ErrorInformation instance can also
    ''' be used because the class is not MustInherit.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
     XmlInclude(GetType(OrderError)), _
     XmlInclude(GetType(CancelationError)), _
     XmlInclude(GetType(IdentificationError)), _
     XmlInclude(GetType(PermissionError))> _
    Public Class ErrorInformation

        ''' <summary>
        ''' Integer with no Specified flag, so an error built without a code is sent with ErrorCode
        ''' 0.
        ''' </summary>
        Private errorCodeField As Integer

        Private errorMessageField As String

        Public Property ErrorCode() As Integer
            Get
                Return Me.errorCodeField
            End Get
            Set(ByVal value As Integer)
                Me.errorCodeField = value
            End Set
        End Property

        Public Property ErrorMessage() As String
            Get
                Return Me.errorMessageField
            End Get
            Set(ByVal value As String)
                Me.errorMessageField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Error detail for a cancellation, pointing at the affected item ID and reservation number in
    ''' addition to the inherited code and message.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class CancelationError
        Inherits ErrorInformation

        Private itemIdField As String

        Private reservationNumberField As String

        Public Property ItemId() As String
            Get
                Return Me.itemIdField
            End Get
            Set(ByVal value As String)
                Me.itemIdField = value
            End Set
        End Property

        Public Property ReservationNumber() As String
            Get
                Return Me.reservationNumberField
            End Get
            Set(ByVal value As String)
                Me.reservationNumberField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Error detail naming the permission serial number it concerns.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class PermissionError
        Inherits ErrorInformation

        Private permissionSerialNumberField As String

        Public Property PermissionSerialNumber() As String
            Get
                Return Me.permissionSerialNumberField
            End Get
            Set(ByVal value As String)
                Me.permissionSerialNumberField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Error detail carrying the Identification it concerns.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class IdentificationError
        Inherits ErrorInformation

        ''' <summary>
        ''' Nothing until set, in which case the element is omitted.
        ''' </summary>
        Private identificationField As Identification

        Public Property Identification() As Identification
            Get
                Return Me.identificationField
            End Get
            Set(ByVal value As Identification)
                Me.identificationField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Confirmation for one order item by OrderItemID. It has the same shape as
    ''' TicketItemConfirmation but derives from AbstractOrderItemConfirmation, so it can sit
    ''' directly in OrderConfirmation.OrderItemConfirmations.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class OrderItemConfirmation
        Inherits AbstractOrderItemConfirmation

        Private reservationNumberField As String

        Private orderItemIDField As String

        Private contactIDField As String

        Private orderErrorField As OrderError

        Public Property ReservationNumber() As String
            Get
                Return Me.reservationNumberField
            End Get
            Set(ByVal value As String)
                Me.reservationNumberField = value
            End Set
        End Property

        Public Property OrderItemID() As String
            Get
                Return Me.orderItemIDField
            End Get
            Set(ByVal value As String)
                Me.orderItemIDField = value
            End Set
        End Property

        Public Property ContactID() As String
            Get
                Return Me.contactIDField
            End Get
            Set(ByVal value As String)
                Me.contactIDField = value
            End Set
        End Property

        Public Property OrderError() As OrderError
            Get
                Return Me.orderErrorField
            End Get
            Set(ByVal value As OrderError)
                Me.orderErrorField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Identifies an order item for cancellation. It combines the original order item ID, the
    ''' cancel order and cancel item IDs, the reservation number, a quantity, a price, the seller
    ''' and a cancellation date, and it is declared in the contractormessages namespace.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
    Public Class ItemIdentifier

        Private orderItemIDField As String

        Private cancelOrderItemIDField As String

        Private cancelOrderIDField As String

        Private reservationNumberField As String

        ''' <summary>
        ''' ULong, so a negative quantity cannot be stored. It is written on every serialization and
        ''' is 0 when never set.
        ''' </summary>
        Private quantityField As ULong

        ''' <summary>
        ''' Money reference; omitted from the XML while Nothing.
        ''' </summary>
        Private cancelationPriceField As Money

        ''' <summary>
        ''' Reuses the Seller class, whose PosType follows its own Specified flag even when nested
        ''' here.
        ''' </summary>
        Private sellerField As Seller

        ''' <summary>
        ''' No Specified flag accompanies this date, so it is always written, as Date.MinValue when
        ''' the caller never assigns it.
        ''' </summary>
        Private cancellationDateField As Date

        Private cancelOrderItemIDRefField As String

        Public Property OrderItemID() As String
            Get
                Return Me.orderItemIDField
            End Get
            Set(ByVal value As String)
                Me.orderItemIDField = value
            End Set
        End Property

        Public Property CancelOrderItemID() As String
            Get
                Return Me.cancelOrderItemIDField
            End Get
            Set(ByVal value As String)
                Me.cancelOrderItemIDField = value
            End Set
        End Property

        Public Property CancelOrderID() As String
            Get
                Return Me.cancelOrderIDField
            End Get
            Set(ByVal value As String)
                Me.cancelOrderIDField = value
            End Set
        End Property

        Public Property ReservationNumber() As String
            Get
                Return Me.reservationNumberField
            End Get
            Set(ByVal value As String)
                Me.reservationNumberField = value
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

        Public Property CancelationPrice() As Money
            Get
                Return Me.cancelationPriceField
            End Get
            Set(ByVal value As Money)
                Me.cancelationPriceField = value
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

        Public Property CancellationDate() As Date
            Get
                Return Me.cancellationDateField
            End Get
            Set(ByVal value As Date)
                Me.cancellationDateField = value
            End Set
        End Property

        Public Property CancelOrderItemIDRef() As String
            Get
                Return Me.cancelOrderItemIDRefField
            End Get
            Set(ByVal value As String)
                Me.cancelOrderItemIDRefField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Ticket counterpart of ItemIdentifier. One ticket order item ID covers a list of
    ''' TicketIdentifier entries, and the whole group shares a single cancellation price and seller.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
    Public Class TicketItemIdentifier

        Private ticketOrderItemIDField As String

        ''' <summary>
        ''' Each entry names one ticket by item ID and reservation number and has its own
        ''' cancellation date.
        ''' </summary>
        Private ticketItemsField() As TicketIdentifier

        Private cancelationPriceField As Money

        Private sellerField As Seller

        Private cancelTicketOrderItemIDField As String

        Private cancelOrderIDField As String

        Public Property TicketOrderItemID() As String
            Get
                Return Me.ticketOrderItemIDField
            End Get
            Set(ByVal value As String)
                Me.ticketOrderItemIDField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing entries are skipped, so only real TicketIdentifier objects reach the XML.
        ''' </summary>
        <XmlArrayItem([IsNullable]:=False)> _
        Public Property TicketItems() As TicketIdentifier()
            Get
                Return Me.ticketItemsField
            End Get
            Set(ByVal value As TicketIdentifier())
                Me.ticketItemsField = value
            End Set
        End Property

        Public Property CancelationPrice() As Money
            Get
                Return Me.cancelationPriceField
            End Get
            Set(ByVal value As Money)
                Me.cancelationPriceField = value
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

        Public Property CancelTicketOrderItemID() As String
            Get
                Return Me.cancelTicketOrderItemIDField
            End Get
            Set(ByVal value As String)
                Me.cancelTicketOrderItemIDField = value
            End Set
        End Property

        Public Property CancelOrderID() As String
            Get
                Return Me.cancelOrderIDField
            End Get
            Set(ByVal value As String)
                Me.cancelOrderIDField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One ticket inside TicketItemIdentifier.TicketItems.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
    Public Class TicketIdentifier

        Private ticketItemIDField As String

        Private reservationNumberField As String

        ''' <summary>
        ''' Serialized unconditionally; it holds Date.MinValue unless assigned.
        ''' </summary>
        Private cancellationDateField As Date

        Public Property TicketItemID() As String
            Get
                Return Me.ticketItemIDField
            End Get
            Set(ByVal value As String)
                Me.ticketItemIDField = value
            End Set
        End Property

        Public Property ReservationNumber() As String
            Get
                Return Me.reservationNumberField
            End Get
            Set(ByVal value As String)
                Me.reservationNumberField = value
            End Set
        End Property

        Public Property CancellationDate() As Date
            Get
                Return Me.cancellationDateField
            End Get
            Set(ByVal value As Date)
                Me.cancellationDateField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Request item for blocking an identification. Apart from Identification, every setting is
    ''' optional and is sent only when its Specified flag is True. A caller therefore has to set
    ''' both members: PullCardInAtCheckIn = True with PullCardInAtCheckInSpecified left False sends
    ''' nothing for that setting.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
    Public Class BlockIdentificationCallItem

        Private identificationField As Identification

        ''' <summary>
        ''' Holds the enum's zero value until set; it is written only when BlockingReasonSpecified
        ''' is True.
        ''' </summary>
        Private blockingReasonField As BlockingReasonEnum

        Private blockingReasonFieldSpecified As Boolean

        Private blockingStartDateField As Date

        Private blockingStartDateFieldSpecified As Boolean

        ''' <summary>
        ''' Each Boolean setting paired with a Specified flag has three states in the XML: absent,
        ''' True or False. The flag is what separates "not sent" from False.
        ''' </summary>
        Private pullCardInAtCheckInField As Boolean

        Private pullCardInAtCheckInFieldSpecified As Boolean

        Private pullCardInAtCheckOutField As Boolean

        Private pullCardInAtCheckOutFieldSpecified As Boolean

        Private closeBarrierAtCheckInField As Boolean

        Private closeBarrierAtCheckInFieldSpecified As Boolean

        Private closeBarrierAtCheckOutField As Boolean

        Private closeBarrierAtCheckOutFieldSpecified As Boolean

        Public Property Identification() As Identification
            Get
                Return Me.identificationField
            End Get
            Set(ByVal value As Identification)
                Me.identificationField = value
            End Set
        End Property

        Public Property BlockingReason() As BlockingReasonEnum
            Get
                Return Me.blockingReasonField
            End Get
            Set(ByVal value As BlockingReasonEnum)
                Me.blockingReasonField = value
            End Set
        End Property

        ''' <summary>
        ''' When reading, an absent BlockingReason element leaves this False and BlockingReason at
        ''' its zero value.
        ''' </summary>
        <XmlIgnore()> _
        Public Property BlockingReasonSpecified() As Boolean
            Get
                Return Me.blockingReasonFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.blockingReasonFieldSpecified = value
            End Set
        End Property

        Public Property BlockingStartDate() As Date
            Get
                Return Me.blockingStartDateField
            End Get
            Set(ByVal value As Date)
                Me.blockingStartDateField = value
            End Set
        End Property

        ''' <summary>
        ''' When reading, an absent start date leaves BlockingStartDate at Date.MinValue with this
        ''' flag False, so code should check the flag before using the date.
        ''' </summary>
        <XmlIgnore()> _
        Public Property BlockingStartDateSpecified() As Boolean
            Get
                Return Me.blockingStartDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.blockingStartDateFieldSpecified = value
            End Set
        End Property

        Public Property PullCardInAtCheckIn() As Boolean
            Get
                Return Me.pullCardInAtCheckInField
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckInField = value
            End Set
        End Property

        ''' <summary>
        ''' Must be True for PullCardInAtCheckIn to be serialized, even when the value is False.
        ''' </summary>
        <XmlIgnore()> _
        Public Property PullCardInAtCheckInSpecified() As Boolean
            Get
                Return Me.pullCardInAtCheckInFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckInFieldSpecified = value
            End Set
        End Property

        Public Property PullCardInAtCheckOut() As Boolean
            Get
                Return Me.pullCardInAtCheckOutField
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckOutField = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property PullCardInAtCheckOutSpecified() As Boolean
            Get
                Return Me.pullCardInAtCheckOutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckOutFieldSpecified = value
            End Set
        End Property

        Public Property CloseBarrierAtCheckIn() As Boolean
            Get
                Return Me.closeBarrierAtCheckInField
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckInField = value
            End Set
        End Property

        ''' <summary>
        ''' Gates CloseBarrierAtCheckIn in the same way: with the flag False, the barrier setting is
        ''' left out completely.
        ''' </summary>
        <XmlIgnore()> _
        Public Property CloseBarrierAtCheckInSpecified() As Boolean
            Get
                Return Me.closeBarrierAtCheckInFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckInFieldSpecified = value
            End Set
        End Property

        Public Property CloseBarrierAtCheckOut() As Boolean
            Get
                Return Me.closeBarrierAtCheckOutField
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckOutField = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property CloseBarrierAtCheckOutSpecified() As Boolean
            Get
                Return Me.closeBarrierAtCheckOutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckOutFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Identifies a consumption by ticket item ID, reservation ID and permission serial number. All
    ''' three are strings that are omitted when Nothing.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class ConsumptionIdentifier

        Private ticketItemIdField As String

        Private reservationIdField As String

        Private permissionSerialNumberField As String

        Public Property TicketItemId() As String
            Get
                Return Me.ticketItemIdField
            End Get
            Set(ByVal value As String)
                Me.ticketItemIdField = value
            End Set
        End Property

        Public Property ReservationId() As String
            Get
                Return Me.reservationIdField
            End Get
            Set(ByVal value As String)
                Me.reservationIdField = value
            End Set
        End Property

        Public Property PermissionSerialNumber() As String
            Get
                Return Me.permissionSerialNumberField
            End Get
            Set(ByVal value As String)
                Me.permissionSerialNumberField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Consumption record that reports a permission status for a ticket item and reservation.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class ConsumptionItem

        Private ticketItemIdField As String

        Private reservationIdField As String

        ''' <summary>
        ''' The enum has no Specified flag, so it is written on every serialization and holds its
        ''' zero value if never assigned.
        ''' </summary>
        Private permissionField As PermissionStatusEnum

        Public Property TicketItemId() As String
            Get
                Return Me.ticketItemIdField
            End Get
            Set(ByVal value As String)
                Me.ticketItemIdField = value
            End Set
        End Property

        Public Property ReservationId() As String
            Get
                Return Me.reservationIdField
            End Get
            Set(ByVal value As String)
                Me.reservationIdField = value
            End Set
        End Property

        Public Property Permission() As PermissionStatusEnum
            Get
                Return Me.permissionField
            End Get
            Set(ByVal value As PermissionStatusEnum)
                Me.permissionField = value
            End Set
        End Property
    End Class

End Namespace
