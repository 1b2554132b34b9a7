' Stores and reads client-side sale data through SQL statements built as text. It covers billing
' operations in ClientSaleOperation, the extra-information rows linked to them in
' ClientSaleMoreInfo, the catalogue of allowed extra-information codes in MoreInfoAutorised, and
' two one-way code translation tables, Flex2DTATranslation and DTA2FlexTranslation. Each statement
' goes through GGCI, which also owns the transaction and the shared error record that failing
' methods fill in. Write methods take a GCommit flag: when it is True the method opens and ends
' its own transaction, and when it is False it runs inside whatever transaction the caller already
' holds. Two reads work as cursors kept in fields, so each FindNext call must follow a FindFirst
' call on the same cursor that returned True.
Imports GBasic
Imports GSale
Imports GData

''' <summary>
''' Exposed to COM under this ProgId so COM clients can create it by name. Apart from the two cursor
''' fields below, an instance keeps no state, and every database call goes through GGCI.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMSaleClient_NET.GMSaleClient")>
Public Class GMSaleClient

    ''' <summary>
    ''' Open cursor shared by FindFirstLinkClientSaleMoreInfo, FindNextLinkClientSaleMoreInfo and
    ''' InitLinkMoreInfo. It is Nothing before the first walk, after a FindFirst call that found
    ''' nothing, and after FindNext reaches EOF.
    ''' </summary>
    Private LinkClientSaleMoreInfoResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' Open cursor shared by FindFirstMoreInfoAutorised, FindNextMoreInfoAutorised and
    ''' InitMoreInfoAutorised. FindNext closes it at EOF but keeps the reference, so after a False
    ''' result the next call must be a fresh FindFirst.
    ''' </summary>
    Private MoreInfoAutorisedResult As GBasic.GMDBResultSet

    ''' <summary>
    ''' Inserts one billing operation with every column of the row. The column list and the VALUES
    ''' list are matched by position, so a new column must be added at the same place in both. It
    ''' must also be added to FindClientSaleOperation, InitSaleOperation and
    ''' UpdateClientSaleOperation so the round trip stays complete.
    ''' </summary>
    Public Function AddNewClientSaleOperation(ByVal ClientSaleOperation As GClientSaleOperation, ByVal GCommit As Boolean) As Boolean

        'Ajoute une opération de facturation en base
        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = " INSERT INTO ClientSaleOperation (CompanyCode,CashState_InternalRef,InternalRef,AccountingDate,"
        CmdSQL = CmdSQL & "OperationDate,OperationType,TransactionCode,NumFirstTicket,StartValidityDate,EndValidityDate,"
        CmdSQL = CmdSQL & "Amount,RateTax,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketLabel,"
        CmdSQL = CmdSQL & "TicketQuantity,MainCurrencyCode,TicketPrice,NumControlTicket,PriceGroupCompanyCode,"
        CmdSQL = CmdSQL & "PriceGroupCode,ContractCustomerCompanyCode,ContractCustomerCode,Voucher,"
        CmdSQL = CmdSQL & "ClientCompanyCode,ClientCode,MSaleOperation_CompanyCode,"
        CmdSQL = CmdSQL & "MSaleOperation_CashStateRef,MSaleOperation_InternalRef,TaxAmount,"
        CmdSQL = CmdSQL & "OrderCompanyCode, OrderCode,Deposit)"

        ' GB-typed fields become SQL literals through VBtoSQL. Plain numeric fields such as
        ' InternalRef, OperationType and TicketQuantity are concatenated directly, so they use
        ' VB's own number-to-string conversion.
        CmdSQL = CmdSQL & " VALUES (" & ClientSaleOperation.CompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.CashState_InternalRef.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.InternalRef
        ' Date fields are formatted for GGCI.BaseType, so the literal follows the SQL dialect of
        ' the configured database rather than one fixed format.
        CmdSQL = CmdSQL & "," & ClientSaleOperation.AccountingDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & "," & ClientSaleOperation.OperationDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & "," & ClientSaleOperation.OperationType
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TransactionCode
        CmdSQL = CmdSQL & "," & ClientSaleOperation.NumFirstTicket
        CmdSQL = CmdSQL & "," & ClientSaleOperation.StartValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & "," & ClientSaleOperation.EndValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & "," & ClientSaleOperation.Amount.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.RateTax.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TicketCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TicketCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TicketMinUnit
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TicketUsage
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TicketLabel.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TicketQuantity
        CmdSQL = CmdSQL & "," & ClientSaleOperation.MainCurrencyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.TicketPrice.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.NumControlTicket
        CmdSQL = CmdSQL & "," & ClientSaleOperation.PriceGroupCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.PriceGroupCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.ContractCustomerCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.ContractCustomerCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.Voucher.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.ClientCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.ClientCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.MSaleOperation_CompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.MSaleOperation_CashStateRef.VBtoSQL
        ' Zero is the in-memory marker for "no linked master sale operation" and is stored as
        ' NULL. FindClientSaleOperation and InitSaleOperation turn NULL back into 0, so 0 survives
        ' the round trip, but an actual reference value of 0 can never be stored.
        If ClientSaleOperation.MSaleOperation_InternalRef = 0 Then
            CmdSQL = CmdSQL & ",NULL"
        Else
            CmdSQL = CmdSQL & "," & ClientSaleOperation.MSaleOperation_InternalRef
        End If
        ' A TaxAmount that DoubleIsNull reports as null is written as SQL NULL instead of a
        ' number. The read side's TaxAmount.SQLToVB is the counterpart of this.
        If ClientSaleOperation.TaxAmount.DoubleIsNull Then
            CmdSQL = CmdSQL & ",NULL"
        Else
            CmdSQL = CmdSQL & "," & ClientSaleOperation.TaxAmount.VBtoSQL
        End If
        CmdSQL = CmdSQL & "," & ClientSaleOperation.OrderCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.OrderCode.VBtoSQL
        ' Deposit takes the base type as well, so its literal form depends on the database
        ' dialect. FindClientSaleOperation reads it back with the same base type.
        CmdSQL = CmdSQL & "," & ClientSaleOperation.Deposit.VBtoSQL(GGCI.BaseType)

        CmdSQL = CmdSQL & ")"

        ' With GCommit the method owns the transaction. It opens one, runs the statement only if
        ' opening succeeded, and passes the outcome to EndTransaction. With GCommit False, a
        ' failure is only reported back, and the caller decides how its own transaction ends.
        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        ' Nothing is thrown on failure. The shared GGCI.Error is tagged with class, method and the
        ' row key so the caller can report it, and the Boolean result is the only signal.
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "AddNewClientSaleOperation"
            GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & ClientSaleOperation.InternalRef
        End If
        AddNewClientSaleOperation = RetourOK

    End Function

    ''' <summary>
    ''' Deletes the single operation identified by company code, cash-state reference and internal
    ''' reference. It does not touch ClientSaleMoreInfo rows; DeleteAllLinkClientSaleMoreInfo
    ''' removes those.
    ''' </summary>
    Public Function DeleteClientSaleOperation(ByVal ClientSaleOperation As GClientSaleOperation, ByVal GCommit As Boolean) As Boolean
        'Supprime une opération de facturation de la base
        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "DELETE FROM ClientSaleOperation "
        ' VBtoSQLEgal is appended straight after the column name, so it has to supply the
        ' comparison operator as well as the literal. InternalRef is a Double and gets an explicit
        ' "=" instead.
        CmdSQL = CmdSQL & " WHERE CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND CashState_InternalRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND InternalRef=" & ClientSaleOperation.InternalRef

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteClientSaleOperation"
            GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & ClientSaleOperation.InternalRef
        End If
        DeleteClientSaleOperation = RetourOK

    End Function

    ''' <summary>
    ''' Rewrites every non-key column of the operation whose key matches. CompanyCode,
    ''' CashState_InternalRef and InternalRef appear only in the WHERE clause, so this method cannot
    ''' change an operation's key. A 0 MSaleOperation_InternalRef or a null TaxAmount clears that
    ''' column, just as on insert.
    ''' </summary>
    Public Function UpdateClientSaleOperation(ByVal ClientSaleOperation As GClientSaleOperation, ByVal GCommit As Boolean) As Boolean
        'Modification  d'un GClientSaleOperation existant
        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = " UPDATE ClientSaleOperation"
        CmdSQL = CmdSQL & " SET AccountingDate = " & ClientSaleOperation.AccountingDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & ", OperationDate = " & ClientSaleOperation.OperationDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & ", OperationType = " & ClientSaleOperation.OperationType
        CmdSQL = CmdSQL & ", TransactionCode = " & ClientSaleOperation.TransactionCode
        CmdSQL = CmdSQL & ", NumFirstTicket = " & ClientSaleOperation.NumFirstTicket
        CmdSQL = CmdSQL & ", StartValidityDate = " & ClientSaleOperation.StartValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & ", EndValidityDate = " & ClientSaleOperation.EndValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        CmdSQL = CmdSQL & ", Amount = " & ClientSaleOperation.Amount.VBtoSQL
        CmdSQL = CmdSQL & ", RateTax = " & ClientSaleOperation.RateTax.VBtoSQL
        CmdSQL = CmdSQL & ", TicketCompanyCode = " & ClientSaleOperation.TicketCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", TicketCode = " & ClientSaleOperation.TicketCode.VBtoSQL
        CmdSQL = CmdSQL & ", TicketMinUnit = " & ClientSaleOperation.TicketMinUnit
        CmdSQL = CmdSQL & ", TicketUsage = " & ClientSaleOperation.TicketUsage
        CmdSQL = CmdSQL & ", TicketLabel = " & ClientSaleOperation.TicketLabel.VBtoSQL
        CmdSQL = CmdSQL & ", TicketQuantity = " & ClientSaleOperation.TicketQuantity
        CmdSQL = CmdSQL & ", MainCurrencyCode = " & ClientSaleOperation.MainCurrencyCode.VBtoSQL
        CmdSQL = CmdSQL & ", TicketPrice = " & ClientSaleOperation.TicketPrice.VBtoSQL
        CmdSQL = CmdSQL & ", NumControlTicket = " & ClientSaleOperation.NumControlTicket
        CmdSQL = CmdSQL & ", PriceGroupCompanyCode = " & ClientSaleOperation.PriceGroupCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", PriceGroupCode = " & ClientSaleOperation.PriceGroupCode.VBtoSQL
        CmdSQL = CmdSQL & ", ContractCustomerCompanyCode = " & ClientSaleOperation.ContractCustomerCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", ContractCustomerCode = " & ClientSaleOperation.ContractCustomerCode.VBtoSQL
        CmdSQL = CmdSQL & ", Voucher = " & ClientSaleOperation.Voucher.VBtoSQL
        CmdSQL = CmdSQL & ", ClientCompanyCode = " & ClientSaleOperation.ClientCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", ClientCode = " & ClientSaleOperation.ClientCode.VBtoSQL
        CmdSQL = CmdSQL & ", MSaleOperation_CompanyCode = " & ClientSaleOperation.MSaleOperation_CompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", MSaleOperation_CashStateRef = " & ClientSaleOperation.MSaleOperation_CashStateRef.VBtoSQL
        If ClientSaleOperation.MSaleOperation_InternalRef = 0 Then
            CmdSQL = CmdSQL & ", MSaleOperation_InternalRef = NULL"
        Else
            CmdSQL = CmdSQL & ", MSaleOperation_InternalRef = " & ClientSaleOperation.MSaleOperation_InternalRef
        End If
        If ClientSaleOperation.TaxAmount.DoubleIsNull Then
            CmdSQL = CmdSQL & ", TaxAmount = NULL"
        Else
            CmdSQL = CmdSQL & ", TaxAmount = " & ClientSaleOperation.TaxAmount.VBtoSQL
        End If
        CmdSQL = CmdSQL & ", OrderCompanyCode = " & ClientSaleOperation.OrderCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", OrderCode = " & ClientSaleOperation.OrderCode.VBtoSQL
        CmdSQL = CmdSQL & ", Deposit = " & ClientSaleOperation.Deposit.VBtoSQL(GGCI.BaseType)
        ' Key clause identical to DeleteClientSaleOperation. If no row has this key, the statement
        ' changes nothing.
        CmdSQL = CmdSQL & " WHERE CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND CashState_InternalRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND InternalRef=" & ClientSaleOperation.InternalRef

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "UpdateClientSaleOperation"
            GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & ClientSaleOperation.InternalRef
        End If
        UpdateClientSaleOperation = RetourOK

    End Function

    ''' <summary>
    ''' Loads one operation by key into the caller's object. It returns False both when the query
    ''' fails and when no row matches, and in either case the object is left as it was.
    ''' ExecuteQueryWithResultNoNbr gives no row count, so an empty result is detected through EOF.
    ''' </summary>
    Public Function FindClientSaleOperation(ByVal CompanyCode As GBasic.GBString, ByVal CashStateRef As GBasic.GBString, ByVal InternalRef As Double, ByRef ClientSaleOperation As GClientSaleOperation) As Boolean
        'Met dans SaleOperation les informations de l'opération de facturation dont on a passé
        'le companyCode, le cashStateRef et l'InternalRef
        'Retourne false si l'opération n'existe pas

        Dim RetourOK As Boolean
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim CmdSQL As String

        CmdSQL = " SELECT CompanyCode,CashState_InternalRef,InternalRef,AccountingDate,"
        CmdSQL = CmdSQL & "OperationDate,OperationType,TransactionCode,NumFirstTicket,StartValidityDate,EndValidityDate,"
        CmdSQL = CmdSQL & "Amount,RateTax,TicketCompanyCode,TicketCode,TicketMinUnit,TicketUsage,TicketLabel,"
        CmdSQL = CmdSQL & "TicketQuantity,MainCurrencyCode,TicketPrice,NumControlTicket,PriceGroupCompanyCode,"
        CmdSQL = CmdSQL & "PriceGroupCode,ContractCustomerCompanyCode,ContractCustomerCode,Voucher,"
        CmdSQL = CmdSQL & "ClientCompanyCode,ClientCode,MSaleOperation_CompanyCode,"
        CmdSQL = CmdSQL & "MSaleOperation_CashStateRef,MSaleOperation_InternalRef,TaxAmount,"
        CmdSQL = CmdSQL & "OrderCompanyCode, OrderCode,Deposit"
        CmdSQL = CmdSQL & " FROM ClientSaleOperation"
        CmdSQL = CmdSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND CashState_InternalRef" & CashStateRef.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND InternalRef=" & InternalRef

        If GGCI.ExecuteQueryWithResultNoNbr(CmdSQL, Result) Then
            ' No matching row: only the cursor is closed, and RetourOK keeps its default False, so
            ' the caller sees "not found".
            If Result.EOF Then
                Result.Close()
            Else
                ' This mapping repeats InitSaleOperation field for field. A column change must be
                ' made in both places as well as in the SELECT list above.
                With ClientSaleOperation
                    ' String-like GB fields load through SQLToVB, while dates and amounts take the
                    ' raw value through .Value. Plain numeric fields are assigned the raw column
                    ' value, which VB converts to the field's type.
                    .CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
                    .CashState_InternalRef.SQLToVB(Result.rdoColumns("CashState_InternalRef").Value)
                    .InternalRef = Result.rdoColumns("InternalRef").Value
                    .AccountingDate.Value = Result.rdoColumns("AccountingDate").Value
                    .OperationDate.Value = Result.rdoColumns("OperationDate").Value
                    .OperationType = Result.rdoColumns("OperationType").Value
                    .TransactionCode = Result.rdoColumns("TransactionCode").Value
                    .NumFirstTicket = Result.rdoColumns("NumFirstTicket").Value
                    .StartValidityDate.Value = Result.rdoColumns("StartValidityDate").Value
                    .EndValidityDate.Value = Result.rdoColumns("EndValidityDate").Value
                    .Amount.Value = Result.rdoColumns("Amount").Value
                    .RateTax.Value = Result.rdoColumns("RateTax").Value
                    .TicketCompanyCode.SQLToVB(Result.rdoColumns("TicketCompanyCode").Value)
                    .TicketCode.SQLToVB(Result.rdoColumns("TicketCode").Value)
                    .TicketMinUnit = Result.rdoColumns("TicketMinUnit").Value
                    .TicketUsage = Result.rdoColumns("TicketUsage").Value
                    .TicketLabel.SQLToVB(Result.rdoColumns("TicketLabel").Value)
                    .TicketQuantity = Result.rdoColumns("TicketQuantity").Value
                    .MainCurrencyCode.Value = Result.rdoColumns("MainCurrencyCode").Value
                    .TicketPrice.Value = Result.rdoColumns("TicketPrice").Value
                    .NumControlTicket = Result.rdoColumns("NumControlTicket").Value
                    .PriceGroupCompanyCode.SQLToVB(Result.rdoColumns("PriceGroupCompanyCode").Value)
                    .PriceGroupCode.SQLToVB(Result.rdoColumns("PriceGroupCode").Value)
                    .ContractCustomerCompanyCode.SQLToVB(Result.rdoColumns("ContractCustomerCompanyCode").Value)
                    .ContractCustomerCode.SQLToVB(Result.rdoColumns("ContractCustomerCode").Value)
                    .Voucher.SQLToVB(Result.rdoColumns("Voucher").Value)
                    .ClientCompanyCode.SQLToVB(Result.rdoColumns("ClientCompanyCode").Value)
                    .ClientCode.SQLToVB(Result.rdoColumns("ClientCode").Value)
                    .MSaleOperation_CompanyCode.SQLToVB(Result.rdoColumns("MSaleOperation_CompanyCode").Value)
                    .MSaleOperation_CashStateRef.SQLToVB(Result.rdoColumns("MSaleOperation_CashStateRef").Value)
                    ' The inverse of the NULL written for a 0 reference on insert and update. A
                    ' NULL column becomes 0 here, so the in-memory convention holds after a
                    ' reload.
                    If IsDBNull(Result.rdoColumns("MSaleOperation_InternalRef").Value) Then
                        .MSaleOperation_InternalRef = 0
                    Else
                        .MSaleOperation_InternalRef = Result.rdoColumns("MSaleOperation_InternalRef").Value
                    End If
                    .TaxAmount.SQLToVB(Result.rdoColumns("TaxAmount").Value)
                    .OrderCompanyCode.SQLToVB(Result.rdoColumns("OrderCompanyCode").Value)
                    .OrderCode.SQLToVB(Result.rdoColumns("OrderCode").Value)
                    ' Deposit is decoded with GGCI.BaseType, matching the dialect-dependent form
                    ' it was written in.
                    .Deposit.SQLToVB(Result.rdoColumns("Deposit").Value, GGCI.BaseType)
                End With
                If Not Result Is Nothing Then
                    Result.Close()
                End If
                RetourOK = True
            End If
        End If
        FindClientSaleOperation = RetourOK

    End Function

    ''' <summary>
    ''' Appends to the caller's list every operation whose ClientCompanyCode and ClientCode match.
    ''' Rows are ordered newest accounting date first and, within the same accounting date, newest
    ''' operation date first. The list must already exist and is not cleared. The result is the
    ''' query outcome: a client with no operations gives True with nothing appended.
    ''' </summary>
    Public Function GetReportSListSaleOperations(ByVal CompanyCode As GBasic.GBString, _
                                                ByVal Code As GBasic.GBString, _
                                                ByRef RSListSaleOperations As List(Of GClientSaleOperation)) As Boolean
        'Retourne la liste des facturations  à partir de la date la plus récente faites pour ce client

        Dim CmdSQL As String
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim NbRows As Integer
        Dim RetourOK As Boolean
        Dim currentOperation As New GClientSaleOperation

        RetourOK = False

        Try
            ' SELECT * is enough because InitSaleOperation reads columns by name. Column order
            ' does not matter, but every name it reads must exist in the table.
            CmdSQL = " SELECT * FROM ClientSaleOperation"
            CmdSQL = CmdSQL & " WHERE ClientCompanyCode" & CompanyCode.VBtoSQLEgal
            CmdSQL = CmdSQL & " AND ClientCode" & Code.VBtoSQLEgal
            CmdSQL = CmdSQL & " ORDER BY AccountingDate DESC, OperationDate DESC "

            RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, Result, NbRows)

            ' NbRows is checked so the loop is skipped when the query returned no rows; RetourOK
            ' still stays True in that case.
            If RetourOK And NbRows > 0 Then
                Do While Not Result.EOF

                    ' Each row fills the current object, and a new GClientSaleOperation is then
                    ' created. Without that, every list entry would be the same object holding the
                    ' last row's values.
                    InitSaleOperation(Result, currentOperation)
                    RSListSaleOperations.Add(currentOperation)
                    currentOperation = Nothing
                    currentOperation = New GClientSaleOperation
                    Result.MoveNext()

                Loop
            End If

        Finally
            ' The Finally block closes the cursor even when a row mapping throws, for example when
            ' a column value cannot be converted to its field's type.
            If Not Result Is Nothing Then
                Result.Close()
            End If
        End Try

        Return RetourOK

    End Function

    ''' <summary>
    ''' Copies the current row of the result set into the object by column name. It does not move
    ''' the cursor; the caller calls MoveNext. If the result set is Nothing, the object is left
    ''' untouched.
    ''' </summary>
    Private Sub InitSaleOperation(ByVal reportResult As GBasic.GMDBResultSet, ByRef ClientSaleOperation As GClientSaleOperation)

        With ClientSaleOperation
            If Not reportResult Is Nothing Then

                .CompanyCode.SQLToVB(reportResult.rdoColumns("CompanyCode").Value)
                .CashState_InternalRef.SQLToVB(reportResult.rdoColumns("CashState_InternalRef").Value)
                .InternalRef = reportResult.rdoColumns("InternalRef").Value
                .AccountingDate.Value = reportResult.rdoColumns("AccountingDate").Value
                .OperationDate.Value = reportResult.rdoColumns("OperationDate").Value
                .OperationType = reportResult.rdoColumns("OperationType").Value
                .TransactionCode = reportResult.rdoColumns("TransactionCode").Value
                .NumFirstTicket = reportResult.rdoColumns("NumFirstTicket").Value
                .StartValidityDate.Value = reportResult.rdoColumns("StartValidityDate").Value
                .EndValidityDate.Value = reportResult.rdoColumns("EndValidityDate").Value
                .Amount.Value = reportResult.rdoColumns("Amount").Value
                .RateTax.Value = reportResult.rdoColumns("RateTax").Value
                .TicketCompanyCode.SQLToVB(reportResult.rdoColumns("TicketCompanyCode").Value)
                .TicketCode.SQLToVB(reportResult.rdoColumns("TicketCode").Value)
                .TicketMinUnit = reportResult.rdoColumns("TicketMinUnit").Value
                .TicketUsage = reportResult.rdoColumns("TicketUsage").Value
                .TicketLabel.SQLToVB(reportResult.rdoColumns("TicketLabel").Value)
                .TicketQuantity = reportResult.rdoColumns("TicketQuantity").Value
                .MainCurrencyCode.Value = reportResult.rdoColumns("MainCurrencyCode").Value
                .TicketPrice.Value = reportResult.rdoColumns("TicketPrice").Value
                .NumControlTicket = reportResult.rdoColumns("NumControlTicket").Value
                .PriceGroupCompanyCode.SQLToVB(reportResult.rdoColumns("PriceGroupCompanyCode").Value)
                .PriceGroupCode.SQLToVB(reportResult.rdoColumns("PriceGroupCode").Value)
                .ContractCustomerCompanyCode.SQLToVB(reportResult.rdoColumns("ContractCustomerCompanyCode").Value)
                .ContractCustomerCode.SQLToVB(reportResult.rdoColumns("ContractCustomerCode").Value)
                .Voucher.SQLToVB(reportResult.rdoColumns("Voucher").Value)
                .ClientCompanyCode.SQLToVB(reportResult.rdoColumns("ClientCompanyCode").Value)
                .ClientCode.SQLToVB(reportResult.rdoColumns("ClientCode").Value)
                .MSaleOperation_CompanyCode.SQLToVB(reportResult.rdoColumns("MSaleOperation_CompanyCode").Value)
                .MSaleOperation_CashStateRef.SQLToVB(reportResult.rdoColumns("MSaleOperation_CashStateRef").Value)
                ' Same NULL-to-0 rule as FindClientSaleOperation, so operations loaded in a list
                ' and operations loaded one at a time agree.
                If IsDBNull(reportResult.rdoColumns("MSaleOperation_InternalRef").Value) Then
                    .MSaleOperation_InternalRef = 0
                Else
                    .MSaleOperation_InternalRef = reportResult.rdoColumns("MSaleOperation_InternalRef").Value
                End If
                .TaxAmount.SQLToVB(reportResult.rdoColumns("TaxAmount").Value)
                .OrderCompanyCode.SQLToVB(reportResult.rdoColumns("OrderCompanyCode").Value)
                .OrderCode.SQLToVB(reportResult.rdoColumns("OrderCode").Value)
                .Deposit.SQLToVB(reportResult.rdoColumns("Deposit").Value, GGCI.BaseType)

            End If
        End With

    End Sub

    ''' <summary>
    ''' Deletes all operations whose CompanyCode column equals the client's company code and whose
    ''' ClientCode equals the client's code. GetReportSListSaleOperations instead matches the
    ''' client's company against ClientCompanyCode. Link rows in ClientSaleMoreInfo are not removed
    ''' here.
    ''' </summary>
    Public Function DeleteAllClientSaleOperationOfClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        'Supprime toutes les opérations de facturation du client
        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "DELETE FROM ClientSaleOperation "
        CmdSQL = CmdSQL & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND ClientCode" & Client.Code.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteAllClientSaleOperationOfClient"
            ' This error record joins the two key parts with "-", whereas the operation-level
            ' methods use spaces.
            GGCI.Error.Info = Client.CompanyCode.Value & "-" & Client.Code.Value
        End If
        DeleteAllClientSaleOperationOfClient = RetourOK

    End Function

    ''' <summary>
    ''' Inserts one ClientSaleMoreInfo row attaching a MoreInfo code, its text and a quantity to an
    ''' operation. The first three columns copy the operation's key. The InternalRef argument is the
    ''' link row's own reference, distinct from ClientSaleOperation.InternalRef, and it is what
    ''' FindAllMorenfoNumBadge later sorts by.
    ''' </summary>
    Public Function LinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, _
                                        ByVal MoreInfoCompanyCode As GBasic.GBString, _
                                        ByVal MoreInfoCode As GBasic.GBString, _
                                        ByVal InternalRef As Double, _
                                        ByVal Info As GBasic.GBString, _
                                        ByVal Quantity As Short, _
                                        ByVal NumOrder As Short, _
                                        ByVal GCommit As Boolean) As Boolean
        'Ajoute une MoreInfo à une opération de facturation en base

        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = " INSERT INTO ClientSaleMoreInfo("
        CmdSQL = CmdSQL & "ClientSaleOperation_CompanyCode,ClientSaleOperation_CashStateRef,"
        CmdSQL = CmdSQL & "ClientSaleOperation_InternalRef,MoreInfoCompanyCode,MoreInfoCode,"
        CmdSQL = CmdSQL & "InternalRef,Info,Quantity,NumOrder)"

        ' The values line up by position with the nine columns listed above. Quantity and NumOrder
        ' are Shorts and are concatenated as plain numbers.
        CmdSQL = CmdSQL & " VALUES (" & ClientSaleOperation.CompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.CashState_InternalRef.VBtoSQL
        CmdSQL = CmdSQL & "," & ClientSaleOperation.InternalRef
        CmdSQL = CmdSQL & "," & MoreInfoCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & MoreInfoCode.VBtoSQL
        CmdSQL = CmdSQL & "," & InternalRef
        CmdSQL = CmdSQL & "," & Info.VBtoSQL
        CmdSQL = CmdSQL & "," & Quantity
        CmdSQL = CmdSQL & "," & NumOrder
        CmdSQL = CmdSQL & ")"

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "LinkClientSaleMoreInfo"
            GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & " " & ClientSaleOperation.InternalRef
        End If
        LinkClientSaleMoreInfo = RetourOK

    End Function

    ''' <summary>
    ''' Removes the links between one operation and one MoreInfo code. The WHERE clause does not
    ''' include the link's own InternalRef, so if several rows carry the same code for the
    ''' operation, all of them are deleted.
    ''' </summary>
    Public Function UnLinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        'Détache une moreinfo d'une opération de facturation en base
        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = " DELETE FROM ClientSaleMoreInfo "
        CmdSQL = CmdSQL & " WHERE ClientSaleOperation_CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND ClientSaleOperation_CashStateRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND ClientSaleOperation_InternalRef=" & ClientSaleOperation.InternalRef
        CmdSQL = CmdSQL & " AND MoreInfoCompanyCode" & MoreInfoCompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND MoreInfoCode" & MoreInfoCode.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "UnLinkClientSaleMoreInfo"
            GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & " " & ClientSaleOperation.InternalRef
        End If
        UnLinkClientSaleMoreInfo = RetourOK

    End Function

    ''' <summary>
    ''' Removes every ClientSaleMoreInfo row keyed to the operation, whatever its MoreInfo code. The
    ''' operation row itself stays in place.
    ''' </summary>
    Public Function DeleteAllLinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, ByVal GCommit As Boolean) As Boolean

        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = " DELETE FROM ClientSaleMoreInfo"
        CmdSQL = CmdSQL & " WHERE ClientSaleOperation_CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND ClientSaleOperation_CashStateRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND ClientSaleOperation_InternalRef=" & ClientSaleOperation.InternalRef

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteAllLinkClientSaleMoreInfo"
            GGCI.Error.Info = ClientSaleOperation.CompanyCode.Value & " " & ClientSaleOperation.CashState_InternalRef.Value & " " & ClientSaleOperation.InternalRef
        End If
        DeleteAllLinkClientSaleMoreInfo = RetourOK

    End Function

    ''' <summary>
    ''' Starts a cursor walk over the links of one operation and returns the first link's company
    ''' code, code, info and quantity through the ByRef arguments. It returns False when the query
    ''' yields no row or no result set, and the cursor is then Nothing, so
    ''' FindNextLinkClientSaleMoreInfo must not be called.
    ''' </summary>
    Public Function FindFirstLinkClientSaleMoreInfo(ByVal ClientSaleOperation As GClientSaleOperation, ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString, ByRef Quantity As Short) As Boolean


        Dim RetourOK As Boolean = True
        Dim NbRows As Integer
        Dim CmdSQL As String

        CmdSQL = " SELECT ClientSaleOperation_CompanyCode,ClientSaleOperation_CashStateRef,"
        CmdSQL = CmdSQL & "ClientSaleOperation_InternalRef,TransactionCode,OperationDate,"
        CmdSQL = CmdSQL & "OperationType,NumFirstTicket,MoreInfoCompanyCode,MoreInfoCode,Info,"
        CmdSQL = CmdSQL & "Quantity"
        CmdSQL = CmdSQL & " FROM ClientSaleMoreInfo "
        CmdSQL = CmdSQL & " WHERE ClientSaleOperation_CompanyCode" & ClientSaleOperation.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND ClientSaleOperation_CashStateRef" & ClientSaleOperation.CashState_InternalRef.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND ClientSaleOperation_InternalRef=" & ClientSaleOperation.InternalRef

        ' A walk left unfinished by an earlier call still holds an open result set. It is closed
        ' before the field is reused so that result set is not abandoned.
        If Not LinkClientSaleMoreInfoResult Is Nothing Then
            LinkClientSaleMoreInfoResult.Close()
        End If
        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, LinkClientSaleMoreInfoResult, NbRows)

        ' Both "no rows" and "no result set" end the walk here. The field is reset to Nothing so a
        ' later FindNext cannot read a stale cursor.
        If NbRows = 0 Or LinkClientSaleMoreInfoResult Is Nothing Then
            If Not LinkClientSaleMoreInfoResult Is Nothing Then
                LinkClientSaleMoreInfoResult.Close()
            End If
            LinkClientSaleMoreInfoResult = Nothing
            ' Plus de enregistrements.
            RetourOK = False
        Else
            ' The cursor now stands on the first row, and InitLinkMoreInfo reads the out-values
            ' from it.
            InitLinkMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
        End If
        FindFirstLinkClientSaleMoreInfo = RetourOK


    End Function

    ''' <summary>
    ''' Moves the shared cursor to the next link and returns it through the ByRef arguments. At EOF
    ''' it closes the cursor, sets the field to Nothing and returns False. For example, with two
    ''' links: FindFirst returns link one, FindNext returns link two, and a further FindNext returns
    ''' False and releases the cursor. Calling it again after that, or without a successful
    ''' FindFirst, dereferences Nothing.
    ''' </summary>
    Public Function FindNextLinkClientSaleMoreInfo(ByRef ClientSaleOperation As GClientSaleOperation, ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString, ByRef Quantity As Short) As Boolean

        Dim RetourOK As Boolean

        RetourOK = True
        LinkClientSaleMoreInfoResult.MoveNext()
        If LinkClientSaleMoreInfoResult.EOF Then
            LinkClientSaleMoreInfoResult.Close()
            LinkClientSaleMoreInfoResult = Nothing
            RetourOK = False
        End If
        If RetourOK Then
            InitLinkMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
        End If
        FindNextLinkClientSaleMoreInfo = RetourOK


    End Function

    ''' <summary>
    ''' Reads the four out-values from whichever row the shared cursor is on. Quantity takes the raw
    ''' column value, which VB narrows to Short.
    ''' </summary>
    Private Sub InitLinkMoreInfo(ByRef MoreInfoCompanyCode As GBasic.GBString, ByRef MoreInfoCode As GBasic.GBString, ByRef Info As GBasic.GBString, ByRef Quantity As Short)

        MoreInfoCompanyCode.SQLToVB(LinkClientSaleMoreInfoResult.rdoColumns("MoreInfoCompanyCode").Value)
        MoreInfoCode.SQLToVB(LinkClientSaleMoreInfoResult.rdoColumns("MoreInfoCode").Value)
        Info.SQLToVB(LinkClientSaleMoreInfoResult.rdoColumns("Info").Value)
        Quantity = LinkClientSaleMoreInfoResult.rdoColumns("Quantity").Value

    End Sub

