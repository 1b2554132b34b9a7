Option Explicit On
Option Strict On

''' <summary>
''' Shifts of the cash desk are GSale's cash states (SCashState) of the cashier at the machine's
''' cash desk; a shift's id is the cash state's internal reference.
''' </summary>
Public Class GShiftService
    Inherits ShiftService

    Private Shared _myInstance As GShiftService
    Public Shared ReadOnly Property MyInstance() As GShiftService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GShiftService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The services of GData (GServiceDef) that the shift's closings need in the cashier's profile:
    ''' closing the shift is the sale's (SSale), its roll reading the cash state report's.
    ''' </summary>
    Private Const _cCloseShiftService As String = "SSale"
    Private Const _cRollReadingService As String = "SSRCashState"

    Private Shared Function GetShiftView(state As GSale.GSCashState) As ShiftView
        Return New ShiftView(state.InternalRef.Value, state.UserCode.Value & " " & CStr(state.PositionNumber), CDate(state.CreationDate.Value), CDate(state.AccountingDate.Value), False, False)
    End Function

    ''' <summary>
    ''' The closing of the shift and its roll reading are rights of the cashier's profile, refused
    ''' with GData's message when the cashier is unknown or the profile lacks the service; the other
    ''' functions are left to the other services.
    ''' </summary>
    Public Overrides Function GetShiftRight(login As LoginView, shift As ShiftView, [function] As ShiftFunctionEnum) As Torvozo.Services.ValidationView
        Dim service As String
        Select Case [function]
            Case ShiftFunctionEnum.CloseShift
                service = _cCloseShiftService
            Case ShiftFunctionEnum.CloseShiftRollReading
                service = _cRollReadingService
            Case Else
                Return MyBase.GetShiftRight(login, shift, [function])
        End Select
        Dim cashier As GData.GCashier = GData.GDataProxy.GetCashier(If(login Is Nothing, Nothing, login.UserId))
        If cashier Is Nothing OrElse Not cashier.Allow(service) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The cash states are kept in GSale, which must answer.
    ''' </summary>
    Public Overrides Function ValidateCurrentShift(login As LoginView) As Torvozo.Services.ValidationView
        If Not GGlobal.MyGSale.TestConnection(True) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The open cash state of the cashier at this cash desk; Nothing when none is open.
    ''' </summary>
    Public Overrides Function GetCurrentShift(login As LoginView) As ShiftView
        Dim desk As GData.GCashDesk = GGCashDeskService.MyInstance.CashDesk
        If Not GGlobal.MyGSale.GetCurrentSCashState(GBasic.GGBasic.GetCompanyCodeFromId(login.UserId), GBasic.GGBasic.GetCodeFromId(login.UserId), desk.CashDeskModel_Code, desk.Code) Then
            Return Nothing
        End If
        Return GetShiftView(GGlobal.MyGSale.SCashState)
    End Function

    ''' <summary>
    ''' A new cash state, current, for the cashier at this cash desk.
    ''' </summary>
    Public Overrides Function CreateShift(login As LoginView) As ShiftView
        Dim desk As GData.GCashDesk = GGCashDeskService.MyInstance.CashDesk
        If Not GGlobal.MyGSale.CreateCurrentSCashState(GBasic.GGBasic.GetCompanyCodeFromId(login.UserId), GBasic.GGBasic.GetCodeFromId(login.UserId), desk.CashDeskModel_Code, desk.Code) Then
            Return Nothing
        End If
        Return GetShiftView(GGlobal.MyGSale.SCashState)
    End Function

    ''' <summary>
    ''' The shift opens when it is the cashier's current cash state.
    ''' </summary>
    Public Overrides Function OpenShift(login As LoginView, shift As ShiftView) As Torvozo.Services.ValidationView
        Dim current As ShiftView = GetCurrentShift(login)
        If current Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(current.Id = shift.Id)
    End Function

    ''' <summary>
    ''' The shift can be closed while it is the cashier's open cash state.
    ''' </summary>
    Public Overrides Function ValidateCloseShift(login As LoginView, shift As ShiftView) As Torvozo.Services.ValidationView
        Return OpenShift(login, shift)
    End Function

    ''' <summary>
    ''' The accounting date the shift will be closed on.
    ''' </summary>
    Public Overrides Function SetShiftAccountingDate(login As LoginView, shift As ShiftView, accountingDate As Date) As Torvozo.Services.ValidationView
        Dim validation As Torvozo.Services.ValidationView = OpenShift(login, shift)
        If Not validation.Value Then
            Return validation
        End If
        GGlobal.MyGSale.SCashState.AccountingDate.Value = accountingDate.Date
        If Not GGlobal.MyGSale.SCashState.Update() Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The takings of the open shift in the main currency, as GSale counts them (its payments).
    ''' </summary>
    Public Overrides Function GetShiftTurnoverInMainCurrency(login As LoginView, shift As ShiftView) As Decimal
        If Not OpenShift(login, shift).Value Then
            Return 0
        End If
        Dim turnover As Double
        Dim cashAmount As Double
        GGlobal.MyGSale.CalculateTurnOver(Nothing, Nothing, turnover, cashAmount)
        Return CDec(turnover)
    End Function

    ''' <summary>
    ''' The transactions written into the shift (each has its transaction operation).
    ''' </summary>
    Public Overrides Function GetFinishedTransactionCount(login As LoginView, shift As ShiftView) As Integer
        Dim rs As GBasic.GMDBResultSet = Nothing
        If shift Is Nothing OrElse Not GGlobal.MyGSale.ExecuteQueryWithResult("SELECT COUNT(*) AS Number FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=?", rs, 0, shift.Id, CInt(GSale.GDeclaration.EOperation.EOpeTransaction)) Then
            Return 0
        End If
        Dim count As Integer = CInt(rs.rdoColumns("Number").Value)
        rs.Close()
        Return count
    End Function

    ''' <summary>
    ''' The lines and payments of the shift, one row each, with the label of their transaction
    ''' ("code #@# label") for the grouping of the history window; the rows of a filter are marked
    ''' Filtered, and with no filter none is. Returns the number of transactions shown.
    ''' </summary>
    Public Overrides Function GetShiftHistory(login As LoginView, shift As ShiftView, filter As FilterView, attributes As Torvozo.Services.AttributeView(), objectTable As DataTable) As Integer
        If objectTable.Columns.Count = 0 Then
            For Each column As String In New String() {"Filtered:Int32", "Qty:Int16", "B2BCustomer:String", "TransactionIdentifier:String", "TransactionLabel:String", "TransactionCode:Int32", "InternalRef:Double",
                    "Identifier:String", "Status:Int16", "Quantity:Int16", "Type:Byte", "OperationData:String", "UnitPrice:Double", "Price:Double", "Amount:Double"}
                objectTable.Columns.Add(column.Split(":"c)(0), Type.GetType("System." & column.Split(":"c)(1)))
            Next
        End If
        Dim rs As GBasic.GMDBResultSet = Nothing
        If shift Is Nothing OrElse Not GGlobal.MyGSale.ExecuteQueryWithResult("SELECT o.InternalRef, o.TransactionCode, o.OperationType, o.Quantity, o.TicketPrice, o.Amount, o.Label, o.NumberOfPrinted, o.OperationDate, o.Amountlabel, t.Label AS TransactionLabel" &
                " FROM SOperation o LEFT JOIN SOperation t ON t.SCashState_InternalRef=o.SCashState_InternalRef AND t.TransactionCode=o.TransactionCode AND t.OperationType=?" &
                " WHERE o.SCashState_InternalRef=? AND o.OperationType<>? ORDER BY o.TransactionCode, o.InternalRef", rs, 0,
                CInt(GSale.GDeclaration.EOperation.EOpeTransaction), shift.Id, CInt(GSale.GDeclaration.EOperation.EOpeTransaction)) Then
            Return 0
        End If
        Dim transactions As New HashSet(Of Integer)()
        Do While Not rs.EOF
            Dim code As Integer = CInt(rs.rdoColumns("TransactionCode").Value)
            Dim quantity As Short = CShort(rs.rdoColumns("Quantity").Value)
            Dim row As DataRow = objectTable.NewRow()
            row("Filtered") = 0
            row("Qty") = quantity
            row("TransactionIdentifier") = GBasic.GGBasic.FormatId(shift.Id, code)
            row("TransactionLabel") = CStr(code) & " #@# " & TransactionLabel(rs, code)
            row("TransactionCode") = code
            row("InternalRef") = CDbl(rs.rdoColumns("InternalRef").Value)
            row("Identifier") = CStr(rs.rdoColumns("InternalRef").Value)
            row("Status") = CShort(rs.rdoColumns("NumberOfPrinted").Value)
            row("Quantity") = quantity
            row("Type") = CByte(rs.rdoColumns("OperationType").Value)
            row("OperationData") = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Label").Value)
            row("UnitPrice") = CDbl(rs.rdoColumns("TicketPrice").Value)
            row("Price") = CDbl(rs.rdoColumns("Amount").Value)
            row("Amount") = CDbl(rs.rdoColumns("Amount").Value)
            objectTable.Rows.Add(row)
            transactions.Add(code)
            rs.MoveNext()
        Loop
        rs.Close()
        Return transactions.Count
    End Function

    ''' <summary>
    ''' The label of a history row's transaction: a sale's is its transaction operation's; money put in or
    ''' taken out (a payment of its own, with no transaction operation) is labelled as a sale is, with
    ''' the movement's label in place of the tickets.
    ''' </summary>
    Private Shared Function TransactionLabel(rs As GBasic.GMDBResultSet, code As Integer) As String
        If Not IsDBNull(rs.rdoColumns("TransactionLabel").Value) Then
            Return GBasic.GBString.ConvertFromSQL(rs.rdoColumns("TransactionLabel").Value)
        End If
        Dim movement As New GSale.GSOperation()
        movement.TransactionCode = code
        movement.OperationDate.Value = CDate(rs.rdoColumns("OperationDate").Value)
        movement.Amountlabel.Value = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Amountlabel").Value)
        movement.MakeTransactionLabel(True, True, TicketsLabel:=New GBasic.GBString(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Label").Value)))
        Return movement.Label.Value
    End Function

    ''' <summary>
    ''' Stops the cash state on its accounting date: GSale hands it and its sales to the accounting
    ''' database of the company.
    ''' </summary>
    Public Overrides Function CloseShift(login As LoginView, shift As ShiftView, skipTransmission As Boolean) As Torvozo.Services.ValidationView
        Dim validation As Torvozo.Services.ValidationView = OpenShift(login, shift)
        If Not validation.Value Then
            Return validation
        End If
        If Not GGlobal.MyGSale.StopCashDesk(GGlobal.MyGSale.SCashState.AccountingDate) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        GGlobal.MyGSale.DisconnectSCashState()
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
