''' <summary>
''' GSale on the databases GSale and GAccount1 (db/GSale.sql, db/GAccount.sql; company 1 of
''' db/GData.sql), reached by their ODBC DSNs.
''' </summary>
Public Class GSaleTests
    Implements IDisposable

    Private ReadOnly GSL As GGSale = (New GSLGlobal).GSL
    Private ReadOnly Sale As New GMDB
    Private ReadOnly Account As New GMDB

    Private Class Currency
        Public Code As New GBString("EUR")
    End Class

    Public Sub New()
        Assert.True(Sale.Init("GSale"), "DSN GSale: run db/setup")
        Assert.True(Account.Init("GAccount1"), "DSN GAccount1: run db/setup")
        For Each Table As String In New String() {"SError", "SSaleSupport", "SPaymentMoreInfo", "SSaleMoreInfo", "SOperation", "SCashState"}
            Sale.ExecuteQuery("DELETE FROM " & Table)
        Next
        Account.ExecuteQuery("DELETE FROM SaleOperation")
        Account.ExecuteQuery("DELETE FROM PaymentOperation")
        Account.ExecuteQuery("DELETE FROM CashState")
        Assert.True(GSL.Init())
        GSL.DisconnectSCashState()
        With GSL.SCashState
            .CompanyCode.Value = "1"
            .UserCode.Value = "U1"
            .CashDeskModelCode.Value = "M1"
            .CashDeskCode.Value = "D1"
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Sale.Dispose()
        Account.Dispose()
    End Sub

    Private Function Open() As Boolean
        With GSL.SCashState
            Return GSL.CreateCurrentSCashState(.CompanyCode, .UserCode, .CashDeskModelCode, .CashDeskCode)
        End With
    End Function

    Private Function Operation(ByVal Type As GDeclaration.EOperation, ByVal InternalRef As Double, ByVal TransactionCode As Integer, ByVal Amount As Double, Optional ByVal ContractCustomer As String = "") As GSOperation
        Dim O As New GSOperation
        O.OperationType = Type
        O.InternalRef = InternalRef
        O.TransactionCode = TransactionCode
        O.Quantity = 1
        O.Amount.Value = Amount
        O.CurrencyCode.Value = "EUR"
        O.CurrencyAmount.Value = Amount
        O.ContractCustomerCode.Value = ContractCustomer
        Assert.True(GSL.AddNewUpdateSOperation(O))
        Return O
    End Function

    Private Function Rows(ByVal DB As GMDB, ByVal Sql As String) As List(Of String)
        Dim rs As GMDBResultSet = Nothing
        Assert.True(DB.ExecuteQueryWithResult(Sql, rs, 0))
        Dim L As New List(Of String)
        Do While Not rs.EOF
            L.Add(CStr(rs.rdoColumns(0).Value))
            rs.MoveNext()
        Loop
        Return L
    End Function

    <Fact>
    Public Sub OpenSellComputeTurnOverAndStop()
        Dim S As GSCashState = GSL.SCashState
        Assert.False(GSL.IsExistCurrentSCashState(S.CompanyCode, S.UserCode, S.CashDeskModelCode, S.CashDeskCode))
        Assert.True(Open())
        Assert.True(GSL.GetCurrentSCashState(GSL.SCashState.CompanyCode, GSL.SCashState.UserCode, GSL.SCashState.CashDeskModelCode, GSL.SCashState.CashDeskCode))
        Assert.Equal(1, GSL.SCashState.PositionNumber)

        Operation(GDeclaration.EOperation.EOpeSale, 1, 1, 30)
        Operation(GDeclaration.EOperation.EOpePayment, 2, 1, 20)
        Operation(GDeclaration.EOperation.EOpePayment, 3, 1, 10, "CC1")
        Dim TurnOver, CashAmount As Double
        GSL.CalculateTurnOver(New Currency, Nothing, TurnOver, CashAmount, False)
        Assert.Equal(30.0, TurnOver)
        Assert.Equal(30.0, CashAmount)
        Assert.Equal(10.0, GSL.CalculateTurnOverTermOnly())

        Assert.True(GSL.StopCashDesk(New GBDate(#1/15/2024#)))
        Assert.Equal(New String() {"2"}, Rows(Sale, "SELECT Status FROM SCashState").ToArray())
        Assert.Equal(New String() {"2"}, Rows(Account, "SELECT Status FROM CashState WHERE AccountingDate='2024-01-15'").ToArray())
        Assert.Equal(New String() {"1"}, Rows(Account, "SELECT TicketQuantity FROM SaleOperation").ToArray())
        ' The payments go with it, the contract customer's of the sale's company.
        Assert.Equal(New String() {"20", "10"}, Rows(Account, "SELECT Amount FROM PaymentOperation ORDER BY InternalRef").ToArray())
        Assert.Equal(New String() {"CC1"}, Rows(Account, "SELECT ContractCustomerCode FROM PaymentOperation WHERE ContractCustomerCompanyCode='1'").ToArray())
        Assert.False(GSL.IsExistCurrentSCashState(S.CompanyCode, S.UserCode, S.CashDeskModelCode, S.CashDeskCode))
    End Sub

    <Fact>
    Public Sub ClosingTheAccountingDayMarksItValid()
        Assert.True(Open())
        Assert.True(GSL.StopCashDesk(New GBDate(#1/15/2024#), False))
        GSL.DisconnectSCashState()
        Assert.True(Open())
        Assert.Equal(2, GSL.SCashState.PositionNumber)
        Assert.True(GSL.StopCashDesk(New GBDate(#1/15/2024#), True))
        Dim Status As List(Of String) = Rows(Account, "SELECT Status FROM CashState ORDER BY PositionNumber")
        Assert.Equal(New String() {"2", "66"}, Status.ToArray())
        Assert.Equal(GDeclaration.ECashStateStatus.ECSSStop Or GDeclaration.ECashStateStatus.ecssvalid, CType(CShort(Status(1)), GDeclaration.ECashStateStatus))
    End Sub

    <Fact>
    Public Sub StopWithoutCashStateFailsAndHandsNothingOver()
        Assert.False(GSL.StopCashDesk(New GBDate(#1/15/2024#)))
        Assert.Empty(Rows(Account, "SELECT Status FROM CashState"))
    End Sub

    <Fact>
    Public Sub WritingAnOperationAgainUpdatesIt()
        Assert.True(Open())
        Dim O As GSOperation = Operation(GDeclaration.EOperation.EOpeTransaction, 1, 1, 0)
        O.Amount.Value = 12.5
        Assert.True(O.Update())
        Dim Found As New GSOperation
        Assert.True(GSL.FindSOperationTransaction(1, Found))
        Assert.Equal(12.5, Found.Amount.Value)
        Assert.Single(Rows(Sale, "SELECT InternalRef FROM SOperation"))
    End Sub

    <Fact>
    Public Sub TicketModeWalksOnlyTheSalesOfTheTransaction()
        Assert.True(Open())
        Operation(GDeclaration.EOperation.EOpeTransaction, 1, 1, 0)
        Operation(GDeclaration.EOperation.EOpeSale, 2, 1, 5)
        Operation(GDeclaration.EOperation.EOpePayment, 3, 1, 5)
        Operation(GDeclaration.EOperation.OTExtra, 4, 1, 2)
        Operation(GDeclaration.EOperation.EOpeSale, 5, 2, 9)
        Dim Found As New GSOperation
        Dim Refs As New List(Of Double)
        Dim More As Boolean = GSL.SCashState.FindFirstSOperationFromTransactionEx(1, GDeclaration.FindFirstSOperationFromTransactionModeEnum.Ticket, Found)
        Do While More
            Refs.Add(Found.InternalRef)
            More = GSL.FindNextSOperationFromTransaction(Found)
        Loop
        Assert.Equal(New Double() {2, 4}, Refs.ToArray())
        Dim Payments As New List(Of GSOperation)
        Assert.True(GSL.SCashState.FindAllPaymentOperationsFromTransaction(1, Payments))
        Assert.Equal(3.0, Payments.Single().InternalRef)
    End Sub

    <Fact>
    Public Sub MoreInfoIsFilteredByCodeAndTicket()
        Assert.True(Open())
        Dim O As GSOperation = Operation(GDeclaration.EOperation.EOpeSale, 1, 1, 5)
        For Each Info As String() In New String()() {New String() {"CTNUM", "1", "A"}, New String() {"CTNUM", "2", "B"}, New String() {"UPID", "1", "P"}}
            Dim M As New GSSaleMoreInfo
            M.Code.Value = Info(0)
            M.NumOrder = CInt(Info(1))
            M.Info.Value = Info(2)
            Assert.True(O.AddNewSSaleMoreInfo(M))
        Next
        Dim Found As List(Of GSSaleMoreInfo) = Nothing
        Assert.True(O.FindAllSSaleMoreInfos(Found, False, New GBString("CTNUM"), 0))
        Assert.Equal(New String() {"A", "B"}, Found.ConvertAll(Function(M) M.Info.Value).ToArray())
        Assert.True(O.FindAllSSaleMoreInfos(Found, False, Nothing, 1))
        Assert.Equal(2, Found.Count)
    End Sub

    <Fact>
    Public Sub LinkedTypesLeadToTheirMainType()
        Assert.Equal(GDeclaration.EOperation.EOpeSale, GSL.LinkToMainOperation(GDeclaration.EOperation.EOpeSaleLink))
        Assert.Equal(GDeclaration.EOperation.OTPrestation, GSL.LinkToMainOperation(GDeclaration.EOperation.OTExtra))
        Assert.Equal(GDeclaration.EOperation.EOpeSaleVoucher, GSL.LinkToMainOperation(GDeclaration.EOperation.EOpeSaleLinkVoucher))
        Assert.Equal(GDeclaration.EOperation.OTPrestationCancel, GSL.LinkToMainOperation(GDeclaration.EOperation.OTExtraCancel))
        Assert.Equal(GDeclaration.EOperation.EOpePayment, GSL.LinkToMainOperation(GDeclaration.EOperation.EOpePayment))
    End Sub

End Class
