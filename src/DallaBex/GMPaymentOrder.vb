' Reads and writes payment order rows in a set of work tables (current, encash, cancel, archive)
' that share one column list, and moves orders between them. GetFieldList and GetTableName build
' every statement, and InitWithResult fills a GPaymentOrder from the current row of a result set.
' Each write method takes a GCommit flag: when it is True the method opens and ends its own
' transaction, and when it is False it runs inside the caller's. Transfer uses False this way to
' insert, move linked PMI rows and delete as one unit. FindFirstPaymentOrder and
' FindNextPaymentOrder keep an open cursor in a class field, so they must be called in that order.
Option Strict Off
Option Explicit On

Imports GDeclaration
Imports GBasic

Public Class GMPaymentOrder

    ''' <summary>
    ''' Cursor shared by FindFirstPaymentOrder and FindNextPaymentOrder; it stays open between their
    ''' calls and is closed once no rows remain. Those methods have a local also named result, so
    ''' they reach this field through Me.result.
    ''' </summary>
    Private result As GBasic.GMDBResultSet

#Region" DB Update"

    ''' <summary>
    ''' Test if the database structure is ok. --> Table PaymentOrder, and the field ContractCustomer_Code
    ''' Then modifie the database accordingly if needed (should be, as the new description is too recent.)
    ''' </summary>
    ''' <returns>True if the db structure is already ok, or if it's successfully updated. False otherqise.</returns>
    Public Function IsDBUpToDate() As Boolean

        Dim RS As GMDBResultSet = Nothing
        Dim querry As String
        Dim result As Boolean, NbrRowAffected As Integer

        'check if the field exists. If the query fails, we know it needs to be updated.
        querry = "SELECT top 1 ContractCustomer_Code FROM CurrentPaymentOrder"
        ' Probe query: it succeeds only if ContractCustomer_Code already exists in
        ' CurrentPaymentOrder. The result set is not needed, only the success flag.
        result = GGCI.ExecuteQueryWithResult(querry, RS, NbrRowAffected)
        If Not RS Is Nothing Then RS.Close()

        If result Then
            'all structures are up to date
            IsDBUpToDate = True
        Else
            'update the structure of the table 
            'alter the paymnent order wt 
            Dim fi As Reflection.FieldInfo
            Dim WT As EPaymentOrderWorkTable
            ' Reflection over the enum yields its named constants as literal fields, plus the
            ' instance field that holds an enum's value. The IsLiteral test keeps only the
            ' constants, so each work table is altered once.
            For Each fi In GetType(EPaymentOrderWorkTable).GetFields
                If fi.IsLiteral Then
                    'each constant
                    WT = fi.GetValue(Nothing)
                    'alter the table
                    querry = "ALTER TABLE " & GetTableName(WT)
                    ' Both ContractCustomer columns are added in a single statement and are
                    ' nullable, so existing rows stay valid without a default value.
                    querry = querry & " ADD ContractCustomer_Code Char(5) NULL," & _
                        "ContractCustomer_CompanyCode Char(5) NULL"
                    result = GGCI.ExecuteQuery(querry)
                    ' The loop stops at the first failed ALTER. Tables altered before that point
                    ' keep their new columns.
                    If Not result Then
                        'stop here
                        IsDBUpToDate = False
                        Exit Function
                    End If
                End If
            Next fi
            ' Reached only when every ALTER succeeded.
            IsDBUpToDate = True
        End If
    End Function

#End Region