#Region "Mapping MoreInfo"

    ''' <summary>
    ''' Ajoute une moreinfo autorisée dans MoreInfoAutorised 
    ''' </summary>
    ''' <param name="MoreInfoAutorised">Objet detenant l'info a inserer </param>
    ''' <returns>True si tout va bien, false si erreur</returns>
    ''' <history> 15/02/07 Creation</history>
    Public Function AddNewMoreInfoAutorised(ByVal MoreInfoAutorised As GMoreInfoAutorised, _
                                    ByVal GCommit As Boolean) As Boolean

        Dim CmdSQL As String
        Dim RetourOK As Boolean = True

        ' The row is written with four columns, and AddNewMoreInfoAutorised does not check for an
        ' existing CompanyCode and Code pair first.
        CmdSQL = "INSERT INTO MoreInfoAutorised(CompanyCode, Code, Label,InfoClient) "
        CmdSQL = CmdSQL & " VALUES (" & MoreInfoAutorised.CompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & MoreInfoAutorised.Code.VBtoSQL
        CmdSQL = CmdSQL & "," & MoreInfoAutorised.Label.VBtoSQL
        ' The InfoClient enum is stored as its integer value. InitMoreInfoAutorised,
        ' FindInfoClientCorrespondToMI and MapMoreInfoOnClient read it back as
        ' GDeclaration.EInfoClient, so the enum's numbering must stay stable.
        CmdSQL = CmdSQL & "," & CInt(MoreInfoAutorised.InfoClient)
        CmdSQL = CmdSQL & ")"

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "AddNewMoreInfoAutorised"
            GGCI.Error.Info = MoreInfoAutorised.CompanyCode.Value & " " & MoreInfoAutorised.Code.Value
        End If
        AddNewMoreInfoAutorised = RetourOK

    End Function

    ''' <summary>
    ''' Modifie une moreinfo autorisée dans MoreInfoAutorised 
    ''' </summary>
    ''' <param name="MoreInfoAutorised">Objet detenant l'info a modifier </param>
    ''' <returns>True si tout va bien, false si erreur</returns>
    ''' <history> 15/02/07 Creation</history>
    Public Function UpdateMoreInfoAutorised(ByVal MoreInfoAutorised As GMoreInfoAutorised, _
                                    ByVal GCommit As Boolean) As Boolean

        Dim CmdSQL As String
        Dim RetourOK As Boolean = True

        ' The SET clause writes CompanyCode and Code with the same values the WHERE clause
        ' matches, so the key is rewritten unchanged and only Label and InfoClient really change.
        ' Giving an entry a different code therefore takes a delete and an add.
        CmdSQL = "UPDATE MoreInfoAutorised SET CompanyCode=" & MoreInfoAutorised.CompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", Code=" & MoreInfoAutorised.Code.VBtoSQL
        CmdSQL = CmdSQL & ", Label=" & MoreInfoAutorised.Label.VBtoSQL
        CmdSQL = CmdSQL & ", InfoClient=" & CInt(MoreInfoAutorised.InfoClient)
        CmdSQL = CmdSQL & " WHERE CompanyCode" & MoreInfoAutorised.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND Code" & MoreInfoAutorised.Code.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "UpdateMoreInfoAutorised"
            GGCI.Error.Info = MoreInfoAutorised.CompanyCode.Value & " " & MoreInfoAutorised.Code.Value
        End If
        UpdateMoreInfoAutorised = RetourOK

    End Function

    ''' <summary>
    ''' Efface une moreinfo autorisée dans MoreInfoAutorised  
    ''' </summary>
    ''' <param name="MoreInfoAutorised">Objet detenant l'info a supprimer </param>
    ''' <returns>True si tout va bien, false si erreur</returns>
    ''' <history> 15/02/07 Creation</history>
    Public Function DeleteMoreInfoAutorised(ByVal MoreInfoAutorised As GMoreInfoAutorised, _
                                    ByVal GCommit As Boolean) As Boolean

        Dim CmdSQL As String
        Dim RetourOK As Boolean = True

        ' Matches on the full key, so it removes at most the one catalogue entry. Existing
        ' ClientSaleMoreInfo rows using that code are left alone.
        CmdSQL = "DELETE FROM MoreInfoAutorised "
        CmdSQL = CmdSQL & " WHERE CompanyCode" & MoreInfoAutorised.CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND Code" & MoreInfoAutorised.Code.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteMoreInfoAutorised"
            GGCI.Error.Info = MoreInfoAutorised.CompanyCode.Value & " " & MoreInfoAutorised.Code.Value
        End If
        DeleteMoreInfoAutorised = RetourOK

    End Function

    ''' <summary>
    ''' Efface toutes les moreinfo autorisées dans MoreInfoAutorised 
    ''' </summary>
    ''' <param name="CompanyCode">Code de la societe a supprimer </param>
    ''' <returns>True si tout va bien, false si erreur</returns>
    ''' <history> 15/02/07 Creation</history>
    Public Function DeleteAllMoreInfoAutorised(ByVal CompanyCode As GBasic.GBString, _
                                    ByVal GCommit As Boolean) As Boolean

        Dim CmdSQL As String
        Dim RetourOK As Boolean = True

        ' Clears the whole catalogue of one company in a single statement. Links already stored in
        ' ClientSaleMoreInfo are not touched.
        CmdSQL = "DELETE FROM MoreInfoAutorised"
        CmdSQL = CmdSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteAllMoreInfoAutorised"
            GGCI.Error.Info = CompanyCode.Value
        End If
        DeleteAllMoreInfoAutorised = RetourOK

    End Function

    ''' <summary>
    ''' Lit la premiere moreinfo autorisée de MoreInfoAutorised 
    ''' </summary>
    ''' <param name="CompanyCode">Code de la societe a lire (Si null, lit toutes les moreinfos)</param>
    ''' <returns>True si tout va bien, false si erreur</returns>
    ''' <history> 15/02/07 Creation</history>
    Public Function FindFirstMoreInfoAutorised(ByVal CompanyCode As GBasic.GBString, _
                                               ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean

        Dim RetourOK As Boolean
        Dim CmdSQL As String
        Dim NbRows As Integer

        CmdSQL = "SELECT CompanyCode,Code,Label,InfoClient FROM MoreInfoAutorised"

        'Pas de filtre si CompanyCode est vide
        If CompanyCode.Value <> "" Then
            CmdSQL = CmdSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        End If

        ' The cursor is stored in the shared field so FindNextMoreInfoAutorised continues from the
        ' row read here.
        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, MoreInfoAutorisedResult, NbRows)
        ' An empty result closes the cursor and turns the call into a failure even though the
        ' query itself succeeded.
        If NbRows = 0 Then
            ' Plus d'enregistrement
            If Not MoreInfoAutorisedResult Is Nothing Then
                MoreInfoAutorisedResult.Close()
            End If
            RetourOK = False
        End If
        If RetourOK Then
            ' The first row is copied out only when the query succeeded and returned rows. The
            ' cursor stays open for FindNext.
            InitMoreInfoAutorised(MoreInfoAutorisedResult, MoreInfoAutorised)
        End If
        ' Every False result, an empty catalogue included, fills GGCI.Error through Init with this
        ' class's ELabel entry. Callers cannot tell "nothing found" from a failed query by the
        ' error alone.
        If Not (RetourOK) Then
            GGCI.Error.Init(MMessage, _
                            21, _
                            ELabel.EFindFirstMoreInfoAutorised, _
                            GBasic.GDeclaration.EErrorLevel.ELError, _
                            "GMSaleClient", _
                            "FindFirstMoreInfoAutorised")
        End If

        FindFirstMoreInfoAutorised = RetourOK

    End Function

    ''' <summary>
    ''' Lit une prochaine moreinfo autorisée de MoreInfoAutorised (appel a faire après un find first)
    ''' </summary>
    ''' <param name="MoreInfoAutorised">Contient l'information a trouver</param>
    ''' <returns>True si tout va bien, false si erreur</returns>
    ''' <history> 15/02/07 Creation</history>
    Public Function FindNextMoreInfoAutorised(ByRef MoreInfoAutorised As GMoreInfoAutorised) As Boolean

        Dim RetourOK As Boolean

        RetourOK = True
        ' The precondition is a prior FindFirstMoreInfoAutorised that returned True and a cursor
        ' that has not yet hit EOF. Otherwise MoveNext runs on a closed or missing cursor.
        MoreInfoAutorisedResult.MoveNext()
        ' At EOF the cursor is closed, but the field keeps its reference. A new walk must
        ' therefore start with FindFirst.
        If MoreInfoAutorisedResult.EOF Then
            RetourOK = False
            MoreInfoAutorisedResult.Close()
        End If
        If RetourOK Then
            InitMoreInfoAutorised(MoreInfoAutorisedResult, MoreInfoAutorised)
        End If
        FindNextMoreInfoAutorised = RetourOK

    End Function

    ''' <summary>
    ''' Initialise un objet MoreInfoAutorised, à partir d'un enregistrement.
    ''' </summary>
    ''' <param name="myResult">Résultat SQL.</param>
    ''' <param name="MoreInfoAutorised">objet MoreInfoAutorised (paramètre de sortie).</param>
    ''' <history> 15/02/07 Creation</history>
    Private Sub InitMoreInfoAutorised(ByVal myResult As GBasic.GMDBResultSet, _
                                    ByRef MoreInfoAutorised As GMoreInfoAutorised)

        ' Reads only the current row; the cursor is moved by FindFirst and FindNext. InfoClient is
        ' converted from the stored integer back to the enum on assignment.
        With MoreInfoAutorised

            .CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode").Value)
            .Code.SQLToVB(myResult.rdoColumns("Code").Value)
            .Label.SQLToVB(myResult.rdoColumns("Label").Value)
            .InfoClient = myResult.rdoColumns("InfoClient").Value


        End With

    End Sub

    ''' <summary>
    ''' Verifie l'info client à sauvegarder d'une Moreinfo autorisée dans MoreInfoAutorised 
    ''' </summary>
    ''' <param name="CompanyCode">Code de la societe à verifier</param>
    ''' <param name="MoreInfoCode">Code du Moreinfo à verifier</param>
    ''' <param name="InfoClient">info client (sortie)</param>
    ''' <returns>True si tout va bien, false si erreur</returns>
    ''' <history> 07/03/07 Creation</history>
    Public Function FindInfoClientCorrespondToMI(ByVal CompanyCode As GBasic.GBString, _
                                       ByVal MoreInfoCode As GBasic.GBString, _
                                       ByRef InfoClient As GDeclaration.EInfoClient) As Boolean

        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim RetourOK As Boolean = False
        Dim NbRows As Integer
        Dim CmdSQL As String

        ' Looks up how one MoreInfo code maps onto client data. The return value is the query
        ' outcome, not whether the code exists. An unknown code gives True with InfoClient set to
        ' EICNone, and a failed query gives False with EICNone. If several rows matched, the first
        ' row's value would be used.
        CmdSQL = "SELECT InfoClient FROM MoreInfoAutorised"
        CmdSQL = CmdSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND Code" & MoreInfoCode.VBtoSQLEgal

        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, _
                                               Result, _
                                               NbRows)

        ' AndAlso keeps the column read away from a result that failed or is empty.
        If RetourOK AndAlso NbRows > 0 Then
            InfoClient = Result.rdoColumns("InfoClient").Value
        End If
        If RetourOK = False Or NbRows = 0 Then
            InfoClient = GDeclaration.EInfoClient.EICNone
        End If


        ' The result is closed in every case, including an empty one, before returning.
        If Not Result Is Nothing Then
            Result.Close()
        End If
        Return RetourOK

    End Function

