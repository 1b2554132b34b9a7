''' <summary>
''' Reads, writes, deletes and moves rows of extra order information between SQL tables chosen by a
''' work-table value, with a parallel set of payment tables in the PMIOrder region. Each query is
''' built as text from GetFieldList or GetPMIFieldList and the table-name mappers, then run through
''' GGlobal.GGCI. The Find methods work as a cursor pair: a FindFirst call opens the shared Result
''' set and loads its first row, and each FindNext call advances that same set until it closes at
''' the end. Write methods take a GCommit flag that wraps them in their own transaction, and calls
''' made from inside these methods pass False so the outer transaction covers them.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMSMIOrder_NET.GMSMIOrder")> Public Class GMSMIOrder

    ''' <summary>
    ''' Cursor shared by both FindFirst methods and both FindNext methods; a new FindFirst call
    ''' replaces it, so only one search can be walked at a time per instance.
    ''' </summary>
    Private Result As GBasic.GMDBResultSet

    ''' <summary>
    ''' Loads the first row tied to SOOrder into SMIOrder and leaves Result open for
    ''' FindNextSMIOrderFromSOOrder; returns False when the query fails or finds no rows.
    ''' </summary>
    Public Function FindFirstSMIOrderFromSOOrder(ByVal SOOrder As GSOOrder, ByRef SMIOrder As GSMIOrder) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean
        Dim I As Integer

        ' The work-table value is written into the select list as a constant column named
        ' WorkTable, so InitWithResult can copy it back from each row.
        LocalQuery = "SELECT " & GetFieldList() & "," & SOOrder.WorkTable & " as WorkTable"
        LocalQuery = LocalQuery & " FROM " & GetTableName(SOOrder.WorkTable)
        ' No operator is written after CompanyCode, so the text from VBtoSQLEgal has to carry the
        ' comparison as well as the value; every such filter below is built the same way.
        LocalQuery = LocalQuery & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal
        LocalQuery = LocalQuery & " AND SOOrder_InternalRef=" & SOOrder.InternalRef
        ' Sorting by NumOrder makes the first row the one with the lowest NumOrder, and FindNext
        ' then walks upward.
        LocalQuery = LocalQuery & " ORDER BY NumOrder"

        ActionResult = GGlobal.GGCI.ExecuteQueryWithResult(LocalQuery, Result, I)

        If ActionResult = True Then
            ' An empty result closes the set at once, so FindNext must not be called after this
            ' method returns False.
            If I = 0 Then
                Result.Close()
                ActionResult = False
            Else
                InitWithResult(Result, SMIOrder)
            End If
        End If

        FindFirstSMIOrderFromSOOrder = ActionResult

    End Function

    Public Function FindNextSMIOrderFromSOOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        FindNextSMIOrderFromSOOrder = FindNextSMIOrderInResult(Result, SMIOrder)
    End Function

    ''' <summary>
    ''' Same search as the SOOrder one, but over all of the company's rows in the given table, with
    ''' no ORDER BY, so the row sequence is whatever the database returns.
    ''' </summary>
    Public Function FindFirstSMIOrder(ByVal CompanyCode As GBasic.GBString, ByVal WorkTable As GDeclaration.EOrderWorkTable, ByRef SMIOrder As GSMIOrder) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean
        Dim I As Integer

        LocalQuery = "SELECT " & GetFieldList() & "," & WorkTable & " as WorkTable"
        LocalQuery = LocalQuery & " FROM " & GetTableName(WorkTable)
        LocalQuery = LocalQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        ActionResult = GGlobal.GGCI.ExecuteQueryWithResult(LocalQuery, Result, I)

        ' This check runs even when the query itself failed, which is why Result is tested for
        ' Nothing before it is closed.
        If I = 0 Then
            If Not Result Is Nothing Then Result.Close()
            ActionResult = False
        End If

        If ActionResult = True Then
            InitWithResult(Result, SMIOrder)
            ' Sets WorkTable again from the argument after InitWithResult has already read it from
            ' the constant column.
            SMIOrder.WorkTable = WorkTable
        End If

        FindFirstSMIOrder = ActionResult

    End Function

    Public Function FindNextSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        FindNextSMIOrder = FindNextSMIOrderInResult(Result, SMIOrder)
    End Function

    ''' <summary>
    ''' Shared step of both FindNext methods: it moves one row forward, and at the end it closes the
    ''' set and returns False without touching SMIOrder, so the caller keeps the last row loaded.
    ''' </summary>
    Private Function FindNextSMIOrderInResult(ByVal Result As GBasic.GMDBResultSet, ByRef SMIOrder As GSMIOrder) As Boolean
        Dim ActionResult As Boolean

        ActionResult = True
        Result.MoveNext()

        If Result.EOF Then
            Result.Close()
            ActionResult = False
        End If

        If ActionResult = True Then
            InitWithResult(Result, SMIOrder)
        End If

        FindNextSMIOrderInResult = ActionResult
    End Function

    ''' <summary>
    ''' Copies one row into SMIOrder; every column read here must be in the select list, including
    ''' the WorkTable constant column that only the Find queries add.
    ''' </summary>
    Private Sub InitWithResult(ByVal Result As GBasic.GMDBResultSet, ByRef SMIOrder As GSMIOrder)
        SMIOrder.Companycode.SQLToVB(Result.rdoColumns("CompanyCode"))
        SMIOrder.SOOrder_InternalRef = Result.rdoColumns("SOOrder_InternalRef").Value
        SMIOrder.InternalRef = Result.rdoColumns("InternalRef").Value
        SMIOrder.Order_Code.SQLToVB(Result.rdoColumns("Order_Code"))
        SMIOrder.MoreInfoCompanyCode.SQLToVB(Result.rdoColumns("MoreInfoCompanyCode"))
        SMIOrder.MoreInfoCode.SQLToVB(Result.rdoColumns("MoreInfoCode"))
        SMIOrder.Info.SQLToVB(Result.rdoColumns("Info"))
        SMIOrder.NumOrder = Result.rdoColumns("NumOrder").Value
        SMIOrder.WorkTable = Result.rdoColumns("WorkTable").Value
    End Sub

    ''' <summary>
    ''' This column order sets the order of the values in AddNew and of the copied columns in the
    ''' transfer methods, so a new column must be added in matching places.
    ''' </summary>
    Private Function GetFieldList() As String
        GetFieldList = "CompanyCode" & "," & "SOOrder_InternalRef" & "," & "InternalRef" & "," & "Order_Code" & "," & _
        "MoreInfoCompanyCode" & "," & "MoreInfoCode" & "," & "Info" & "," & "NumOrder"
    End Function

    ''' <summary>
    ''' Inserts one row into the table picked from SMIOrder.WorkTable; with GCommit True the insert
    ''' gets its own transaction, with False it relies on the caller's transaction.
    ''' </summary>
    Public Function AddNew(ByVal SMIOrder As GSMIOrder, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        LocalQuery = "INSERT INTO " & GetTableName(SMIOrder.WorkTable)
        LocalQuery = LocalQuery & "(" & GetFieldList()
        LocalQuery = LocalQuery & ") VALUES (" & SMIOrder.Companycode.VBtoSQL
        ' Numeric fields are appended as plain text with no quoting, while string fields go
        ' through VBtoSQL.
        LocalQuery = LocalQuery & "," & SMIOrder.SOOrder_InternalRef
        LocalQuery = LocalQuery & "," & SMIOrder.InternalRef
        LocalQuery = LocalQuery & "," & SMIOrder.Order_Code.VBtoSQL
        LocalQuery = LocalQuery & "," & SMIOrder.MoreInfoCompanyCode.VBtoSQL
        LocalQuery = LocalQuery & "," & SMIOrder.MoreInfoCode.VBtoSQL
        LocalQuery = LocalQuery & "," & SMIOrder.Info.VBtoSQL
        LocalQuery = LocalQuery & "," & SMIOrder.NumOrder
        LocalQuery = LocalQuery & ")"

        ' If BeginTransaction fails, the insert is skipped but EndTransaction is still called with
        ' False, so begin and end calls stay paired.
        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction
        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        AddNew = ActionResult
    End Function

    ''' <summary>
    ''' Any value other than cancel, edit or archive, including the current table, maps to
    ''' SMICurrentOrder.
    ''' </summary>
    Public Function GetTableName(ByVal WorkTable As GDeclaration.EOrderWorkTable) As String
        Select Case WorkTable
            Case GDeclaration.EOrderWorkTable.EOWTCancel
                GetTableName = "SMICancelOrder"
            Case GDeclaration.EOrderWorkTable.EOWTEdit
                GetTableName = "SMIEditOrder"
            Case GDeclaration.EOrderWorkTable.EOWTArchive
                GetTableName = "SMIArchiveOrder"
            Case Else
                GetTableName = "SMICurrentOrder"
        End Select
    End Function

    ''' <summary>
    ''' Removes all of the company's rows that point at SOOrder.InternalRef, in the table named by
    ''' the SOOrder's own WorkTable.
    ''' </summary>
    Public Function DeleteAllFromSOOrder(ByVal SOOrder As GSOOrder, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        LocalQuery = "DELETE FROM " & GetTableName(SOOrder.WorkTable)
        LocalQuery = LocalQuery & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal
        LocalQuery = LocalQuery & " AND SOOrder_InternalRef=" & SOOrder.InternalRef

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction
        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        DeleteAllFromSOOrder = ActionResult
    End Function


    ''' <summary>
    ''' Same delete as DeleteAllFromSOOrder, but it matches rows by order code instead of by
    ''' internal reference.
    ''' </summary>
    Public Function DeleteAllFromOrder(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        LocalQuery = "DELETE FROM " & GetTableName(Order.WorkTable)
        LocalQuery = LocalQuery & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        LocalQuery = LocalQuery & " AND Order_Code" & Order.Code.VBtoSQLEgal

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction
        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        DeleteAllFromOrder = ActionResult
    End Function

    ''' <summary>
    ''' Deletes per order, each in the table named by that order's own WorkTable, and each call is
    ''' passed False so no transaction is opened per order. After the first failure the rest of the
    ''' loop does nothing and False is returned.
    ''' </summary>
    Public Function DeleteAllFromClient(ByVal Orders As Collection, ByVal OldWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim ActionResult As Boolean
        Dim Order As GOrder

        ActionResult = True

        For Each Order In Orders
            If ActionResult = True Then ActionResult = DeleteAllFromOrder(Order, False)
        Next

        DeleteAllFromClient = ActionResult
    End Function

    ''' <summary>
    ''' Moves an order's rows by copying them with INSERT ... SELECT into the new table and then
    ''' deleting them from the old one. The copy must run first: Order.WorkTable still names the
    ''' source table, and deleting first would leave nothing to copy. With GCommit True both steps
    ''' share one transaction, so a failed delete ends it with False after the copy.
    ''' </summary>
    Public Function TransferAllFromOrder(ByVal Order As GOrder, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction

        LocalQuery = "INSERT INTO " & GetTableName(NewWorkTable) & " (" & GetFieldList() & ")"
        LocalQuery = LocalQuery & " SELECT " & GetFieldList()
        LocalQuery = LocalQuery & " FROM " & GetTableName(Order.WorkTable)
        LocalQuery = LocalQuery & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal
        LocalQuery = LocalQuery & " AND Order_Code" & Order.Code.VBtoSQLEgal


        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If ActionResult = True Then ActionResult = DeleteAllFromOrder(Order, False)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        TransferAllFromOrder = ActionResult
    End Function

    ''' <summary>
    ''' Same move keyed by SOOrder.InternalRef; for example, an SOOrder in EOWTEdit moved to
    ''' EOWTArchive has its rows copied from SMIEditOrder to SMIArchiveOrder and then deleted from
    ''' SMIEditOrder.
    ''' </summary>
    Public Function TransferAllFromSOOrder(ByVal SOOrder As GSOOrder, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction

        LocalQuery = "INSERT INTO " & GetTableName(NewWorkTable) & " (" & GetFieldList() & ")"
        LocalQuery = LocalQuery & " SELECT " & GetFieldList()
        LocalQuery = LocalQuery & " FROM " & GetTableName(SOOrder.WorkTable)
        LocalQuery = LocalQuery & " WHERE CompanyCode" & SOOrder.CompanyCode.VBtoSQLEgal
        LocalQuery = LocalQuery & " AND SOOrder_InternalRef=" & SOOrder.InternalRef

        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If ActionResult = True Then ActionResult = DeleteAllFromSOOrder(SOOrder, False)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        TransferAllFromSOOrder = ActionResult
    End Function


    ''' <summary>
    ''' Moves every order in Orders inside one optional transaction. Each TransferAllFromOrder call
    ''' already deletes its source rows, and DeleteAllFromClient then runs the delete again for each
    ''' order against that order's WorkTable. Once any step returns False, the later steps are
    ''' skipped and EndTransaction receives False.
    ''' </summary>
    Public Function TransferAllFromClient(ByVal Orders As Collection, ByVal OldWorkTable As GDeclaration.EOrderWorkTable, ByVal NewWorkTable As GDeclaration.EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim ActionResult As Boolean
        Dim Order As GOrder

        ActionResult = True

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction

        For Each Order In Orders
            If ActionResult = True Then ActionResult = TransferAllFromOrder(Order, NewWorkTable, False)
        Next

        If ActionResult = True Then ActionResult = DeleteAllFromClient(Orders, OldWorkTable, False)

        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        TransferAllFromClient = ActionResult
    End Function


#Region "PMIOrder"

    ''' <summary>
    ''' Payment column list: Payment_Code takes the place of SOOrder_InternalRef and Order_Code,
    ''' giving seven columns that AddNewPMI and TransferAllPMIFromPayment must follow in this order.
    ''' </summary>
    Private Function GetPMIFieldList() As String
        GetPMIFieldList = "CompanyCode" & "," & "Payment_Code" & "," & "InternalRef" & "," & _
        "MoreInfoCompanyCode" & "," & "MoreInfoCode" & "," & "Info" & "," & "NumOrder"
    End Function

    ''' <summary>
    ''' Any value other than cancel, encash or archive maps to PMICurrent.
    ''' </summary>
    Public Function GetPMITableName(ByVal WorkTable As GDeclaration.EPaymentOrderWorkTable) As String
        Select Case WorkTable
            Case GDeclaration.EPaymentOrderWorkTable.EPOWTCancel
                GetPMITableName = "PMICancel"
            Case GDeclaration.EPaymentOrderWorkTable.EPOWTEncash
                GetPMITableName = "PMIEncash"
            Case GDeclaration.EPaymentOrderWorkTable.EPOWTArchive
                GetPMITableName = "PMIArchive"
            Case Else
                GetPMITableName = "PMICurrent"
        End Select
    End Function

    ''' <summary>
    ''' Payment counterpart of AddNew, with the same GCommit handling and its values in the order of
    ''' GetPMIFieldList.
    ''' </summary>
    Public Function AddNewPMI(ByVal PMIOrder As GPMIOrder, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        LocalQuery = "INSERT INTO " & GetPMITableName(PMIOrder.WorkTable)
        LocalQuery = LocalQuery & "(" & GetPMIFieldList()
        LocalQuery = LocalQuery & ") VALUES (" & PMIOrder.Companycode.VBtoSQL
        LocalQuery = LocalQuery & "," & PMIOrder.Payment_Code.VBtoSQL
        LocalQuery = LocalQuery & "," & PMIOrder.InternalRef
        LocalQuery = LocalQuery & "," & PMIOrder.MoreInfoCompanyCode.VBtoSQL
        LocalQuery = LocalQuery & "," & PMIOrder.MoreInfoCode.VBtoSQL
        LocalQuery = LocalQuery & "," & PMIOrder.Info.VBtoSQL
        LocalQuery = LocalQuery & "," & PMIOrder.NumOrder
        LocalQuery = LocalQuery & ")"

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction
        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        AddNewPMI = ActionResult
    End Function

    ''' <summary>
    ''' Deletes all of the company's rows for the payment code in the table picked from
    ''' Payment.WorkTable.
    ''' </summary>
    Public Function DeleteAllPMIFromPayment(ByVal Payment As GPaymentOrder, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        LocalQuery = "DELETE FROM " & GetPMITableName(Payment.WorkTable)
        LocalQuery = LocalQuery & " WHERE CompanyCode" & Payment.CompanyCode.VBtoSQLEgal
        LocalQuery = LocalQuery & " AND Payment_Code" & Payment.Code.VBtoSQLEgal

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction
        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        DeleteAllPMIFromPayment = ActionResult
    End Function

    ''' <summary>
    ''' Copy-then-delete move for payment rows, with the same step order and transaction rule as
    ''' TransferAllFromOrder.
    ''' </summary>
    Public Function TransferAllPMIFromPayment(ByVal Payment As GPaymentOrder, ByVal NewWorkTable As GDeclaration.EPaymentOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim LocalQuery As String
        Dim ActionResult As Boolean

        ActionResult = True

        If GCommit = True Then ActionResult = GGlobal.GGCI.BeginTransaction

        LocalQuery = "INSERT INTO " & GetPMITableName(NewWorkTable) & " (" & GetPMIFieldList() & ")"
        LocalQuery = LocalQuery & " SELECT " & GetPMIFieldList()
        LocalQuery = LocalQuery & " FROM " & GetPMITableName(Payment.WorkTable)
        LocalQuery = LocalQuery & " WHERE CompanyCode" & Payment.CompanyCode.VBtoSQLEgal
        LocalQuery = LocalQuery & " AND Payment_Code" & Payment.Code.VBtoSQLEgal

        If ActionResult = True Then ActionResult = GGlobal.GGCI.ExecuteQuery(LocalQuery)
        If ActionResult = True Then ActionResult = DeleteAllPMIFromPayment(Payment, False)
        If GCommit = True Then GGlobal.GGCI.EndTransaction(ActionResult)

        TransferAllPMIFromPayment = ActionResult
    End Function

#End Region

End Class