#Region " Find"

    Public Function FindPaymentFromRef(ByVal WorkTable As EPaymentOrderWorkTable, ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, ByRef PaymentOrder As GPaymentOrder) As Boolean
        Dim querry As String, result As Boolean
        Dim NbrRowAffected As Integer
        Dim RS As GMDBResultSet = Nothing

        ' The lookup is keyed on company plus external reference rather than on the order code.
        querry = "SELECT " & GetFieldList()
        querry = querry & " FROM " & GetTableName(WorkTable)
        querry = querry & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        querry = querry & " AND ExternalRef" & Ref.VBtoSQLEgal()

        result = GGCI.ExecuteQueryWithResult(querry, RS, NbrRowAffected)
        ' A match must be unique. No row, or more than one row, makes the method return False and
        ' leaves PaymentOrder unfilled.
        result = result And NbrRowAffected = 1
        If result Then
            ' InitWithResult does not set WorkTable, so the table searched is recorded separately.
            ' A later Update or Delete uses it to pick the table.
            InitWithResult(RS, PaymentOrder)
            '19-09: add worktable
            PaymentOrder.WorkTable = WorkTable
        End If

        If Not RS Is Nothing Then RS.Close()
        FindPaymentFromRef = result
    End Function

    Public Function FindPayment(ByVal WorkTable As EPaymentOrderWorkTable, ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef PaymentOrder As GPaymentOrder) As Boolean
        Dim querry As String, result As Boolean
        Dim NbrRowAffected As Integer
        Dim RS As GMDBResultSet = Nothing

        querry = "SELECT " & GetFieldList()
        querry = querry & " FROM " & GetTableName(WorkTable)
        querry = querry & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        querry = querry & " AND Code" & Code.VBtoSQLEgal()

        result = GGCI.ExecuteQueryWithResult(querry, RS, NbrRowAffected)
        ' Exactly one row must match the company and code. Any other count is reported as not
        ' found.
        result = result And NbrRowAffected = 1
        If result Then
            '03/11/2005: add worktable initialisation
            PaymentOrder.WorkTable = WorkTable
            InitWithResult(RS, PaymentOrder)
        End If
        If Not RS Is Nothing Then RS.Close()
        FindPayment = result
    End Function

#End Region

#Region " Private Init"

    ''' <summary>
    ''' Copies the columns of the result set's current row into PaymentOrder by column name, so the
    ''' column order in GetFieldList does not matter here. Null dates become the date type's null
    ''' state instead of failing on assignment. Amounts and InternalStatus are assigned directly.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef PaymentOrder As GPaymentOrder)
        PaymentOrder.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        PaymentOrder.Code.SQLToVB(result.rdoColumns("Code"))
        PaymentOrder.Client_Code.SQLToVB(result.rdoColumns("Client_Code"))
        ' Each nullable date column is tested with IsDBNull, because assigning a DBNull Value
        ' straight to the date would fail.
        If IsDBNull(result.rdoColumns("InsertDate").Value) Then
            PaymentOrder.InsertDate.SetDateTimeNull()
        Else
            PaymentOrder.InsertDate.Value = result.rdoColumns("InsertDate").Value
        End If
        PaymentOrder.PaymentTypeCode.SQLToVB(result.rdoColumns("PaymentTypeCode"))
        PaymentOrder.Payment_CompanyCode.SQLToVB(result.rdoColumns("Payment_CompanyCode"))
        PaymentOrder.MainCurrencyCode.SQLToVB(result.rdoColumns("MainCurrencyCode"))
        PaymentOrder.MainCurrency_CompanyCode.SQLToVB(result.rdoColumns("MainCurrency_CompanyCode"))
        PaymentOrder.Amount.Value = result.rdoColumns("Amount").Value
        PaymentOrder.Difference.Value = result.rdoColumns("Difference").Value
        PaymentOrder.CurrencyCode.SQLToVB(result.rdoColumns("CurrencyCode"))
        PaymentOrder.Currency_CompanyCode.SQLToVB(result.rdoColumns("Currency_CompanyCode"))
        PaymentOrder.CurrencyAmount.Value = result.rdoColumns("CurrencyAmount").Value
        If IsDBNull(result.rdoColumns("PaymentDate").Value) Then
            PaymentOrder.PaymentDate.SetDateTimeNull()
        Else
            PaymentOrder.PaymentDate.Value = result.rdoColumns("PaymentDate").Value
        End If
        If IsDBNull(result.rdoColumns("EndValidityDate").Value) Then
            PaymentOrder.EndValidityDate.SetDateTimeNull()
        Else
            PaymentOrder.EndValidityDate.Value = result.rdoColumns("EndValidityDate").Value
        End If
        If IsDBNull(result.rdoColumns("EncashDate").Value) Then
            PaymentOrder.EncashDate.SetDateTimeNull()
        Else
            PaymentOrder.EncashDate.Value = result.rdoColumns("EncashDate").Value
        End If
        If IsDBNull(result.rdoColumns("CancelDate").Value) Then
            PaymentOrder.CancelDate.SetDateTimeNull()
        Else
            PaymentOrder.CancelDate.Value = result.rdoColumns("CancelDate").Value
        End If
        PaymentOrder.CancelReason_ListCode.SQLToVB(result.rdoColumns("CancelReason_ListCode"))
        PaymentOrder.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef"))
        PaymentOrder.Comment.SQLToVB(result.rdoColumns("Comment"))
        PaymentOrder.InternalStatus = result.rdoColumns("InternalStatus").Value
        ' These two columns are the ones IsDBUpToDate adds. They pass the column's Value to
        ' SQLToVB, not the column itself.
        PaymentOrder.ContractCustomer_CompanyCode.SQLToVB(result.rdoColumns("ContractCustomer_CompanyCode").Value)
        PaymentOrder.ContractCustomer_Code.SQLToVB(result.rdoColumns("ContractCustomer_Code").Value)
    End Sub