#End Region

    ''' <summary>
    ''' Adds to the caller's collection the badge numbers found in the 'CTNUM' links of one client's
    ''' operations, leaving out numbers already recorded in BadgeHisto. The collection is appended
    ''' to, not cleared. If no such number exists, the method returns False and fills GGCI.Error
    ''' even though the query ran.
    ''' </summary>
    Public Function FindAllMorenfoNumBadge(ByVal CompanyCode As GBasic.GBString, _
                                           ByVal ClientCode As GBasic.GBString, _
                                           ByRef NumBadges As Collection) As Boolean
        'Retourne la liste des MoreInfo Numéro de badge
        'attention ceci se base sur notre analyse actuelle : le libellé est pris après le second "_"

        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim RetourOK As Boolean
        Dim NbRows As Integer
        Dim CmdSQL As String
        Dim currentLabel As New GBasic.GBString
        Dim LLabel As String

        RetourOK = True

        ' LLabel holds SQL expression text, not a value. It is built for GGCI.BaseType's dialect
        ' and cuts MI.Info just after its first underscore, then cuts that remainder just after
        ' its next underscore. For Info "AB_CD_1234": the first "_" is at 3, so the remainder from
        ' 4 is "CD_1234"; its "_" is at 3, so the label from 4 is "1234". The "+1" strings move
        ' each start past the underscore.
        LLabel = UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGCI.BaseType, _
                      UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGCI.BaseType, _
                           "MI.Info", _
                           UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGCI.BaseType, "MI.Info", "_") & "+1", _
                           UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGCI.BaseType, "MI.Info")), _
                      UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGCI.BaseType, _
                             UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGCI.BaseType, "MI.Info", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGCI.BaseType, "MI.Info", "_") & "+1", _
                                  UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGCI.BaseType, "MI.Info")), "_") & "+1", _
                      UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GMid(GGCI.BaseType, "MI.Info", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GInStr(GGCI.BaseType, "MI.Info", "_") & "+1", _
                                  UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GLen(GGCI.BaseType, "MI.Info"))))
        ' The same expression is used twice, projected here as LLabel and compared with H.NumBadge
        ' below, so a change to the extraction must keep both uses identical.
        CmdSQL = "SELECT " & LLabel & " AS LLabel"


        ' The three equality conditions below join each sale operation to its link rows on the
        ' operation's three-part key.
        CmdSQL = CmdSQL & " FROM ClientSaleOperation AS S, ClientSaleMoreInfo AS MI"
        CmdSQL = CmdSQL & " WHERE S.CompanyCode" & CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND S.CompanyCode=MI.ClientSaleOperation_CompanyCode"
        CmdSQL = CmdSQL & " AND S.CashState_InternalRef=MI.ClientSaleOperation_CashStateRef"
        CmdSQL = CmdSQL & " AND S.InternalRef=MI.ClientSaleOperation_InternalRef"
        ' The NOT EXISTS subquery drops any extracted label that already appears as NumBadge in
        ' BadgeHisto for the same company. Only numbers with no badge history come back.
        CmdSQL = CmdSQL & " AND NOT EXISTS (SELECT H.NumBadge FROM BadgeHisto AS H"
        CmdSQL = CmdSQL & " WHERE H.CompanyCode" & CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND " & LLabel & "=H.NumBadge)"
        ' Only links with MoreInfoCode 'CTNUM' are considered. Results follow the links' own
        ' InternalRef order, which reflects the order the links were numbered in
        ' LinkClientSaleMoreInfo.
        CmdSQL = CmdSQL & " AND MI.MoreInfoCode='CTNUM'"
        CmdSQL = CmdSQL & " AND S.ClientCode" & ClientCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " ORDER BY MI.InternalRef"

        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, Result, NbRows)
        If RetourOK Then

            Do While Not Result.EOF
                ' A new GBString is created after each Add, so each collection entry is a separate
                ' object and not one object overwritten by the last row.
                currentLabel.SQLToVB(Result.rdoColumns("LLabel").Value)
                NumBadges.Add(currentLabel)
                currentLabel = Nothing
                currentLabel = New GBasic.GBString
                Result.MoveNext()
            Loop


        End If

        ' An empty result is reported as an error like a failed query, so callers receive False
        ' for a client with no unused badge numbers.
        If RetourOK = False Or NbRows = 0 Then
            RetourOK = False
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMSaleClient, ELabel.EFindAllMorenfoNumBadge, GBasic.GDeclaration.EErrorLevel.ELError, "GMSaleClient", "FindAllMorenfoNumBadge")
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If

        Return RetourOK

    End Function

    ' Permet de renvoyer la bonne valeure pour sauvegarder une colonne dans la table cart
    ' Peut aller prendre les autres informations dans MoreInfoAutorised et InfoClient pour le mapping
    Public Function SaveInfoClient(ByVal CompanyCode As GBasic.GBString, _
                         ByVal MICode As GBasic.GBString) As String

        ' Delegates to MapMoreInfoOnClient with GGCI.Client, so the value depends on whichever
        ' client GGCI holds at the time of the call.
        SaveInfoClient = MapMoreInfoOnClient(CompanyCode, MICode, GGCI.Client)

    End Function


    ''' <summary>
    ''' Looks up which client field a MoreInfo code maps to in MoreInfoAutorised and returns that
    ''' field of the given client as text. Exactly one catalogue row must match. No row, several
    ''' rows or a failed query all give "". An InfoClient value with no Case below also gives "".
    ''' </summary>
    Public Function MapMoreInfoOnClient(ByVal MICompanyCode As GBasic.GBString, _
                                        ByVal MICode As GBasic.GBString, _
                                        ByVal Client As GClient) As String

        Dim InfoClient As GDeclaration.EInfoClient

        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim returnOK As Boolean
        Dim nbRows As Integer
        Dim cmdSQL As String
        MapMoreInfoOnClient = ""

        cmdSQL = "SELECT InfoClient FROM MoreInfoAutorised"
        cmdSQL = cmdSQL & " WHERE CompanyCode" & MICompanyCode.VBtoSQLEgal
        cmdSQL = cmdSQL & " AND Code" & MICode.VBtoSQLEgal

        returnOK = GGCI.ExecuteQueryWithResult(cmdSQL, Result, nbRows)

        ' Exactly one row is required, which is stricter than FindInfoClientCorrespondToMI, where
        ' any row count above zero is accepted.
        If returnOK And nbRows = 1 Then
            InfoClient = Result.rdoColumns("InfoClient").Value

            Select Case InfoClient
                Case GDeclaration.EInfoClient.EICNone
                    MapMoreInfoOnClient = ""
                Case GDeclaration.EInfoClient.EICCode
                    MapMoreInfoOnClient = Client.Code.Value
                Case GDeclaration.EInfoClient.EICName
                    MapMoreInfoOnClient = Client.Name.Value
                Case GDeclaration.EInfoClient.EICSurname
                    MapMoreInfoOnClient = Client.SurName.Value
                Case GDeclaration.EInfoClient.EICBirthdayDate
                    ' BirthDate.Value is converted to String by VB when it is assigned to the
                    ' function result.
                    MapMoreInfoOnClient = Client.BirthDate.Value
                Case GDeclaration.EInfoClient.EICNationality
                    MapMoreInfoOnClient = Client.Nationality_ListCode.Value
                    ' A nationality list code of "*" is returned as an empty string rather than as
                    ' "*". The country branch applies the same rule.
                    If MapMoreInfoOnClient = "*" Then
                        MapMoreInfoOnClient = String.Empty
                    End If
                Case GDeclaration.EInfoClient.EICSex
                    MapMoreInfoOnClient = Client.Sex.Value
                Case GDeclaration.EInfoClient.EICAddress1
                    MapMoreInfoOnClient = Client.Address1.Value
                Case GDeclaration.EInfoClient.EICAddress2
                    MapMoreInfoOnClient = Client.Address2.Value
                Case GDeclaration.EInfoClient.EICAddress3
                    MapMoreInfoOnClient = Client.Address3.Value
                Case GDeclaration.EInfoClient.EICAddress4
                    MapMoreInfoOnClient = Client.Address4.Value
                Case GDeclaration.EInfoClient.EICPostCode
                    MapMoreInfoOnClient = Client.PostCode.Value
                Case GDeclaration.EInfoClient.EICTown
                    MapMoreInfoOnClient = Client.Town.Value
                Case GDeclaration.EInfoClient.EICCountry
                    MapMoreInfoOnClient = Client.Country_ListCode.Value
                    If MapMoreInfoOnClient = "*" Then
                        MapMoreInfoOnClient = String.Empty
                    End If
                Case GDeclaration.EInfoClient.EICPhoto
                    ' For a photo mapping the literal text "Client" is returned, not client data.
                    MapMoreInfoOnClient = "Client"
                Case GDeclaration.EInfoClient.EICCardNumber
                    ' Without a current badge history entry the result stays "".
                    If Client.CurrentBadgeHisto IsNot Nothing Then
                        MapMoreInfoOnClient = Client.CurrentBadgeHisto.NumBadge.Value
                    End If
                Case GDeclaration.EInfoClient.EICValidCardNumber
                    'Renvoi un badge valide s'il en a un favori sinon, c'est le premier crée qui est retourné
                    Dim numBadge As New GBasic.GBString
                    ' MClient.FindValidFavouriteCardFromClient fills numBadge. If it returns
                    ' False, the result stays "".
                    If MClient.FindValidFavouriteCardFromClient(Client.CompanyCode, Client.Code, numBadge) Then
                        MapMoreInfoOnClient = numBadge.Value
                    End If
                Case GDeclaration.EInfoClient.EICMail
                    MapMoreInfoOnClient = Client.Mail.Value
            End Select

        End If

        ' Forces "" for a failed query or any row count other than one, whatever was assigned
        ' above.
        If Not returnOK Or Not (nbRows = 1) Then
            MapMoreInfoOnClient = ""
        End If

        If Not Result Is Nothing Then
            Result.Close()
        End If
    End Function


#Region "FlexTranslater"


    ''' <summary>
    ''' Inserts one Flex-to-DTA translation keyed by FCompanyCode, FListCode and FCode, with
    ''' DListType and DCode as its target. This table is independent of DTA2FlexTranslation, so
    ''' adding one direction does not add the reverse one. Being Friend, it is callable only from
    ''' inside this assembly.
    ''' </summary>
    Friend Function AddNewFlex2DTATranslation(ByVal DTATranslation As GDTATranslater, ByVal GCommit As Boolean) As Boolean
        'Ajoute une translation

        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "INSERT INTO Flex2DTATranslation(FCompanyCode, FListCode, FCode, DListType, DCode) "
        CmdSQL = CmdSQL & " VALUES (" & DTATranslation.FCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & DTATranslation.FListCode.VBtoSQL
        CmdSQL = CmdSQL & "," & DTATranslation.FCode.VBtoSQL
        CmdSQL = CmdSQL & "," & DTATranslation.DListType.VBtoSQL
        CmdSQL = CmdSQL & "," & DTATranslation.DCode.VBtoSQL
        CmdSQL = CmdSQL & ")"

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "AddNewFlex2DTATranslation"
            GGCI.Error.Info = DTATranslation.FCompanyCode.Value & " " & DTATranslation.FListCode.Value & " " & DTATranslation.FCode.Value
        End If
        AddNewFlex2DTATranslation = RetourOK

    End Function

    ''' <summary>
    ''' Changes the DTA side of the translation found by its three F key fields; the key itself
    ''' cannot be changed here.
    ''' </summary>
    Friend Function UpdateFlex2DTATranslation(ByVal DTATranslation As GDTATranslater, ByVal GCommit As Boolean) As Boolean
        'Modification d'une Translation existante
        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "UPDATE Flex2DTATranslation SET DListType=" & DTATranslation.DListType.VBtoSQL
        CmdSQL = CmdSQL & ", DCode=" & DTATranslation.DCode.VBtoSQL
        CmdSQL = CmdSQL & " WHERE FCompanyCode" & DTATranslation.FCompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND FListCode" & DTATranslation.FListCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND FCode" & DTATranslation.FCode.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "UpdateFlex2DTATranslation"
            GGCI.Error.Info = DTATranslation.FCompanyCode.Value & " " & DTATranslation.FListCode.Value & " " & DTATranslation.FCode.Value
        End If
        UpdateFlex2DTATranslation = RetourOK

    End Function

    ''' <summary>
    ''' Deletes the one translation matching the full F key.
    ''' </summary>
    Friend Function DeleteFlex2DTATranslation(ByVal DTATranslation As GDTATranslater, ByVal GCommit As Boolean) As Boolean
        'Supprime une Translation

        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "DELETE FROM Flex2DTATranslation "
        CmdSQL = CmdSQL & " WHERE FCompanyCode" & DTATranslation.FCompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND FListCode" & DTATranslation.FListCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND FCode" & DTATranslation.FCode.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteFlex2DTATranslation"
            GGCI.Error.Info = DTATranslation.FCompanyCode.Value & " " & DTATranslation.FListCode.Value & " " & DTATranslation.FCode.Value
        End If
        DeleteFlex2DTATranslation = RetourOK

    End Function

    ''' <summary>
    ''' Deletes every Flex-to-DTA translation of one company, across all its list codes.
    ''' </summary>
    Friend Function DeleteAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, _
                                           ByVal GCommit As Boolean) As Boolean
        'Supprime toutes les Translations de la CompanyCode passee en parametre


        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "DELETE FROM Flex2DTATranslation"
        CmdSQL = CmdSQL & " WHERE FCompanyCode" & CompanyCode.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteAllFlex2DTATranslation"
            GGCI.Error.Info = CompanyCode.Value
        End If
        DeleteAllFlex2DTATranslation = RetourOK

    End Function

    ''' <summary>
    ''' Loads one translation by its full F key into the caller's object. Exactly one row is
    ''' required, so zero rows, several rows or a failed query all return False and leave the object
    ''' untouched.
    ''' </summary>
    Friend Function FindFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, _
                                ByVal ListCode As GBasic.GBString, _
                                ByVal Code As GBasic.GBString, _
                                ByRef DTATranslation As GDTATranslater) As Boolean
        'Retourne la Translation dont on a passé le CompanyCode , listcode et Code 
        'Retourne false si la translation n'existe pas

        Dim RetourOK As Boolean
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim NbRows As Integer
        Dim CmdSQL As String

        CmdSQL = "SELECT FCompanyCode, FListCode, FCode, DListType, DCode FROM Flex2DTATranslation"
        CmdSQL = CmdSQL & " WHERE FCompanyCode" & CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND FListCode" & ListCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND FCode" & Code.VBtoSQLEgal
        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, Result, NbRows)
        If RetourOK And NbRows = 1 Then
            InitFlex2DTATranslation(Result, DTATranslation)
            FindFlex2DTATranslation = True
        Else
            FindFlex2DTATranslation = False
        End If
        If Not Result Is Nothing Then
            Result.Close()
        End If

    End Function

    ''' <summary>
    ''' On success this replaces the caller's collection reference with a new collection filled with
    ''' every translation for the company and list code, so any earlier contents are dropped. An
    ''' empty result gives True and an empty collection. On failure the caller's collection is left
    ''' as it was.
    ''' </summary>
    Friend Function FindAllFlex2DTATranslation(ByVal CompanyCode As GBasic.GBString, _
                                ByVal ListCode As GBasic.GBString, _
                                ByRef DTATranslations As GBasic.GGenericCollection(Of GDTATranslater)) As Boolean
        'Retourne la liste des Translations validé
        Dim currentDTATranslation As GDTATranslater
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim RetourOK As Boolean
        Dim NbRows As Integer
        Dim CmdSQL As String

        CmdSQL = "SELECT FCompanyCode, FListCode, FCode, DListType, DCode FROM Flex2DTATranslation"
        CmdSQL = CmdSQL & " WHERE FCompanyCode" & CompanyCode.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND FListCode" & ListCode.VBtoSQLEgal
        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, Result, NbRows)
        If RetourOK Then
            DTATranslations = New GBasic.GGenericCollection(Of GDTATranslater)
            Do While Not Result.EOF
                ' A new GDTATranslater is created for each row, so each entry is a separate
                ' object.
                currentDTATranslation = New GDTATranslater
                InitFlex2DTATranslation(Result, currentDTATranslation)
                DTATranslations.Add(currentDTATranslation)
                Result.MoveNext()
            Loop
            FindAllFlex2DTATranslation = True
        Else
            FindAllFlex2DTATranslation = False
        End If
        If Not Result Is Nothing Then
            Result.Close()
        End If


    End Function

    ''' <summary>
    ''' Copies the current row into the translation by column name. The cursor is advanced by the
    ''' caller.
    ''' </summary>
    Private Sub InitFlex2DTATranslation(ByVal res As GBasic.GMDBResultSet, _
                                  ByRef DTATranslation As GDTATranslater)


        DTATranslation.FCompanyCode.SQLToVB(res.rdoColumns("FCompanyCode").Value)
        DTATranslation.FListCode.SQLToVB(res.rdoColumns("FListCode").Value)
        DTATranslation.FCode.SQLToVB(res.rdoColumns("FCode").Value)
        DTATranslation.DListType.SQLToVB(res.rdoColumns("DListType").Value)
        DTATranslation.DCode.SQLToVB(res.rdoColumns("DCode").Value)

    End Sub

    ''' <summary>
    ''' Inserts one DTA-to-Flex translation keyed by DListType and DCode, pointing at an F company,
    ''' list and code. This table is independent of Flex2DTATranslation.
    ''' </summary>
    Friend Function AddNewDTA2FlexTranslation(ByVal FlexTranslation As GFlexTranslater, ByVal GCommit As Boolean) As Boolean

        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "INSERT INTO DTA2FlexTranslation(DListType, DCode, FCompanyCode, FListCode, FCode) "
        CmdSQL = CmdSQL & " VALUES (" & FlexTranslation.DListType.VBtoSQL
        CmdSQL = CmdSQL & "," & FlexTranslation.DCode.VBtoSQL
        CmdSQL = CmdSQL & "," & FlexTranslation.FCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & "," & FlexTranslation.FListCode.VBtoSQL
        CmdSQL = CmdSQL & "," & FlexTranslation.FCode.VBtoSQL
        CmdSQL = CmdSQL & ")"

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "AddNewDTA2FlexTranslation"
            GGCI.Error.Info = FlexTranslation.DListType.Value & " " & FlexTranslation.DCode.Value
        End If
        AddNewDTA2FlexTranslation = RetourOK


    End Function

    ''' <summary>
    ''' Rewrites the F side of the translation found by its DListType and DCode key; the key is not
    ''' updated.
    ''' </summary>
    Friend Function UpdateDTA2FlexTranslation(ByVal FlexTranslation As GFlexTranslater, ByVal GCommit As Boolean) As Boolean
        'Modification d'une Translation existante

        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "UPDATE DTA2FlexTranslation SET FCompanyCode=" & FlexTranslation.FCompanyCode.VBtoSQL
        CmdSQL = CmdSQL & ", FListCode=" & FlexTranslation.FListCode.VBtoSQL
        CmdSQL = CmdSQL & ", FCode=" & FlexTranslation.FCode.VBtoSQL
        CmdSQL = CmdSQL & " WHERE DListType" & FlexTranslation.DListType.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND DCode" & FlexTranslation.DCode.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "UpdateDTA2FlexTranslation"
            GGCI.Error.Info = FlexTranslation.DListType.Value & " " & FlexTranslation.DCode.Value
        End If
        UpdateDTA2FlexTranslation = RetourOK

    End Function

    ''' <summary>
    ''' Deletes the one translation matching the DListType and DCode key.
    ''' </summary>
    Friend Function DeleteDTA2FlexTranslation(ByVal FlexTranslation As GFlexTranslater, ByVal GCommit As Boolean) As Boolean

        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "DELETE FROM DTA2FlexTranslation"
        CmdSQL = CmdSQL & " WHERE DListType" & FlexTranslation.DListType.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND DCode" & FlexTranslation.DCode.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteFlex2DTATranslation"
            GGCI.Error.Info = FlexTranslation.DListType.Value & " " & FlexTranslation.DCode.Value
        End If
        DeleteDTA2FlexTranslation = RetourOK

    End Function

    ''' <summary>
    ''' Deletes every DTA-to-Flex translation of one list type, whatever its code.
    ''' </summary>
    Friend Function DeleteAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, _
                                           ByVal GCommit As Boolean) As Boolean
        'Supprime toutes les Translations du ListType passe en parametre


        Dim CmdSQL As String
        Dim RetourOK As Boolean

        RetourOK = True

        CmdSQL = "DELETE FROM DTA2FlexTranslation"
        CmdSQL = CmdSQL & " WHERE DListType" & ListType.VBtoSQLEgal

        If GCommit Then
            RetourOK = GGCI.BeginTransaction
        End If
        If RetourOK Then
            RetourOK = GGCI.ExecuteQuery(CmdSQL)
        End If
        If GCommit Then
            GGCI.EndTransaction(RetourOK)
        End If
        If RetourOK = False Then
            GGCI.Error.Class = "GMSaleClient"
            GGCI.Error.Method = "DeleteAllDTA2FlexTranslation"
            GGCI.Error.Info = ListType.Value
        End If
        DeleteAllDTA2FlexTranslation = RetourOK

    End Function

    ''' <summary>
    ''' Loads one translation by list type and code. As in FindFlex2DTATranslation, anything other
    ''' than exactly one row returns False and leaves the object untouched.
    ''' </summary>
    Friend Function FindDTA2FlexTranslation(ByVal ListType As GBasic.GBString, _
                                ByVal Code As GBasic.GBString, _
                                ByRef FlexTranslation As GFlexTranslater) As Boolean
        'Retourne la Translation dont on a passé le ListType et le Code 
        'Retourne false si la translation n'existe pas

        Dim RetourOK As Boolean
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim NbRows As Integer
        Dim CmdSQL As String

        CmdSQL = "SELECT DListType, DCode, FCompanyCode, FListCode, FCode FROM DTA2FlexTranslation"
        CmdSQL = CmdSQL & " WHERE DListType" & ListType.VBtoSQLEgal
        CmdSQL = CmdSQL & " AND DCode" & Code.VBtoSQLEgal
        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, Result, NbRows)
        If RetourOK And NbRows = 1 Then
            InitDTA2FlexTranslation(Result, FlexTranslation)
            FindDTA2FlexTranslation = True
        Else
            FindDTA2FlexTranslation = False
        End If
        If Not Result Is Nothing Then
            Result.Close()
        End If

    End Function

    ''' <summary>
    ''' On success the caller's collection is replaced by a new one holding every translation of the
    ''' list type; an empty result gives True and an empty collection. On failure the existing
    ''' collection is kept.
    ''' </summary>
    Friend Function FindAllDTA2FlexTranslation(ByVal ListType As GBasic.GBString, _
                                ByRef FlexTranslations As GBasic.GGenericCollection(Of GFlexTranslater)) As Boolean
        'Retourne la liste des Translations validé
        Dim currentFlexTranslation As GFlexTranslater
        Dim Result As GBasic.GMDBResultSet = Nothing
        Dim RetourOK As Boolean
        Dim NbRows As Integer
        Dim CmdSQL As String

        CmdSQL = "SELECT DListType, DCode, FCompanyCode, FListCode, FCode FROM DTA2FlexTranslation"
        CmdSQL = CmdSQL & " WHERE DListType" & ListType.VBtoSQLEgal
        RetourOK = GGCI.ExecuteQueryWithResult(CmdSQL, Result, NbRows)
        If RetourOK Then
            FlexTranslations = New GBasic.GGenericCollection(Of GFlexTranslater)
            Do While Not Result.EOF
                currentFlexTranslation = New GFlexTranslater
                InitDTA2FlexTranslation(Result, currentFlexTranslation)
                FlexTranslations.Add(currentFlexTranslation)
                Result.MoveNext()
            Loop
            FindAllDTA2FlexTranslation = True
        Else
            FindAllDTA2FlexTranslation = False
        End If
        If Not Result Is Nothing Then
            Result.Close()
        End If


    End Function

    ''' <summary>
    ''' Copies the current row into a GFlexTranslater by column name, in the same key-first order as
    ''' the table's SELECT lists.
    ''' </summary>
    Private Sub InitDTA2FlexTranslation(ByVal res As GBasic.GMDBResultSet, _
                                  ByRef FlexTranslation As GFlexTranslater)


        FlexTranslation.DListType.SQLToVB(res.rdoColumns("DListType").Value)
        FlexTranslation.DCode.SQLToVB(res.rdoColumns("DCode").Value)
        FlexTranslation.FCompanyCode.SQLToVB(res.rdoColumns("FCompanyCode").Value)
        FlexTranslation.FListCode.SQLToVB(res.rdoColumns("FListCode").Value)
        FlexTranslation.FCode.SQLToVB(res.rdoColumns("FCode").Value)

    End Sub


#End Region

#Region "Enumerations internes"

    ''' <summary>
    ''' Label identifiers passed to GGCI.Error.Init by FindFirstMoreInfoAutorised and
    ''' FindAllMorenfoNumBadge to tell their errors apart. The enum is private, so its values have
    ''' meaning only together with this class's error domain.
    ''' </summary>
    Private Enum ELabel
        EFindFirstMoreInfoAutorised = 0
        EFindAllMorenfoNumBadge = 1

    End Enum

#End Region

End Class
