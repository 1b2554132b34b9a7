Option Explicit On
Option Strict On

''' <summary>
''' Money put into or taken out of the cash drawer: a payment in the cash payment type (the one
''' GData's configuration names) written into the cashier's cash
''' state of GSale as a transaction of its own, so that the cash of the shift counts it. Money
''' taken out and a shortage correction are written negative.
''' </summary>
Public Class GMoneyService
    Inherits MoneyService

    Private Enum LocalizationEnum As Integer
        ShiftIsNotOpen
        NoCashPaymentType
    End Enum

    Private Const _cLocalizationDomain As Integer = 10

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    Private Shared _myInstance As GMoneyService
    Public Shared ReadOnly Property MyInstance() As GMoneyService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GMoneyService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function AddMoneyMovement(login As LoginView, shift As ShiftView, moneyMovement As MoneyMovementView) As Torvozo.Services.ValidationView
        Dim current As ShiftView = GShiftService.MyInstance.GetCurrentShift(login)
        If current Is Nothing OrElse shift Is Nothing OrElse current.Id <> shift.Id Then
            Return New Torvozo.Services.ValidationView(False, FindMessage(LocalizationEnum.ShiftIsNotOpen))
        End If
        Dim cash As PaymentTypeView = GPaymentOperationService.MyInstance.GetPaymentTypeForCash(login, shift, Nothing, Nothing)
        If cash Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, FindMessage(LocalizationEnum.NoCashPaymentType))
        End If

        Dim amount As Double = CDbl(moneyMovement.Amount)
        If moneyMovement.Type = MoneyMovementTypeEnum.OutPayment OrElse moneyMovement.Type = MoneyMovementTypeEnum.ShortageCorrection Then
            amount = -amount
        End If
        Dim transactionCode As Integer = 1
        Dim last As GSale.GSOperation = Nothing
        If GGlobal.MyGSale.FindLastOperation(last) Then
            transactionCode = last.TransactionCode + 1
        End If
        Dim ope As GSale.GSOperation = GTransactionService.NewOperation(GSale.GDeclaration.EOperation.EOpePayment, transactionCode, GGlobal.MyGData.MainCurrency.Code.Value)
        ope.OperationDate.Value = moneyMovement.TransactionDate
        ope.PaymentTypeCode.Value = GBasic.GGBasic.GetCodeFromId(cash.Id).Value
        ope.CurrencyCode.Value = GBasic.GGBasic.GetCodeFromId(cash.CurrencyId).Value
        ope.TicketLabel.Value = cash.StringRepresentation
        ope.Amount.Value = amount
        ope.CurrencyAmount.Value = amount
        ope.Amountlabel.Value = GGlobal.MyGData.MainCurrency.FormatCurr(amount)
        ope.Label.Value = If(String.IsNullOrEmpty(moneyMovement.Comment), moneyMovement.Type.ToString(), moneyMovement.Comment)
        If Not ope.AddNew(True) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The movements of the shift, in the order they were made: the payments of its transactions
    ''' that are no sale (a sale ends with its transaction operation), money put in when positive
    ''' and taken out when negative, each shown with its label and the drawer's level after it.
    ''' </summary>
    Public Overrides Function GetMoneyMovements(login As LoginView, shift As ShiftView) As MoneyMovementView()
        Dim rs As GBasic.GMDBResultSet = Nothing
        If shift Is Nothing OrElse Not GGlobal.MyGSale.ExecuteQueryWithResult("SELECT TransactionCode, OperationDate, PaymentTypeCode, Amount, Label FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=?" &
                " AND TransactionCode NOT IN (SELECT TransactionCode FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=?) ORDER BY TransactionCode", rs, 0,
                shift.Id, CInt(GSale.GDeclaration.EOperation.EOpePayment), shift.Id, CInt(GSale.GDeclaration.EOperation.EOpeTransaction)) Then
            Return Nothing
        End If
        Dim movements As New List(Of MoneyMovementView)()
        Dim level As Double = 0
        Do While Not rs.EOF
            Dim amount As Double = CDbl(rs.rdoColumns("Amount").Value)
            level += amount
            Dim label As String = GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Label").Value)
            Dim movement As New MoneyMovementView(CStr(rs.rdoColumns("TransactionCode").Value), label & " " & GGlobal.MyGData.MainCurrency.FormatCurr(amount) & " = " & GGlobal.MyGData.MainCurrency.FormatCurr(level),
                GBasic.GGBasic.FormatId(GGCashDeskService.MyInstance.CashDesk.CompanyCode, GGCashDeskService.MyInstance.CashDesk.Code), login.UserId,
                CDate(rs.rdoColumns("OperationDate").Value), CDec(Math.Abs(amount)), If(amount < 0, MoneyMovementTypeEnum.OutPayment, MoneyMovementTypeEnum.InPayment))
            movement.Comment = label
            movement.MoneyMovementDetails = New MoneyMovementDetailView() {New MoneyMovementDetailView(GBasic.GGBasic.FormatId(login.CompanyId, GBasic.GBString.ConvertFromSQL(rs.rdoColumns("PaymentTypeCode").Value)), CDec(Math.Abs(amount)))}
            movements.Add(movement)
            rs.MoveNext()
        Loop
        rs.Close()
        Return movements.ToArray()
    End Function
End Class