#End Region

#Region " Private Fields"

    Private Function GetFieldList() As String
        ' The column list is used by every SELECT and by the INSERT. AddNewIntoWorkTable's VALUES
        ' list follows this exact order of 23 columns, so adding or moving a column means changing
        ' both places.
        GetFieldList = "CompanyCode,Code,Client_Code,InsertDate,PaymentTypeCode,Payment_CompanyCode,MainCurrencyCode"
        GetFieldList = GetFieldList & ",MainCurrency_CompanyCode,Amount,Difference,CurrencyCode,Currency_CompanyCode,CurrencyAmount"
        GetFieldList = GetFieldList & ",PaymentDate,EndValidityDate,EncashDate,CancelDate,CancelReason_ListCode,ExternalRef"
        GetFieldList = GetFieldList & ",Comment,InternalStatus,ContractCustomer_Code,ContractCustomer_CompanyCode"
    End Function

    ''' <summary>
    ''' Maps a work table to its physical table, for example EPOWTEncash gives "EncashPaymentOrder".
    ''' EPOWTCurrent, and any value not listed, falls through to "CurrentPaymentOrder".
    ''' </summary>
    Public Function GetTableName(ByVal WorkTable As EPaymentOrderWorkTable) As String
        Select Case WorkTable
            Case EPaymentOrderWorkTable.EPOWTCancel
                GetTableName = "CancelPaymentOrder"
            Case EPaymentOrderWorkTable.EPOWTEncash
                GetTableName = "EncashPaymentOrder"
            Case EPaymentOrderWorkTable.EPOWTArchive
                GetTableName = "ArchivePaymentOrder"
            Case Else
                GetTableName = "CurrentPaymentOrder"
        End Select
    End Function


#End Region

#Region " Add New"

    Public Function AddNew(ByRef PaymentOrder As GPaymentOrder, ByRef GCommit As Boolean) As Boolean
        ' Inserts into the table recorded on the order itself. Transfer calls AddNewIntoWorkTable
        ' directly so that it can target a different table.
        AddNew = AddNewIntoWorkTable(PaymentOrder.WorkTable, PaymentOrder, GCommit)
    End Function

#End Region

