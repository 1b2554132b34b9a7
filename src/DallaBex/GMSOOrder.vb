''' <summary>
''' Reads and writes rows of one order detail record kept in four work tables (current, cancel,
''' edit, archive), picking the table per call through GetTableName and building every statement as
''' SQL text from GetFieldList before handing it to GGCI. FindFromExternalRef,
''' FindFirstSOOrderFromOrder and FindFirstSOOrder store their open result set in the shared field
''' result, and FindNextSOOrderFromOrder and FindNextSOOrder advance that same set. So a find-first
''' call must come before the matching find-next calls, and two scans cannot run at once on one
''' instance. Each row is copied into a caller-supplied GSOOrder by InitWithResult. Write methods
''' take GCommit: when True they open and end their own transaction, and composite operations pass
''' False to the calls inside them so that all the steps share one transaction.
''' </summary>
Public Class GMSOOrder

    ''' <summary>
    ''' Cursor shared by the find-first and find-next methods. It stays open after a successful
    ''' find-first and is closed only when a find-first returns no rows or a find-next reaches EOF.
    ''' FindSOOrderFromOrder, CountSOOrderFromOrder and CalculateTotalAmountFromOrder declare a
    ''' local of the same name, so they leave an open scan alone.
    ''' </summary>
    Dim result As GBasic.GMDBResultSet

    Public Function FindFromExternalRef(ByVal CompanyCode As GBasic.GBString, ByVal ExternalRef As GBasic.GBString, ByVal WorkTable As GDeclaration.EOrderWorkTable, ByRef SOOrder As GSOOrder) As Boolean
        Dim sqlstring As String
        Dim nbr As Integer
        Dim GReturn As Boolean

        ' The literal text stops at the column name, so the comparison operator and the quoted
        ' value both come from VBtoSQLEgal.
        sqlstring = "SELECT " + GetFieldList()
        ' The enum is concatenated as its underlying integer and returned as a constant column
        ' named WorkTable. InitWithResult casts that column back, so the loaded object records
        ' which table it came from.
        sqlstring = sqlstring + "," & WorkTable & " as WorkTable"
        sqlstring = sqlstring + " FROM " + GetTableName(WorkTable)
        sqlstring = sqlstring + " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring + " AND ExternalRef" & ExternalRef.VBtoSQLEgal()

        ' On success with rows, the first row is loaded and result stays open in the shared field.
        ' No rows closes it and returns False, the same value as a failed query, so callers cannot
        ' tell the two apart.
        GReturn = GGCI.ExecuteQueryWithResult(sqlstring, result, nbr)
        If GReturn Then
            If nbr <> 0 Then
                InitWithResult(result, SOOrder)
            Else
                result.Close()
                GReturn = False
            End If
        End If

        FindFromExternalRef = GReturn
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty list when the first lookup fails. A new GSOOrder is
    ''' created after each Add because InitWithResult fills the object it is given in place; reusing
    ''' one instance would make every list entry the same object holding the last row.
    ''' </summary>
    Friend Function GetAllSOOrderFromOrder(ByVal order As GOrder) As List(Of GSOOrder)
        Dim SOOrder As New GSOOrder
        If FindFirstSOOrderFromOrder(order, SOOrder) Then
            Dim list As New List(Of GSOOrder)
            list.Add(SOOrder)
            SOOrder = New GSOOrder
            While FindNextSOOrderFromOrder(SOOrder)
                list.Add(SOOrder)
                SOOrder = New GSOOrder
            End While
            Return list
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same pattern as FindFromExternalRef, but it selects every row of one order. The ORDER BY
    ''' InsertNum makes this call and the following FindNextSOOrderFromOrder calls return rows in
    ''' InsertNum order.
    ''' </summary>
    Public Function FindFirstSOOrderFromOrder(ByVal Order As GOrder, ByRef SOOrder As GSOOrder) As Boolean
        Dim sqlstring As String
        Dim nbr As Integer
        Dim GReturn As Boolean

        sqlstring = "SELECT " + GetFieldList()
        sqlstring = sqlstring + "," & Order.WorkTable & " as WorkTable"
        sqlstring = sqlstring + " FROM " + GetTableName(Order.WorkTable)
        sqlstring = sqlstring + " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring + " AND Order_Code" & Order.Code.VBtoSQLEgal()
        sqlstring = sqlstring + " ORDER BY InsertNum"

        GReturn = GGCI.ExecuteQueryWithResult(sqlstring, result, nbr)
        If GReturn Then
            If nbr <> 0 Then
                InitWithResult(result, SOOrder)
            Else
                result.Close()
                GReturn = False
            End If
        End If

        FindFirstSOOrderFromOrder = GReturn
    End Function

    ''' <summary>
    ''' Precondition: a find-first call on this instance has left result open. The rows returned are
    ''' whichever query that call ran.
    ''' </summary>
    Public Function FindNextSOOrderFromOrder(ByRef SOOrder As GSOOrder) As Boolean
        FindNextSOOrderFromOrder = FindNextSOOrderInResult(result, SOOrder)
    End Function

    ''' <summary>
    ''' The parameter shadows the field. MoveNext runs before the row is read because the find-first
    ''' call already consumed the first row. At EOF the set is closed and False is returned, and
    ''' SOOrder is left as it was.
    ''' </summary>
    Private Function FindNextSOOrderInResult(ByVal result As GBasic.GMDBResultSet, ByRef SOOrder As GSOOrder) As Boolean
        Dim GReturn As Boolean

        GReturn = True

        result.MoveNext()

        If (result.EOF) Then
            result.Close()
            GReturn = False
        End If

        If GReturn Then
            InitWithResult(result, SOOrder)
        End If

        FindNextSOOrderInResult = GReturn
    End Function

    ''' <summary>
    ''' Selects every row of the company in the given table, in no stated order. The following
    ''' FindNextSOOrder calls walk the same result.
    ''' </summary>
    Public Function FindFirstSOOrder(ByVal CompanyCode As GBasic.GBString, ByVal WorkTable As GDeclaration.EOrderWorkTable, ByRef SOOrder As GSOOrder) As Boolean
        Dim sqlstring As String
        Dim nbr As Integer
        Dim GReturn As Boolean

        sqlstring = "SELECT " + GetFieldList()
        sqlstring = sqlstring + "," & WorkTable & " as WorkTable"
        sqlstring = sqlstring + " FROM " + GetTableName(WorkTable)
        sqlstring = sqlstring + " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()

        GReturn = GGCI.ExecuteQueryWithResult(sqlstring, result, nbr)
        ' Unlike the other find-first methods, this checks nbr even when the query returned False,
        ' and it guards against result being Nothing before closing it. With nbr = 0 the result is
        ' always False.
        If nbr = 0 And Not result Is Nothing Then
            result.Close()
            GReturn = False
        End If
        If GReturn Then
            ' WorkTable is set again from the argument after loading; it is the same value that
            ' came back in the constant WorkTable column.
            Call InitWithResult(result, SOOrder)
            SOOrder.WorkTable = WorkTable
        End If

        FindFirstSOOrder = GReturn
    End Function

    Public Function FindNextSOOrder(ByRef SOOrder As GSOOrder) As Boolean
        FindNextSOOrder = FindNextSOOrderInResult(result, SOOrder)
    End Function

    ''' <summary>
    ''' Wrapper members are copied through .Value into the wrappers NewObject already holds, so
    ''' NewObject must have them instantiated and the two objects do not share those members. Plain
    ''' numeric and enum fields are assigned directly.
    ''' </summary>
    Public Sub Clone(ByVal Model As GSOOrder, ByRef NewObject As GSOOrder)

        NewObject.CompanyCode.Value = Model.CompanyCode.Value
        NewObject.InternalRef = Model.InternalRef
        NewObject.OrderCompanyCode.Value = Model.OrderCompanyCode.Value
        NewObject.Order_Code.Value = Model.Order_Code.Value
        NewObject.SCashState_InternalRef.Value = Model.SCashState_InternalRef.Value
        NewObject.CashDeskCode.Value = Model.CashDeskCode.Value
        NewObject.CashDeskModelCode.Value = Model.CashDeskModelCode.Value
        NewObject.UserCode.Value = Model.UserCode.Value
        NewObject.InsertDate.Value = Model.InsertDate.Value
        NewObject.TicketCompanyCode.Value = Model.TicketCompanyCode.Value
        NewObject.TicketCode.Value = Model.TicketCode.Value
        NewObject.TicketMinUnit = Model.TicketMinUnit
        NewObject.TicketUsage = Model.TicketUsage
        NewObject.TicketLabel.Value = Model.TicketLabel.Value
        NewObject.Quantity = Model.Quantity
        NewObject.MainCurrencyCode.Value = Model.MainCurrencyCode.Value
        NewObject.TicketPrice.Value = Model.TicketPrice.Value
        NewObject.Amount.Value = Model.Amount.Value
        NewObject.TaxRate.Value = Model.TaxRate.Value
        NewObject.PriceGroupCode.Value = Model.PriceGroupCode.Value
        NewObject.ClientCompanyCode.Value = Model.ClientCompanyCode.Value
        NewObject.Client_Code.Value = Model.Client_Code.Value
        NewObject.StartValidityDate.Value = Model.StartValidityDate.Value
        NewObject.EndValidityDate.Value = Model.EndValidityDate.Value
        NewObject.NumFirstTicket = Model.NumFirstTicket
        NewObject.NumControlTicket = Model.NumControlTicket
        NewObject.LinkQuantity = Model.LinkQuantity
        NewObject.NumberOfUnit = Model.NumberOfUnit
        NewObject.RealNumberOfPrinted = Model.RealNumberOfPrinted
        NewObject.MainInternalRef = Model.MainInternalRef
        NewObject.ExternalRef.Value = Model.ExternalRef.Value
        NewObject.MainExternalRef.Value = Model.MainExternalRef.Value
        NewObject.InsertNum = Model.InsertNum
        NewObject.Deposit.Value = Model.Deposit.Value
        NewObject.WorkTable = Model.WorkTable
    End Sub

    ''' <summary>
    ''' Reads only the current row and never moves the cursor. Wrapper members load through SQLToVB,
    ''' while plain fields go through CDbl, CShort, CInt, CDate or CBool, which throw on DBNull. So
    ''' every column without an IsDBNull guard must be non-null in the table.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef SOOrder As GSOOrder)
        SOOrder.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        SOOrder.InternalRef = CDbl(result.rdoColumns("InternalRef").Value)
        SOOrder.OrderCompanyCode.SQLToVB(result.rdoColumns("Order_CompanyCode"))
        SOOrder.Order_Code.SQLToVB(result.rdoColumns("Order_Code"))
        SOOrder.SCashState_InternalRef.SQLToVB(result.rdoColumns("SCashState_InternalRef"))
        SOOrder.CashDeskCode.SQLToVB(result.rdoColumns("CashDeskCode"))
        SOOrder.CashDeskModelCode.SQLToVB(result.rdoColumns("CashDeskModelCode"))
        SOOrder.UserCode.SQLToVB(result.rdoColumns("UserCode"))
        SOOrder.InsertDate.Value = CDate(result.rdoColumns("InsertDate").Value)
        SOOrder.TicketCompanyCode.SQLToVB(result.rdoColumns("TicketCompanyCode"))
        SOOrder.TicketCode.SQLToVB(result.rdoColumns("TicketCode"))
        SOOrder.TicketMinUnit = CShort(result.rdoColumns("TicketMinUnit").Value)
        SOOrder.TicketUsage = CShort(result.rdoColumns("TicketUsage").Value)
        SOOrder.TicketLabel.SQLToVB(result.rdoColumns("TicketLabel"))
        SOOrder.Quantity = CShort(result.rdoColumns("Quantity").Value)
        SOOrder.MainCurrencyCode.SQLToVB(result.rdoColumns("MainCurrencyCode"))
        SOOrder.TicketPrice.Value = CDbl(result.rdoColumns("TicketPrice").Value)
        SOOrder.Amount.Value = CDbl(result.rdoColumns("Amount").Value)
        SOOrder.TaxRate.Value = CDbl(result.rdoColumns("TaxRate").Value)
        SOOrder.PriceGroupCode.SQLToVB(result.rdoColumns("PriceGroupCode"))
        SOOrder.ClientCompanyCode.SQLToVB(result.rdoColumns("ClientCompanyCode"))
        SOOrder.Client_Code.SQLToVB(result.rdoColumns("Client_Code"))
        SOOrder.StartValidityDate.Value = CDate(result.rdoColumns("StartValidityDate").Value)
        SOOrder.EndValidityDate.Value = CDate(result.rdoColumns("EndValidityDate").Value)
        SOOrder.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef"))
        SOOrder.MainExternalRef.SQLToVB(result.rdoColumns("MainExternalRef"))
        ' The six guarded columns below may be NULL. When one is NULL the field keeps whatever the
        ' object already held, which is why callers pass a freshly created GSOOrder.
        If (Not IsDBNull(result.rdoColumns("NumFirstTicket").Value)) Then
            SOOrder.NumFirstTicket = CInt(result.rdoColumns("NumFirstTicket").Value)
        End If
        If (Not IsDBNull(result.rdoColumns("NumControlTicket").Value)) Then
            SOOrder.NumControlTicket = CInt(result.rdoColumns("NumControlTicket").Value)
        End If
        If (Not IsDBNull(result.rdoColumns("LinkQuantity").Value)) Then
            SOOrder.LinkQuantity = CShort(result.rdoColumns("LinkQuantity").Value)
        End If
        If (Not IsDBNull(result.rdoColumns("NumberOfUnit").Value)) Then
            SOOrder.NumberOfUnit = CShort(result.rdoColumns("NumberOfUnit").Value)
        End If
        If (Not IsDBNull(result.rdoColumns("RealNumberOfPrinted").Value)) Then
            SOOrder.RealNumberOfPrinted = CShort(result.rdoColumns("RealNumberOfPrinted").Value)
        End If
        If (Not IsDBNull(result.rdoColumns("MainInternalRef").Value)) Then
            SOOrder.MainInternalRef = CDbl(result.rdoColumns("MainInternalRef").Value)
        End If
        SOOrder.InsertNum = CShort(result.rdoColumns("InsertNum").Value)
        SOOrder.Deposit.Value = CBool(result.rdoColumns("Deposit").Value)

        ' Reads the constant column that every SELECT built here adds after the field list.
        SOOrder.WorkTable = CType(CInt(result.rdoColumns("WorkTable").Value), GDeclaration.EOrderWorkTable)
    End Sub

    ''' <summary>
    ''' The single column order is used for SELECT, for the INSERT column list and for the INSERT
    ''' ... SELECT copy. AddNewIntoWorkTable supplies its values by position in this same order.
    ''' Adding a column therefore means changing this list, InitWithResult, AddNewIntoWorkTable,
    ''' Update and Clone together.
    ''' </summary>
    Private Function GetFieldList() As String
        Dim fieldlist As String
        fieldlist = "Companycode,InternalRef,Order_CompanyCode,Order_Code,SCashState_InternalRef,CashDeskCode,"
        fieldlist = fieldlist + "CashDeskModelCode,UserCode,InsertDate,TicketCompanyCode,TicketCode,"
        fieldlist = fieldlist + "TicketMinUnit,TicketUsage,TicketLabel,Quantity,MainCurrencyCode,TicketPrice,"
        fieldlist = fieldlist + "Amount,TaxRate,PriceGroupCode,ClientCompanyCode,Client_Code,StartValidityDate,"
        fieldlist = fieldlist + "EndValidityDate,NumFirstTicket,NumControlTicket,LinkQuantity,NumberOfUnit,"
        fieldlist = fieldlist + "RealNumberOfPrinted,MainInternalRef,ExternalRef,MainExternalRef,InsertNum,Deposit"

        GetFieldList = fieldlist
    End Function

    ''' <summary>
    ''' Looks up one row by order and InternalRef using a local result, so an open scan in the field
    ''' is not disturbed. The local result is closed on every path before returning.
    ''' </summary>
    Public Function FindSOOrderFromOrder(ByVal Order As GOrder, ByVal InternalRef As GBasic.GBDouble, ByRef SOOrder As GSOOrder) As Boolean
        Dim sqlstring As String
        Dim nbr As Integer
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim GReturn As Boolean

        GReturn = True

        sqlstring = "SELECT " + GetFieldList()
        sqlstring = sqlstring + "," & Order.WorkTable & " as WorkTable"
        sqlstring = sqlstring + " FROM " + GetTableName(Order.WorkTable)
        sqlstring = sqlstring + " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        ' InternalRef is compared with a literal "=" and VBtoSQL, unlike the other keys, which get
        ' their operator from VBtoSQLEgal.
        sqlstring = sqlstring + " AND InternalRef=" & InternalRef.VBtoSQL()
        sqlstring = sqlstring + " AND Order_Code" & Order.Code.VBtoSQLEgal()

        GReturn = GGCI.ExecuteQueryWithResult(sqlstring, result, nbr)

        ' Exactly one row is required. For example, nbr = 0 or nbr = 2 gives False and SOOrder is
        ' not loaded, even though the query itself succeeded.
        GReturn = GReturn And (nbr = 1)

        If GReturn Then
            InitWithResult(result, SOOrder)
        End If

        If Not result Is Nothing Then result.Close()

        FindSOOrderFromOrder = GReturn
    End Function

    ''' <summary>
    ''' Inserts into the table named by the object's own WorkTable.
    ''' </summary>
    Public Function AddNew(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        AddNew = AddNewIntoWorkTable(SOOrder.WorkTable, SOOrder, GCommit)
    End Function

    ''' <summary>
    ''' WorkTable is taken as a separate argument so that Transfer can insert into a table other
    ''' than the one SOOrder.WorkTable names. Values are appended in exactly the GetFieldList order.
    ''' Wrapper members format themselves with VBtoSQL, dates and Deposit format according to
    ''' GGCI.BaseType, and plain numeric fields are concatenated directly.
    ''' </summary>
    Private Function AddNewIntoWorkTable(ByVal WorkTable As GDeclaration.EOrderWorkTable, ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        GReturn = True

        sqlstring = "INSERT INTO " + GetTableName(WorkTable)
        sqlstring = sqlstring + " (" + GetFieldList()
        sqlstring = sqlstring + ") VALUES ("
        sqlstring = sqlstring + SOOrder.CompanyCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.InternalRef
        sqlstring = sqlstring + "," & SOOrder.OrderCompanyCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.Order_Code.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.SCashState_InternalRef.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.CashDeskCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.CashDeskModelCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.UserCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + "," & SOOrder.TicketCompanyCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.TicketCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.TicketMinUnit
        sqlstring = sqlstring + "," & SOOrder.TicketUsage
        sqlstring = sqlstring + "," & SOOrder.TicketLabel.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.Quantity
        sqlstring = sqlstring + "," & SOOrder.MainCurrencyCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.TicketPrice.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.Amount.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.TaxRate.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.PriceGroupCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.ClientCompanyCode.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.Client_Code.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.StartValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + "," & SOOrder.EndValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + "," & SOOrder.NumFirstTicket
        sqlstring = sqlstring + "," & SOOrder.NumControlTicket
        sqlstring = sqlstring + "," & SOOrder.LinkQuantity
        sqlstring = sqlstring + "," & SOOrder.NumberOfUnit
        sqlstring = sqlstring + "," & SOOrder.RealNumberOfPrinted
        sqlstring = sqlstring + "," & SOOrder.MainInternalRef
        sqlstring = sqlstring + "," & SOOrder.ExternalRef.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.MainExternalRef.VBtoSQL
        sqlstring = sqlstring + "," & SOOrder.InsertNum
        sqlstring = sqlstring + "," & SOOrder.Deposit.VBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + ")"


        ' Shared transaction pattern: with GCommit True, a failed BeginTransaction skips the
        ' statement, and EndTransaction receives the final success flag. With GCommit False, the
        ' statement runs inside whatever transaction the caller holds.
        If GCommit Then GReturn = GGCI.BeginTransaction()
        If GReturn Then GReturn = GGCI.ExecuteQuery(sqlstring)
        If GCommit Then GGCI.EndTransaction(GReturn)

        AddNewIntoWorkTable = GReturn
    End Function

    ''' <summary>
    ''' Maps each of the four work tables to its table name. Any other enum value yields an empty
    ''' string.
    ''' </summary>
    Public Function GetTableName(ByVal WorkTable As GDeclaration.EOrderWorkTable) As String
        Select Case WorkTable
            Case GDeclaration.EOrderWorkTable.EOWTCurrent
                GetTableName = "SOCurrentOrder"
            Case GDeclaration.EOrderWorkTable.EOWTCancel
                GetTableName = "SOCancelOrder"
            Case GDeclaration.EOrderWorkTable.EOWTEdit
                GetTableName = "SOEditOrder"
            Case GDeclaration.EOrderWorkTable.EOWTArchive
                GetTableName = "SOArchiveOrder"
            Case Else
                GetTableName = ""
        End Select
    End Function

    ''' <summary>
    ''' Rows are matched on CompanyCode and InternalRef in the table named by SOOrder.WorkTable.
    ''' Those two keys and Order_CompanyCode/Order_Code are absent from SET, so Update cannot change
    ''' them; moving a row between tables is done by Transfer.
    ''' </summary>
    Public Function Update(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        GReturn = True

        sqlstring = "UPDATE " + GetTableName(SOOrder.WorkTable)
        sqlstring = sqlstring + " SET SCashState_InternalRef=" & SOOrder.SCashState_InternalRef.VBtoSQL
        sqlstring = sqlstring + ",CashDeskCode=" & SOOrder.CashDeskCode.VBtoSQL
        sqlstring = sqlstring + ",CashDeskModelCode=" & SOOrder.CashDeskModelCode.VBtoSQL
        sqlstring = sqlstring + ",UserCode=" & SOOrder.UserCode.VBtoSQL
        sqlstring = sqlstring + ",InsertDate=" & SOOrder.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + ",TicketCompanyCode=" & SOOrder.TicketCompanyCode.VBtoSQL
        sqlstring = sqlstring + ",TicketCode=" & SOOrder.TicketCode.VBtoSQL
        sqlstring = sqlstring + ",TicketMinUnit=" & SOOrder.TicketMinUnit
        sqlstring = sqlstring + ",TicketUsage=" & SOOrder.TicketUsage
        sqlstring = sqlstring + ",TicketLabel=" & SOOrder.TicketLabel.VBtoSQL
        sqlstring = sqlstring + ",Quantity=" & SOOrder.Quantity
        sqlstring = sqlstring + ",MainCurrencyCode=" & SOOrder.MainCurrencyCode.VBtoSQL
        sqlstring = sqlstring + ",TicketPrice=" & SOOrder.TicketPrice.VBtoSQL
        sqlstring = sqlstring + ",Amount=" & SOOrder.Amount.VBtoSQL
        sqlstring = sqlstring + ",TaxRate=" & SOOrder.TaxRate.VBtoSQL
        sqlstring = sqlstring + ",PriceGroupCode=" & SOOrder.PriceGroupCode.VBtoSQL
        sqlstring = sqlstring + ",ClientCompanyCode=" & SOOrder.ClientCompanyCode.VBtoSQL
        sqlstring = sqlstring + ",Client_Code=" & SOOrder.Client_Code.VBtoSQL
        sqlstring = sqlstring + ",StartValidityDate=" & SOOrder.StartValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + ",EndValidityDate=" & SOOrder.EndValidityDate.DateTimeVBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + ",NumFirstTicket=" & SOOrder.NumFirstTicket
        sqlstring = sqlstring + ",NumControlTicket=" & SOOrder.NumControlTicket
        sqlstring = sqlstring + ",LinkQuantity=" & SOOrder.LinkQuantity
        sqlstring = sqlstring + ",NumberOfUnit=" & SOOrder.NumberOfUnit
        sqlstring = sqlstring + ",RealNumberOfPrinted=" & SOOrder.RealNumberOfPrinted
        sqlstring = sqlstring + ",MainInternalRef=" & SOOrder.MainInternalRef
        sqlstring = sqlstring + ",ExternalRef=" & SOOrder.ExternalRef.VBtoSQL
        sqlstring = sqlstring + ",MainExternalRef=" & SOOrder.MainExternalRef.VBtoSQL
        sqlstring = sqlstring + ",InsertNum=" & SOOrder.InsertNum
        sqlstring = sqlstring + ",Deposit=" & SOOrder.Deposit.VBtoSQL(GGCI.BaseType)
        sqlstring = sqlstring + " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring + " AND InternalRef=" & SOOrder.InternalRef

        If GCommit Then GReturn = GGCI.BeginTransaction()
        If GReturn Then GReturn = GGCI.ExecuteQuery(sqlstring)
        If GCommit Then GGCI.EndTransaction(GReturn)

        Return GReturn

    End Function

    ''' <summary>
    ''' Removes only this one row, matched on CompanyCode and InternalRef. Its dependent rows under
    ''' MSMIOrder are left in place; DeleteSOOrder removes those first and then calls this.
    ''' </summary>
    Private Function Delete(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        GReturn = True

        sqlstring = "DELETE FROM " + GetTableName(SOOrder.WorkTable)
        sqlstring = sqlstring + " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring + " AND InternalRef=" & SOOrder.InternalRef

        If GCommit Then GReturn = GGCI.BeginTransaction()
        If GReturn Then GReturn = GGCI.ExecuteQuery(sqlstring)
        If GCommit Then GGCI.EndTransaction(GReturn)

        Delete = GReturn
    End Function

    ''' <summary>
    ''' Removes every row of the order from the order's current work table. It does not touch
    ''' MSMIOrder rows; TransferAllFromOrder handles those separately before calling this.
    ''' </summary>
    Public Function DeleteAllFromOrder(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        GReturn = True

        sqlstring = "DELETE FROM " + GetTableName(Order.WorkTable)
        sqlstring = sqlstring + " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring + " AND Order_Code" & Order.Code.VBtoSQLEgal()

        If GCommit Then GReturn = GGCI.BeginTransaction()
        If GReturn Then GReturn = GGCI.ExecuteQuery(sqlstring)
        If GCommit Then GGCI.EndTransaction(GReturn)

        DeleteAllFromOrder = GReturn
    End Function

    ''' <summary>
    ''' Removes every row of the client from OldWorkTable only; the other tables are untouched.
    ''' </summary>
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        GReturn = True

        sqlstring = "DELETE FROM " + GetTableName(OldWorkTable)
        sqlstring = sqlstring + " WHERE ClientCompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring + " AND Client_Code" & Client.Code.VBtoSQLEgal()

        If GCommit Then GReturn = GGCI.BeginTransaction()
        If GReturn Then GReturn = GGCI.ExecuteQuery(sqlstring)
        If GCommit Then GGCI.EndTransaction(GReturn)

        DeleteAllFromClient = GReturn
    End Function

    ''' <summary>
    ''' Moves all rows of an order to NewWorkTable. The steps are a set-based INSERT ... SELECT
    ''' using the shared field list, then the MSMIOrder transfer, then deletion from the old table.
    ''' Copying before deleting means any failed step leaves the source rows in place.
    ''' Order.WorkTable must still name the source table, because both the SELECT and
    ''' DeleteAllFromOrder read it.
    ''' </summary>
    Public Function TransferAllFromOrder(ByVal Order As GOrder, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        GReturn = True

        If GCommit Then GReturn = GGCI.BeginTransaction()

        If GReturn Then

            sqlstring = "INSERT INTO " + GetTableName(NewWorkTable)
            sqlstring = sqlstring + " (" + GetFieldList()
            sqlstring = sqlstring + ")"

            ' The constant WorkTable column is not part of this SELECT. The copied rows belong to
            ' the target table only by where they are inserted.
            sqlstring = sqlstring + " SELECT " + GetFieldList()
            sqlstring = sqlstring + " FROM " + GetTableName(Order.WorkTable)
            sqlstring = sqlstring + " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
            sqlstring = sqlstring + " AND Order_Code" & Order.Code.VBtoSQLEgal()

            GReturn = GGCI.ExecuteQuery(sqlstring)
        End If
        ' False is passed so the inner calls join this method's transaction instead of committing
        ' on their own.
        If GReturn Then GReturn = MSMIOrder.TransferAllFromOrder(Order, NewWorkTable, False)
        If GReturn Then GReturn = DeleteAllFromOrder(Order, False)

        If GCommit Then GGCI.EndTransaction(GReturn)

        TransferAllFromOrder = GReturn
    End Function

    ''' <summary>
    ''' Moves one row. Its MSMIOrder rows are transferred first, then the row is deleted from
    ''' SOOrder.WorkTable and re-inserted into NewWorkTable from the in-memory object.
    ''' SOOrder.WorkTable itself is not changed here, so after success the object still names the
    ''' old table.
    ''' </summary>
    Public Function Transfer(ByVal SOOrder As GSOOrder, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim GReturn As Boolean

        GReturn = True

        If GCommit Then GReturn = GGCI.BeginTransaction()

        If GReturn Then GReturn = MSMIOrder.TransferAllFromSOOrder(SOOrder, NewWorkTable, False)
        If GReturn Then GReturn = Delete(SOOrder, False)
        If GReturn Then GReturn = AddNewIntoWorkTable(NewWorkTable, SOOrder, False)

        If GCommit Then GGCI.EndTransaction(GReturn)

        Transfer = GReturn
    End Function

    ''' <summary>
    ''' Each order returned by MOrder.GetAllOrders is transferred in its own transaction when
    ''' GCommit is True. The loop stops at the first failure, and orders already moved stay moved.
    ''' An empty collection returns True.
    ''' </summary>
    Public Function TransferAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As GDeclaration.EOrderWorkTable, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal ArchiveDate As GBasic.GBDate, ByVal GCommit As Boolean) As Boolean
        Dim col As Collection
        Dim order As GOrder

        col = MOrder.GetAllOrders(Client, OldWorkTable, ArchiveDate)
        For Each order In col
            If Not TransferAllFromOrder(order, NewWorkTable, GCommit) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' With OnlyNotEdited, only rows whose Quantity differs from RealNumberOfPrinted are counted;
    ''' for example, Quantity 3 and RealNumberOfPrinted 3 is excluded. nbr is assigned only when the
    ''' query succeeds and otherwise keeps the caller's value.
    ''' </summary>
    Public Function CountSOOrderFromOrder(ByVal Order As GOrder, ByRef nbr As Integer, Optional ByVal OnlyNotEdited As Boolean = False) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        Dim result As GBasic.GMDBResultSet = Nothing

        sqlstring = "SELECT Count(InternalRef) as nbr"
        sqlstring = sqlstring & " FROM " & GetTableName(Order.WorkTable)
        sqlstring = sqlstring & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring & " AND Order_Code" & Order.Code.VBtoSQLEgal()
        If OnlyNotEdited Then
            sqlstring = sqlstring & " AND Quantity<>RealNumberOfPrinted"
        End If

        GReturn = GGCI.ExecuteQueryWithResultNoNbr(sqlstring, result)
        If GReturn Then
            nbr = CInt(result.rdoColumns("nbr").Value)
        End If

        If Not result Is Nothing Then result.Close()

        CountSOOrderFromOrder = GReturn
    End Function

    ''' <summary>
    ''' Dependent MSMIOrder rows are deleted before the row itself, inside one transaction when
    ''' GCommit is True.
    ''' </summary>
    Public Function DeleteSOOrder(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim GReturn As Boolean
        GReturn = True

        If GCommit Then GReturn = GGCI.BeginTransaction
        If (GReturn) Then GReturn = MSMIOrder.DeleteAllFromSOOrder(SOOrder, False)
        If (GReturn) Then GReturn = Delete(SOOrder, False)
        If GCommit Then GGCI.EndTransaction(GReturn)

        DeleteSOOrder = GReturn

    End Function

    ''' <summary>
    ''' Sum over no rows comes back as NULL. That NULL is mapped to 0, so an order with no rows
    ''' reports a TotalAmount of 0, not a null value. TotalAmount is written only when the query
    ''' succeeds.
    ''' </summary>
    Public Function CalculateTotalAmountFromOrder(ByVal Order As GOrder, ByRef TotalAmount As GBasic.GBDouble) As Boolean
        Dim sqlstring As String
        Dim GReturn As Boolean

        Dim result As GBasic.GMDBResultSet = Nothing

        sqlstring = "SELECT Sum(Amount) AS TotalAmount"
        sqlstring = sqlstring & " FROM " & GetTableName(Order.WorkTable)
        sqlstring = sqlstring & " WHERE Order_CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        sqlstring = sqlstring & " AND Order_Code" & Order.Code.VBtoSQLEgal()

        GReturn = GGCI.ExecuteQueryWithResultNoNbr(sqlstring, result)
        If GReturn Then
            Call TotalAmount.SQLToVB(result.rdoColumns("TotalAmount"))
            If (TotalAmount.DoubleIsNull()) Then
                TotalAmount.Value = 0
            End If
        End If

        If Not result Is Nothing Then result.Close()

        CalculateTotalAmountFromOrder = GReturn
    End Function

End Class
