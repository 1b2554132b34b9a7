Option Explicit On

Imports GData
Imports GACDTA
Imports GSale

''' <summary>
''' Base for one sold operation on the machine. GSaleOpeMain covers the main product and
''' GSaleOpeLink covers an add-on product. The product, deposit (caution) and print support come
''' in through the constructor, and SOpe holds the operation's figures.
''' </summary>
Public MustInherit Class GSaleOpe
    Friend QtyAsked As Int16
    Friend SOpe As New GSOperation
    Friend Ticket As GData.GTicket
    Friend CodeMIPhoto As String
    Friend PhotoFilename As String
    Friend SSupport As GPrintSupport

    Friend Sub New(ByVal ticket As GData.GTicket, ByVal CodeMIPhoto As String, ByVal SSupport As GData.GPrintSupport, ByVal orderItem As GACDTA.GOrderItem, ByVal caution As GData.GTicket)
        Me.CodeMIPhoto = CodeMIPhoto
        Me.Ticket = ticket
        Me.SSupport = SSupport
        Me._OrderItem = orderItem
        Me._caution = caution
    End Sub

    Friend _UPIDs() As String
    Friend _UTIDs() As String
    Friend _PSRNMs() As String

    ''' <summary>
    ''' Returns Nothing when no IDs were set. In the coder's read-only mode, each ID is passed
    ''' through DataCarrierIdView and only its serial number is returned. Otherwise callers get
    ''' a shallow copy, so changing the returned array does not change _UTIDs.
    ''' </summary>
    Public ReadOnly Property UTIDs() As String()
        Get
            If Me._UTIDs Is Nothing Then Return Nothing
            If UpgradeSupport.GGSDC.CommonConfig.ReadOnlyModeForCoder Then
                Dim utidList As New List(Of String)
                For Each utid As String In Me._UTIDs
                    utidList.Add(New GSDControl.DataCarrierIdView(utid).SerialNumber)
                Next
                Return utidList.ToArray
            Else
                Return CType(Me._UTIDs.Clone, String())
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns a copy of _PSRNMs, or Nothing when that array is unset.
    ''' </summary>
    Public ReadOnly Property UPIDs() As String()
        Get
            If Me._PSRNMs Is Nothing Then Return Nothing
            Return CType(Me._PSRNMs.Clone, String())
        End Get
    End Property

    Public ReadOnly Property ProductCode() As String
        Get
            Return Me.SOpe.TicketCode.Value
        End Get
    End Property
    Public ReadOnly Property ProductUsage() As Short
        Get
            Return Me.SOpe.Usage
        End Get
    End Property
    Public ReadOnly Property TaxFiscalId() As String
        Get
            Return GGlobal.GetTaxFiscalId(Ticket)
        End Get
    End Property
    ''' <summary>
    ''' Ticket numbers are consecutive. They start at the control ticket number or at the first
    ''' ticket number, depending on UseControlTicketNumber, and there are NumberOfPrintedTickets
    ''' of them. For example, a start of 1500 with 3 printed gives 1500, 1501, 1502. A count of
    ''' 0 gives an empty array.
    ''' </summary>
    Public ReadOnly Property TicketNumbers() As Int32()
        Get
            Dim numFirstTikTemp As Int32
            If UpgradeSupport.GD.GDConfig.UseControlTicketNumber.Value Then
                numFirstTikTemp = Me.SOpe.NumControlTicket
            Else
                numFirstTikTemp = Me.SOpe.NumFirstTicket
            End If
            Dim tickets(Me.NumberOfPrintedTickets - 1) As Int32
            For i As Int32 = 0 To tickets.Length - 1
                tickets(i) = numFirstTikTemp + i
            Next
            Return tickets
        End Get
    End Property
    Public ReadOnly Property TaxRate() As Decimal
        Get
            Return CType(Me.SOpe.TaxRate.Value, Decimal)
        End Get
    End Property

    Friend _bCustomerPay As Boolean
    Friend _caution As GData.GTicket
    Friend _cautionPrice As Double
    Friend _cautionTaxRate As Double
    Friend _bCautionCustomerPay As Boolean
    Friend _OrderItem As GACDTA.GOrderItem

    ''' <summary>
    ''' The caution ticket is the deposit sold with the product. Without one, CautionCode and
    ''' CautionLabel return "" and CautionUsage returns 0.
    ''' </summary>
    Public ReadOnly Property bWithCaution() As Boolean
        Get
            Return Not Me._caution Is Nothing
        End Get
    End Property
    Public ReadOnly Property bCustomerPay() As Boolean
        Get
            Return Me._bCustomerPay
        End Get
    End Property
    Public ReadOnly Property bCautionCustomerPay() As Boolean
        Get
            Return Me._bCautionCustomerPay
        End Get
    End Property
    Public ReadOnly Property CautionTaxRate() As Decimal
        Get
            Return CType(Me._cautionTaxRate, Decimal)
        End Get
    End Property
    Public ReadOnly Property CautionPrice() As Decimal
        Get
            Return CType(Me._cautionPrice, Decimal)
        End Get
    End Property
    Public ReadOnly Property CautionTaxFiscalId() As String
        Get
            Return GGlobal.GetTaxFiscalId(Me._caution)
        End Get
    End Property
    Public ReadOnly Property CautionCode() As String
        Get
            If Not Me._caution Is Nothing Then Return Me._caution.Code.Value
            Return ""
        End Get
    End Property
    Public ReadOnly Property CautionUsage() As Short
        Get
            If Not Me._caution Is Nothing Then Return Me._caution.MinUnit
            Return 0
        End Get
    End Property
    Public ReadOnly Property CautionLabel() As String
        Get
            If Not Me._caution Is Nothing Then Return Me._caution.Label.Value
            Return ""
        End Get
    End Property

    Public ReadOnly Property ProductUnitPrice() As Decimal
        Get
            Return CType(Me.SOpe.TicketPrice.Value, Decimal)
        End Get
    End Property

    Public ReadOnly Property StartValidityDate() As DateTime
        Get
            Return Me.SOpe.StartValidityDate.Value
        End Get
    End Property
    ''' <summary>
    ''' Builds a new GClientInfo on every call. Returns Nothing when there is no order item or
    ''' when the order item has no client.
    ''' </summary>
    Public ReadOnly Property Client() As GClientInfo
        Get
            If (Not Me._OrderItem Is Nothing) AndAlso (Not Me._OrderItem.Client Is Nothing) Then
                Return New GClientInfo(Me._OrderItem.Client)
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Each subclass defines how the printed count, label, printability and selected quantity
    ''' are obtained.
    ''' </summary>
    Public MustOverride ReadOnly Property NumberOfPrintedTickets() As Int32
    Public MustOverride ReadOnly Property ProductLabel() As String
    Public MustOverride ReadOnly Property IsPrintable() As Boolean
    Public MustOverride ReadOnly Property SelectedQuantity() As Int32
End Class

''' <summary>
''' Operation for the main product. All product data is read from saleinfo.ITick, so saleinfo
''' and its ITick must not be Nothing.
''' </summary>
Public Class GSaleOpeMain
    Inherits GSaleOpe

    Private _saleInfo As GSaleInfo
    Private ReadOnly Property _TicketInfo() As GTicketInfo
        Get
            Return Me._saleInfo.ITick
        End Get
    End Property

    Friend Sub New(ByVal saleinfo As GSaleInfo)
        ' MyBase.New has to be the first statement, so the ticket data is read from saleinfo
        ' before _saleInfo is stored.
        MyBase.New(saleinfo.ITick._Ticket, saleinfo.ITick._CodeMIPhoto, saleinfo.ITick._SSupport, saleinfo.ITick._OrderItem, saleinfo.ITick._Caution)
        Me._saleInfo = saleinfo
        ' The payment and deposit flags are copied once here. Later changes to ITick are not
        ' seen by these fields.
        Me._bCustomerPay = saleinfo.ITick._bCustomerPay
        Me._cautionPrice = CType(saleinfo.ITick._CautionPrice, Double)
        Me._cautionTaxRate = saleinfo.ITick._CautionTaxRate
        Me._bCautionCustomerPay = saleinfo.ITick._bCautionCustomerPay
    End Sub

    Public ReadOnly Property StatusAdditionalProducts() As GSaleOpeLink()
        Get
            'the operation are NOT ordered by position
            Return Me._saleInfo.LinkOpes.ToArray
        End Get
    End Property

    Public ReadOnly Property Product() As GTicketInfo
        Get
            Return Me._TicketInfo
        End Get
    End Property
    Public ReadOnly Property HasPrintableAdditionalProducts() As Boolean
        Get
            Return Me._TicketInfo.HasPrintableAdditionalProducts
        End Get
    End Property

    Public Overrides ReadOnly Property ProductLabel() As String
        Get
            Return Me._TicketInfo.Label
        End Get
    End Property
    Public Overrides ReadOnly Property IsPrintable() As Boolean
        Get
            Return Me._TicketInfo.IsPrintable
        End Get
    End Property

    ''' <summary>
    ''' When SOpe.NumberOfPrinted is -2, the count is the sold Quantity. Any other value uses
    ''' RealNumberOfPrinted. GSaleOpeLink tests the same -2 value, so both must change together.
    ''' </summary>
    Public Overrides ReadOnly Property NumberOfPrintedTickets() As Int32
        Get
            If Me.SOpe.NumberOfPrinted <> -2 Then
                Return Me.SOpe.RealNumberOfPrinted
            Else
                Return Me.SOpe.Quantity
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property SelectedQuantity() As Int32
        Get
            Return Me.QtyAsked
        End Get
    End Property


End Class
''' <summary>
''' Operation for an add-on product linked to a main operation. When the -2 case applies, its
''' printed count is derived from the main operation's count.
''' </summary>
Public Class GSaleOpeLink
    Inherits GSaleOpe

    Private _mainOpe As GSaleOpeMain
    Private _LinkTicket As GLinkTicketInfo
    ''' <summary>
    ''' mainOpe is dereferenced only when SOpe.NumberOfPrinted is -2, so it must be set whenever
    ''' that case can occur.
    ''' </summary>
    Friend Sub New(ByVal ILinkTicket As GLinkTicketInfo, ByVal mainOpe As GSaleOpeMain)
        MyBase.New(ILinkTicket._Ticket, ILinkTicket._CodeMIPhoto, ILinkTicket._SSupport, ILinkTicket._OrderItem, ILinkTicket._Caution)
        Me._mainOpe = mainOpe
        Me._LinkTicket = ILinkTicket
        Me._bCustomerPay = ILinkTicket._bCustomerPay
        Me._cautionPrice = CType(ILinkTicket._CautionPrice, Double)
        Me._cautionTaxRate = ILinkTicket._CautionTaxRate
        Me._bCautionCustomerPay = ILinkTicket._bCautionCustomerPay
    End Sub

    Public ReadOnly Property AdditionalProduct() As GLinkTicketInfo
        Get
            Return Me._LinkTicket
        End Get
    End Property
    Public ReadOnly Property LinkQuantity() As Int16
        Get
            Return Me.AdditionalProduct.LinkQuantity
        End Get
    End Property

    Public Overrides ReadOnly Property ProductLabel() As String
        Get
            Return Me.AdditionalProduct.Label
        End Get
    End Property
    Public Overrides ReadOnly Property IsPrintable() As Boolean
        Get
            Return Me.AdditionalProduct._bPrintApart
        End Get
    End Property
    Public Overrides ReadOnly Property NumberOfPrintedTickets() As Int32
        Get

            If Me.SOpe.NumberOfPrinted = -2 Then
                ' Each main ticket carries LinkQuantity add-ons, capped at the quantity asked.
                ' For example, 3 main tickets with LinkQuantity 2 give 6. With QtyAsked 4, the
                ' result is 4.
                Dim n As Integer = Me._mainOpe.NumberOfPrintedTickets * Me.SOpe.LinkQuantity
                If n > Me.QtyAsked Then n = Me.QtyAsked
                Return n
            Else
                Return Me.SOpe.RealNumberOfPrinted
            End If

        End Get
    End Property

    Public Overrides ReadOnly Property SelectedQuantity() As Int32
        Get
            Return Me.QtyAsked
        End Get
    End Property


End Class

''' <summary>
''' Cash-desk record holding the company and desk codes and the ticket and invoice counters.
''' Storage is handled by GGlobal.MSCashDesk.
''' </summary>
Friend Class GSCashdesk


    'local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarCashDeskCode As New GBasic.GBString 'local copy
    Private mvarNumTicket As Integer 'local copy
    Private mvarNumInvoice As Integer 'local copy


    Public Property CompanyCode() As GBasic.GBString
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.CompanyCode
            CompanyCode = Me.mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.CompanyCode = 5
            Me.mvarCompanyCode = value
        End Set
    End Property


    Public Property CashDeskCode() As GBasic.GBString
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.CashDeskCode
            CashDeskCode = Me.mvarCashDeskCode
        End Get
        Set(ByVal value As GBasic.GBString)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.CashDeskCode = 5
            Me.mvarCashDeskCode = value
        End Set
    End Property

    Public Property NumTicket() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.NumTicket
            NumTicket = Me.mvarNumTicket
        End Get
        Set(ByVal value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.NumTicket = 5
            Me.mvarNumTicket = value
        End Set
    End Property
    Public Property NumInvoice() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.NumInvoice
            NumInvoice = Me.mvarNumInvoice
        End Get
        Set(ByVal value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.NumInvoice = 5
            Me.mvarNumInvoice = value
        End Set
    End Property


    ''' <summary>
    ''' GCommit is passed ByRef, so the manager can change the caller's variable. The return
    ''' value is the manager's success result.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MSCashDesk.AddNewSCashDesk(Me, GCommit)
    End Function


    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = GGlobal.MSCashDesk.UpdateSCashDesk(Me, GCommit)
    End Function

