' Reads and writes order rows across the order work tables picked through GetTableName, and builds
' the paged, filtered and sorted list of orders and payments shown to users. The single-row
' methods build SQL from GetFieldList, run it through GGlobal.GGCI and copy each row into a GOrder
' with InitWithResult, so the column list, the INSERT values, the UPDATE list and the row reader
' must stay aligned. Every write method takes a GCommit flag: when set it opens a transaction,
' runs each step only while the previous one succeeded, and hands the final flag to
' EndTransaction. Composite methods such as Transfer therefore pass False to the calls they nest.
' The list methods first call BuildObjectsPadRequest, which recreates a view for each company and
' cash desk, and then query that view. FindFirstOrder and FindNextOrder share the result field, so
' FindNextOrder needs a FindFirstOrder that returned True.
Imports GBasic
Imports GDeclaration

Public Class GMOrder
    ''' <summary>
    ''' Result set held open between FindFirstOrder and FindNextOrder. Every other method declares a
    ''' local result that shadows this field, so only those two use it.
    ''' </summary>
    Private result As GMDBResultSet

    ''' <summary>
    ''' Message numbers passed to FindMessage. EPendingStatus, EClosedStatus, EOrder and EPayment
    ''' feed GetStatusLabel and GetTypeLabel. The EColumn entries give the captions that
    ''' UpdateOrdersPadTable sets on the list columns.
    ''' </summary>
    Private Enum LocalizationEnum
        EPendingStatus = 0
        EClosedStatus = 1
        ECancelledStatus = 2
        EOrder = 3
        EPayment = 4
        EColumnStatus = 5
        EColumnType = 6
        EColumnOrderDate = 7
        EColumnOrderCode = 8
        EColumnClientName = 9
        EColumnClientCode = 10
        EColumnExternalReference = 11
        EColumnAmount = 12
        EColumnDeliveryDate = 13
        EColumnLocation = 14
        EColumnRejection = 15
        EColumnB2BCustomer = 16
    End Enum

	''' <summary>
	''' Resolves a LocalizationEnum number to text within the EGGCGMOrder message domain. Every
	''' status label, type label and column caption in the class is obtained here.
	''' </summary>
	Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
		FindMessage = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMOrder, localizationNumber)
	End Function

    'Classes pour afficher les commandes dans une liste
    Public Enum StatusEnum
        Pending = 0
        Closed = 1
    End Enum

    ''' <summary>
    ''' Separates order rows from payment rows in the list. The member name, through ToString, is
    ''' also the first part of the row Id that FormatId builds in CreateOrdersView.
    ''' </summary>
    Public Enum TypeEnum
        Order = 0
        OrderPayment = 1
    End Enum

    ''' <summary>
    ''' Probes the schema by selecting ContractCustomer_Code from CurrentOrder, and treats the
    ''' schema as current if that query runs. Otherwise it adds ContractCustomer_Code,
    ''' ContractCustomer_CompanyCode and Voucher to the table of every EOrderWorkTable member. It
    ''' returns False at the first ALTER that fails; tables altered before that keep their new
    ''' columns.
    ''' </summary>
    Public Function IsDBUpToDate() As Boolean
        Dim Result As Boolean
        Dim NbRow As Integer
        Dim SQLQuery As String
        Dim resultJustForCheckIfFieldExist As GBasic.GMDBResultSet

        ' TOP 1 keeps the probe small. Only whether the query succeeds is used; the row count is
        ' ignored.
        SQLQuery = "SELECT top 1 ContractCustomer_Code FROM CurrentOrder"
        NbRow = 0
        resultJustForCheckIfFieldExist = Nothing
        Result = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, resultJustForCheckIfFieldExist, NbRow)
        ' The probe result set is closed before any ALTER runs, so no cursor stays open on
        ' CurrentOrder during the schema change.
        If resultJustForCheckIfFieldExist IsNot Nothing Then resultJustForCheckIfFieldExist.Close()

        If Result Then
            IsDBUpToDate = True
            Exit Function
        End If

        ' The members of an enum are the literal fields of its type. The IsLiteral test skips the
        ' instance field that holds an enum value, so only the declared members are turned into
        ' tables.
        For Each fld As System.Reflection.FieldInfo In GetType(GDeclaration.EOrderWorkTable).GetFields
            If fld.IsLiteral = True Then
                ' GetValue(Nothing) reads the constant value of the member, which GetTableName
                ' then maps to a physical table name.
                Dim WorkTable As EOrderWorkTable = CType(fld.GetValue(Nothing), EOrderWorkTable)
                SQLQuery = "ALTER TABLE " & GetTableName(WorkTable)
                ' The three columns are nullable, so existing rows need no value when the columns
                ' are added. InitWithResult, Update and the INSERT all read or write these columns
                ' afterwards.
                SQLQuery = SQLQuery & " ADD ContractCustomer_Code Char(5) NULL,ContractCustomer_CompanyCode Char(5) NULL,Voucher Varchar(32) NULL"
                Result = GGlobal.GGCI.ExecuteQuery(SQLQuery)
                If Not Result Then
                    IsDBUpToDate = False
                    Exit Function
                End If
            End If
        Next
        'ajout du champ Voucher
        IsDBUpToDate = True
    End Function

    ''' <summary>
    ''' Loads into Order the one order of the company that carries the given external reference, and
    ''' tags it with WorkTable. It returns True only when the query runs and exactly one row
    ''' matches; with zero or several matches, Order is left untouched.
    ''' </summary>
    Public Function FindFromRef(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBString, ByVal Ref As GBString, ByRef Order As GOrder) As Boolean
        Dim result As GBasic.GMDBResultSet
        Dim NbRow As Integer
        Dim SQLQuery As String

        result = Nothing
        SQLQuery = "SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM " & GetTableName(WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND ExternalRef" & Ref.VBtoSQLEgal()
        ' The query runs first and fills NbRow, then the count is checked. Two orders sharing one
        ' reference therefore give False, the same as no match at all.
        FindFromRef = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, result, NbRow) And NbRow = 1
        If FindFromRef Then
            InitWithResult(result, Order)
            ' InitWithResult does not set WorkTable, so it is set here. Update and Delete use
            ' Order.WorkTable to address the right table.
            Order.WorkTable = WorkTable
        End If
        If result IsNot Nothing Then result.Close()
    End Function

    'cette méthode cherche le N° de différent commande ayant le même N° de commande externe.
    'La liste de N° de commande externe est ensuite utilisé dans la méthode permettant d'obtenir les commandes pour l'affichage de ces commandes à l'utilisateur.
    'Utile pour la réaffectation des commandes annulée suitée à la réception d'un fichier de transfert de fichier de stock.
    Friend Function FindExternalRefOfCancelledOrderFromDTA(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBString) As List(Of GBString)
        ' Returns Nothing, not an empty list, when the query fails or when no reference occurs
        ' more than once. Callers must test for Nothing before iterating.
        Dim result As GMDBResultSet
        Dim NbRow As Integer
        Dim SQLQuery As String
        Dim isExecute As Boolean

        result = Nothing
        SQLQuery = "SELECT ExternalRef FROM " & GetTableName(WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        ' GROUP BY with HAVING COUNT > 1 keeps only references shared by at least two rows of the
        ' company, and reports each of them once.
        SQLQuery = SQLQuery & " GROUP BY ExternalRef HAVING COUNT(ExternalRef) > 1"
        isExecute = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, result, NbRow)
        ' On the failed or empty path the result set is closed before the early return below. On
        ' success it stays open for the read loop and is closed after it.
        If (Not isExecute OrElse NbRow = 0) AndAlso result IsNot Nothing Then result.Close()
        If Not isExecute OrElse NbRow = 0 Then Return Nothing

		Dim externalReferenceOfCancelledOrder As New List(Of GBString)
		While Not result.EOF
			Dim theExternalReference As New GBString
            ' Each reference gets a fresh GBString, so the list entries do not share one instance.
            theExternalReference.SQLToVB(result.rdoColumns("ExternalRef").Value)
			externalReferenceOfCancelledOrder.Add(theExternalReference)
            result.MoveNext()
        End While
		result.Close()

		Return externalReferenceOfCancelledOrder
	End Function

	''' <summary>
	''' Returns every order of the company that has the given external reference, each tagged with
	''' WorkTable. It gives Nothing when the query fails or nothing matches, so it never returns an
	''' empty list.
	''' </summary>
	Friend Function GetAllFromRef(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBString, ByVal Ref As GBString) As List(Of GOrder)
		Dim result As GBasic.GMDBResultSet
		Dim NbRow As Integer
		Dim SQLQuery As String

		result = Nothing
		SQLQuery = "SELECT " & GetFieldList()
		SQLQuery = SQLQuery & " FROM " & GetTableName(WorkTable)
		SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
		SQLQuery = SQLQuery & " AND ExternalRef" & Ref.VBtoSQLEgal()
        Dim isExecute As Boolean
		isExecute = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, result, NbRow)
		If Not isExecute OrElse NbRow = 0 Then Return Nothing
		Dim orders As New List(Of GOrder)
		While Not result.EOF
			Dim theOrder As New GOrder
			InitWithResult(result, theOrder)
			theOrder.WorkTable = WorkTable
			orders.Add(theOrder)
			result.MoveNext()
		End While
		' The result set is closed only after the loop has copied every row into its own GOrder.
		If result IsNot Nothing Then result.Close()
		Return orders
	End Function

	''' <summary>
	''' Loads an order by its key pair, CompanyCode and Code. Like FindFromRef, it returns True only
	''' when exactly one row matches, and only then is Order filled and tagged with WorkTable.
	''' </summary>
	Public Function Find(ByVal WorkTable As EOrderWorkTable, ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Order As GOrder) As Boolean
        Dim result As GBasic.GMDBResultSet
        Dim NbRow As Integer
        Dim SQLQuery As String

        result = Nothing
        SQLQuery = "SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM " & GetTableName(WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & Code.VBtoSQLEgal()
        Find = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, result, NbRow) And NbRow = 1
        If Find Then
            InitWithResult(result, Order)
            Order.WorkTable = WorkTable
        End If
        If result IsNot Nothing Then result.Close()
    End Function

    ''' <summary>
    ''' Opens a cursor over all orders of a company in WorkTable and loads the first row into Order.
    ''' The result set is left open in the class field for FindNextOrder. With zero rows the set is
    ''' closed and False is returned.
    ''' </summary>
    Public Function FindFirstOrder(ByVal CompanyCode As GBString, ByVal WorkTable As EOrderWorkTable, ByRef Order As GOrder) As Boolean
        Dim SQLQuery As String
        Dim Find As Boolean
        Dim NbRow As Integer

        SQLQuery = "SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM " & GetTableName(WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        ' Writes into the class field result rather than a local, so the cursor outlives this
        ' call.
        Find = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, result, NbRow)
        If NbRow = 0 And (Not result Is Nothing) Then
            result.Close()
            Find = False
        End If

        If Find Then
            InitWithResult(result, Order)
            Order.WorkTable = WorkTable
        End If

        FindFirstOrder = Find
    End Function

    ''' <summary>
    ''' Advances the shared cursor. When it reaches EOF it closes the set and returns False, which
    ''' ends the caller's loop. Must follow a FindFirstOrder call that returned True.
    ''' </summary>
    Public Function FindNextOrder(ByRef Order As GOrder) As Boolean
        Dim Find As Boolean

        Find = True
        ' MoveNext runs before the EOF test because the previous call already delivered the
        ' current row.
        result.MoveNext()
        If result.EOF Then
            Find = False
            result.Close()
        End If
        ' WorkTable is not set here; only FindFirstOrder sets it.
        If Find Then InitWithResult(result, Order)
        FindNextOrder = Find
    End Function

    ''' <summary>
    ''' Returns all orders of one client, matched on company plus client code, as a Collection of
    ''' GOrder tagged with WorkTable. A successful query with no rows gives an empty Collection;
    ''' only a failed query gives Nothing.
    ''' </summary>
    Friend Function GetAllOrders(ByVal Client As GClient, ByVal WorkTable As EOrderWorkTable) As Collection
        Dim result As GBasic.GMDBResultSet
        Dim NbRow As Integer
        Dim SQLQuery As String
        Dim Find As Boolean
        Dim Order As GOrder

        result = Nothing
        GetAllOrders = Nothing
        SQLQuery = "SELECT " & GetFieldList()
        ' The table name is taken from the shared GGlobal.MOrder instance, not from this
        ' instance's GetTableName. Both use the same mapping.
        SQLQuery = SQLQuery & " FROM " & GGlobal.MOrder.GetTableName(WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        Find = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, result, NbRow)
        If Find Then
            GetAllOrders = New Collection
            Do While Not result.EOF
                Order = New GOrder
                InitWithResult(result, Order)
                Order.WorkTable = WorkTable
                GetAllOrders.Add(Order)
                result.MoveNext()
            Loop
        End If
        If result IsNot Nothing Then result.Close()
    End Function

    ''' <summary>
    ''' Same as the overload above, but keeps only orders whose OrderDate is on or before
    ''' ArchiveDate. TransferAllFromClient and the dated DeleteAllFromClient use the same cut-off.
    ''' </summary>
    Friend Function GetAllOrders(ByVal Client As GClient, ByVal WorkTable As EOrderWorkTable, ByVal ArchiveDate As GBDate) As Collection
        Dim result As GBasic.GMDBResultSet
        Dim NbRow As Integer
        Dim SQLQuery As String
        Dim Find As Boolean
        Dim Order As GOrder

        result = Nothing
        GetAllOrders = Nothing
        SQLQuery = "SELECT " & GetFieldList()
        SQLQuery = SQLQuery & " FROM " & GGlobal.MOrder.GetTableName(WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        ' The date literal is rendered for the current database type, because date syntax differs
        ' between the supported drivers.
        SQLQuery = SQLQuery & " AND OrderDate <=" & ArchiveDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        Find = GGlobal.GGCI.ExecuteQueryWithResult(SQLQuery, result, NbRow)
        If Find Then
            GetAllOrders = New Collection
            Do While Not result.EOF
                Order = New GOrder
                InitWithResult(result, Order)
                Order.WorkTable = WorkTable
                GetAllOrders.Add(Order)
                result.MoveNext()
            Loop
        End If
        If result IsNot Nothing Then result.Close()
    End Function

    ''' <summary>
    ''' Copies one row of a query built from GetFieldList into Order. Columns are read by name, so
    ''' the SELECT must include every one of them. Order must already hold its member objects,
    ''' because only their values are assigned here.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Order As GOrder)
        Order.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        Order.Code.SQLToVB(result.rdoColumns("Code"))
        Order.Client_Code.SQLToVB(result.rdoColumns("Client_Code"))
        ' OrderDate and ExpectedSaleDate are assigned directly. Explicit NULL handling is reserved
        ' for EditionDate, InsertDate and CancelDate.
        Order.OrderDate.Value = result.rdoColumns("OrderDate").Value
        Order.OrderSource_ListCode.SQLToVB(result.rdoColumns("OrderSource_ListCode"))
        Order.SendToHome.Value = result.rdoColumns("SendToHome").Value

        Order.SaleCashDeskModel.SQLToVB(result.rdoColumns("SaleCashDeskModel"))
        Order.Address1.SQLToVB(result.rdoColumns("Address1"))
        Order.Address2.SQLToVB(result.rdoColumns("Address2"))
        Order.Address3.SQLToVB(result.rdoColumns("Address3"))
        Order.PostCode.SQLToVB(result.rdoColumns("PostCode"))
        Order.Town.SQLToVB(result.rdoColumns("Town"))
        Order.Country_ListCode.SQLToVB(result.rdoColumns("Country_ListCode"))

        Order.ExpectedSaleDate.Value = result.rdoColumns("ExpectedSaleDate").Value
        ' A NULL date becomes the GBDate null marker through SetDateTimeNull rather than a value
        ' assignment. AddNewIntoWorkTable later writes the marker back with DateTimeVBtoSQL.
        If IsDBNull(result.rdoColumns("EditionDate").Value) Then
            Call Order.EditionDate.SetDateTimeNull()
        Else
            Order.EditionDate.Value = result.rdoColumns("EditionDate").Value
        End If
        If IsDBNull(result.rdoColumns("InsertDate").Value) Then
            Call Order.InsertDate.SetDateTimeNull()
        Else
            Order.InsertDate.Value = result.rdoColumns("InsertDate").Value
        End If
        If IsDBNull(result.rdoColumns("CancelDate").Value) Then
            Call Order.CancelDate.SetDateTimeNull()
        Else
            Order.CancelDate.Value = result.rdoColumns("CancelDate").Value
        End If
        Order.CancelReason_ListCode.SQLToVB(result.rdoColumns("CancelReason_ListCode"))
        Order.TotalAmount.Value = result.rdoColumns("TotalAmount").Value
        Order.ExternalRef.SQLToVB(result.rdoColumns("ExternalRef"))
        Order.Comment.SQLToVB(result.rdoColumns("Comment"))
        Order.Status_ListCode.SQLToVB(result.rdoColumns("Status_ListCode"))
        Order.InternalStatus = result.rdoColumns("InternalStatus").Value
        ' These last three columns are the ones IsDBUpToDate adds, so this read needs that upgrade
        ' to have run on the table being queried.
        Order.ContractCustomer_Code.SQLToVB(result.rdoColumns("ContractCustomer_Code").Value)
        Order.ContractCustomer_CompanyCode.SQLToVB(result.rdoColumns("ContractCustomer_CompanyCode").Value)
        Order.Voucher.SQLToVB(result.rdoColumns("Voucher").Value)

    End Sub

    ''' <summary>
    ''' The only source of the column list for SELECT, INSERT and INSERT…SELECT. AddNewIntoWorkTable
    ''' appends its values in exactly this order. A column added here also needs a value there, a
    ''' read in InitWithResult and, if it is editable, an entry in Update.
    ''' </summary>
    Private Function GetFieldList() As String
        Dim result As String

        result = "CompanyCode,Code,Client_Code,OrderDate,OrderSource_ListCode,SendToHome"
        result = result & ",SaleCashDeskModel,Address1,Address2,Address3,PostCode,Town,Country_ListCode"
        result = result & ",ExpectedSaleDate,EditionDate,InsertDate,CancelDate,CancelReason_ListCode"
        result = result & ",TotalAmount,ExternalRef,Comment,Status_ListCode,InternalStatus"
        result = result & ",ContractCustomer_Code,ContractCustomer_CompanyCode,Voucher"

        Return result
    End Function

    ''' <summary>
    ''' Maps a work table to its physical table. Any value not listed reads and writes CurrentOrder.
    ''' </summary>
    Public Function GetTableName(ByVal WorkTable As EOrderWorkTable) As String
        Dim TableName As String

        Select Case WorkTable
            Case EOrderWorkTable.EOWTCurrent
				TableName = "CurrentOrder"
			Case EOrderWorkTable.EOWTCancel
				TableName = "CancelOrder"
			Case EOrderWorkTable.EOWTEdit
				TableName = "EditOrder"
            Case EOrderWorkTable.EOWTArchive
                TableName = "ArchiveOrder"
			Case Else
				TableName = "CurrentOrder"
		End Select

        Return TableName
	End Function

	''' <summary>
	''' Inserts Order into the table named by its own WorkTable. See AddNewIntoWorkTable for the
	''' changes made to Order before the write.
	''' </summary>
	Public Function AddNew(ByRef Order As GOrder, ByRef GCommit As Boolean) As Boolean
		Return AddNewIntoWorkTable(Order.WorkTable, Order, GCommit)
	End Function

    ''' <summary>
    ''' Changes Order before writing. List codes go through SetListCode, InternalStatus is increased
    ''' by the numeric value of WorkTable, and EditionDate or CancelDate is stamped with the current
    ''' time for the edit and cancel tables. The changes stay on the caller's object even if the
    ''' insert fails.
    ''' </summary>
    Private Function AddNewIntoWorkTable(ByVal WorkTable As EOrderWorkTable, ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String

        AddNewIntoWorkTable = True

        SetAllListCodes(Order)
        ' Example: an order with InternalStatus 0, inserted into a work table whose enum value is
        ' n, gets InternalStatus n. TransferAllFromClient sets the value outright instead of
        ' adding.
        Order.InternalStatus = Order.InternalStatus + WorkTable
        If WorkTable = EOrderWorkTable.EOWTEdit Then
            Order.EditionDate.Value = Now
        ElseIf WorkTable = EOrderWorkTable.EOWTCancel Then
            Order.CancelDate.Value = Now
        End If
        ' The statement lists columns in GetFieldList order, and the values below follow that
        ' order one for one.
        SQLQuery = "INSERT INTO " & GetTableName(WorkTable)
        SQLQuery = SQLQuery & "(" & GetFieldList()
        SQLQuery = SQLQuery & ") VALUES (" & Order.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.Client_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.OrderDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & "," & Order.OrderSource_ListCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.SendToHome.VBtoSQL(GGlobal.GGCI.BaseType)
        ' When SendToHome is true, SaleCashDeskModel is written as the literal '*' and the address
        ' is kept. Otherwise the five address columns are blanked and Country_ListCode is written
        ' as '*'. Both branches fill the same seven slots, SaleCashDeskModel through
        ' Country_ListCode.
        If Order.SendToHome.Value Then
            SQLQuery = SQLQuery & ", '*'"
            SQLQuery = SQLQuery & "," & Order.Address1.VBtoSQL
            SQLQuery = SQLQuery & "," & Order.Address2.VBtoSQL
            SQLQuery = SQLQuery & "," & Order.Address3.VBtoSQL
            SQLQuery = SQLQuery & "," & Order.PostCode.VBtoSQL
            SQLQuery = SQLQuery & "," & Order.Town.VBtoSQL
            SQLQuery = SQLQuery & "," & Order.Country_ListCode.VBtoSQL
        Else
            SQLQuery = SQLQuery & "," & Order.SaleCashDeskModel.VBtoSQL
            SQLQuery = SQLQuery & ", '" & String.Empty & "'"
            SQLQuery = SQLQuery & ", '" & String.Empty & "'"
            SQLQuery = SQLQuery & ", '" & String.Empty & "'"
            SQLQuery = SQLQuery & ", '" & String.Empty & "'"
            SQLQuery = SQLQuery & ", '" & String.Empty & "'"
            SQLQuery = SQLQuery & ", '*'"
        End If
        SQLQuery = SQLQuery & "," & Order.ExpectedSaleDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & "," & Order.EditionDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & "," & Order.InsertDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & "," & Order.CancelDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & "," & Order.CancelReason_ListCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.TotalAmount.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.Comment.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.Status_ListCode.VBtoSQL
        ' InternalStatus is concatenated as a bare number, with no quoting.
        SQLQuery = SQLQuery & "," & Order.InternalStatus
        SQLQuery = SQLQuery & "," & Order.ContractCustomer_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.ContractCustomer_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & Order.Voucher.VBtoSQL
        SQLQuery = SQLQuery & ")"
        ' With GCommit set, a failed BeginTransaction skips the insert and EndTransaction receives
        ' False. Without GCommit the caller's transaction governs, and only the insert result is
        ' returned.
        If GCommit Then AddNewIntoWorkTable = GGlobal.GGCI.BeginTransaction()
        If AddNewIntoWorkTable Then AddNewIntoWorkTable = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(AddNewIntoWorkTable)

        Return AddNewIntoWorkTable
    End Function

    ''' <summary>
    ''' Rewrites every column except CompanyCode, Code, EditionDate, InsertDate and CancelDate in
    ''' the table named by Order.WorkTable, matching on CompanyCode and Code. Unlike
    ''' AddNewIntoWorkTable, it does not change InternalStatus or any dates on the object.
    ''' </summary>
    Public Function Update(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String

        Update = True
        SetAllListCodes(Order)

        SQLQuery = "UPDATE " & GetTableName(Order.WorkTable)
        SQLQuery = SQLQuery & " SET Client_Code=" & Order.Client_Code.VBtoSQL
        SQLQuery = SQLQuery & ",OrderDate=" & Order.OrderDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & ",OrderSource_ListCode=" & Order.OrderSource_ListCode.VBtoSQL
        SQLQuery = SQLQuery & ",SendToHome=" & Order.SendToHome.VBtoSQL(GGlobal.GGCI.BaseType)
        ' Follows the same SendToHome rule as the insert, so switching an order away from home
        ' delivery clears its stored address.
        If Order.SendToHome.Value Then
            SQLQuery = SQLQuery & ",SaleCashDeskModel='*'"
            SQLQuery = SQLQuery & ",Address1=" & Order.Address1.VBtoSQL
            SQLQuery = SQLQuery & ",Address2=" & Order.Address2.VBtoSQL
            SQLQuery = SQLQuery & ",Address3=" & Order.Address3.VBtoSQL
            SQLQuery = SQLQuery & ",PostCode=" & Order.PostCode.VBtoSQL
            SQLQuery = SQLQuery & ",Town=" & Order.Town.VBtoSQL
            SQLQuery = SQLQuery & ",Country_ListCode=" & Order.Country_ListCode.VBtoSQL
        Else
            SQLQuery = SQLQuery & ",SaleCashDeskModel=" & Order.SaleCashDeskModel.VBtoSQL
            SQLQuery = SQLQuery & ",Address1='" & String.Empty & "'"
            SQLQuery = SQLQuery & ",Address2='" & String.Empty & "'"
            SQLQuery = SQLQuery & ",Address3='" & String.Empty & "'"
            SQLQuery = SQLQuery & ",PostCode='" & String.Empty & "'"
            SQLQuery = SQLQuery & ",Town='" & String.Empty & "'"
            SQLQuery = SQLQuery & ",Country_ListCode='*'"
        End If
        SQLQuery = SQLQuery & ",ExpectedSaleDate=" & Order.ExpectedSaleDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        SQLQuery = SQLQuery & ",CancelReason_ListCode=" & Order.CancelReason_ListCode.VBtoSQL
        SQLQuery = SQLQuery & ",TotalAmount=" & Order.TotalAmount.VBtoSQL
        SQLQuery = SQLQuery & ",ExternalRef=" & Order.ExternalRef.VBtoSQL
        SQLQuery = SQLQuery & ",Comment=" & Order.Comment.VBtoSQL
        SQLQuery = SQLQuery & ",Status_ListCode=" & Order.Status_ListCode.VBtoSQL
        SQLQuery = SQLQuery & ",InternalStatus=" & Order.InternalStatus
        SQLQuery = SQLQuery & ",ContractCustomer_Code=" & Order.ContractCustomer_Code.VBtoSQL
        SQLQuery = SQLQuery & ",ContractCustomer_CompanyCode=" & Order.ContractCustomer_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & ",Voucher=" & Order.Voucher.VBtoSQL
        ' The key pair in the WHERE clause comes from the object, so an Update cannot change an
        ' order's company or code.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & Order.Code.VBtoSQLEgal()

        If GCommit Then Update = GGlobal.GGCI.BeginTransaction()
        If Update Then Update = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(Update)
    End Function

    ''' <summary>
    ''' Removes the single order row identified by CompanyCode and Code from Order.WorkTable.
    ''' Dependent rows are not touched here; DeleteAllOrder removes them. The method is private, and
    ''' its two callers, Transfer and DeleteAllOrder, both pass GCommit False.
    ''' </summary>
    Private Function Delete(ByVal Order As GOrder, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String

        Delete = True

        SQLQuery = "DELETE FROM " & GetTableName(Order.WorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Order.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Code" & Order.Code.VBtoSQLEgal()
        If GCommit Then Call GGlobal.GGCI.BeginTransaction()
        If Delete Then Delete = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(Delete)
    End Function

    ''' <summary>
    ''' Moves one order to NewWorkTable in three steps: insert the copy, move the dependent sale
    ''' rows through MSOOrder, then delete the source row. AddNewIntoWorkTable does not change
    ''' Order.WorkTable, so Delete still finds the row in the old table. Any failed step stops the
    ''' chain, and EndTransaction receives False.
    ''' </summary>
    Public Function Transfer(ByRef Order As GOrder, ByRef NewWorkTable As EOrderWorkTable, ByRef GCommit As Boolean) As Boolean
        Transfer = True

        If GCommit Then Transfer = GGlobal.GGCI.BeginTransaction()
        ' Nested calls pass False, so only this method opens and ends the transaction.
        If Transfer Then Transfer = AddNewIntoWorkTable(NewWorkTable, Order, False)
        If Transfer Then Transfer = GGlobal.MSOOrder.TransferAllFromOrder(Order, NewWorkTable, False)
        If Transfer Then Transfer = Delete(Order, False)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(Transfer)
    End Function

    ''' <summary>
    ''' Bulk version of Transfer for one client. It copies the client's orders dated on or before
    ''' ArchiveDate from the source table to the destination with INSERT…SELECT, restamps them,
    ''' moves their sale rows, then deletes them from the source.
    ''' </summary>
    Public Function TransferAllFromClient(ByVal Client As GClient, ByVal ArchiveDate As GBDate, ByVal SaleSourceTable As EOrderWorkTable, ByVal SaleDestinationTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String

        TransferAllFromClient = True
        If GCommit Then TransferAllFromClient = GGlobal.GGCI.BeginTransaction()

        'copier tout dans Vente ArchiveOrder
        If TransferAllFromClient Then
            ' INSERT…SELECT copies the rows inside the database with the shared column list on
            ' both sides, so no GOrder objects are built.
            SQLQuery = "INSERT INTO " & GGlobal.MOrder.GetTableName(SaleDestinationTable) & " (" & GetFieldList() & ")"
            SQLQuery = SQLQuery & " SELECT " & GetFieldList()
            SQLQuery = SQLQuery & " FROM " & GGlobal.MOrder.GetTableName(SaleSourceTable)
            SQLQuery = SQLQuery & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND Client_Code" & Client.Code.VBtoSQLEgal()
            SQLQuery = SQLQuery & " AND OrderDate <=" & ArchiveDate.DateVBtoSQL(GGlobal.GGCI.BaseType)

            ' If the copy fails, the check below skips the UPDATE, and the remaining steps are
            ' skipped too.
            TransferAllFromClient = GGlobal.GGCI.ExecuteQuery(SQLQuery)

            SQLQuery = "UPDATE " & GGlobal.MOrder.GetTableName(SaleDestinationTable)
            ' This UPDATE filters only on InternalStatus. Every row of the destination table whose
            ' InternalStatus equals the source work-table value gets the new InsertDate and
            ' status, not just the rows copied above.
            SQLQuery = SQLQuery & " SET InsertDate=" & GBasic.GBDate.DateVBtoSQL(Now, GGlobal.GGCI.BaseType)
            SQLQuery = SQLQuery & ",InternalStatus=" & SaleDestinationTable
            SQLQuery = SQLQuery & " WHERE InternalStatus=" & SaleSourceTable
            If TransferAllFromClient Then TransferAllFromClient = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        End If

        ' Sale rows are moved with the same client and date cut-off before the source orders are
        ' deleted.
        If TransferAllFromClient Then TransferAllFromClient = GGlobal.MSOOrder.TransferAllFromClient(Client, SaleSourceTable, SaleDestinationTable, ArchiveDate, False)

        If TransferAllFromClient Then TransferAllFromClient = DeleteAllFromClient(Client, SaleSourceTable, ArchiveDate, False)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(TransferAllFromClient)
    End Function

    ''' <summary>
    ''' Deletes every order of the client in OldWorkTable, whatever its date. Dependent rows are not
    ''' removed here.
    ''' </summary>
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EOrderWorkTable, ByVal GCommit As Boolean) As Boolean
        Dim SQLQuery As String

        DeleteAllFromClient = True

        SQLQuery = "DELETE FROM " & GetTableName(OldWorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        If GCommit Then DeleteAllFromClient = GGlobal.GGCI.BeginTransaction()
        If DeleteAllFromClient Then DeleteAllFromClient = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(DeleteAllFromClient)
    End Function

    ''' <summary>
    ''' Dated variant: removes only orders whose OrderDate is on or before ArchiveDate. These are
    ''' the same rows that TransferAllFromClient copied.
    ''' </summary>
    Public Function DeleteAllFromClient(ByVal Client As GClient, ByVal OldWorkTable As EOrderWorkTable, ByVal ArchiveDate As GBDate, ByVal GCommit As Boolean) As Boolean
        Dim result As Boolean
        Dim SQLQuery As String

        result = True

        SQLQuery = "DELETE FROM " & GetTableName(OldWorkTable)
        SQLQuery = SQLQuery & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND OrderDate <= " & ArchiveDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
        If GCommit Then result = GGlobal.GGCI.BeginTransaction()
        If result Then result = GGlobal.GGCI.ExecuteQuery(SQLQuery)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(result)

        Return result
    End Function

    ''' <summary>
    ''' Deletes the order's dependent rows first and the order row last. When GCommit is set both
    ''' run in one transaction, so a failure in the dependents skips the order row deletion.
    ''' </summary>
    Public Function DeleteAllOrder(ByRef Order As GOrder, ByRef GCommit As Boolean) As Boolean
        Dim result As Boolean

        result = True

        If GCommit Then result = GGlobal.GGCI.BeginTransaction()

        If result Then
            result = DeleteAllSOOrder(Order, False)
        End If
        If result Then result = Delete(Order, False)
        If GCommit Then Call GGlobal.GGCI.EndTransaction(result)

        Return result
    End Function

    ''' <summary>
    ''' Removes the rows linked to the order, through MSMIOrder and then MSOOrder, and stops at the
    ''' first failure. The order row itself is kept.
    ''' </summary>
    Public Function DeleteAllSOOrder(ByRef Order As GOrder, ByRef GCommit As Boolean) As Boolean
        Dim result As Boolean

        result = True

        If GCommit Then result = GGlobal.GGCI.BeginTransaction()
        ' Supression automatique des donnees associes aux commandes
		If result Then result = GGlobal.MSMIOrder.DeleteAllFromOrder(Order, False)
        ' Runs only if the MSMIOrder deletion succeeded, so a failure there leaves the MSOOrder
        ' rows in place.
        If result Then result = GGlobal.MSOOrder.DeleteAllFromOrder(Order, False)

        If GCommit Then Call GGlobal.GGCI.EndTransaction(result)

        Return result
    End Function

    ''' <summary>
    ''' Amount is created when Nothing and reset to 0, so it stays 0 when the client has no orders
    ''' and SUM gives NULL. The sum is filtered on the client's company and code. The return
    ''' value tells whether the query ran.
    ''' </summary>
    Public Function GetOrderTotal(ByVal Client As GClient, ByVal Edited As Boolean, ByRef Amount As GBDouble) As Boolean
        Dim SQLQuery As String
        Dim Dt As System.Data.DataTable
        Dim Result As Boolean

        If Amount Is Nothing Then
            Amount = New GBDouble
        End If
        Amount.Value = 0.0


        SQLQuery = "SELECT SUM(TotalAmount)"
        ' Edited picks the edit table, otherwise the current table. The names come from
        ' GGCI.GetOrderTableName rather than from this class's GetTableName.
        SQLQuery = SQLQuery & " FROM " & IIf(Edited, GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTEdit), GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTCurrent))
        SQLQuery = SQLQuery & " WHERE Client_Code" & Client.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Dt = New System.Data.DataTable()
        Result = GGlobal.GGCI.ExecuteQueryWithResultNoNbr(SQLQuery, Dt)
        ' The returned flag is independent of this check: a failed query still leaves Amount at 0.
        If Dt.Rows.Count > 0 Then
            If Not TypeOf Dt.Rows.Item(0).Item(0) Is DBNull Then
                Amount.Value = Dt.Rows.Item(0).Item(0)
            End If
        End If
        GetOrderTotal = Result
    End Function

    ''' <summary>
    ''' Passes each list-code field through SetListCode before a write. AddNewIntoWorkTable and
    ''' Update both call it, so inserted and updated rows get the same treatment.
    ''' </summary>
    Private Sub SetAllListCodes(ByRef O As GOrder)
        SetListCode(O.OrderSource_ListCode)
        SetListCode(O.Country_ListCode)
        SetListCode(O.Status_ListCode)
        SetListCode(O.CancelReason_ListCode)
        SetListCode(O.SaleCashDeskModel)
    End Sub

    ''' <summary>
    ''' Maps a list status to its order and payment table names. Any other status leaves both ByRef
    ''' arguments unchanged.
    ''' </summary>
    Private Sub GetTableNames(ByVal sStatus As StatusEnum, ByRef order As String, ByRef orderPayment As String)
        Select Case sStatus
            Case StatusEnum.Pending
                order = "CurrentOrder"
                orderPayment = "CurrentPaymentOrder"
            Case StatusEnum.Closed
                order = "EditOrder"
                orderPayment = "EncashPaymentOrder"
        End Select
    End Sub

    ''' <summary>
    ''' Fills table with one page of the order list for a company. BuildObjectsPadRequest recreates
    ''' the view and supplies the SELECT, ORDER BY, reversed ORDER BY and WHERE clauses. A FROM
    ''' clause built from nested TOP queries then selects the rows of currentPageNumber. Without any
    ''' filter, table receives only the column layout and filteredObjectsNumber is 0. Column
    ''' captions are localized at the end.
    ''' </summary>
    Public Function UpdateOrdersPadTable(ByVal companyCode As GBString,
                                         ByVal filtersFromString As Dictionary(Of String, GBString),
                                         ByVal filtersFromInfoList As Dictionary(Of String, GBString),
                                         ByVal filtersFromTimePeriod As Dictionary(Of String, GBTimePeriod),
                                         ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection),
                                         ByVal currentPageNumber As Integer,
                                         ByRef table As DataTable,
                                         ByRef filteredObjectsNumber As Integer) As Boolean
        Dim viewName As String
        Dim filterExist As Boolean

        'Construction de la clause SELECT; INNER JOIN et ORDER BY HERE
        Dim selectClause As New Text.StringBuilder
        Dim orderByClause As New Text.StringBuilder
        Dim reverseOrderByClause As New Text.StringBuilder
        Dim whereClause As New Text.StringBuilder

        BuildObjectsPadRequest(companyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, sortDirections, selectClause, orderByClause, reverseOrderByClause, whereClause)

        'Construction de la clause FROM
        viewName = GetOrdersViewTableName(companyCode)
        ' Counting and paging happen only when ExistAtLeastOneFilter reports a filter; otherwise
        ' no order rows are fetched at all.
        filterExist = ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList, filtersFromTimePeriod)
        If filterExist Then
            'Si au moins un filtre est utilisé, on récupère le nombre d'objet filtrés.
            Dim countRequest As New System.Text.StringBuilder(String.Concat("SELECT COUNT(*) FROM ", viewName & " "))
            countRequest.Append(whereClause.ToString)
            Dim countTable As DataTable = Nothing
            ' If the count query fails, filteredObjectsNumber keeps the value the caller passed
            ' in.
            If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(countRequest.ToString, countTable) Then
                filteredObjectsNumber = countTable.Rows(0).Item(0)
            End If

            'Construction de la jointure (INNER JOIN)
            Dim maxPageNumber As Integer = 0
            ' Pages hold 50 rows. Example: 120 filtered rows give 120 \ 50 + 1 = 3 pages, 100 rows
            ' give exactly 2, and 0 rows still count as one page.
            If filteredObjectsNumber = 0 Then
                maxPageNumber = 1
            Else
                If filteredObjectsNumber Mod 50 = 0 Then
                    maxPageNumber = filteredObjectsNumber \ 50
                Else
                    maxPageNumber = filteredObjectsNumber \ 50 + 1
                End If
            End If

            Dim FromClause As New Text.StringBuilder
            ' whereClause is empty only when BuildObjectsPadRequest stopped because the view could
            ' not be built. A negative page number also takes this branch and reads the whole
            ' filtered view without paging.
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                FromClause.Append(String.Concat(" FROM " & viewName))
            ElseIf currentPageNumber = 1 Then
                FromClause.Append(String.Concat(" FROM (SELECT TOP "))
                FromClause.Append(50.ToString)
                FromClause.Append(String.Concat(" o.* FROM " & viewName & " AS o"))
                If whereClause.Length > 0 Then
                    Dim innerJoin As New Text.StringBuilder(whereClause.ToString)
                    ' Inside the subquery the view is aliased o, so viewName-qualified references
                    ' are renamed to o.
                    innerJoin.Replace(viewName & ".", "o.")
                    FromClause.Append(innerJoin.ToString)
                End If
                Dim newOrderBy As New Text.StringBuilder(orderByClause.ToString)
                newOrderBy.Replace(viewName & ".", "o.")
                FromClause.Append(newOrderBy.ToString)
                FromClause.Append(String.Concat(") AS " & viewName))
            ElseIf currentPageNumber = maxPageNumber Then
                Dim lastPageNumber As Integer = filteredObjectsNumber - ((maxPageNumber - 1) * 50)
                ' A zero remainder is raised to a full page of 50 rows.
                If lastPageNumber = 0 Then
                    lastPageNumber = 50
                End If
                FromClause.Append(String.Concat(" FROM (SELECT TOP "))
                FromClause.Append(lastPageNumber.ToString)
                FromClause.Append(String.Concat(" o.* FROM " & viewName & " AS o"))
                If whereClause.Length > 0 Then
                    Dim innerJoin As New Text.StringBuilder(whereClause.ToString)
                    innerJoin.Replace(viewName & ".", "o.")
                    FromClause.Append(innerJoin.ToString())
                End If
                Dim newOrderBy As New Text.StringBuilder(reverseOrderByClause.ToString)
                newOrderBy.Replace(viewName & ".", "o.")
                FromClause.Append(newOrderBy.ToString)
                FromClause.Append(String.Concat(") AS " & viewName))
            ElseIf currentPageNumber > maxPageNumber / 2 Then
                Dim lastPageNumber As Integer = filteredObjectsNumber - ((currentPageNumber - 1) * 50)
                FromClause.Append(String.Concat(" FROM (SELECT TOP "))
                FromClause.Append(50)
                FromClause.Append(String.Concat(" o1.* FROM (SELECT TOP "))
                FromClause.Append(lastPageNumber.ToString)
                FromClause.Append(String.Concat(" o2.* FROM " & viewName & " AS o2"))
                If whereClause.Length > 0 Then
                    Dim innerJoin As New Text.StringBuilder(whereClause.ToString)
                    innerJoin.Replace(viewName & ".", "o2.")
                    FromClause.Append(innerJoin.ToString())
                End If
                Dim newOrderBy As New Text.StringBuilder(reverseOrderByClause.ToString)
                newOrderBy.Replace(viewName & ".", "o2.")
                FromClause.Append(newOrderBy.ToString)
                ' The middle query repeats the filters on alias o1, then sorts in normal order, so
                ' its TOP 50 keeps the earliest of the rows taken from the end.
                FromClause.Append(String.Concat(") AS o1 "))
                If whereClause.Length > 0 Then
                    Dim innerJoin As New Text.StringBuilder(whereClause.ToString)
                    innerJoin.Replace(viewName & ".", "o1.")
                    FromClause.Append(innerJoin.ToString)
                End If
                Dim outerOrderBy As New Text.StringBuilder(orderByClause.ToString)
                outerOrderBy.Replace(viewName & ".", "o1.")
                FromClause.Append(outerOrderBy.ToString)
                FromClause.Append(String.Concat(") AS " & viewName))
            Else
                ' Pages in the first half are read from the start. The inner query takes the first
                ' page × 50 rows in normal order, and the middle query keeps the last 50 of them
                ' by sorting in reverse. Example: page 3 takes the TOP 150 and then rows 150 down
                ' to 101, which the outer ORDER BY puts back in order.
                Dim lastPageNumber As Integer = (currentPageNumber) * 50
                FromClause.Append(String.Concat(" FROM (SELECT TOP "))
                FromClause.Append(50)
                FromClause.Append(String.Concat(" o1.* FROM (SELECT TOP "))
                FromClause.Append(lastPageNumber.ToString)
                FromClause.Append(String.Concat(" o2.* FROM " & viewName & " AS o2"))
                If whereClause.Length > 0 Then
                    Dim innerJoin As New Text.StringBuilder(whereClause.ToString)
                    innerJoin.Replace(viewName & ".", "o2.")
                    FromClause.Append(innerJoin.ToString())
                End If
                Dim newOrderBy As New Text.StringBuilder(orderByClause.ToString)
                newOrderBy.Replace(viewName & ".", "o2.")
                FromClause.Append(newOrderBy.ToString)
                FromClause.Append(String.Concat(") AS o1 "))
                If whereClause.Length > 0 Then
                    Dim innerJoin As New Text.StringBuilder(whereClause.ToString)
                    innerJoin.Replace(viewName & ".", "o1.")
                    FromClause.Append(innerJoin.ToString)
                End If
                ' The middle query sorts in reverse, so its TOP 50 picks the tail of the inner
                ' selection, which is the requested page.
                Dim outerOrderBy As New Text.StringBuilder(reverseOrderByClause.ToString)
                outerOrderBy.Replace(viewName & ".", "o1.")
                FromClause.Append(outerOrderBy.ToString)
                FromClause.Append(String.Concat(") AS " & viewName))
            End If


            'Exécution de la requête
            If Not GGlobal.GGCI.ExecuteQueryWithResultNoNbr(selectClause.ToString & FromClause.ToString & whereClause.ToString & orderByClause.ToString(), table) Then Return False
        Else
            filteredObjectsNumber = 0
            ' WHERE 1=2 matches no row, so table receives the view's columns with no data.
            Dim requestWithoutFilter As String = String.Concat(selectClause.ToString & " FROM " & viewName & " WHERE 1=2")
            If Not GGlobal.GGCI.ExecuteQueryWithResultNoNbr(requestWithoutFilter, table) Then Return False
        End If

        'Définition du prompt des colonnes
        Dim column As DataColumn
        ' Captions are set by column name. Id and OrderCode share the order-code caption, and any
        ' column not listed keeps its default caption.
        For Each column In table.Columns
            Select Case column.ColumnName
                Case "Id" : column.Caption = FindMessage(LocalizationEnum.EColumnOrderCode)
                Case "StatusLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnStatus)
                Case "ClientName" : column.Caption = FindMessage(LocalizationEnum.EColumnClientName)
                Case "ClientCode" : column.Caption = FindMessage(LocalizationEnum.EColumnClientCode)
                Case "B2BCustomerLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnB2BCustomer)
                Case "TypeLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnType)
                Case "OrderDate" : column.Caption = FindMessage(LocalizationEnum.EColumnOrderDate)
                Case "OrderCode" : column.Caption = FindMessage(LocalizationEnum.EColumnOrderCode)
                Case "ExternalReference" : column.Caption = FindMessage(LocalizationEnum.EColumnExternalReference)
                Case "DeliveryDate" : column.Caption = FindMessage(LocalizationEnum.EColumnDeliveryDate)
                Case "LocationLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnLocation)
                Case "RejectionLabel" : column.Caption = FindMessage(LocalizationEnum.EColumnRejection)
                Case "Amount" : column.Caption = FindMessage(LocalizationEnum.EColumnAmount)
            End Select
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns the localized label for a status, or Nothing for a value outside the enum.
    ''' CreateOrdersView writes these labels into the view and compares the StatusLabel filter text
    ''' against them.
    ''' </summary>
    Public Shared Function GetStatusLabel(ByVal status As StatusEnum) As String
        Select Case status
            Case StatusEnum.Pending
                Return FindMessage(LocalizationEnum.EPendingStatus)
            Case StatusEnum.Closed
                Return FindMessage(LocalizationEnum.EClosedStatus)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Returns the localized label for a row type, or Nothing for a value outside the enum. The
    ''' view stores it in TypeLabel, where it can be sorted and filtered like any other text column.
    ''' </summary>
    Public Shared Function GetTypeLabel(ByVal type As TypeEnum) As String
        Select Case type
            Case TypeEnum.Order
                Return FindMessage(LocalizationEnum.EOrder)
            Case TypeEnum.OrderPayment
                Return FindMessage(LocalizationEnum.EPayment)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds the view behind the order list as a UNION of four selects per status: orders with
    ''' and without a B2B contract customer, and payments with and without one. A StatusLabel filter
    ''' whose text equals the Pending or Closed label narrows the union to that status; otherwise
    ''' both statuses are included. The previous view, or table on Access, is dropped first. That
    ''' result is not checked, so creation is attempted even when nothing existed to drop.
    ''' </summary>
    Private Function CreateOrdersView(ByVal companyCode As GBString, ByVal filtersFromInfoList As Dictionary(Of String, GBString)) As Boolean
        'Récupération des informations nécessaires
        Dim currentDate As GBasic.GBDate
        Dim userCultureInfo As System.Globalization.DateTimeFormatInfo
        Dim userShortDatePattern As String
        ' Starts with both statuses. A StatusLabel filter matching neither label leaves both in
        ' place.
        Dim defaultStatusFilter() As StatusEnum = {StatusEnum.Pending, StatusEnum.Closed}

        'si l'utilisateur a postionné un filtre sur le statut de commande, on l'utilise comme filtre DB sinon tout est affiché
        If filtersFromInfoList.Count > 0 AndAlso filtersFromInfoList.ContainsKey("StatusLabel") Then
            ' The filter is compared with the localized label, so it only narrows the statuses
            ' when it holds exactly the text that GetStatusLabel returns.
            If filtersFromInfoList("StatusLabel").Value = GetStatusLabel(StatusEnum.Pending) Then
                defaultStatusFilter = {StatusEnum.Pending}
            ElseIf filtersFromInfoList("StatusLabel").Value = GetStatusLabel(StatusEnum.Closed) Then
                defaultStatusFilter = {StatusEnum.Closed}
            End If
        End If

        userCultureInfo = New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name, True).DateTimeFormat
        userShortDatePattern = userCultureInfo.ShortDatePattern
        currentDate = New GBDate
        currentDate.SetDateNull()

        'Construction de la requete SQL (Union de commandes en cours et en correction)
        Dim request As New Text.StringBuilder
        For Each stat As StatusEnum In defaultStatusFilter
            ' Status blocks are joined by UNION. Each block opens with its own parentheses, which
            ' are closed at the end of the loop body.
            If request.Length > 0 Then request.Append(" UNION ")
            'commande B2B avec commanditaire
            request.Append("(")
            request.Append("(")
            ' First block: orders of clients that have a contract customer.
            request.Append("SELECT ")
            ' Status and type labels are embedded as quoted literals through GBString.VBtoSQL, so
            ' every row carries the display text that sorting and filtering use.
            request.Append(GBString.VBtoSQL(GetStatusLabel(stat)) & " AS StatusLabel")
            request.Append(", B.Code As B2BCustomer")
            ' The company's B2BOrderBy setting decides how the B2B label reads. For code C01 and
            ' label Shop it gives either "C01 Shop" or "Shop (C01)", and sorting on
            ' B2BCustomerLabel follows that choice.
            Dim theCompany As GData.GCompany = GData.GDataProxy.GetCompany(UpgradeSupport.GDataGDGlobal_definst.GD.CompanyCode)
            If theCompany IsNot Nothing AndAlso theCompany.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.EOCCCode Then
                request.Append(", LTRIM(RTRIM(B.Code)) + ' ' + LTRIM(RTRIM(B.Label)) As B2BCustomerLabel")
            Else
                request.Append(", LTRIM(RTRIM(B.Label)) + ' (' + LTRIM(RTRIM(B.Code)) + ')' As B2BCustomerLabel")
            End If
            request.Append(", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.Order)) & " AS TypeLabel")
            request.Append(", O.OrderDate AS OrderDate, O.Code AS OrderCode")
            ' The last two FormatId arguments are SQL fragments that break out of the surrounding
            ' quoted literal. The Id is therefore computed per row from the type and status names
            ' plus the trimmed company and order codes.
            request.Append(", '" & GGBasic.FormatId(New GBasic.GBString(TypeEnum.Order.ToString), New GBasic.GBString(stat.ToString), New GBasic.GBString("' + RTRIM(O.CompanyCode) + '"), New GBasic.GBString("' + RTRIM(O.Code)")))
            request.Append(" AS Id")
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            request.Append(", C.Code AS ClientCode, O.ExternalRef AS ExternalReference")
            ' Amount is display text: TotalAmount formatted with the currency's Format, followed
            ' by CodeAlpha. DecimalAmount keeps the raw number, which sorting and page lookup use
            ' in place of Amount.
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "O.TotalAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            request.Append(", O.TotalAmount AS DecimalAmount")
            request.Append(", O.CompanyCode, " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "O.ExpectedSaleDate", "DeliveryDate"))
            request.Append(", S.Code AS Location, S.Label AS LocationLabel")
            If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.OrderStatusList) Then
                request.Append(", I.Code AS Rejection, I.Label AS RejectionLabel")
                request.Append(" FROM ")
                ' Closed reads the edit order table and Pending reads the current one, matching
                ' GetTableNames.
                request.Append(GGlobal.GGCI.GetOrderTableName(DirectCast(IIf(stat = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent), EOrderWorkTable)))
                request.Append(" AS O, Client AS C, tmpInfoLabel AS I, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")
                request.Append(" WHERE I.InfoType=" & EInfoLabelType.EILTList)
                ' testCompanyCodeIsNull
                request.Append(" AND ((O.CompanyCode=I.CompanyCode")
                request.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code")
                request.Append(GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & ")")
                request.Append(" OR (RTRIM(I.CompanyCode)=''")
                request.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code")
                request.Append(GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & "))")
                request.Append(" AND O.CompanyCode" & companyCode.VBtoSQLEgal)
            Else
                request.Append(", NULL AS Rejection, NULL AS RejectionLabel")
                request.Append(" FROM ")
                request.Append(GGlobal.GGCI.GetOrderTableName(DirectCast(IIf(stat = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent), EOrderWorkTable)))
                request.Append(" AS O, Client AS C, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")
                request.Append(" WHERE O.CompanyCode" & companyCode.VBtoSQLEgal)
            End If
            request.Append(" AND O.CompanyCode=C.CompanyCode AND O.Client_Code=C.Code")
            ' For orders, R is limited only to currency rows whose CompanyCode is blank.
            request.Append(" AND RTRIM(R.CompanyCode)=''")
            request.Append(" AND S.InfoType=" & EInfoLabelType.EILTCashDeskModel)
            ' The cash-desk model label shown as Location also accepts either a company-specific
            ' entry or a shared one.
            request.Append(" AND ((O.CompanyCode=S.CompanyCode AND O.SaleCashDeskModel=S.Code)")
            request.Append(" OR (RTRIM(S.CompanyCode)='' AND O.SaleCashDeskModel=S.Code))")
            ' Keeps clients with both contract-customer columns set, and joins their contract
            ' customer from tmpCodeLabel as B.
            request.Append(" AND NOT C.ContractCustomer_CompanyCode IS NULL AND NOT C.ContractCustomer_Code IS NULL")
            request.Append(" AND C.ContractCustomer_CompanyCode = B.CompanyCode AND C.ContractCustomer_Code = B.Code")
            request.Append(")")
            request.Append(" UNION ")
            'commande B2B sans commanditaire
            request.Append("(")
            ' Second block: orders of clients without a contract customer. B must be the
            ' tmpCodeLabel row with blank company and code, so that row has to exist for these
            ' orders to appear.
            request.Append("SELECT ")
            request.Append(GBString.VBtoSQL(GetStatusLabel(stat)) & " AS StatusLabel")
            request.Append(", '' As B2BCustomer, '' AS B2BCustomerLabel")
            request.Append(", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.Order)) & " AS TypeLabel")
            request.Append(", O.OrderDate AS OrderDate, O.Code AS OrderCode")
            request.Append(", '" & GGBasic.FormatId(New GBasic.GBString(TypeEnum.Order.ToString), New GBasic.GBString(stat.ToString), New GBasic.GBString("' + RTRIM(O.CompanyCode) + '"), New GBasic.GBString("' + RTRIM(O.Code)")))
            request.Append(" AS Id")
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            request.Append(", C.Code AS ClientCode, O.ExternalRef AS ExternalReference")
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "O.TotalAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            request.Append(", O.TotalAmount AS DecimalAmount")
            request.Append(", O.CompanyCode, " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "O.ExpectedSaleDate", "DeliveryDate"))
            request.Append(", S.Code AS Location, S.Label AS LocationLabel")
            If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.OrderStatusList) Then
                request.Append(", I.Code AS Rejection, I.Label AS RejectionLabel")
                request.Append(" FROM ")
                request.Append(GGlobal.GGCI.GetOrderTableName(DirectCast(IIf(stat = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent), EOrderWorkTable)))
                request.Append(" AS O, Client AS C, tmpInfoLabel AS I, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")
                request.Append(" WHERE I.InfoType=" & EInfoLabelType.EILTList)
                ' testCompanyCodeIsNull
                request.Append(" AND ((O.CompanyCode=I.CompanyCode")
                request.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code")
                request.Append(GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & ")")
                request.Append(" OR (RTRIM(I.CompanyCode)=''")
                request.Append(" AND O.Status_ListCode=I.Code AND I.InfoList_Code")
                request.Append(GGlobal.GGCI.CConfig.OrderStatusList.VBtoSQLEgal & "))")
                request.Append(" AND O.CompanyCode" & companyCode.VBtoSQLEgal)
            Else
                request.Append(", NULL AS Rejection, NULL AS RejectionLabel")
                request.Append(" FROM ")
                request.Append(GGlobal.GGCI.GetOrderTableName(DirectCast(IIf(stat = StatusEnum.Closed, EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTCurrent), EOrderWorkTable)))
                request.Append(" AS O, Client AS C, tmpInfoLabel AS S, tmpCurrency AS R, tmpCodeLabel AS B")
                request.Append(" WHERE O.CompanyCode" & companyCode.VBtoSQLEgal)
            End If
            request.Append(" AND O.CompanyCode=C.CompanyCode AND O.Client_Code=C.Code")
            request.Append(" AND RTRIM(R.CompanyCode)=''")
            request.Append(" AND S.InfoType=" & EInfoLabelType.EILTCashDeskModel)
            request.Append(" AND ((O.CompanyCode=S.CompanyCode AND O.SaleCashDeskModel=S.Code)")
            request.Append(" OR (RTRIM(S.CompanyCode)='' AND O.SaleCashDeskModel=S.Code))")
            ' The blank B row supplies nothing to the output, because both B2B columns of this
            ' block are literal empty strings.
            request.Append(" AND C.ContractCustomer_CompanyCode IS NULL AND C.ContractCustomer_Code IS NULL AND B.CompanyCode='' AND B.Code=''")
            request.Append(")")
            'Fin Commande
            request.Append(" UNION ")
            'Paiement associé à une commandé d'un B2BCustomer
            request.Append("(")
            ' Third block: payments of clients with a contract customer, built with the same
            ' column list as the order blocks.
            request.Append("SELECT ")
            request.Append(GBString.VBtoSQL(GetStatusLabel(stat)) & " AS StatusLabel")
            request.Append(", B.Code As B2BCustomer")
            If theCompany IsNot Nothing AndAlso theCompany.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.EOCCCode Then
                request.Append(", LTRIM(RTRIM(B.Code)) + ' ' + LTRIM(RTRIM(B.Label)) As B2BCustomerLabel")
            Else
                request.Append(", LTRIM(RTRIM(B.Label)) + ' (' + LTRIM(RTRIM(B.Code)) + ')' As B2BCustomerLabel")
            End If
            request.Append(", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.OrderPayment)) & " AS TypeLabel")
            ' Payment rows reuse the order column names: PaymentDate becomes OrderDate and the
            ' payment Code becomes OrderCode, so sorting and paging treat both kinds alike.
            ' Payments have no delivery date, location or rejection, so those columns are NULL.
            request.Append(", P.PaymentDate AS OrderDate, P.Code AS OrderCode")
            request.Append(", '" & GGBasic.FormatId(New GBasic.GBString(TypeEnum.OrderPayment.ToString), New GBasic.GBString(stat.ToString), New GBasic.GBString("' + RTRIM(P.CompanyCode) + '"), New GBasic.GBString("' + RTRIM(P.Code)")))
            request.Append(" AS Id")
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            request.Append(", C.Code AS ClientCode, P.ExternalRef AS ExternalReference")
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "P.CurrencyAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            request.Append(", P.CurrencyAmount AS DecimalAmount")
            request.Append(", P.CompanyCode, NULL AS DeliveryDate, NULL AS Location, NULL AS LocationLabel, NULL AS Rejection, NULL AS RejectionLabel")
            request.Append(" FROM ")
            ' Closed reads the encash payment table and Pending the current payment table.
            request.Append(GGlobal.GGCI.GetPaymentTableName(DirectCast(IIf(stat = StatusEnum.Closed, EPaymentOrderWorkTable.EPOWTEncash, EPaymentOrderWorkTable.EPOWTCurrent), EPaymentOrderWorkTable)))
            request.Append(" AS P, Client AS C, tmpCurrency AS R, tmpCodeLabel AS B")
            request.Append(" WHERE P.CompanyCode" & companyCode.VBtoSQLEgal)
            request.Append(" AND P.CompanyCode=C.CompanyCode")
            request.Append(" AND P.Client_Code=C.Code")
            ' Unlike orders, payments join their own currency through Currency_CompanyCode and
            ' CurrencyCode.
            request.Append(" AND P.Currency_CompanyCode=R.CompanyCode")
            request.Append(" AND P.CurrencyCode=R.Code")
            request.Append(" AND NOT C.ContractCustomer_CompanyCode IS NULL AND NOT C.ContractCustomer_Code IS NULL")
            request.Append(" AND C.ContractCustomer_CompanyCode = B.CompanyCode AND C.ContractCustomer_Code = B.Code")
            request.Append(")")
            request.Append(" UNION ")
            'Paiement non associé à la commande d'un B2BCustomer
            request.Append("(")
            ' Fourth block: payments of clients without a contract customer. It relies on the same
            ' blank tmpCodeLabel row as the second block.
            request.Append("SELECT ")
            request.Append(GBString.VBtoSQL(GetStatusLabel(stat)) & " AS StatusLabel")
            request.Append(", '' As B2BCustomer, '' AS B2BCustomerLabel")
            request.Append(", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.OrderPayment)) & " AS TypeLabel")
            request.Append(", P.PaymentDate AS OrderDate, P.Code AS OrderCode")
            request.Append(", '" & GGBasic.FormatId(New GBasic.GBString(TypeEnum.OrderPayment.ToString), New GBasic.GBString(stat.ToString), New GBasic.GBString("' + RTRIM(P.CompanyCode) + '"), New GBasic.GBString("' + RTRIM(P.Code)")))
            request.Append(" AS Id")
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull(GGlobal.GGCI.BaseType, "LTRIM(RTRIM(C.Surname))", "ClientName", "LTRIM(RTRIM(C.Name)) + ' ' + ", " "))
            request.Append(", C.Code AS ClientCode, P.ExternalRef AS ExternalReference")
            request.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(GGlobal.GGCI.BaseType, UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GFormatDouble(GGlobal.GGCI.BaseType, "P.CurrencyAmount", UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GTrim(GGlobal.GGCI.BaseType, "R.Format"))) & " + R.CodeAlpha AS Amount")
            request.Append(", P.CurrencyAmount AS DecimalAmount")
            request.Append(", P.CompanyCode, NULL AS DeliveryDate, NULL AS Location, NULL AS LocationLabel, NULL AS Rejection, NULL AS RejectionLabel")
            request.Append(" FROM ")
            request.Append(GGlobal.GGCI.GetPaymentTableName(DirectCast(IIf(stat = StatusEnum.Closed, EPaymentOrderWorkTable.EPOWTEncash, EPaymentOrderWorkTable.EPOWTCurrent), EPaymentOrderWorkTable)))
            request.Append(" AS P, Client AS C, tmpCurrency AS R, tmpCodeLabel AS B")
            request.Append(" WHERE P.CompanyCode" & companyCode.VBtoSQLEgal)
            request.Append(" AND P.CompanyCode=C.CompanyCode")
            request.Append(" AND P.Client_Code=C.Code")
            request.Append(" AND P.Currency_CompanyCode=R.CompanyCode")
            request.Append(" AND P.CurrencyCode=R.Code")
            request.Append(" AND C.ContractCustomer_CompanyCode IS NULL AND C.ContractCustomer_Code IS NULL AND B.CompanyCode='' AND B.Code=''")
            request.Append(")")
            request.Append(")")
        Next

        'Suppression de la table si elle existe
        Dim viewName As String = GetOrdersViewTableName(companyCode)
        ' Access stores the object as a table and SQL Server as a view, so the drop statement
        ' follows the database type. Any other type drops nothing.
        If GGlobal.GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            GGlobal.GGCI.ExecuteQuery("DROP TABLE " & viewName)
        ElseIf GGlobal.GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            GGlobal.GGCI.ExecuteQuery("DROP VIEW " & viewName)
        End If


        'Créer la vue du client
        request.Insert(0, String.Concat("CREATE VIEW " & viewName & " AS ("))
        request.Append(")")
        If Not GGlobal.GGCI.ExecuteQuery(request.ToString) Then
            Return False
        End If


        Return True
    End Function

    ''' <summary>
    ''' Counts every order and payment of the company in the four tables that feed the list view,
    ''' ignoring filters and the joins the view applies. A count whose query fails adds nothing, so
    ''' the total can be partial.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBString) As Integer
        Dim aMDBResultSet As GMDBResultSet = Nothing
        Dim totalLinesNumber As Integer = 0
        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(String.Concat("SELECT COUNT(*) FROM CurrentOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal), aMDBResultSet) Then
            ' MoveFirst positions on the single COUNT row before column 0 is read.
            aMDBResultSet.MoveFirst()
            totalLinesNumber += aMDBResultSet.rdoColumns(0).Value
            aMDBResultSet.Close()
            aMDBResultSet = Nothing
        End If
        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(String.Concat("SELECT COUNT(*) FROM EditOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal), aMDBResultSet) Then
            aMDBResultSet.MoveFirst()
            totalLinesNumber += aMDBResultSet.rdoColumns(0).Value
            aMDBResultSet.Close()
            aMDBResultSet = Nothing
        End If
        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(String.Concat("SELECT COUNT(*) FROM CurrentPaymentOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal), aMDBResultSet) Then
            aMDBResultSet.MoveFirst()
            totalLinesNumber += aMDBResultSet.rdoColumns(0).Value
            aMDBResultSet.Close()
            aMDBResultSet = Nothing
        End If
        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(String.Concat("SELECT COUNT(*) FROM EncashPaymentOrder WHERE CompanyCode" & companyCode.VBtoSQLEgal), aMDBResultSet) Then
            aMDBResultSet.MoveFirst()
            totalLinesNumber += aMDBResultSet.rdoColumns(0).Value
            aMDBResultSet.Close()
            aMDBResultSet = Nothing
        End If
        Return totalLinesNumber
    End Function

    'Retourne le N° de page correspondant à l'objet passé en paramètre.
    Public Function GetObjectsPadPage(ByVal companyCode As GBString,
                                      ByVal filtersFromString As Dictionary(Of String, GBString),
                                      ByVal filtersFromInfoList As Dictionary(Of String, GBString),
                                      ByVal filtersFromTimePeriod As Dictionary(Of String, GBTimePeriod),
                                      ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection),
                                      ByVal objectId As String) As Integer
        ' Finds the list page on which objectId appears under the given filters and sort. It reads
        ' that row from the view, counts the filtered rows that sort at or before it, and turns
        ' the count into a page number at 50 rows per page. Returns -1 for an empty id, or when
        ' the id does not match exactly one row of the view.
        If String.IsNullOrEmpty(objectId) Then Return -1
        'Construction de la clause SELECT; INNER JOIN et ORDER BY HERE
        Dim selectClause As New System.Text.StringBuilder
        Dim orderByClause As New System.Text.StringBuilder
        Dim reverseOrderByClause As New System.Text.StringBuilder
        Dim whereClause As New System.Text.StringBuilder

        BuildObjectsPadRequest(companyCode, filtersFromString, filtersFromInfoList, filtersFromTimePeriod, sortDirections, selectClause, orderByClause, reverseOrderByClause, whereClause)

        Dim viewName As String = GetOrdersViewTableName(companyCode)
        ' The view is recreated by BuildObjectsPadRequest above, so these lookups see current
        ' data.
        Dim fromClause As New Text.StringBuilder(String.Concat(" FROM ", viewName))

        ' The object is looked up by Id alone, without the filters, to obtain its sort-key values.
        Dim selectRequest As Text.StringBuilder = New Text.StringBuilder(String.Concat("SELECT * FROM ", viewName, " WHERE ", viewName, ".Id ", New GBString(objectId).VBtoSQLEgal))
        Dim minRow As Integer = -1
        Dim objectType As New GBString
        Dim objectCompanyCode As New GBString
        Dim objectIdentifier As New GBString
        Dim objectStatusLabel As New GBString
        Dim objectDate As New GBDate
        Dim objectInternalreference As New GBString
        Dim objectInternalreferenceId As New GBString
        Dim objectDeliveryDate As New GBDate
        Dim objectDeliveryLocation As New GBString
        Dim objectRejection As New GBString
        Dim objectCustomerLabel As New GBString
        Dim objectCustomerReference As New GBString
        Dim objectAmount As New GBString
        Dim objectB2BCustomerLabel As New GBString
        Dim objectDecimalAmount As String = Nothing

        Dim result As GBasic.GMDBResultSet = Nothing
        ' minRow is reused as the row count here; anything other than one match returns -1.
        If GGlobal.GGCI.ExecuteQueryWithResult(selectRequest.ToString, result, minRow) AndAlso minRow = 1 Then
            objectIdentifier.SQLToVB(result.rdoColumns("Id"))
            objectStatusLabel.SQLToVB(result.rdoColumns("StatusLabel"))
            objectCustomerLabel.SQLToVB(result.rdoColumns("ClientName"))
            objectCustomerReference.SQLToVB(result.rdoColumns("ClientCode"))
            objectB2BCustomerLabel.SQLToVB(result.rdoColumns("B2BCustomerLabel"))
            objectType.SQLToVB(result.rdoColumns("TypeLabel"))
            If IsDBNull(result.rdoColumns("OrderDate").Value) Then
                objectDate.SetDateTimeNull()
            Else
                objectDate.Value = result.rdoColumns("OrderDate").Value
            End If
            objectInternalreferenceId.SQLToVB(result.rdoColumns("OrderCode"))
            objectInternalreference.SQLToVB(result.rdoColumns("ExternalReference"))
            If IsDBNull(result.rdoColumns("DeliveryDate").Value) Then
                objectDeliveryDate.SetDateTimeNull()
            Else
                objectDeliveryDate.Value = result.rdoColumns("DeliveryDate").Value
            End If
            objectDeliveryLocation.SQLToVB(result.rdoColumns("LocationLabel"))
            ' LocationLabel and RejectionLabel go through SetListCode, the same step
            ' BuildObjectsPadRequest applies to those filter values.
            SetListCode(objectDeliveryLocation)
            objectRejection.SQLToVB(result.rdoColumns("RejectionLabel"))
            SetListCode(objectRejection)
            objectAmount.SQLToVB(result.rdoColumns("Amount"))
            ' DecimalAmount is turned into invariant-culture text, so the comparison literal uses
            ' a dot as the decimal separator whatever the user's culture.
            objectDecimalAmount = System.Convert.ToString(result.rdoColumns("DecimalAmount").Value, System.Globalization.CultureInfo.InvariantCulture)
            objectCompanyCode.SQLToVB(result.rdoColumns("CompanyCode"))
        Else
            Return -1
        End If
        If result IsNot Nothing Then result.Close()

        'Construction de la subQuery.
        Dim subQuery As New Text.StringBuilder(String.Concat("(SELECT COUNT(*) FROM ", viewName))
        If whereClause.Length > 0 Then
            subQuery.Insert(0, " AND ")
            ' It is built from whereClause before the sort comparison is appended to whereClause
            ' below, so it checks the filters only.
            subQuery.Append(String.Concat(whereClause.ToString, " AND Id", New GBString(objectId).VBtoSQLEgal, ")=1"))
        Else
            subQuery.Insert(0, " WHERE ")
            subQuery.Append(" WHERE ")
            subQuery.Append(String.Concat("Id", New GBString(objectId).VBtoSQLEgal, ")=1"))
        End If


        'Construction de la requête.
        Dim result2 As New Text.StringBuilder
        Dim strictlyLowerValues As New Text.StringBuilder
        Dim equalWithUpperOrEqualCompanyCodeValues As New Text.StringBuilder

        ' For sort keys k1..kn this builds the test "comes before": k1 before v1, OR (k1 = v1 AND
        ' k2 before v2), and so on. strictlyLowerValues accumulates the equality prefix. Example
        ' with ClientName ASC and OrderDate DESC: ClientName<'X' OR (ClientName='X' AND
        ' OrderDate>d).
        If sortDirections IsNot Nothing AndAlso sortDirections.Count > 0 Then
            For Each key As String In sortDirections.Keys
                Dim request As String
                If strictlyLowerValues.Length > 0 Then strictlyLowerValues.Append(" AND ")
                ' Columns are qualified with the view name, matching the FROM clause of the
                ' counting query.
                Dim columnName As String = String.Concat(viewName & ".", key, "")
                Dim value As GBString = Nothing
                Dim valueDate As GBDate = Nothing
                Select Case key
                    Case "Id" : value = objectIdentifier
                    Case "StatusLabel" : value = objectStatusLabel
                    Case "ClientName" : value = objectCustomerLabel
                    Case "ClientCode" : value = objectCustomerReference
                    Case "B2BCustomerLabel" : value = objectB2BCustomerLabel
                    Case "TypeLabel" : value = objectType
                    Case "OrderDate" : valueDate = objectDate
                    Case "OrderCode" : value = objectInternalreferenceId
                    Case "ExternalReference" : value = objectInternalreference
                    Case "DeliveryDate" : valueDate = objectDeliveryDate
                    Case "LocationLabel" : value = objectDeliveryLocation
                    Case "RejectionLabel" : value = objectRejection
                    ' Amount is compared on the numeric DecimalAmount column, using the invariant
                    ' text captured above.
                    Case "Amount" : columnName = String.Concat(viewName & ".", "DecimalAmount", "")
                End Select
                Dim valueStr As String
                If key = "Amount" Then
                    valueStr = objectDecimalAmount
                ElseIf value Is Nothing Then
                    ' Date keys carry no GBString value, so their literal comes from DateVBtoSQL
                    ' for the database type.
                    valueStr = valueDate.DateVBtoSQL(GGlobal.GGCI.BaseType)
                Else
                    ' Text values are rendered through TranslateLikeCriteria, the same conversion
                    ' that builds the text filters.
                    valueStr = value.TranslateLikeCriteria(False)
                End If
                If valueStr IsNot Nothing AndAlso valueStr.Length = 1 Then
                    valueStr = String.Concat("'", valueStr, "'")
                End If
                ' Ascending keys count rows with a smaller value and descending keys rows with a
                ' larger one, so "before" follows the sort direction.
                request = columnName &
                    IIf(sortDirections(key) = GBasic.GDeclaration.ESortDirection.ASC, "<", ">") &
                    IIf(valueStr IsNot Nothing, valueStr, valueDate)
                If equalWithUpperOrEqualCompanyCodeValues.Length > 0 Then request = " OR (" & strictlyLowerValues.ToString & request & ")"
                equalWithUpperOrEqualCompanyCodeValues.Append(request)
                ' Adds the equality for this key to the prefix that the next key's comparison is
                ' nested under.
                strictlyLowerValues.Append(String.Concat(columnName.ToString & If(value Is Nothing, "=" & valueStr, value.VBtoSQLEgal)))
            Next
        End If
        ' After the loop the prefix ends with AND, so the final tie-breaker on company and order
        ' code can follow it.
        If strictlyLowerValues.Length > 0 Then strictlyLowerValues.Append(" AND")
        ' With no sort keys the comparison starts from 1=0, leaving only the tie-breaker.
        If equalWithUpperOrEqualCompanyCodeValues.Length = 0 Then equalWithUpperOrEqualCompanyCodeValues.Append("1=0")
        If equalWithUpperOrEqualCompanyCodeValues.Length > 0 Then
            equalWithUpperOrEqualCompanyCodeValues.Append(String.Concat(" OR (" & strictlyLowerValues.ToString))
            ' Ties on every sort key are broken by comparing company and order code, formatted
            ' through FormatId, with <=. The object's own row is therefore included in the count.
            equalWithUpperOrEqualCompanyCodeValues.Append(" '" & GBasic.GGBasic.FormatId(New GBasic.GBString(String.Concat("' + RTRIM(", viewName & ".CompanyCode) + '")), New GBasic.GBString(String.Concat("' + RTRIM(", viewName & ".OrderCode)"))) & " <= " & New GBasic.GBString(GBasic.GGBasic.FormatId(objectCompanyCode, objectInternalreferenceId)).TranslateLikeCriteria(False) & ")")
            If whereClause.Length > 0 Then
                whereClause.Append(String.Concat(" AND (" & equalWithUpperOrEqualCompanyCodeValues.ToString & ")"))
            Else
                whereClause.Append(equalWithUpperOrEqualCompanyCodeValues.ToString)
            End If
        End If
        ' The counting query selects the Ids of rows that pass the filters and sort at or before
        ' the object; maxRow receives how many there are.
        result2.Append(String.Concat("SELECT ", viewName, ".Id " & fromClause.ToString & whereClause.ToString & subQuery.ToString))


        'Execution de la requête
        minRow = -1
        Dim result3 As GBasic.GMDBResultSet = Nothing
        Dim maxRow As Integer = -1
        If GGlobal.GGCI.ExecuteQueryWithResult(result2.ToString, result3, maxRow) Then
            If result3 IsNot Nothing Then result3.Close()
            ' Example: if the object is the 120th row, 120 \ 50 + 1 = 3. The 100th row gives 100 \
            ' 50 = 2.
            If maxRow = 0 Then
                Return 1
            ElseIf maxRow Mod 50 = 0 Then
                Return maxRow \ 50
            Else
                Return maxRow \ 50 + 1
            End If
        Else
            If result3 IsNot Nothing Then result3.Close()
            ' On a failed count minRow is still -1, the value set just before the query.
            Return minRow
        End If
    End Function

    ''' <summary>
    ''' Recreates the view, then returns through its ByRef builders the SELECT list, the ORDER BY
    ''' and its exact reverse, and the WHERE clause shared by paging and page lookup. If the view
    ''' cannot be built it returns False and leaves the builders as passed in. sortDirections must
    ''' not be Nothing, because its keys are iterated without a check.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBString,
                                            ByVal filtersFromString As Dictionary(Of String, GBString),
                                            ByVal filtersFromInfoList As Dictionary(Of String, GBString),
                                            ByVal filtersFromTimePeriod As Dictionary(Of String, GBTimePeriod),
                                            ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection),
                                            ByRef selectClause As Text.StringBuilder,
                                            ByRef orderByClause As Text.StringBuilder,
                                            ByRef reverseOrderByClause As Text.StringBuilder,
                                            ByRef whereClause As Text.StringBuilder) As Boolean
        'Création de la vue des commandes
        If Not Me.CreateOrdersView(companyCode, filtersFromInfoList) Then Return False

        Dim viewName As String = GetOrdersViewTableName(companyCode)
        'Construction de la clause SELECT; INNER JOIN et ORDER BY HERE
        selectClause = New Text.StringBuilder("SELECT " & viewName & ".Id, " & viewName & ".StatusLabel,")
        selectClause.Append(viewName & ".ClientName," & viewName & ".ClientCode,")
        selectClause.Append(viewName & ".B2BCustomerLabel," & viewName & ".TypeLabel,")
        selectClause.Append(viewName & ".OrderDate," & viewName & ".OrderCode,")
        selectClause.Append(viewName & ".ExternalReference,")
        selectClause.Append(viewName & ".DeliveryDate," & viewName & ".LocationLabel,")
        selectClause.Append(viewName & ".RejectionLabel," & viewName & ".Amount")
        ' The reverse clause flips every direction, the tie-breaker included, so reading with it
        ' walks the list from its end. UpdateOrdersPadTable depends on this for the pages it reads
        ' from the end.
        orderByClause = New Text.StringBuilder
        reverseOrderByClause = New Text.StringBuilder
        For Each column As String In sortDirections.Keys
            If orderByClause.Length > 0 Then orderByClause.Append(", ")
            If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")
            ' Amount is sorted on DecimalAmount, so 9.00 sorts before 10.00, which a text sort on
            ' the formatted Amount would reverse.
            If column = "Amount" Then
                orderByClause.Append(viewName & ".DecimalAmount")
                reverseOrderByClause.Append(viewName & ".DecimalAmount")
            Else
                orderByClause.Append(viewName & "." & column & "")
                reverseOrderByClause.Append(viewName & "." & column & "")
            End If
            If sortDirections(column) = GBasic.GDeclaration.ESortDirection.DESC Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next
        If orderByClause.Length > 0 Then orderByClause.Append(", ")
        If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")
        ' Company plus order code is appended as the last key, after the user's sort keys.
        orderByClause.Append(String.Concat("RTRIM(" & viewName & ".CompanyCode) + RTRIM(" & viewName & ".OrderCode) ASC"))
        reverseOrderByClause.Append(String.Concat("RTRIM(" & viewName & ".CompanyCode) + RTRIM(" & viewName & ".OrderCode) DESC"))
        ' Each clause starts with its own ORDER BY keyword, so callers can append it directly
        ' after a FROM or WHERE.
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        'Construction de la clause WHERE.
        Dim whereStr As New Text.StringBuilder
        ' Text filters use LIKE through TranslateLikeCriteria. Amount gets a trailing '*', so a
        ' typed value such as 12 also matches longer amounts that start with 12.
        If filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each key As String In filtersFromString.Keys
                If whereStr.Length > 0 Then whereStr.Append(" AND ")
                Dim value As New GBString
                value.Value = filtersFromString(key).Value
                If key = "Amount" Then
                    value.Value &= "*" 'caractère wildcard dans une chaine à faire correspondre
                End If
                whereStr.Append(String.Concat(viewName & "." & key & " LIKE " & value.TranslateLikeCriteria(False)))
            Next
        End If
        If filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each key As String In filtersFromInfoList.Keys
                If whereStr.Length > 0 Then whereStr.Append(" AND ")
                Dim value As New GBString
                ' Location, Rejection and B2BCustomer filters arrive as composite ids.
                ' GetChildCodeFromId extracts the code, which is compared with the code column
                ' rather than the label.
                If key = "LocationLabel" Then
                    whereStr.Append(String.Concat(viewName & ".Location"))
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                ElseIf key = "RejectionLabel" Then
                    whereStr.Append(String.Concat(viewName & ".Rejection"))
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                ElseIf key = "B2BCustomerLabel" Then
                    whereStr.Append(String.Concat(viewName & ".B2BCustomer"))
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                Else
                    whereStr.Append(String.Concat(viewName & "." & key))
                    value.Value = filtersFromInfoList(key).Value
                End If
                If key = "LocationLabel" OrElse key = "RejectionLabel" Then
                    SetListCode(value)
                ElseIf key = "B2BCustomerLabel" AndAlso String.IsNullOrEmpty(value.Value) Then
                    value.Value = " "
                End If
                whereStr.Append(value.VBtoSQLEgal)
            Next
        End If
        ' Each time period becomes an inclusive range on its key's column: StartDate <= column <=
        ' EndDate.
        If filtersFromTimePeriod IsNot Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
            For Each key As String In filtersFromTimePeriod.Keys
                If whereStr.Length > 0 Then whereStr.Append(" AND ")
                whereStr.Append("(")
                whereStr.Append(viewName & "." & key & " ")
                whereStr.Append(">=")
                whereStr.Append(filtersFromTimePeriod(key).StartDate.DateVBtoSQL(GGlobal.GGCI.BaseType))
                whereStr.Append(String.Concat(" AND " & viewName & "." & key & " "))
                whereStr.Append("<=")
                whereStr.Append(filtersFromTimePeriod(key).EndDate.DateVBtoSQL(GGlobal.GGCI.BaseType))
                whereStr.Append(")")
            Next
        End If
        ' All user filters are grouped in one AND ( … ) placed after the company test.
        If whereStr.Length > 0 Then
            whereStr.Insert(0, " AND (")
            whereStr.Append(")")
        End If


        ' The company test always comes first, so whereClause is never empty once the view exists;
        ' UpdateOrdersPadTable relies on this when it picks its branch.
        whereClause = New Text.StringBuilder(" WHERE " & viewName & ".CompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal)
        whereClause.Append(whereStr.ToString)

        Return True
    End Function

    ''' <summary>
    ''' Builds a statement-style list for one client: pending and closed orders as debits, pending
    ''' and encashed payments as credits, in four UNIONed selects ordered by date. Being UNION
    ''' rather than UNION ALL, entries identical in every column appear once. The Status and Type
    ''' columns carry the same localized labels as the order list.
    ''' </summary>
    Public Function UpdateOrdersTableForB2CCustomer(ByVal companyCode As GBString, ByVal client As GClient, ByRef table As DataTable) As Boolean
        'Construction de la requete SQL
        Dim request As String

        request = "("
        request &= "SELECT "
        request &= GBString.VBtoSQL(GetStatusLabel(StatusEnum.Pending)) & " AS Status"
        request &= ", OrderDate AS MyDate"
        request &= ", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.Order)) & " AS Type"
        ' Orders contribute TotalAmount as Debit with 0.0 as Credit; the payment selects below do
        ' the reverse with their Amount column.
        request &= ", Code AS Identifier, TotalAmount AS Debit, 0.0 AS Credit"
        request &= " FROM " & GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTCurrent)
        request &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal
        request &= " AND Client_Code" & client.Code.VBtoSQLEgal
        request &= ")"

        request &= " UNION ("
        request &= "SELECT "
        request &= GBString.VBtoSQL(GetStatusLabel(StatusEnum.Closed)) & " AS Status"
        request &= ", OrderDate AS MyDate"
        request &= ", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.Order)) & " AS Type"
        request &= ", Code AS Identifier, TotalAmount AS Debit, 0.0 AS Credit"
        request &= " FROM " & GGlobal.GGCI.GetOrderTableName(EOrderWorkTable.EOWTEdit)
        request &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal
        request &= " AND Client_Code" & client.Code.VBtoSQLEgal
        request &= ")"

        request &= " UNION ("
        request &= "SELECT "
        request &= GBString.VBtoSQL(GetStatusLabel(StatusEnum.Pending)) & " AS Status"
        request &= ", PaymentDate AS MyDate"
        request &= ", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.OrderPayment)) & " AS Type"
        request &= ", Code AS Identifier, 0.0 AS Debit, Amount AS Credit"
        ' Payments read their own tables through GetPaymentTableName, with the same company and
        ' client filter as the order selects.
        request &= " FROM " & GGlobal.GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTCurrent)
        request &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal
        request &= " AND Client_Code" & client.Code.VBtoSQLEgal
        request &= ")"

        request &= " UNION ("
        request &= "SELECT "
        request &= GBString.VBtoSQL(GetStatusLabel(StatusEnum.Closed)) & " AS Status"
        request &= ", PaymentDate AS MyDate"
        request &= ", " & GBString.VBtoSQL(GetTypeLabel(TypeEnum.OrderPayment)) & " AS Type"
        request &= ", Code AS Identifier, 0.0 AS Debit, Amount AS Credit"
        request &= " FROM " & GGlobal.GGCI.GetPaymentTableName(EPaymentOrderWorkTable.EPOWTEncash)
        request &= " WHERE CompanyCode" & companyCode.VBtoSQLEgal
        request &= " AND Client_Code" & client.Code.VBtoSQLEgal
        request &= ")"

        ' The sort is by date only, so entries on the same date have no fixed order.
        request &= " ORDER BY MyDate"

        'Exécution de la requête
        Return GGlobal.GGCI.ExecuteQueryWithResultNoNbr(request, table)
    End Function

    ''' <summary>
    ''' The name is OrdersView followed by the company code and the cash desk code; company AB and
    ''' desk 01 give OrdersViewAB01.
    ''' </summary>
    Private Function GetOrdersViewTableName(ByVal companyCode As GBString) As String
        Return "OrdersView" & companyCode.Value & GGlobal.GGCI.CashDeskCode.Value
    End Function

    ''' <summary>
    ''' Reports whether any filter would restrict the list: a text filter with a non-empty value, an
    ''' info-list filter whose derived code is non-empty, or any time-period entry. It repeats the
    ''' value derivation of BuildObjectsPadRequest so both agree on what counts as a filter.
    ''' </summary>
    Public Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBTimePeriod)) As Boolean
        Dim filterFound As Boolean = False

        If Not filterFound AndAlso filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each column As String In filtersFromString.Keys
                Dim value As New GBString
                value.Value = filtersFromString(column).Value
                ' Amount gets the '*' appended first, so an Amount entry counts as a filter even
                ' when its text is empty.
                If column = "Amount" Then
                    value.Value &= "*" 'caractère wildcard dans une chaine à faire correspondre
                End If
                filterFound = Not String.IsNullOrEmpty(filtersFromString(column).Value) OrElse Not String.IsNullOrEmpty(value.Value)
                If filterFound Then Exit For
            Next
        End If

        If Not filterFound AndAlso filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each column As String In filtersFromInfoList.Keys
                Dim value As New GBString
                If column = "LocationLabel" Then
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(column).Value).Value
                ElseIf column = "RejectionLabel" Then
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(column).Value).Value
                ElseIf column = "B2BCustomerLabel" Then
                    value.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(column).Value).Value
                Else
                    ' Other info-list keys count when their raw value is non-empty, such as a
                    ' StatusLabel filter.
                    value.Value = filtersFromInfoList(column).Value
                End If
                If column = "LocationLabel" OrElse column = "RejectionLabel" Then
                    SetListCode(value)
                ElseIf column = "B2BCustomerLabel" AndAlso String.IsNullOrEmpty(value.Value) Then
                    value.Value = " "
                End If
                filterFound = Not String.IsNullOrEmpty(value.Value)
                If filterFound Then Exit For
            Next
        End If
        ' Any time-period entry counts, whatever its dates. This check runs even if a filter was
        ' already found, and the result is the same either way.
        If filtersFromTimePeriod IsNot Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
            For Each column As String In filtersFromTimePeriod.Keys
                filterFound = True
                If filterFound Then Exit For
            Next
        End If

        Return filterFound
    End Function
End Class