#Region" Private Add New Into WorkTable"

    ''' <summary>
    ''' Prepares the order for its target table (list code, status, dates), then inserts one row.
    ''' The GCommit flag works as in the other write methods. It changes InternalStatus and the
    ''' encash or cancel date on the passed order, and those values are part of the inserted row.
    ''' </summary>
    Private Function AddNewIntoWorkTable(ByVal WorkTable As EPaymentOrderWorkTable, ByVal PaymentOrder As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        Dim querry As String, result As Boolean

        result = True
        'zap the cancel /reject reason code if it's a space (You can't insert a empty string into nchar(2) field
        SetAllListCodes(PaymentOrder)
        'update the internal status
        PaymentOrder.InternalStatus = PaymentOrder.InternalStatus + WorkTable

        'specific to payment order
        Select Case WorkTable
            Case EPaymentOrderWorkTable.EPOWTEncash
                ' Entering the encash or cancel table stamps the corresponding date with the
                ' current time. The archive case keeps the dates as they are.
                PaymentOrder.EncashDate.Value = Now
            Case EPaymentOrderWorkTable.EPOWTCancel
                PaymentOrder.CancelDate.Value = Now
            Case EPaymentOrderWorkTable.EPOWTArchive

        End Select

        'insert the payment order 
        querry = "INSERT INTO " & GetTableName(WorkTable)
        querry = querry & "(" & GetFieldList
        querry = querry & ") VALUES (" & PaymentOrder.CompanyCode.VBtoSQL
        querry = querry & "," & PaymentOrder.Code.VBtoSQL
        querry = querry & "," & PaymentOrder.Client_Code.VBtoSQL
        ' InsertDate, EncashDate and CancelDate are written with their time, while PaymentDate and
        ' EndValidityDate are written as dates only. The SQL form depends on the connection's
        ' database type.
        querry = querry & "," & PaymentOrder.InsertDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & "," & PaymentOrder.PaymentTypeCode.VBtoSQL
        querry = querry & "," & PaymentOrder.Payment_CompanyCode.VBtoSQL
        querry = querry & "," & PaymentOrder.MainCurrencyCode.VBtoSQL
        querry = querry & "," & PaymentOrder.MainCurrency_CompanyCode.VBtoSQL
        querry = querry & "," & PaymentOrder.Amount.VBtoSQL
        querry = querry & "," & PaymentOrder.Difference.VBtoSQL
        querry = querry & "," & PaymentOrder.CurrencyCode.VBtoSQL
        querry = querry & "," & PaymentOrder.Currency_CompanyCode.VBtoSQL
        querry = querry & "," & PaymentOrder.CurrencyAmount.VBtoSQL
        querry = querry & "," & PaymentOrder.PaymentDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & "," & PaymentOrder.EndValidityDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & "," & PaymentOrder.EncashDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & "," & PaymentOrder.CancelDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & "," & PaymentOrder.CancelReason_ListCode.VBtoSQL
        querry = querry & "," & PaymentOrder.ExternalRef.VBtoSQL
        querry = querry & "," & PaymentOrder.Comment.VBtoSQL
        ' InternalStatus is numeric and is appended as is, without the VBtoSQL conversion used for
        ' the other fields.
        querry = querry & "," & PaymentOrder.InternalStatus
        querry = querry & "," & PaymentOrder.ContractCustomer_Code.VBtoSQL
        querry = querry & "," & PaymentOrder.ContractCustomer_CompanyCode.VBtoSQL

        querry = querry & ")"

        ' If BeginTransaction fails, the insert is skipped. EndTransaction still receives False in
        ' that case.
        If GCommit Then result = GGCI.BeginTransaction()
        If result Then result = GGCI.ExecuteQuery(querry)
        If GCommit Then GGCI.EndTransaction(result)
        AddNewIntoWorkTable = result
    End Function


#End Region

#Region" Update Payment Order"

    ''' <summary>
    ''' Rewrites every column except the key (CompanyCode, Code) in the table named by
    ''' PaymentOrder.WorkTable, so WorkTable must be set, as the Find methods do. Unlike
    ''' AddNewIntoWorkTable, it does not change InternalStatus or any date.
    ''' </summary>
    Public Function Update(ByVal PaymentOrder As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        'cahnge the current client 
        Dim querry As String, result As Boolean
        ' The GQuery instance is not used by the statement below.
        Dim GQuery As New GGQuery.GQuery

        result = True

        SetAllListCodes(PaymentOrder)

        querry = "UPDATE " & GetTableName(PaymentOrder.WorkTable)
        querry = querry & " SET Client_Code" & "=" & PaymentOrder.Client_Code.VBtoSQL
        querry = querry & ",PaymentTypeCode" & "=" & PaymentOrder.PaymentTypeCode.VBtoSQL
        querry = querry & ",Payment_CompanyCode" & "=" & PaymentOrder.Payment_CompanyCode.VBtoSQL
        querry = querry & ",MainCurrencyCode" & "=" & PaymentOrder.MainCurrencyCode.VBtoSQL
        querry = querry & ",MainCurrency_CompanyCode" & "=" & PaymentOrder.MainCurrency_CompanyCode.VBtoSQL
        querry = querry & ",Amount" & "=" & PaymentOrder.Amount.VBtoSQL
        querry = querry & ",Difference" & "=" & PaymentOrder.Difference.VBtoSQL
        querry = querry & ",CurrencyCode" & "=" & PaymentOrder.CurrencyCode.VBtoSQL
        querry = querry & ",Currency_CompanyCode" & "=" & PaymentOrder.Currency_CompanyCode.VBtoSQL
        querry = querry & ",CurrencyAmount" & "=" & PaymentOrder.CurrencyAmount.VBtoSQL
        querry = querry & ",PaymentDate" & "=" & PaymentOrder.PaymentDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & ",EndValidityDate" & "=" & PaymentOrder.EndValidityDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & ",EncashDate" & "=" & PaymentOrder.EncashDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & ",CancelDate" & "=" & PaymentOrder.CancelDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        querry = querry & ",CancelReason_ListCode" & "=" & PaymentOrder.CancelReason_ListCode.VBtoSQL
        querry = querry & ",ExternalRef" & "=" & PaymentOrder.ExternalRef.VBtoSQL
        querry = querry & ",Comment" & "=" & PaymentOrder.Comment.VBtoSQL
        querry = querry & ",InternalStatus" & "=" & PaymentOrder.InternalStatus
        querry = querry & ",ContractCustomer_Code" & "=" & PaymentOrder.ContractCustomer_Code.VBtoSQL
        querry = querry & ",ContractCustomer_CompanyCode" & "=" & PaymentOrder.ContractCustomer_CompanyCode.VBtoSQL

        ' The WHERE clause is built from the key fields, which are not in the SET list, so an
        ' order's company and code cannot be changed through Update.
        querry = querry & " WHERE CompanyCode" & PaymentOrder.CompanyCode.VBtoSQLEgal
        querry = querry & " AND Code" & PaymentOrder.Code.VBtoSQLEgal

        If GCommit Then result = GGCI.BeginTransaction()
        If result Then result = GGCI.ExecuteQuery(querry)
        If GCommit Then GGCI.EndTransaction(result)
        Update = result
    End Function

#End Region

#Region" Delete Payment Order"

    ''' <summary>
    ''' Deletes the linked PMI rows first, then the order itself, both chosen by company and order
    ''' code in the tables for PaymentOrder.WorkTable. Each step runs only if the one before it
    ''' succeeded.
    ''' </summary>
    Public Function Delete(ByVal PaymentOrder As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        Dim querry As String, result As Boolean
        'delete all the PMI linked with this Payment
        result = True
        If GCommit Then result = GGCI.BeginTransaction()
        ' The PMI table name comes from MSMIOrder and is keyed on Payment_Code, not Code.
        querry = "DELETE FROM " & MSMIOrder.GetPMITableName(PaymentOrder.WorkTable)
        querry = querry & " WHERE CompanyCode" & PaymentOrder.CompanyCode.VBtoSQLEgal
        querry = querry & " AND Payment_Code" & PaymentOrder.Code.VBtoSQLEgal
        ' Inside a transaction this ordering matters: if the PMI delete fails, the payment row is
        ' not deleted.
        If result Then result = GGCI.ExecuteQuery(querry)
        'delete this payment
        querry = "DELETE FROM " & GetTableName(PaymentOrder.WorkTable)
        querry = querry & " WHERE CompanyCode" & PaymentOrder.CompanyCode.VBtoSQLEgal
        querry = querry & " AND Code" & PaymentOrder.Code.VBtoSQLEgal
        If result Then result = GGCI.ExecuteQuery(querry)
        If GCommit Then GGCI.EndTransaction(result)
        Delete = result
    End Function

#End Region

#Region " Delete All From Client"

    ''' <summary>
    ''' Delete all payment order from the client in the old worktable in the database.
    ''' </summary>
    ''' <remarks>Please note that PMI Order will not be deleted.</remarks>
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EPaymentOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim querry As String, result As Boolean
        result = True
        'delete all the payment orders of the client
        querry = "DELETE FROM " & GetTableName(OldWorkTable)
        querry = querry & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        querry = querry & " AND Client_Code" & Client.Code.VBtoSQLEgal

        If GCommit Then result = GGCI.BeginTransaction()
        If result Then result = GGCI.ExecuteQuery(querry)
        If GCommit Then GGCI.EndTransaction(result)
        DeleteAllFromClient = result
    End Function

#End Region

#Region " Transfer"

    ''' <summary>
    ''' Moves one order into NewWorkTable. It inserts a copy there (which updates the status and
    ''' dates), moves its PMI rows, and then deletes the original. The insert and the delete pass
    ''' False so that they join this method's transaction. Delete still reads
    ''' PaymentOrder.WorkTable, which AddNewIntoWorkTable does not change, so it removes the row
    ''' from the source table.
    ''' </summary>
    Public Function Transfer(ByVal PaymentOrder As GPaymentOrder, ByVal NewWorkTable As EPaymentOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim result As Boolean
        result = True

        ' The insert comes before the delete, so at no point does the order exist in neither
        ' table. A failure part way is passed to EndTransaction as False.
        If GCommit Then result = GGCI.BeginTransaction()

        'Paymoent Order
        If result Then result = AddNewIntoWorkTable(NewWorkTable, PaymentOrder, False)

        'MSMI Payment
        If result Then result = MSMIOrder.TransferAllPMIFromPayment(PaymentOrder, NewWorkTable, GCommit)

        'Payment Order
        If result Then result = Delete(PaymentOrder, False)

        If GCommit Then GGCI.EndTransaction(result)

        Transfer = result

    End Function

#End Region

#Region" Get All From Client"

    ''' <summary>
    ''' Returns every order of the client in the given table, each tagged with that table. With
    ''' ArchiveDate, only orders with a payment date set and on or before that date are returned.
    ''' Returns Nothing when the query fails and an empty collection when no row matches.
    ''' </summary>
    Private Function GetPaymentsFromClient(ByVal Client As GClient, ByVal table As EPaymentOrderWorkTable, Optional ByVal ArchiveDate As GBasic.GBDate = Nothing) As GBasic.GGenericCollection(Of GPaymentOrder)
        Dim Payments As GBasic.GGenericCollection(Of GPaymentOrder) : Payments = Nothing
        ' A date set to null gives the SQL form that stored null payment dates use, so the first
        ' filter drops orders without a payment date.
        Dim DefaultDate As GBasic.GBDate : DefaultDate = New GBasic.GBDate
        Dim querry As String
        Dim result As Boolean
        Dim RS As GBasic.GMDBResultSet
        Dim nbr As Integer
        RS = Nothing

        'set to null
        DefaultDate.SetDateNull()

        querry = "SELECT " & GetFieldList
        querry = querry & " FROM " & GetTableName(table)
        querry = querry & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        querry = querry & " AND Client_Code" & Client.Code.VBtoSQLEgal
        If Not ArchiveDate Is Nothing Then
            querry = querry & " AND PaymentDate <> " & DefaultDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
            querry = querry & " AND PaymentDate <= " & ArchiveDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        End If

        result = GGCI.ExecuteQueryWithResult(querry, RS, nbr)

        If result Then
            'analyse result
            Payments = New GBasic.GGenericCollection(Of GPaymentOrder)
            ' Each row gets a new GPaymentOrder, so the collection never holds two references to
            ' one object.
            While Not RS.EOF
                Dim PaymentOrder As GPaymentOrder : PaymentOrder = New GPaymentOrder
                PaymentOrder.WorkTable = table
                InitWithResult(RS, PaymentOrder)
                Payments.Add(PaymentOrder)
                RS.MoveNext()
            End While
        End If

        If Not RS Is Nothing Then RS.Close()
        GetPaymentsFromClient = Payments
    End Function

#End Region

    ''' <summary>
    ''' Moves the client's qualifying orders from the source table to the destination table, one by
    ''' one through Transfer. After the first failure the remaining orders are skipped. A query
    ''' failure (Nothing) counts as failure, while a client with no qualifying orders returns True.
    ''' </summary>
    Public Function TransferAllFromClient(ByVal Client As GClient, ByVal ArchiveDate As GBasic.GBDate, ByVal PaymentSourceTable As EPaymentOrderWorkTable, ByVal PaymentDestinationTable As EPaymentOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim result As Boolean, Payments As GBasic.GGenericCollection(Of GPaymentOrder)
        Dim Payment As GPaymentOrder

        result = True

        If GCommit Then result = GGCI.BeginTransaction()

        Payments = GetPaymentsFromClient(Client, PaymentSourceTable, ArchiveDate)
        If Not Payments Is Nothing Then
            For Each Payment In Payments
                'chang the status according to the destination
                Payment.InternalStatus += PaymentDestinationTable
                If result Then result = Transfer(Payment, PaymentDestinationTable, GCommit)
            Next Payment
        Else
            result = False
        End If

        If GCommit Then GGCI.EndTransaction(result)

        TransferAllFromClient = result
    End Function

#Region " Utility "

    ''' <summary>
    ''' Get the total of the client's payments, encahsed or not
    ''' </summary>
    ''' <param name="Encashed">Encashed or not</param>
    ''' <returns>True if the total could be read</returns>
    Public Function GetPaymentTotal(ByVal Client As GClient, ByVal Encashed As Boolean, ByRef Amount As GBasic.GBDouble) As Boolean
        Dim querry As String, result As Boolean
        Dim table As System.Data.DataTable

        If Amount Is Nothing Then Amount = New GBasic.GBDouble

        Amount.Value = 0

        'build de querry dynamicly: totalling all non archived payments 
        querry = "SELECT SUM([Amount])"
        ' Table names here come from GGCI.GetPaymentTableName, not from this class's GetTableName.
        ' IIf is a function, so both names are computed before one is picked.
        querry = querry & " FROM " & IIf(Encashed, GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTEncash), GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTCurrent))
        querry = querry & " WHERE [Client_Code]" & Client.Code.VBtoSQLEgal
        querry = querry & " AND [CompanyCode]" & Client.CompanyCode.VBtoSQLEgal

        table = New System.Data.DataTable
        result = GGCI.ExecuteQueryWithResultNoNbr(querry, table)

        ' SUM over no rows gives one row holding NULL. The DBNull test keeps Amount at 0 in that
        ' case.
        If table.Rows.Count > 0 Then
            If Not TypeOf table.Rows(0).Item(0) Is System.DBNull Then
                Amount.Value = table.Rows(0).Item(0)
            End If
        End If

        GetPaymentTotal = result
    End Function


#End Region

#Region " Find First Payment Order"

    ''' <summary>
    ''' Opens a cursor on every order of the company in the given table and fills PaymentOrder from
    ''' the first row. The cursor stays open in the class field for FindNextPaymentOrder, and a
    ''' False return means there is nothing to iterate.
    ''' </summary>
    Public Function FindFirstPaymentOrder(ByVal CompanyCode As GBasic.GBString, ByVal WorkTable As EPaymentOrderWorkTable, ByRef PaymentOrder As GPaymentOrder) As Boolean

        Dim querry As String, result As Boolean
        Dim NbrRowAffected As Integer

        querry = "SELECT " & GetFieldList()
        querry = querry & " FROM " & GetTableName(WorkTable)
        querry = querry & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()

        result = GGCI.ExecuteQueryWithResult(querry, Me.result, NbrRowAffected)
        ' With no rows, the cursor is closed at once and the query's success is turned into False.
        If NbrRowAffected = 0 And Not Me.result Is Nothing Then
            Me.result.Close()
            result = False
        End If
        If result Then
            InitWithResult(Me.result, PaymentOrder)
            PaymentOrder.WorkTable = WorkTable
        End If
        FindFirstPaymentOrder = result
    End Function

    ''' <summary>
    ''' Only valid after FindFirstPaymentOrder returned True and before an earlier call returned
    ''' False, because it moves the shared cursor. When the end is reached it closes the cursor and
    ''' returns False, leaving PaymentOrder as it was.
    ''' </summary>
    Public Function FindNextPaymentOrder(ByRef PaymentOrder As GPaymentOrder) As Boolean
        Dim result As Boolean
        result = True
        Me.result.MoveNext()
        If Me.result.EOF Then
            result = False
            Me.result.Close()
        End If
        If result Then
            InitWithResult(Me.result, PaymentOrder)
        End If
        FindNextPaymentOrder = result
    End Function

#End Region

#Region " Private Set All Lis tCodes"

    ''' <summary>
    ''' Only the cancel reason code is processed, through SetListCode. Both Update and
    ''' AddNewIntoWorkTable call this before building their statements.
    ''' </summary>
    Private Sub SetAllListCodes(ByRef P As GPaymentOrder)
        Dim list As GBasic.GBString : list = P.CancelReason_ListCode
        SetListCode(list)
    End Sub

#End Region

End Class