End Class


''' <summary>
''' Cash-state control record for one desk and user. Its code parts, status, accounting date and
''' position number determine the name of the database file.
''' </summary>
Friend Class GSCashStateControl

    'local variable(s) to hold property value(s)


    Private mvarCompanyCode As GBasic.GBString
    'local copy

    Private mvarInternalRef As GBasic.GBString

    Private mvarUserCode As GBasic.GBString  'local copy

    Private mvarCashDeskCode As GBasic.GBString 'local copy
    Private mvarCashDeskModelCode As GBasic.GBString 'local copy

    Private mvarPositionNumber As Integer  'local copy
    Private mvarAccountingDate As GBasic.GBDate  'local copy
    Private mvarCreationDate As GBasic.GBDate  'local copy
    Private mvarNumFirstTicket As Integer 'local copy
    Private mvarNumLastTicket As Integer 'local copy
    Private mvarStatus As GSale.GDeclaration.ECashStateStatus  'local copy
    Private mvarTurnOver As GBasic.GBDouble  'local copy


    Public Property CompanyCode() As GBasic.GBString
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.CompanyCode
            CompanyCode = Me.mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.CompanyCode = 5
            Me.mvarCompanyCode = value
        End Set
    End Property

    ''' <summary>
    ''' referency interne pour poste de vente
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InternalRef() As GBasic.GBString
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.InternalRef
            InternalRef = Me.mvarInternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.InternalRef = 5
            Me.mvarInternalRef = value
        End Set
    End Property

    Public Property UserCode() As GBasic.GBString
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.UserCode
            UserCode = Me.mvarUserCode
        End Get
        Set(ByVal value As GBasic.GBString)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.UserCode = 5
            Me.mvarUserCode = value
        End Set
    End Property

    Public Property CashDeskCode() As GBasic.GBString
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.CashDeskCode
            CashDeskCode = Me.mvarCashDeskCode
        End Get
        Set(ByVal value As GBasic.GBString)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.CashDeskCode = 5
            Me.mvarCashDeskCode = value
        End Set
    End Property

    Public Property CashDeskModelCode() As GBasic.GBString
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.CashDeskModelCode
            CashDeskModelCode = Me.mvarCashDeskModelCode
        End Get
        Set(ByVal value As GBasic.GBString)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.CashDeskModelCode = 5
            Me.mvarCashDeskModelCode = value
        End Set
    End Property

    Public Property PositionNumber() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.PositionNumber
            PositionNumber = Me.mvarPositionNumber
        End Get
        Set(ByVal value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.PositionNumber = 5
            Me.mvarPositionNumber = value
        End Set
    End Property

    Public Property AccountingDate() As GBasic.GBDate
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.AccountingDate
            AccountingDate = Me.mvarAccountingDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.AccountingDate = 5
            Me.mvarAccountingDate = value
        End Set
    End Property

    Public Property CreationDate() As GBasic.GBDate
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.CreationDate
            CreationDate = Me.mvarCreationDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.CreationDate = 5
            Me.mvarCreationDate = value
        End Set
    End Property

    Public Property NumFirstTicket() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.NumFirstTicket
            NumFirstTicket = Me.mvarNumFirstTicket
        End Get
        Set(ByVal value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.NumFirstTicket = 5
            Me.mvarNumFirstTicket = value
        End Set
    End Property

    Public Property NumLastTicket() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.NumLastTicket
            NumLastTicket = Me.mvarNumLastTicket
        End Get
        Set(ByVal value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.NumLastTicket = 5
            Me.mvarNumLastTicket = value
        End Set
    End Property

    Public Property Status() As GSale.GDeclaration.ECashStateStatus
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.Status
            Status = Me.mvarStatus
        End Get
        Set(ByVal value As GSale.GDeclaration.ECashStateStatus)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.Status = 5
            Me.mvarStatus = value
        End Set
    End Property

    Public Property TurnOver() As GBasic.GBDouble
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.TurnOver
            TurnOver = Me.mvarTurnOver
        End Get
        Set(ByVal value As GBasic.GBDouble)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.TurnOver = 5
            Me.mvarTurnOver = value
        End Set
    End Property


    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MSCashStateControl.AddNewSCashStateControl(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = GGlobal.MSCashStateControl.UpdateSCashStateControl(Me, GCommit)
    End Function

    ''' <summary>
    ''' The file name is company-user-model-desk. The current state sits directly under
    ''' DB\&lt;company&gt;. Other states sit under a folder named after the accounting date and
    ''' get the position number appended. For example, with codes C1, U2, M3, D4 and position 7,
    ''' the current state is GPath\DB\C1\C1-U2-M3-D4.mdb and any other state is
    ''' GPath\DB\C1\&lt;date&gt;\C1-U2-M3-D4-7.mdb.
    ''' </summary>
    Public Function GetFileName() As String
        Dim FileNameT As String
        FileNameT = Me.mvarCompanyCode.Value + "-" + mvarUserCode.Value + "-" + mvarCashDeskModelCode.Value + "-" + Me.CashDeskCode.Value

        If Me.mvarStatus = GSale.GDeclaration.ECashStateStatus.ECSSCurrent Then
            FileNameT = UpgradeSupport.GB.GPath + "\DB\" + Me.mvarCompanyCode.Value + "\" + FileNameT
        Else
            FileNameT = UpgradeSupport.GB.GPath + "\DB\" + Me.mvarCompanyCode.Value + "\" + mvarAccountingDate.DateFormatStringRevDB + "\" + FileNameT + "-" + CStr(Me.mvarPositionNumber)
        End If
        FileNameT = FileNameT + ".mdb"
        GetFileName = FileNameT
    End Function
    ''' <summary>
    ''' Same name as GetFileName without the folders. The two must stay in step, including the
    ''' position suffix for states that are not current.
    ''' </summary>
    Public Function GetFileNameWithOutPath() As String
        Dim FileNameT As String
        FileNameT = Me.mvarCompanyCode.Value + "-" + mvarUserCode.Value + "-" + mvarCashDeskModelCode.Value + "-" + Me.CashDeskCode.Value
        If Me.mvarStatus <> GSale.GDeclaration.ECashStateStatus.ECSSCurrent Then
            FileNameT = FileNameT + "-" + CStr(Me.mvarPositionNumber)
        End If
        FileNameT = FileNameT + ".mdb"
        GetFileNameWithOutPath = FileNameT
    End Function

    ''' <summary>
    ''' Every wrapper object is created here so the property getters never return Nothing. Code
    ''' strings start as "", the accounting date starts as null, and CreationDate is the
    ''' construction time.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode = New GBasic.GBString
        mvarInternalRef = New GBasic.GBString
        mvarUserCode = New GBasic.GBString
        mvarCashDeskCode = New GBasic.GBString
        mvarCashDeskModelCode = New GBasic.GBString
        mvarAccountingDate = New GBasic.GBDate
        mvarCreationDate = New GBasic.GBDate
        mvarTurnOver = New GBasic.GBDouble

        mvarCompanyCode.Value = ""
        mvarInternalRef.Value = ""
        mvarUserCode.Value = ""
        mvarCashDeskCode.Value = ""
        mvarCashDeskModelCode.Value = ""

        mvarPositionNumber = 0
        mvarAccountingDate.SetDateNull()
        mvarCreationDate.Value = Now
        mvarNumFirstTicket = 0
        mvarNumLastTicket = 0
        ' Status starts at the enum's 0 value.
        mvarStatus = 0
        mvarTurnOver.Value = 0
    End Sub


    ''' <summary>
    ''' All construction goes through this constructor, so every instance is initialised.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
