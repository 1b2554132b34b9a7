''' <summary>
''' GSale: the cash states (shifts) of the cash desks and their operations, in the database behind
''' the DSN that Ini\GSale.ini names under [Database] GSale (the DSN GSale when the file names
''' none). SCashState is the cash state the desk works in; a stopped cash state is handed to the
''' accounting database GAccount&lt;company&gt; (table CashState, its sales in SaleOperation, its
''' payments in PaymentOperation).
''' </summary>
Public Class GGSale

    Private MDB As GMDB
    Private mDSN As String = ""
    Private mIsConnected As Boolean
    Private mSCashState As GSCashState
    ' The operations of the transaction that FindFirstSOperationFromTransactionEx opened, read on
    ' by FindNextSOperationFromTransaction.
    Private TransactionResult As GMDBResultSet

    ''' <summary>
    ''' The file of the cash-state database; the operations live in the shared database, so the
    ''' path is kept for the callers only.
    ''' </summary>
    Public DBPath As String = ""

    Friend Const SOperationColumns As String = "CompanyCode,SCashState_InternalRef,InternalRef,TransactionCode,OperationType,OperationDate," & _
        "TicketCompanyCode,TicketCode,TicketMinUnit,Usage,TicketLabel,TicketPrice,CurrencyTicketPrice,Quantity,LinkQuantity," & _
        "Amount,Difference,DiscountRate,TaxRate,Amountlabel,Label,CurrencyCode,CurrencyAmount,MainCurrencyCode,PaymentTypeCode," & _
        "PriceGroupCode,ClientCompanyCode,ClientCode,ContractCustomerCode,Voucher,OrderCompanyCode,OrderCode,ExternalRef," & _
        "StartValidityDate,EndValidityDate,Deposit,NumFirstTicket,NumControlTicket,NumberOfPrinted,RealNumberOfPrinted," & _
        "NumberOfDuplicate,MainInternalRef,CautionInternalRef"

    Private Const SCashStateColumns As String = "CompanyCode,InternalRef,UserCode,CashDeskCode,CashDeskModelCode,PositionNumber,CreationDate,AccountingDate,NumFirstTicket,NumLastTicket,Status"

    Public Sub New()
        mSCashState = New GSCashState(Me)
    End Sub

    Private ReadOnly Property GB() As GGBasic
        Get
            Return (New GBGlobal).GB
        End Get
    End Property

    ''' <summary>
    ''' The cash state the desk works in. Before one is found or created it holds the codes that
    ''' the caller sets; DisconnectSCashState keeps them.
    ''' </summary>
    Public ReadOnly Property SCashState() As GSCashState
        Get
            Return mSCashState
        End Get
    End Property

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mIsConnected
        End Get
    End Property

    ''' <summary>
    ''' The cash-state database needs no file of its own: its operations live in the shared GSale
    ''' database.
    ''' </summary>
    Public ReadOnly Property EmptyDBPath() As String
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType
        Get
            Return GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
        End Get
    End Property

    ''' <summary>
    ''' Reads the DSN from Ini\GSale.ini and connects.
    ''' </summary>
    Public Function Init() As Boolean
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GSale.ini"))
        Config.ReadString("Database", "GSale", "GSale", mDSN)
        Return ConnectDB()
    End Function

    Public Function ConnectDB() As Boolean
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = New GMDB
        mIsConnected = MDB.Init(mDSN)
        Return mIsConnected
    End Function

    ''' <summary>
    ''' Checks that the database still answers; when it does not and Reconnect is asked, connects
    ''' again. IsConnected tells the result.
    ''' </summary>
    Public Function TestConnection(Optional ByVal Reconnect As Boolean = False) As Boolean
        mIsConnected = MDB IsNot Nothing AndAlso MDB.TestConnection()
        If Not mIsConnected And Reconnect Then Me.Reconnect()
        Return mIsConnected
    End Function

    Public Function Reconnect() As Boolean
        Return ConnectDB()
    End Function

    Public Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return MDB.EndTransaction(Result)
    End Function

    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Nbr As Integer, ByVal ParamArray Values() As Object) As Boolean
        Return MDB.ExecuteQueryWithResult(Query, Result, Nbr, Values)
    End Function

    Friend Function Execute(ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        Return MDB.ExecuteQuery(Query, Values)
    End Function

    Friend Function Query(ByVal Sql As String, ByRef Result As GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
        Return MDB.ExecuteQueryWithResult(Sql, Result, 0, Values)
    End Function

#Region "Cash state"

    ''' <summary>
    ''' True when the cash state of these codes is open (status current).
    ''' </summary>
    Public Function IsExistCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not FindCurrent(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode, rs) Then Return False
        Return Not rs.EOF
    End Function

    ''' <summary>
    ''' Makes the open cash state of these codes the SCashState; False, with GB.Error set, when
    ''' none is open.
    ''' </summary>
    Public Function GetCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not FindCurrent(CompanyCode, UserCode, CashDeskModelCode, CashDeskCode, rs) Then Return False
        If rs.EOF Then
            GB.Error.InitWithString("No open cash state", GBasic.GDeclaration.EErrorLevel.ELError, "GGSale", "GetCurrentSCashState", CompanyCode.Value & "-" & UserCode.Value & "-" & CashDeskModelCode.Value & "-" & CashDeskCode.Value)
            Return False
        End If
        With mSCashState
            .CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            .InternalRef.SQLToVB(rs.rdoColumns("InternalRef").Value)
            .UserCode.SQLToVB(rs.rdoColumns("UserCode").Value)
            .CashDeskCode.SQLToVB(rs.rdoColumns("CashDeskCode").Value)
            .CashDeskModelCode.SQLToVB(rs.rdoColumns("CashDeskModelCode").Value)
            .PositionNumber = CInt(rs.rdoColumns("PositionNumber").Value)
            .CreationDate.SQLToVB(rs.rdoColumns("CreationDate").Value)
            .AccountingDate.SQLToVB(rs.rdoColumns("AccountingDate").Value)
            .NumFirstTicket = CInt(rs.rdoColumns("NumFirstTicket").Value)
            .NumLastTicket = CInt(rs.rdoColumns("NumLastTicket").Value)
            .Status = CType(rs.rdoColumns("Status").Value, GDeclaration.ECashStateStatus)
        End With
        Return True
    End Function

    Private Function FindCurrent(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString, ByRef rs As GMDBResultSet) As Boolean
        Return Query("SELECT " & SCashStateColumns & " FROM SCashState WHERE CompanyCode=? AND UserCode=? AND CashDeskModelCode=? AND CashDeskCode=? AND Status=?", rs, _
            CompanyCode.Value, UserCode.Value, CashDeskModelCode.Value, CashDeskCode.Value, CShort(GDeclaration.ECashStateStatus.ECSSCurrent))
    End Function

    ''' <summary>
    ''' Opens a new cash state for these codes and makes it the SCashState: the next position of
    ''' the user, desk and model, created now, for today's accounting date, with no ticket yet.
    ''' </summary>
    Public Function CreateCurrentSCashState(ByVal CompanyCode As GBString, ByVal UserCode As GBString, ByVal CashDeskModelCode As GBString, ByVal CashDeskCode As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not Query("SELECT Max(PositionNumber) AS P FROM SCashState WHERE UserCode=? AND CashDeskCode=? AND CashDeskModelCode=?", rs, UserCode.Value, CashDeskCode.Value, CashDeskModelCode.Value) Then Return False
        Dim Position As Integer = 1
        If Not IsDBNull(rs.rdoColumns("P").Value) Then Position = CInt(rs.rdoColumns("P").Value) + 1
        Dim State As New GSCashState(Me)
        With State
            .CompanyCode.Value = CompanyCode.Value
            .UserCode.Value = UserCode.Value
            .CashDeskModelCode.Value = CashDeskModelCode.Value
            .CashDeskCode.Value = CashDeskCode.Value
            .InternalRef.Value = CStr(GB.InternalRef())
            .PositionNumber = Position
            .CreationDate.Value = Now
            .AccountingDate.Value = Today
            .NumFirstTicket = 1
            .NumLastTicket = 0
            .Status = GDeclaration.ECashStateStatus.ECSSCurrent
        End With
        If Not Execute("INSERT INTO SCashState (" & SCashStateColumns & ") VALUES (?,?,?,?,?,?,?,?,?,?,?)", _
            State.CompanyCode.Value, State.InternalRef.Value, State.UserCode.Value, State.CashDeskCode.Value, State.CashDeskModelCode.Value, _
            State.PositionNumber, State.CreationDate.Value, State.AccountingDate.Value, State.NumFirstTicket, State.NumLastTicket, CShort(State.Status)) Then Return False
        mSCashState = State
        Return True
    End Function

    Friend Function UpdateSCashState(ByVal State As GSCashState, ByVal GCommit As Boolean) As Boolean
        If GCommit Then MDB.BeginTransaction()
        Dim OK As Boolean = Execute("UPDATE SCashState SET AccountingDate=?,NumFirstTicket=?,NumLastTicket=?,Status=? WHERE InternalRef=?", _
            State.AccountingDate.Value, State.NumFirstTicket, State.NumLastTicket, CShort(State.Status), State.InternalRef.Value)
        If GCommit Then MDB.EndTransaction(OK)
        Return OK
    End Function

    Public Function IsSCashStateConnected() As Boolean
        Return mSCashState.InternalRef.Value <> ""
    End Function

    ''' <summary>
    ''' Leaves the cash state: the codes stay for the next open, the state itself is let go.
    ''' </summary>
    Public Sub DisconnectSCashState()
        mSCashState.InternalRef.Value = ""
        mSCashState.Status = 0
    End Sub

    ''' <summary>
    ''' Stops the cash state on AccountingDate and hands it to the accounting database of its
    ''' company: one CashState row, with its sales as SaleOperation rows and its payments as
    ''' PaymentOperation rows. CloseAccountingDay marks that day as finished (flag ecssvalid) for
    ''' the accounting check.
    ''' </summary>
    Public Function StopCashDesk(ByVal AccountingDate As GBDate, Optional ByVal CloseAccountingDay As Boolean = False) As Boolean
        If Not IsSCashStateConnected() Then
            GB.Error.InitWithString("No cash state", GBasic.GDeclaration.EErrorLevel.ELError, "GGSale", "StopCashDesk")
            Return False
        End If
        mSCashState.AccountingDate.Value = AccountingDate.Value.Date
        mSCashState.Status = GDeclaration.ECashStateStatus.ECSSStop
        If Not TransferToAccount(CloseAccountingDay) Then Return False
        Return UpdateSCashState(mSCashState, True)
    End Function

    Private Function TransferToAccount(ByVal CloseAccountingDay As Boolean) As Boolean
        Dim Status As GDeclaration.ECashStateStatus = GDeclaration.ECashStateStatus.ECSSStop
        If CloseAccountingDay Then Status = Status Or GDeclaration.ECashStateStatus.ecssvalid
        Dim Account As New GMDB
        If Not Account.Init("GAccount" & Trim(mSCashState.CompanyCode.Value)) Then Return False
        Dim OK As Boolean
        Try
            Account.BeginTransaction()
            With mSCashState
                OK = Account.ExecuteQuery("INSERT INTO CashState (CompanyCode,InternalRef,UserCode,CashDeskCode,CashDeskModelCode,PositionNumber,AccountingDate,Status) VALUES (?,?,?,?,?,?,?,?)", _
                    .CompanyCode.Value, .InternalRef.Value, .UserCode.Value, .CashDeskCode.Value, .CashDeskModelCode.Value, .PositionNumber, .AccountingDate.Value, CShort(Status))
            End With
            Dim rs As GMDBResultSet = Nothing
            If OK Then OK = Query("SELECT " & SOperationColumns & " FROM SOperation WHERE SCashState_InternalRef=? ORDER BY InternalRef", rs, mSCashState.InternalRef.Value)
            Do While OK AndAlso Not rs.EOF
                Dim Ope As New GSOperation
                InitSOperation(rs, Ope)
                If IsSaleOperation(Ope.OperationType) Then
                    OK = Account.ExecuteQuery("INSERT INTO SaleOperation (CompanyCode,CashState_InternalRef,InternalRef,OperationType,OperationDate,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketPrice,RateTax,TicketQuantity,Amount,Difference,Voucher,PriceGroupCode,PriceGroupCompanyCode,ContractCustomerCode,StartValidityDate,BInvoice) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,0)", _
                        Ope.CompanyCode.Value, mSCashState.InternalRef.Value, Ope.InternalRef, CInt(Ope.OperationType), Ope.OperationDate.Value, Ope.TicketCompanyCode.Value, Ope.TicketCode.Value, _
                        Ope.TicketMinUnit, Ope.Usage, Ope.TicketPrice.Value, Ope.TaxRate.Value, Ope.Quantity, Ope.Amount.Value, Ope.Difference.Value, Ope.Voucher.Value, _
                        Ope.PriceGroupCode.Value, Ope.CompanyCode.Value, NullIfEmpty(Ope.ContractCustomerCode.Value), DateOrNull(Ope.StartValidityDate))
                ElseIf IsPaymentOperation(Ope.OperationType) Then
                    ' A contract customer's payment is that of the sale's company, as its sales.
                    OK = Account.ExecuteQuery("INSERT INTO PaymentOperation (CompanyCode,CashState_InternalRef,InternalRef,PaymentTypeCode,ContractCustomerCompanyCode,ContractCustomerCode,Amount,Difference,Voucher,OperationDate) VALUES (?,?,?,?,?,?,?,?,?,?)", _
                        Ope.CompanyCode.Value, mSCashState.InternalRef.Value, Ope.InternalRef, Ope.PaymentTypeCode.Value, If(Ope.ContractCustomerCode.Value = "", Nothing, Ope.CompanyCode.Value), _
                        NullIfEmpty(Ope.ContractCustomerCode.Value), Ope.Amount.Value, Ope.Difference.Value, Ope.Voucher.Value, DateOrNull(Ope.OperationDate))
                End If
                rs.MoveNext()
            Loop
            Account.EndTransaction(OK)
        Finally
            Account.Dispose()
        End Try
        Return OK
    End Function

    Private Shared Function NullIfEmpty(ByVal Value As String) As Object
        If Value = "" Then Return Nothing
        Return Value
    End Function

#End Region

#Region "Operations"

    ''' <summary>
    ''' Writes the operation: inserted when its cash state has none of its internal reference yet,
    ''' updated otherwise. An operation with no cash state belongs to the SCashState.
    ''' </summary>
    Public Function AddNewUpdateSOperation(ByVal SOperation As GSOperation, Optional ByVal GCommit As Boolean = True) As Boolean
        If SOperation.SCashState_InternalRef.Value = "" Then SOperation.SCashState_InternalRef.Value = mSCashState.InternalRef.Value
        If SOperation.CompanyCode.Value = "" Then SOperation.CompanyCode.Value = mSCashState.CompanyCode.Value
        Dim rs As GMDBResultSet = Nothing
        If Not Query("SELECT InternalRef FROM SOperation WHERE SCashState_InternalRef=? AND InternalRef=?", rs, SOperation.SCashState_InternalRef.Value, SOperation.InternalRef) Then Return False
        Dim Values() As Object = SOperationValues(SOperation)
        Dim OK As Boolean
        If GCommit Then MDB.BeginTransaction()
        If rs.EOF Then
            OK = Execute("INSERT INTO SOperation (" & SOperationColumns & ") VALUES (" & New String("?"c, Values.Length).Replace("?", "?,").TrimEnd(","c) & ")", Values)
        Else
            Dim Sets As String = ""
            For Each Column As String In SOperationColumns.Split(","c)
                Sets &= "," & Column & "=?"
            Next
            Dim Args As New List(Of Object)(Values)
            Args.Add(SOperation.SCashState_InternalRef.Value)
            Args.Add(SOperation.InternalRef)
            OK = Execute("UPDATE SOperation SET " & Sets.Substring(1) & " WHERE SCashState_InternalRef=? AND InternalRef=?", Args.ToArray())
        End If
        If GCommit Then MDB.EndTransaction(OK)
        Return OK
    End Function

    Private Shared Function SOperationValues(ByVal O As GSOperation) As Object()
        Return New Object() {O.CompanyCode.Value, O.SCashState_InternalRef.Value, O.InternalRef, O.TransactionCode, CInt(O.OperationType), DateOrNull(O.OperationDate), _
            O.TicketCompanyCode.Value, O.TicketCode.Value, O.TicketMinUnit, O.Usage, O.TicketLabel.Value, O.TicketPrice.Value, O.CurrencyTicketPrice.Value, O.Quantity, O.LinkQuantity, _
            O.Amount.Value, O.Difference.Value, O.DiscountRate.Value, O.TaxRate.Value, O.Amountlabel.Value, O.Label.Value, O.CurrencyCode.Value, O.CurrencyAmount.Value, O.MainCurrencyCode.Value, O.PaymentTypeCode.Value, _
            O.PriceGroupCode.Value, O.ClientCompanyCode.Value, O.ClientCode.Value, O.ContractCustomerCode.Value, O.Voucher.Value, O.OrderCompanyCode.Value, O.OrderCode.Value, O.ExternalRef.Value, _
            DateOrNull(O.StartValidityDate), DateOrNull(O.EndValidityDate), O.Deposit.Value, O.NumFirstTicket, O.NumControlTicket, O.NumberOfPrinted, O.RealNumberOfPrinted, _
            O.NumberOfDuplicate, O.MainInternalRef, O.CautionInternalRef}
    End Function

    Friend Shared Function DateOrNull(ByVal D As GBDate) As Object
        If D.Value = Nothing Then Return Nothing
        Return D.Value
    End Function

    Friend Shared Sub InitSOperation(ByVal rs As GMDBResultSet, ByVal O As GSOperation)
        O.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        O.SCashState_InternalRef.SQLToVB(rs.rdoColumns("SCashState_InternalRef").Value)
        O.InternalRef = CDbl(rs.rdoColumns("InternalRef").Value)
        O.TransactionCode = CInt(rs.rdoColumns("TransactionCode").Value)
        O.OperationType = CType(CInt(rs.rdoColumns("OperationType").Value), GDeclaration.EOperation)
        O.OperationDate.SQLToVB(rs.rdoColumns("OperationDate").Value)
        O.TicketCompanyCode.SQLToVB(rs.rdoColumns("TicketCompanyCode").Value)
        O.TicketCode.SQLToVB(rs.rdoColumns("TicketCode").Value)
        O.TicketMinUnit = CShort(rs.rdoColumns("TicketMinUnit").Value)
        O.Usage = CShort(rs.rdoColumns("Usage").Value)
        O.TicketLabel.SQLToVB(rs.rdoColumns("TicketLabel").Value)
        O.TicketPrice.SQLToVB(rs.rdoColumns("TicketPrice").Value)
        O.CurrencyTicketPrice.SQLToVB(rs.rdoColumns("CurrencyTicketPrice").Value)
        O.Quantity = CInt(rs.rdoColumns("Quantity").Value)
        O.LinkQuantity = CShort(rs.rdoColumns("LinkQuantity").Value)
        O.Amount.SQLToVB(rs.rdoColumns("Amount").Value)
        O.Difference.SQLToVB(rs.rdoColumns("Difference").Value)
        O.DiscountRate.SQLToVB(rs.rdoColumns("DiscountRate").Value)
        O.TaxRate.SQLToVB(rs.rdoColumns("TaxRate").Value)
        O.Amountlabel.SQLToVB(rs.rdoColumns("Amountlabel").Value)
        O.Label.SQLToVB(rs.rdoColumns("Label").Value)
        O.CurrencyCode.SQLToVB(rs.rdoColumns("CurrencyCode").Value)
        O.CurrencyAmount.SQLToVB(rs.rdoColumns("CurrencyAmount").Value)
        O.MainCurrencyCode.SQLToVB(rs.rdoColumns("MainCurrencyCode").Value)
        O.PaymentTypeCode.SQLToVB(rs.rdoColumns("PaymentTypeCode").Value)
        O.PriceGroupCode.SQLToVB(rs.rdoColumns("PriceGroupCode").Value)
        O.ClientCompanyCode.SQLToVB(rs.rdoColumns("ClientCompanyCode").Value)
        O.ClientCode.SQLToVB(rs.rdoColumns("ClientCode").Value)
        O.ContractCustomerCode.SQLToVB(rs.rdoColumns("ContractCustomerCode").Value)
        O.Voucher.SQLToVB(rs.rdoColumns("Voucher").Value)
        O.OrderCompanyCode.SQLToVB(rs.rdoColumns("OrderCompanyCode").Value)
        O.OrderCode.SQLToVB(rs.rdoColumns("OrderCode").Value)
        O.ExternalRef.SQLToVB(rs.rdoColumns("ExternalRef").Value)
        O.StartValidityDate.SQLToVB(rs.rdoColumns("StartValidityDate").Value)
        O.EndValidityDate.SQLToVB(rs.rdoColumns("EndValidityDate").Value)
        O.Deposit.SQLToVB(rs.rdoColumns("Deposit").Value)
        O.NumFirstTicket = CInt(rs.rdoColumns("NumFirstTicket").Value)
        O.NumControlTicket = CInt(rs.rdoColumns("NumControlTicket").Value)
        O.NumberOfPrinted = CShort(rs.rdoColumns("NumberOfPrinted").Value)
        O.RealNumberOfPrinted = CShort(rs.rdoColumns("RealNumberOfPrinted").Value)
        O.NumberOfDuplicate = CShort(rs.rdoColumns("NumberOfDuplicate").Value)
        O.MainInternalRef = CDbl(rs.rdoColumns("MainInternalRef").Value)
        O.CautionInternalRef = CDbl(rs.rdoColumns("CautionInternalRef").Value)
    End Sub

    ''' <summary>
    ''' The first operation of a query into SOperation; False when there is none.
    ''' </summary>
    Friend Function FindOne(ByVal Where As String, ByRef SOperation As GSOperation, ByVal ParamArray Values() As Object) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not Query("SELECT " & SOperationColumns & " FROM SOperation WHERE " & Where, rs, Values) Then Return False
        If rs.EOF Then Return False
        If SOperation Is Nothing Then SOperation = New GSOperation
        InitSOperation(rs, SOperation)
        Return True
    End Function

    ''' <summary>
    ''' The operation of the SCashState with this internal reference.
    ''' </summary>
    Public Function FindSOperation(ByVal InternalRef As Double, ByRef SOperation As GSOperation) As Boolean
        Return FindOne("SCashState_InternalRef=? AND InternalRef=?", SOperation, mSCashState.InternalRef.Value, InternalRef)
    End Function

    ''' <summary>
    ''' The operation written last in the SCashState (the highest internal reference).
    ''' </summary>
    Public Function FindLastOperation(ByRef SOperation As GSOperation) As Boolean
        Return FindOne("SCashState_InternalRef=? ORDER BY InternalRef DESC", SOperation, mSCashState.InternalRef.Value)
    End Function

    ''' <summary>
    ''' The operation that the next one follows: the one written last in the SCashState.
    ''' </summary>
    Public Function FindNextOperation(ByRef SOperation As GSOperation) As Boolean
        Return FindLastOperation(SOperation)
    End Function

    ''' <summary>
    ''' The transaction operation (EOpeTransaction) of this transaction of the SCashState.
    ''' </summary>
    Public Function FindSOperationTransaction(ByVal TransactionCode As Integer, ByRef SOperation As GSOperation) As Boolean
        Return FindOne("SCashState_InternalRef=? AND TransactionCode=? AND OperationType=?", SOperation, mSCashState.InternalRef.Value, TransactionCode, CInt(GDeclaration.EOperation.EOpeTransaction))
    End Function

    Friend Function OpenTransaction(ByVal TransactionCode As Integer, ByVal Mode As GDeclaration.FindFirstSOperationFromTransactionModeEnum, ByVal PaymentsOnly As Boolean, ByRef Result As GMDBResultSet) As Boolean
        Dim Types As New List(Of Integer)
        For Each T As GDeclaration.EOperation In [Enum].GetValues(GetType(GDeclaration.EOperation))
            If PaymentsOnly Then
                If IsPaymentOperation(T) Then Types.Add(T)
            ElseIf Mode = GDeclaration.FindFirstSOperationFromTransactionModeEnum.Ticket Then
                If IsSaleOperation(T) Then Types.Add(T)
            End If
        Next
        Dim Sql As String = "SELECT " & SOperationColumns & " FROM SOperation WHERE SCashState_InternalRef=? AND TransactionCode=?"
        If Types.Count > 0 Then Sql &= " AND OperationType IN (" & String.Join(",", Types.ConvertAll(Function(T) CStr(T)).ToArray()) & ")"
        Return Query(Sql & " ORDER BY InternalRef", Result, mSCashState.InternalRef.Value, TransactionCode)
    End Function

    Friend Sub SetTransactionResult(ByVal Result As GMDBResultSet)
        TransactionResult = Result
    End Sub

    ''' <summary>
    ''' The next operation of the transaction that SCashState.FindFirstSOperationFromTransactionEx
    ''' opened.
    ''' </summary>
    Public Function FindNextSOperationFromTransaction(ByRef SOperation As GSOperation) As Boolean
        If TransactionResult Is Nothing Then Return False
        TransactionResult.MoveNext()
        If TransactionResult.EOF Then
            TransactionResult = Nothing
            Return False
        End If
        InitSOperation(TransactionResult, SOperation)
        Return True
    End Function

    ''' <summary>
    ''' The linked operations (in any cash state) whose main operation carries the more-info
    ''' MoreInfo with this value, e.g. the tickets sold with the permission of a key card.
    ''' </summary>
    Public Function FindSOperationsLinkTicketFromMoreInfo(ByVal MoreInfo As Object, ByVal Info As GBString, ByRef SOperations As GCollectionGSOperation) As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim Sql As String = "SELECT L." & SOperationColumns.Replace(",", ",L.") & " FROM SOperation L, SOperation M, SSaleMoreInfo I" & _
            " WHERE I.CompanyCode=? AND I.Code=? AND I.Info=? AND M.SCashState_InternalRef=I.SCashState_InternalRef AND M.InternalRef=I.SOperation_InternalRef" & _
            " AND L.SCashState_InternalRef=M.SCashState_InternalRef AND L.MainInternalRef=M.InternalRef AND L.OperationType IN (?,?,?,?) ORDER BY L.SCashState_InternalRef,L.InternalRef"
        If Not Query(Sql, rs, MoreInfo.CompanyCode.Value, MoreInfo.Code.Value, Info.Value, CInt(GDeclaration.EOperation.EOpeSaleLink), CInt(GDeclaration.EOperation.OTExtra), _
                     CInt(GDeclaration.EOperation.EOpeSaleLinkVoucher), CInt(GDeclaration.EOperation.OTExtraCancel)) Then Return False
        If SOperations Is Nothing Then SOperations = New GCollectionGSOperation
        Do While Not rs.EOF
            Dim O As New GSOperation
            InitSOperation(rs, O)
            SOperations.Add(O)
            rs.MoveNext()
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The takings of the SCashState: TurnOver, the payments in the main currency; CashAmount,
    ''' the part paid in Currency (in that currency). PaymentType, when given, keeps its payments
    ''' only; WithoutTerm leaves out the payments on a contract customer's account.
    ''' </summary>
    Public Sub CalculateTurnOver(ByVal Currency As Object, ByVal PaymentType As Object, ByRef TurnOver As Double, ByRef CashAmount As Double, Optional ByVal WithoutTerm As Boolean = False)
        TurnOver = 0
        CashAmount = 0
        Dim rs As GMDBResultSet = Nothing
        Dim Sql As String = "SELECT Amount,Difference,CurrencyCode,CurrencyAmount,ContractCustomerCode,PaymentTypeCode FROM SOperation WHERE SCashState_InternalRef=? AND OperationType IN (?,?)"
        If Not Query(Sql, rs, mSCashState.InternalRef.Value, CInt(GDeclaration.EOperation.EOpePayment), CInt(GDeclaration.EOperation.EOAvoir)) Then Exit Sub
        Do While Not rs.EOF
            Dim Term As Boolean = GBString.ConvertFromSQL(rs.rdoColumns("ContractCustomerCode").Value) <> ""
            Dim Kept As Boolean = Not (WithoutTerm And Term)
            If PaymentType IsNot Nothing AndAlso GBString.ConvertFromSQL(rs.rdoColumns("PaymentTypeCode").Value) <> PaymentType.Code.Value Then Kept = False
            If Kept Then
                TurnOver += CDbl(rs.rdoColumns("Amount").Value) + CDbl(rs.rdoColumns("Difference").Value)
                If Currency IsNot Nothing AndAlso GBString.ConvertFromSQL(rs.rdoColumns("CurrencyCode").Value) = Currency.Code.Value Then CashAmount += CDbl(rs.rdoColumns("CurrencyAmount").Value)
            End If
            rs.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' The payments of the SCashState on a contract customer's account (paid on term).
    ''' </summary>
    Public Function CalculateTurnOverTermOnly() As Double
        Dim All, NoTerm, Dummy As Double
        CalculateTurnOver(Nothing, Nothing, All, Dummy, False)
        CalculateTurnOver(Nothing, Nothing, NoTerm, Dummy, True)
        Return All - NoTerm
    End Function

    Public Function IsPaymentOperation(ByVal OperationType As GDeclaration.EOperation) As Boolean
        Return OperationType = GDeclaration.EOperation.EOpePayment Or OperationType = GDeclaration.EOperation.EOAvoir
    End Function

    ''' <summary>
    ''' Sales and the operations that take a sale back.
    ''' </summary>
    Public Function IsSaleOperation(ByVal OperationType As GDeclaration.EOperation) As Boolean
        Select Case OperationType
            Case GDeclaration.EOperation.EOpeSale, GDeclaration.EOperation.OTPrestation, GDeclaration.EOperation.EOpeSaleLink, GDeclaration.EOperation.OTExtra, _
                 GDeclaration.EOperation.EOpeSaleVoucher, GDeclaration.EOperation.OTPrestationCancel, GDeclaration.EOperation.EOpeSaleLinkVoucher, GDeclaration.EOperation.OTExtraCancel, _
                 GDeclaration.EOperation.PREFUND, GDeclaration.EOperation.DEPARTURETAXPREFUND, GDeclaration.EOperation.ACCESS_CONTROL_PLACE_RESERVATION, GDeclaration.EOperation.SELF_ALLOCATION
                Return True
        End Select
        Return False
    End Function

    Public Function IsCancelOperation(ByVal OperationType As GDeclaration.EOperation) As Boolean
        Select Case OperationType
            Case GDeclaration.EOperation.OTPrestation, GDeclaration.EOperation.OTExtra, GDeclaration.EOperation.OTPrestationCancel, GDeclaration.EOperation.OTExtraCancel, _
                 GDeclaration.EOperation.PREFUND, GDeclaration.EOperation.DEPARTURETAXPREFUND, GDeclaration.EOperation.SELF_ALLOCATION
                Return True
        End Select
        Return False
    End Function

    Public Function IsLinkOperation(ByVal OperationType As GDeclaration.EOperation) As Boolean
        Select Case OperationType
            Case GDeclaration.EOperation.EOpeSaleLink, GDeclaration.EOperation.OTExtra, GDeclaration.EOperation.EOpeSaleLinkVoucher, GDeclaration.EOperation.OTExtraCancel
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The type of the main operation of a linked one: linked sale 4 gives sale 0, 5 gives 1,
    ''' 10 gives 7, 11 gives 8. Other types stay.
    ''' </summary>
    Public Function LinkToMainOperation(ByVal OperationType As GDeclaration.EOperation) As GDeclaration.EOperation
        If IsLinkOperation(OperationType) Then
            If OperationType >= GDeclaration.EOperation.EOpeSaleLinkVoucher Then Return OperationType - 3
            Return OperationType - 4
        End If
        Return OperationType
    End Function

#End Region

End Class
