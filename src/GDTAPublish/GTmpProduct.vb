' Holds one product being prepared for publishing. Its key, object type and the printable,
' controlled and paper flags are fixed at construction. Category, tax, price and consumer lists
' and the sale options are filled in afterwards. GetKey delegates to the key passed in, so
' products are indexed the same way as their GTmpKey.
Imports GBasic

Friend Class GTmpProduct
    Public PriceCategoryList As New GGenericCollection(Of GTmpKey)
    Public ConsumerCategoryList As New GGenericCollection(Of GTmpKey)
    Public ProductCategory As GTmpKey
    Public ValidityCategory As GTmpKeyValidityCategory
    Public Tax As GTmpKey
    Public AutomaticReceipt As Boolean = True
    Public IsDeposit As Boolean = False
    Public IsAdditionalProductOnly As Boolean
    Public IsDepotAllowed As Boolean = False
    Public IsContactRequired As Boolean = False
    Public IsPhotoRequired As GDTACommon.NoOptionalMandatoryEnum = GDTACommon.NoOptionalMandatoryEnum.no
    Public SortOrder As ULong = 0
    ''' <summary>
    ''' SortOrderSpecified must be set alongside SortOrder for the order to count as given. A
    ''' SortOrder of zero on its own looks the same as no order.
    ''' </summary>
    Public SortOrderSpecified As Boolean = False
    'H7
    Public ValidityCalendarId As String = String.Empty


    Public TicketPriceGroupList As New GGenericCollection(Of GTmpTicketPriceGroup)

    Private _IsPrintable As Boolean = False
    Private _IsControlled As Boolean = False
    Private _IsPaperTicket As Boolean = False
    Private _ObjectType As GGlobal.EProductObjectType
    Private _Key As GTmpKey
    ''' <summary>
    ''' IsPaperProduct is stored as IsPaperTicket. These five values can only be read afterwards, so
    ''' changing any of them means building a new product.
    ''' </summary>
    Public Sub New(ByVal key As GTmpKey, ByVal objectType As GGlobal.EProductObjectType, ByVal IsPaperProduct As Boolean, ByVal IsControlled As Boolean, ByVal IsPrintable As Boolean)
        _Key = key
        _ObjectType = objectType
        _IsPaperTicket = IsPaperProduct
        _IsControlled = IsControlled
        _IsPrintable = IsPrintable
    End Sub

    Public ReadOnly Property IsPrintable As Boolean
        Get
            Return _IsPrintable
        End Get
    End Property

    Public ReadOnly Property IsControlled As Boolean
        Get
            Return _IsControlled
        End Get
    End Property

    Public ReadOnly Property IsPaperTicket As Boolean
        Get
            Return _IsPaperTicket
        End Get
    End Property

    Public ReadOnly Property ObjectType As GGlobal.EProductObjectType
        Get
            Return _ObjectType
        End Get
    End Property

    Public Function GetKey() As String
        Return _Key.GetKey()
    End Function
End Class
