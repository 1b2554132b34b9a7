''' <summary>
''' Holds one history record of a client's quantity movement, carrying company, client, cashier,
''' cash desk and cash desk model codes, the originating sale, a label, a quantity and two dates.
''' The record can be filled in three ways. One constructor copies values from a sale operation and
''' marks the record as automatic. Another takes a typed label for a client and cashier and marks it
''' as manual. The parameterless one sets only the internal reference and quantity, leaving the rest
''' to the properties. Add then passes the finished object to GGlobal.MClient.AddMileHisto for
''' storage.
''' </summary>
Public Class GMileHisto
    ' local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarClientCode As New GBasic.GBString 'local copy
    ''' <summary>
    ''' Each constructor fills this from GB.InternalRef(), so every new record gets its reference
    ''' before any property is set.
    ''' </summary>
    Private mvarInternalRef As Double   'local copy
    Private mvarCashDeskRef As New GBasic.GBString 'local copy
    Private mvarUserCompanyCode As New GBasic.GBString 'local copy
    Private mvarUserCode As New GBasic.GBString 'local copy
    Private mvarCashDeskCompanyCode As New GBasic.GBString 'local copy
    Private mvarCashDeskCode As New GBasic.GBString 'local copy
    Private mvarCashDeskModelCompanyCode As New GBasic.GBString 'local copy
    Private mvarCashDeskModelCode As New GBasic.GBString 'local copy
    Private mvarOperationDate As New GBasic.GBDate 'local copy
    Private mvarTransactionCode As Integer  'local copy
    ''' <summary>
    ''' SaleRef and TransactionCode are set only by the sale-based constructor; otherwise they keep
    ''' their numeric default of 0 unless assigned through the properties.
    ''' </summary>
    Private mvarSaleRef As Double   'local copy
    ''' <summary>
    ''' Defaults to EMOTAuto, so a record built with the parameterless constructor counts as
    ''' automatic unless OperationType is changed.
    ''' </summary>
    Private mvarOperationType As GDeclaration.EMileOperationType = GDeclaration.EMileOperationType.EMOTAuto    'local copy
    Private mvarLabel As New GBasic.GBString 'local copy
    Private mvarQuantity As Integer 'local copy
    Private mvarInsertDate As New GBasic.GBDate 'local copy
    ' End property value(s) declaration

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property ClientCode() As GBasic.GBString
        Get
            ClientCode = mvarClientCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarClientCode = Value
        End Set
    End Property

    Public Property InternalRef() As Double
        Get
            InternalRef = mvarInternalRef
        End Get
        Set(ByVal Value As Double)
            mvarInternalRef = Value
        End Set
    End Property

    Public Property CashDeskRef() As GBasic.GBString
        Get
            CashDeskRef = mvarCashDeskRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskRef = Value
        End Set
    End Property

    Public Property UserCompanyCode() As GBasic.GBString
        Get
            UserCompanyCode = mvarUserCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarUserCompanyCode = Value
        End Set
    End Property

    Public Property UserCode() As GBasic.GBString
        Get
            UserCode = mvarUserCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarUserCode = Value
        End Set
    End Property

    Public Property CashDeskCompanyCode() As GBasic.GBString
        Get
            CashDeskCompanyCode = mvarCashDeskCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskCompanyCode = Value
        End Set
    End Property

    Public Property CashDeskCode() As GBasic.GBString
        Get
            CashDeskCode = mvarCashDeskCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskCode = Value
        End Set
    End Property

    Public Property CashDeskModelCompanyCode() As GBasic.GBString
        Get
            CashDeskModelCompanyCode = mvarCashDeskModelCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskModelCompanyCode = Value
        End Set
    End Property

    Public Property CashDeskModelCode() As GBasic.GBString
        Get
            CashDeskModelCode = mvarCashDeskModelCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskModelCode = Value
        End Set
    End Property

    Public Property OperationDate() As GBasic.GBDate
        Get
            OperationDate = mvarOperationDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarOperationDate = Value
        End Set
    End Property

    Public Property TransactionCode() As Integer
        Get
            TransactionCode = mvarTransactionCode
        End Get
        Set(ByVal Value As Integer)
            mvarTransactionCode = Value
        End Set
    End Property

    Public Property SaleRef() As Double
        Get
            SaleRef = mvarSaleRef
        End Get
        Set(ByVal Value As Double)
            mvarSaleRef = Value
        End Set
    End Property

    Public Property OperationType() As GDeclaration.EMileOperationType
        Get
            OperationType = mvarOperationType
        End Get
        Set(ByVal Value As GDeclaration.EMileOperationType)
            mvarOperationType = Value
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property Quantity() As Integer
        Get
            Quantity = mvarQuantity
        End Get
        Set(ByVal Value As Integer)
            mvarQuantity = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets only InternalRef and an explicit Quantity of 0, so callers must fill the other fields
    ''' through the properties before calling Add.
    ''' </summary>
    Public Sub New()
        Me.mvarInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        Me.mvarQuantity = 0
    End Sub

    ''' <summary>
    ''' Dereferences all five objects, so none of client, SaleOpe, User, CashDesk or CashDeskModel
    ''' may be Nothing. Each value is written into this record's own field instances rather than
    ''' replacing the fields with the source objects.
    ''' </summary>
    Public Sub New(ByVal client As GClient, ByVal SaleOpe As GSale.GSOperation, ByVal User As GData.GCashier, ByVal CashDesk As GData.GCashDesk, ByVal CashDeskModel As GData.GCashDeskModel, ByVal Qty As Integer)

        Me.mvarCashDeskCode.Value = CashDesk.Code.Value
        Me.mvarCashDeskCompanyCode.Value = CashDesk.CompanyCode.Value
        Me.mvarCashDeskModelCode.Value = CashDeskModel.Code.Value
        Me.mvarCashDeskModelCompanyCode.Value = CashDeskModel.CompanyCode.Value
        ' The cash desk reference comes from the sale's SCashState_InternalRef, not from the
        ' CashDesk object, which supplies only the desk codes.
        Me.mvarCashDeskRef.Value = SaleOpe.SCashState_InternalRef.Value
        Me.mvarClientCode.Value = client.Code.Value
        Me.mvarCompanyCode.Value = client.CompanyCode.Value
        ' InsertDate is the time the object is built, which may differ from the moment Add stores
        ' it, while OperationDate keeps the sale's own date.
        Me.mvarInsertDate.Value = Now
        Me.mvarInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        Me.mvarLabel.Value = SaleOpe.TicketLabel.Value
        Me.mvarOperationDate.Value = SaleOpe.OperationDate.Value
        Me.mvarOperationType = GDeclaration.EMileOperationType.EMOTAuto
        Me.mvarQuantity = Qty
        ' These two values tie the record back to the originating sale operation.
        Me.mvarSaleRef = SaleOpe.InternalRef
        Me.mvarTransactionCode = SaleOpe.TransactionCode
        Me.mvarUserCode.Value = User.Code.Value
        Me.mvarUserCompanyCode.Value = User.CompanyCode.Value
    End Sub

    ''' <summary>
    ''' Used when no sale is involved. The cash desk and model codes, CashDeskRef, OperationDate,
    ''' SaleRef and TransactionCode are left at their initial state. Both client and user must be
    ''' non-null.
    ''' </summary>
    Public Sub New(ByVal client As GClient, ByVal user As GData.GCashier, ByVal Label As String, ByVal Qty As Integer)

        Me.mvarClientCode.Value = client.Code.Value
        Me.mvarCompanyCode.Value = client.CompanyCode.Value
        Me.mvarInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        Me.mvarUserCode.Value = user.Code.Value
        Me.mvarUserCompanyCode.Value = user.CompanyCode.Value
        Me.mvarLabel.Value = Label
        Me.mvarQuantity = Qty
        ' EMOTManual separates these typed entries from the sale-driven EMOTAuto records.
        Me.mvarOperationType = GDeclaration.EMileOperationType.EMOTManual
        Me.mvarInsertDate.Value = Now
    End Sub

    ''' <summary>
    ''' Passes the whole record and the gcommit flag unchanged to MClient.AddMileHisto and returns
    ''' its Boolean result. Every field the store needs must therefore be set before this call.
    ''' </summary>
    Public Function Add(ByVal gcommit As Boolean) As Boolean

        Add = GGlobal.MClient.AddMileHisto(Me, gcommit)
    End Function

End Class
