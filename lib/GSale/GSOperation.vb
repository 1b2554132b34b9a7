''' <summary>
''' One operation of a cash state: a sale (or its cancel), a payment, the transaction line that
''' gathers them, or a shift line; its more-info, print supports and errors hang on it.
''' </summary>
Public Class GSOperation

    Public CompanyCode As New GBString
    Public SCashState_InternalRef As New GBString
    Public InternalRef As Double
    Public TransactionCode As Integer
    Public OperationType As GDeclaration.EOperation
    Public OperationDate As New GBDate(Now)
    Public TicketCompanyCode As New GBString
    Public TicketCode As New GBString
    Public TicketMinUnit As Short
    Public Usage As Short
    Public TicketLabel As New GBString
    Public TicketPrice As New GBDouble
    Public CurrencyTicketPrice As New GBDouble
    Public Quantity As Integer
    Public LinkQuantity As Short
    Public Amount As New GBDouble
    Public Difference As New GBDouble
    Public DiscountRate As New GBDouble
    Public TaxRate As New GBDouble
    Public Amountlabel As New GBString
    Public Label As New GBString
    Public CurrencyCode As New GBString
    Public CurrencyAmount As New GBDouble
    Public MainCurrencyCode As New GBString
    Public PaymentTypeCode As New GBString
    Public PriceGroupCode As New GBString
    Public ClientCompanyCode As New GBString
    Public ClientCode As New GBString
    Public ContractCustomerCode As New GBString
    Public Voucher As New GBString
    Public OrderCompanyCode As New GBString
    Public OrderCode As New GBString
    Public ExternalRef As New GBString
    Public StartValidityDate As New GBDate
    Public EndValidityDate As New GBDate
    Public Deposit As New GBBoolean
    Public NumFirstTicket As Integer
    Public NumControlTicket As Integer
    Public NumberOfPrinted As Short
    Public RealNumberOfPrinted As Short
    Public NumberOfDuplicate As Short
    ''' <summary>
    ''' The operation this linked one belongs to (0 for a main operation).
    ''' </summary>
    Public MainInternalRef As Double
    Public CautionInternalRef As Double

    ' The more-info of FindFirstSSaleMoreInfo, read on by FindNextSSaleMoreInfo.
    Private MoreInfoResult As GMDBResultSet

    Private ReadOnly Property GSL() As GGSale
        Get
            Return GSLGlobal.Instance
        End Get
    End Property

    Public Function AddNew(Optional ByVal GCommit As Boolean = True) As Boolean
        Return GSL.AddNewUpdateSOperation(Me, GCommit)
    End Function

    Public Function Update(Optional ByVal GCommit As Boolean = True) As Boolean
        Return GSL.AddNewUpdateSOperation(Me, GCommit)
    End Function

    ''' <summary>
    ''' The label of a transaction line: its number, then, when given, the contract customer, the
    ''' voucher, the client (code and name), the tickets and the order, joined by " - ";
    ''' WithTime adds the time of the operation, WithAmount its amount label.
    ''' </summary>
    Public Sub MakeTransactionLabel(Optional ByVal WithTime As Boolean = False, Optional ByVal WithAmount As Boolean = False, Optional ByVal ContractCustomer As Object = Nothing, _
                                    Optional ByVal Voucher As GBString = Nothing, Optional ByVal ClientCode As GBString = Nothing, Optional ByVal ClientName As GBString = Nothing, _
                                    Optional ByVal TicketsLabel As GBString = Nothing, Optional ByVal OrderLabel As GBString = Nothing)
        Dim Parts As New List(Of String)
        Parts.Add(CStr(TransactionCode))
        If WithTime Then Parts.Add(CDate(OperationDate.Value).ToString("HH:mm"))
        If ContractCustomer IsNot Nothing AndAlso ContractCustomer.Code.Value <> "" Then Parts.Add(ContractCustomer.Name.Value)
        If Voucher IsNot Nothing AndAlso Voucher.Value <> "" Then Parts.Add(Voucher.Value)
        If ClientCode IsNot Nothing AndAlso ClientCode.Value <> "" Then Parts.Add(Trim(ClientCode.Value & " " & If(ClientName Is Nothing, "", ClientName.Value)))
        If TicketsLabel IsNot Nothing AndAlso TicketsLabel.Value <> "" Then Parts.Add(TicketsLabel.Value)
        If OrderLabel IsNot Nothing AndAlso OrderLabel.Value <> "" Then Parts.Add(OrderLabel.Value)
        If WithAmount AndAlso Amountlabel.Value <> "" Then Parts.Add(Amountlabel.Value)
        Label.Value = String.Join(" - ", Parts.ToArray())
    End Sub

    ''' <summary>
    ''' Runs Query in a transaction of its own when GCommit, in the caller's otherwise.
    ''' </summary>
    Private Function Write(ByVal GCommit As Boolean, ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        If GCommit Then GSL.BeginTransaction()
        Dim OK As Boolean = GSL.Execute(Query, Values)
        If GCommit Then GSL.EndTransaction(OK)
        Return OK
    End Function

    Public Function AddNewSSaleMoreInfo(ByVal MoreInfo As GSSaleMoreInfo, Optional ByVal GCommit As Boolean = True) As Boolean
        If MoreInfo.CompanyCode.Value = "" Then MoreInfo.CompanyCode.Value = CompanyCode.Value
        Return Write(GCommit, "INSERT INTO SSaleMoreInfo (SCashState_InternalRef,SOperation_InternalRef,CompanyCode,Code,NumOrder,Info,Quantity,Store) VALUES (?,?,?,?,?,?,?,?)", _
            SCashState_InternalRef.Value, InternalRef, MoreInfo.CompanyCode.Value, MoreInfo.Code.Value, MoreInfo.NumOrder, MoreInfo.Info.Value, MoreInfo.Quantity, MoreInfo.Store.Value)
    End Function

    Public Function AddNewSPaymentMoreInfo(ByVal MoreInfo As GSPaymentMoreInfo, Optional ByVal GCommit As Boolean = True) As Boolean
        If MoreInfo.CompanyCode.Value = "" Then MoreInfo.CompanyCode.Value = CompanyCode.Value
        If MoreInfo.InternalRef = 0 Then MoreInfo.InternalRef = (New GBGlobal).GB.InternalRef()
        MoreInfo.SCashState_InternalRef.Value = SCashState_InternalRef.Value
        MoreInfo.SOperation_InternalRef = InternalRef
        Return Write(GCommit, "INSERT INTO SPaymentMoreInfo (SCashState_InternalRef,SOperation_InternalRef,InternalRef,CompanyCode,Code,Info) VALUES (?,?,?,?,?,?)", _
            SCashState_InternalRef.Value, InternalRef, MoreInfo.InternalRef, MoreInfo.CompanyCode.Value, MoreInfo.Code.Value, MoreInfo.Info.Value)
    End Function

    Public Function AddNewSError(ByVal SError As GSError, Optional ByVal GCommit As Boolean = True) As Boolean
        Return Write(GCommit, "INSERT INTO SError (SCashState_InternalRef,SOperation_InternalRef,ErrorInternalRef,ErrorCode,ErrorDate,Label,PrinterCode,Source) VALUES (?,?,?,?,?,?,?,?)", _
            SCashState_InternalRef.Value, InternalRef, SError.ErrorInternalRef, SError.ErrorCode, GGSale.DateOrNull(SError.ErrorDate), SError.Label.Value, SError.PrinterCode, CInt(SError.Source))
    End Function

    Public Function AddNewSSaleSupport(ByVal SaleSupport As GSSaleSupport, Optional ByVal GCommit As Boolean = True) As Boolean
        With SaleSupport
            Return Write(GCommit, "INSERT INTO SSaleSupport (SCashState_InternalRef,SOperation_InternalRef,NumOrder,Quantity,LocalPrinterCode,DistantPrinterCode,PrinterTypeCode,SupportCode,PaperSource,Duplicate,RealQuantityUsed) VALUES (?,?,?,?,?,?,?,?,?,?,?)", _
                SCashState_InternalRef.Value, InternalRef, .NumOrder, .Quantity, .LocalPrinterCode, .DistantPrinterCode, .PrinterTypeCode, .SupportCode.Value, .PaperSource, .Duplicate.Value, .RealQuantityUsed)
        End With
    End Function

    ''' <summary>
    ''' The print support of ticket NumOrder of this operation.
    ''' </summary>
    Public Function FindSSaleSupport(ByVal NumOrder As Integer, ByRef SaleSupport As GSSaleSupport) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GSL.Query("SELECT NumOrder,Quantity,LocalPrinterCode,DistantPrinterCode,PrinterTypeCode,SupportCode,PaperSource,Duplicate,RealQuantityUsed FROM SSaleSupport WHERE SCashState_InternalRef=? AND SOperation_InternalRef=? AND NumOrder=?", _
                         rs, SCashState_InternalRef.Value, InternalRef, NumOrder) OrElse rs.EOF Then Return False
        If SaleSupport Is Nothing Then SaleSupport = New GSSaleSupport
        With SaleSupport
            .NumOrder = CInt(rs.rdoColumns("NumOrder").Value)
            .Quantity = CInt(rs.rdoColumns("Quantity").Value)
            .LocalPrinterCode = CInt(rs.rdoColumns("LocalPrinterCode").Value)
            .DistantPrinterCode = CInt(rs.rdoColumns("DistantPrinterCode").Value)
            .PrinterTypeCode = CInt(rs.rdoColumns("PrinterTypeCode").Value)
            .SupportCode.SQLToVB(rs.rdoColumns("SupportCode").Value)
            .PaperSource = CInt(rs.rdoColumns("PaperSource").Value)
            .Duplicate.SQLToVB(rs.rdoColumns("Duplicate").Value)
            .RealQuantityUsed = CInt(rs.rdoColumns("RealQuantityUsed").Value)
        End With
        Return True
    End Function

    ''' <summary>
    ''' The more-info of this operation, in code and order; OnlyStore keeps the stored ones, Code
    ''' (when given) one code, NumOrder (when not 0) the ones of that ticket.
    ''' </summary>
    Private Function OpenMoreInfos(ByVal OnlyStore As Boolean, ByVal Code As GBString, ByVal NumOrder As Integer, ByRef rs As GMDBResultSet) As Boolean
        Dim Sql As String = "SELECT CompanyCode,Code,NumOrder,Info,Quantity,Store FROM SSaleMoreInfo WHERE SCashState_InternalRef=? AND SOperation_InternalRef=?"
        Dim Values As New List(Of Object)(New Object() {SCashState_InternalRef.Value, InternalRef})
        If OnlyStore Then Sql &= " AND Store"
        If Code IsNot Nothing Then
            Sql &= " AND Code=?"
            Values.Add(Code.Value)
        End If
        If NumOrder <> 0 Then
            Sql &= " AND NumOrder=?"
            Values.Add(NumOrder)
        End If
        Return GSL.Query(Sql & " ORDER BY NumOrder,Code", rs, Values.ToArray())
    End Function

    Private Shared Sub InitMoreInfo(ByVal rs As GMDBResultSet, ByVal MoreInfo As GSSaleMoreInfo)
        MoreInfo.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        MoreInfo.Code.SQLToVB(rs.rdoColumns("Code").Value)
        MoreInfo.NumOrder = CInt(rs.rdoColumns("NumOrder").Value)
        MoreInfo.Info.SQLToVB(rs.rdoColumns("Info").Value)
        MoreInfo.Quantity = CInt(rs.rdoColumns("Quantity").Value)
        MoreInfo.Store.SQLToVB(rs.rdoColumns("Store").Value)
    End Sub

    Public Function FindFirstSSaleMoreInfo(ByRef MoreInfo As GSSaleMoreInfo, ByVal OnlyStore As Boolean, ByVal Code As GBString, ByVal NumOrder As Integer) As Boolean
        MoreInfoResult = Nothing
        Dim rs As GMDBResultSet = Nothing
        If Not OpenMoreInfos(OnlyStore, Code, NumOrder, rs) OrElse rs.EOF Then Return False
        InitMoreInfo(rs, MoreInfo)
        MoreInfoResult = rs
        Return True
    End Function

    Public Function FindNextSSaleMoreInfo(ByRef MoreInfo As GSSaleMoreInfo, ByVal OnlyStore As Boolean) As Boolean
        If MoreInfoResult Is Nothing Then Return False
        MoreInfoResult.MoveNext()
        If MoreInfoResult.EOF Then
            MoreInfoResult = Nothing
            Return False
        End If
        InitMoreInfo(MoreInfoResult, MoreInfo)
        Return True
    End Function

    Public Function FindAllSSaleMoreInfos(ByRef MoreInfos As List(Of GSSaleMoreInfo), ByVal OnlyStore As Boolean, ByVal Code As GBString, ByVal NumOrder As Integer) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not OpenMoreInfos(OnlyStore, Code, NumOrder, rs) Then Return False
        MoreInfos = New List(Of GSSaleMoreInfo)
        Do While Not rs.EOF
            Dim MoreInfo As New GSSaleMoreInfo
            InitMoreInfo(rs, MoreInfo)
            MoreInfos.Add(MoreInfo)
            rs.MoveNext()
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The payment more-infos of this operation; Code (when given) keeps the ones of that code.
    ''' </summary>
    Public Function FindAllSPaymentMoreInfos(ByRef MoreInfos As List(Of GSPaymentMoreInfo), ByVal Code As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim Sql As String = "SELECT SCashState_InternalRef,SOperation_InternalRef,InternalRef,CompanyCode,Code,Info FROM SPaymentMoreInfo WHERE SCashState_InternalRef=? AND SOperation_InternalRef=?"
        Dim Values As New List(Of Object)(New Object() {SCashState_InternalRef.Value, InternalRef})
        If Code IsNot Nothing Then
            Sql &= " AND Code=?"
            Values.Add(Code.Value)
        End If
        If Not GSL.Query(Sql & " ORDER BY InternalRef", rs, Values.ToArray()) Then Return False
        MoreInfos = New List(Of GSPaymentMoreInfo)
        Do While Not rs.EOF
            Dim MoreInfo As New GSPaymentMoreInfo
            MoreInfo.SCashState_InternalRef.SQLToVB(rs.rdoColumns("SCashState_InternalRef").Value)
            MoreInfo.SOperation_InternalRef = CDbl(rs.rdoColumns("SOperation_InternalRef").Value)
            MoreInfo.InternalRef = CDbl(rs.rdoColumns("InternalRef").Value)
            MoreInfo.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            MoreInfo.Code.SQLToVB(rs.rdoColumns("Code").Value)
            MoreInfo.Info.SQLToVB(rs.rdoColumns("Info").Value)
            MoreInfos.Add(MoreInfo)
            rs.MoveNext()
        Loop
        Return True
    End Function

End Class

Public Class GCollectionGSOperation
    Inherits List(Of GSOperation)
End Class
