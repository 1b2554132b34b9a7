Namespace GWSDTACommon

    ' The members of the sales types that the cash-desk services (036) send to the sales and
    ' contact services, in the form of the generated types they extend.

    Partial Public Class Order

        Private contactIdField As String

        Private totalPriceField As Money

        Public Property ContactId() As String
            Get
                Return Me.contactIdField
            End Get
            Set(ByVal value As String)
                Me.contactIdField = value
            End Set
        End Property

        Public Property TotalPrice() As Money
            Get
                Return Me.totalPriceField
            End Get
            Set(ByVal value As Money)
                Me.totalPriceField = value
            End Set
        End Property
    End Class

    Partial Public Class OrderItem

        Private contactIdField As String

        Private discountFieldSpecified As Boolean

        Public Property ContactId() As String
            Get
                Return Me.contactIdField
            End Get
            Set(ByVal value As String)
                Me.contactIdField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property DiscountSpecified() As Boolean
            Get
                Return Me.discountFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.discountFieldSpecified = value
            End Set
        End Property
    End Class

    Partial Public Class TicketOrderItem

        Private permissionTypeField As PermissionTypeEnum

        Private permissionTypeFieldSpecified As Boolean

        Public Property PermissionType() As PermissionTypeEnum
            Get
                Return Me.permissionTypeField
            End Get
            Set(ByVal value As PermissionTypeEnum)
                Me.permissionTypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property PermissionTypeSpecified() As Boolean
            Get
                Return Me.permissionTypeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.permissionTypeFieldSpecified = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Enum PermissionTypeEnum
        AccessControl
    End Enum

    Partial Public Class TicketItem

        Private contactIdField As String

        Private isBookingWithoutIdentificationField As Boolean

        Private permissionIdField As String

        Public Property ContactId() As String
            Get
                Return Me.contactIdField
            End Get
            Set(ByVal value As String)
                Me.contactIdField = value
            End Set
        End Property

        Public Property IsBookingWithoutIdentification() As Boolean
            Get
                Return Me.isBookingWithoutIdentificationField
            End Get
            Set(ByVal value As Boolean)
                Me.isBookingWithoutIdentificationField = value
            End Set
        End Property

        Public Property PermissionId() As String
            Get
                Return Me.permissionIdField
            End Get
            Set(ByVal value As String)
                Me.permissionIdField = value
            End Set
        End Property
    End Class

    Partial Public Class B2CContact

        Private addressIdsField() As String

        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property AddressIds() As String()
            Get
                Return Me.addressIdsField
            End Get
            Set(ByVal value As String())
                Me.addressIdsField = value
            End Set
        End Property
    End Class

End Namespace
