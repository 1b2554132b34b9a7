' Builds and runs paged SQL queries over a per-company, per-cash-desk ticket view, and also
' deletes Validity rows and copies a result row into a GValidity. BuildObjectsPadRequest creates
' the view when asked. It returns, through ByRef builders, a SELECT list, a WHERE clause starting
' with the company restriction, and an ORDER BY clause with its exact reverse.
' UpdateObjectsPadTable counts the filtered rows and fetches one 50-row page with nested TOP
' subqueries that use both orderings. GetObjectsPadPage uses the same clauses to count the rows
' sorting at or before a given Id and turns that position into a 1-based page number.
Imports GBasic
Imports System.Text
Imports System.Runtime.InteropServices
Imports SelraLia

Partial Friend Class GMTicket
    ''' <summary>
    ''' Deletes the Validity rows matching both codes and returns whether it worked. With GCommit
    ''' True the delete runs in its own transaction, and the outcome is passed to EndTransaction. If
    ''' BeginTransaction fails, the delete is skipped and False is returned, but EndTransaction is
    ''' still called with False.
    ''' </summary>
    Public Function DeleteValidities(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim success As Boolean
        Dim sSql As String

        success = True

        ' With GCommit False no transaction is opened, so the caller is expected to manage one
        ' around this call.
        If GCommit Then
            success = MDB.BeginTransaction()
        End If
        If success Then
            sSql = "DELETE FROM Validity"
            sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            sSql = sSql & " AND Code" & Code.VBtoSQLEgal
            success = MDB.ExecuteQuery(sSql)
        End If
        If GCommit Then
            MDB.EndTransaction(success)
        End If

        Return success
    End Function

    ''' <summary>
    ''' Copies the named columns of the current row into Validity. Fields of the GBasic string type
    ''' go through SQLToVB, while Usage, SortOrder and RefUnit take the raw column value directly.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GBasic.GMDBResultSet, ByRef Validity As GValidity)
        With Validity
            .CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
            .Code.SQLToVB(result.rdoColumns("Code").Value)
            .Label.SQLToVB(result.rdoColumns("Label").Value)
            .Usage = result.rdoColumns("Usage").Value
            .ExternalRef.SQLToVB(result.rdoColumns("ExternalRef").Value)
            .SortOrder = result.rdoColumns("SortOrder").Value
            .NumberOfRefUnit.SQLToVB(result.rdoColumns("NumberOfRefUnit").Value)
            .RefUnit = result.rdoColumns("RefUnit").Value
        End With
    End Sub

    ''' <summary>
    ''' Fills table with one page of the pad and sets filteredObjectsNumber to the filtered row
    ''' count. Pages are 1-based and hold 50 rows. A negative currentPageNumber returns every
    ''' matching row. The result is False if a query fails.
    ''' </summary>
    Public Function UpdateObjectsPadTable(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBasic.GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBasic.GBDouble), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal currentPageNumber As Integer, ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, ByVal limitedIds As GBasic.GCollectionGBString) As Boolean
        ' Get the request to fill the PAD.
        Dim selectClause As New StringBuilder()
        Dim orderByClause As New StringBuilder()
        Dim reverseOrderByClause As New StringBuilder()
        Dim whereClause As New StringBuilder()

        ' createView is True, so the view is rebuilt before every page load. The clauses returned
        ' here refer to columns as tableName.Column, which the page queries below rely on when
        ' they rewrite qualifiers.
        Call BuildObjectsPadRequest(companyCode, cashDeskCode,
                                filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections,
                                limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)

        Dim tableName As String = GetTicketsViewTableName(companyCode, cashDeskCode)

        Dim success As Boolean = True
        ' Rows are only fetched when some filter or an Id restriction exists. Otherwise the Else
        ' branch returns an empty table that still carries the column layout.
        If ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble) OrElse limitedIds IsNot Nothing Then
            '# Compute the number of pages in the PAD.
            Dim sSql As String
            filteredObjectsNumber = 0
            ' The count uses the same WHERE clause as the page query, so the page arithmetic
            ' matches the rows that are actually returned.
            sSql = "SELECT COUNT(*) FROM " & tableName & " " & whereClause.ToString
            Dim tableSql As DataTable = Nothing
            If MDB.ExecuteQueryWithResultNoNbr(sSql, tableSql) Then
                filteredObjectsNumber = tableSql.Rows(0).Item(0)
            End If
            Dim numberOfPages As Integer = 0
            ' Ceiling division by 50 with at least one page. For example, 0 rows gives 1 page, 100
            ' rows gives 2, and 120 rows gives 120\50+1 = 3.
            If filteredObjectsNumber = 0 Then
                numberOfPages = 1
            ElseIf (filteredObjectsNumber Mod 50) = 0 Then
                numberOfPages = filteredObjectsNumber \ 50
            Else
                numberOfPages = (filteredObjectsNumber \ 50) + 1
            End If

            '# Build the object request.
            Dim countObjectClause As New StringBuilder()
            If whereClause.Length = 0 OrElse currentPageNumber < 0 Then
                ' No WHERE clause => get all the objects.
                countObjectClause.Append(" FROM " & tableName)
            Else
                If currentPageNumber = 1 Then
                    ' First page => get the first 50 objects.
                    countObjectClause.Append(" FROM (SELECT TOP ")
                    countObjectClause.Append((50).ToString)
                    countObjectClause.Append(" c.* FROM " & tableName & " AS c")

                    If whereClause.Length > 0 Then
                        Dim whereTmp As New StringBuilder(whereClause.ToString)
                        ' Inside the subquery the view is aliased c, so every tableName. qualifier
                        ' must be rewritten or the inner clauses would not bind.
                        whereTmp.Replace(tableName & ".", "c.")
                        countObjectClause.Append(whereTmp.ToString)
                    End If

                    Dim orderClause As New StringBuilder(orderByClause.ToString)
                    orderClause.Replace(tableName & ".", "c.")
                    countObjectClause.Append(orderClause.ToString)

                    countObjectClause.Append(") AS " & tableName)
                ElseIf currentPageNumber = numberOfPages Then
                    ' Last page => get the last objects.
                    Dim topNb As Integer = filteredObjectsNumber - (numberOfPages - 1) * 50
                    ' A zero remainder is treated as a full page of 50.
                    If topNb = 0 Then
                        topNb = 50
                    End If
                    countObjectClause.Append(" FROM (SELECT TOP " & topNb.ToString & " c.* FROM " & tableName & " AS c")

                    If whereClause.Length > 0 Then
                        Dim whereTmp As New StringBuilder(whereClause.ToString)
                        whereTmp.Replace(tableName & ".", "c.")
                        countObjectClause.Append(whereTmp.ToString)
                    End If

                    Dim orderClause As New StringBuilder(reverseOrderByClause.ToString)
                    orderClause.Replace(tableName & ".", "c.")
                    countObjectClause.Append(orderClause.ToString)

                    countObjectClause.Append(") AS " & tableName)
                ElseIf currentPageNumber > (numberOfPages / 2) Then
                    ' Second half pages => In double inverse select -.
                    Dim prevObjectsNb As Integer = filteredObjectsNumber - (currentPageNumber - 1) * 50

                    countObjectClause.Append(" FROM (SELECT TOP ")
                    countObjectClause.Append(50)
                    countObjectClause.Append(" c1.* FROM (SELECT TOP ")
                    countObjectClause.Append(prevObjectsNb.ToString)
                    ' The inner c2 takes those 80 trailing rows in reverse order. The middle c1
                    ' then takes the first 50 of them in forward order, which are rows 151 to 200,
                    ' exactly page 4.
                    countObjectClause.Append(" c2.* FROM " & tableName & " AS c2")

                    If whereClause.Length > 0 Then
                        Dim whereTmp As New StringBuilder(whereClause.ToString)
                        whereTmp.Replace(tableName & ".", "c2.")
                        countObjectClause.Append(whereTmp.ToString)
                    End If

                    ' The reverse and forward clauses must mirror each other exactly, Id
                    ' tie-breaker included. Otherwise the two TOP selections would not meet on the
                    ' same rows.
                    Dim reverseOrderClause As New StringBuilder(reverseOrderByClause.ToString)
                    reverseOrderClause.Replace(tableName & ".", "c2.")
                    countObjectClause.Append(reverseOrderClause.ToString)
                    countObjectClause.Append(") AS c1 ")

                    If whereClause.Length > 0 Then
                        Dim whereTmp As New StringBuilder(whereClause.ToString)
                        whereTmp.Replace(tableName & ".", "c1.")
                        countObjectClause.Append(whereTmp.ToString)
                    End If

                    Dim orderClause As New StringBuilder(orderByClause.ToString)
                    orderClause.Replace(tableName & ".", "c1.")
                    countObjectClause.Append(orderClause.ToString)

                    countObjectClause.Append(") AS " & tableName)
                Else
                    ' First half pages => In double inverse select +.
                    Dim prevObjectsNb As Integer = currentPageNumber * 50

                    countObjectClause.Append(" FROM (SELECT TOP ")
                    countObjectClause.Append(50)
                    countObjectClause.Append(" c1.* FROM (SELECT TOP ")
                    countObjectClause.Append(prevObjectsNb.ToString)
                    countObjectClause.Append(" c2.* FROM " & tableName & " AS c2")

                    If whereClause.Length > 0 Then
                        Dim whereTmp As New StringBuilder(whereClause.ToString)
                        whereTmp.Replace(tableName & ".", "c2.")
                        countObjectClause.Append(whereTmp.ToString)
                    End If

                    Dim orderClause As New StringBuilder(orderByClause.ToString)
                    orderClause.Replace(tableName & ".", "c2.")
                    countObjectClause.Append(orderClause.ToString)
                    countObjectClause.Append(") AS c1 ")

                    If whereClause.Length > 0 Then
                        Dim whereTmp As New StringBuilder(whereClause.ToString)
                        whereTmp.Replace(tableName & ".", "c1.")
                        countObjectClause.Append(whereTmp.ToString)
                    End If

                    Dim reverseOrderClause As New StringBuilder(reverseOrderByClause.ToString)
                    reverseOrderClause.Replace(tableName & ".", "c1.")
                    countObjectClause.Append(reverseOrderClause.ToString)

                    countObjectClause.Append(") AS " & tableName)
                End If
            End If

            ' The final statement is the SELECT list, then the FROM (plain or derived), then the
            ' WHERE clause, then the forward ORDER BY. On failure, table keeps whatever the call
            ' left in it.
            If Not MDB.ExecuteQueryWithResultNoNbr(selectClause.ToString & countObjectClause.ToString & whereClause.ToString & orderByClause.ToString, table) Then
                success = False
            End If
        Else
            filteredObjectsNumber = 0

            Dim sSql As String
            ' WHERE 1=2 matches no row, so only the column schema comes back, ready for the
            ' caption step.
            sSql = selectClause.ToString & " FROM " & tableName & " WHERE 1=2"
            If Not MDB.ExecuteQueryWithResultNoNbr(sSql, table) Then
                success = False
            End If
        End If

        If success Then
            '# Rename caption of special columns.
            For Each Column As DataColumn In table.Columns
                Select Case Column.ColumnName
                    Case "Name"
                        Column.Caption = MMessage.FindMessage(MyDomain, 21)
                    Case "MyCode"
                        Column.Caption = MMessage.FindMessage(MyDomain, 22)
                    Case "MyCompanyCode"
                        Column.Caption = MMessage.FindMessage(MyDomain, 27)
                    Case "Ticket_Usage"
                        Column.Caption = MMessage.FindMessage(MyDomain, 23)
                    Case "ProductCategoryLabel"
                        Column.Caption = MMessage.FindMessage(MyDomain, 24)
                    Case "CustomerCategoryLabel"
                        Column.Caption = MMessage.FindMessage(MyDomain, 25)
                    Case "ValidityCategoryLabel"
                        Column.Caption = MMessage.FindMessage(MyDomain, 26)
                End Select
            Next
        End If

        Return success
    End Function

    ''' <summary>
    ''' Counts every row of TmpAllTicket for the company, ignoring filters, cash desk and the view.
    ''' It returns 0 when the query fails.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer
        Dim total As Integer
        Dim sSql As String
        sSql = "SELECT COUNT(*) " &
               "FROM TmpAllTicket " &
               "WHERE Ticket_CompanyCode" & companyCode.VBtoSQLEgal
        Dim table As DataTable = Nothing
        If MDB.ExecuteQueryWithResultNoNbr(sSql, table) Then
            total = table.Rows(0).Item(0)
        Else
            total = 0
        End If
        Return total
    End Function

    ''' <summary>
    ''' Returns the 1-based page on which objectId appears under the given filters and sort. It
    ''' returns -1 when objectId is empty, when the object is not found exactly once in the view, or
    ''' when the final query fails.
    ''' </summary>
    Public Function GetObjectsPadPage(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBasic.GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBasic.GBDouble), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal objectId As String, ByVal limitedIds As GBasic.GCollectionGBString) As Integer
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If

        ' Get the request to fill the PAD.
        Dim selectClause As New StringBuilder()
        Dim orderByClause As New StringBuilder()
        Dim reverseOrderByClause As New StringBuilder()
        Dim whereClause As New StringBuilder()

        Call BuildObjectsPadRequest(companyCode, cashDeskCode,
                                filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections,
                                limitedIds, True, selectClause, orderByClause, reverseOrderByClause, whereClause)

        Dim tableName As String = GetTicketsViewTableName(companyCode, cashDeskCode)

        ' Get the current object's child code and values.
        Dim fromClause As New StringBuilder(" FROM " & tableName)

        Dim rds As GBasic.GMDBResultSet = Nothing
        ' Loads the object's own row so its sort-key values can serve as the boundary in the "rows
        ' before it" predicate.
        Dim retrieveCurrentObjectSql As New StringBuilder("SELECT * FROM " & tableName)
        retrieveCurrentObjectSql.Append(" WHERE " & tableName & ".Id " & New GBasic.GBString(objectId).VBtoSQLEgal)

        Dim count As Integer = -1
        Dim objectId1 As New GBasic.GBString
        Dim objectName As New GBasic.GBString
        Dim objectMyCode As New GBasic.GBString
        Dim objectMyCompanyCode As New GBasic.GBString
        Dim objectUsage As Short
        Dim objectProductCategoryLabel As New GBasic.GBString
        Dim objectCustomerCategoryLabel As New GBasic.GBString
        Dim objectValidityCategoryLabel As New GBasic.GBString
        ' count must be exactly 1. A missing or duplicated Id gives -1.
        If MDB.ExecuteQueryWithResult(retrieveCurrentObjectSql.ToString, rds, count) AndAlso count = 1 Then
            objectId1.SQLToVB(rds.rdoColumns("Id"))
            objectName.SQLToVB(rds.rdoColumns("Name"))
            objectMyCode.SQLToVB(rds.rdoColumns("MyCode"))
            objectMyCompanyCode.SQLToVB(rds.rdoColumns("MyCompanyCode"))
            objectUsage = rds.rdoColumns("Ticket_Usage").Value
            objectProductCategoryLabel.SQLToVB(rds.rdoColumns("ProductCategoryLabel"))
            objectCustomerCategoryLabel.SQLToVB(rds.rdoColumns("CustomerCategoryLabel"))
            objectValidityCategoryLabel.SQLToVB(rds.rdoColumns("ValidityCategoryLabel"))
        Else
            Return -1
        End If

        If rds IsNot Nothing Then rds.Close()

        ' Builds a trailing condition "(SELECT COUNT(*) ... Id = objectId)=1" under the same
        ' filters. If the object itself is filtered out, the final query returns no rows and the
        ' method answers page 1.
        Dim countObjectClause As New StringBuilder("(SELECT COUNT(*) FROM " & tableName)

        If whereClause.Length > 0 Then
            countObjectClause.Insert(0, " AND ")
            countObjectClause.Append(whereClause.ToString & " AND ")
        Else
            countObjectClause.Insert(0, " WHERE ")
            countObjectClause.Append(" WHERE ")
        End If

        countObjectClause.Append("Id" & New GBasic.GBString(objectId).VBtoSQLEgal & ")=1")

        '# Build the object request.
        Dim resultObjectSql As New StringBuilder()
        Dim clauseOne As New StringBuilder()
        Dim clauseTwo As New StringBuilder()

        ' Builds a keyset predicate for rows that sort strictly before the object. clauseOne
        ' collects equality on the keys already seen, and clauseTwo ORs in one "strictly before"
        ' test per key. For Name ASC then MyCode DESC the result is Name<'n' OR (Name='n' AND
        ' MyCode>'m').
        If sortDirections IsNot Nothing AndAlso sortDirections.Count > 0 Then
            ' Sort.
            For Each property1 As String In sortDirections.Keys
                If clauseOne.Length > 0 Then
                    clauseOne.Append(" AND ")
                End If

                Dim field As String = tableName & "." & property1 & ""
                Dim type As GBasic.GBString = Nothing
                Dim usage As Short
                Dim value As String
                Select Case property1
                    Case "Name"
                        type = objectName
                    Case "MyCode"
                        type = objectMyCode
                    Case "MyCompanyCode"
                        type = objectMyCompanyCode
                    Case "Ticket_Usage"
                        usage = objectUsage
                    Case "ProductCategoryLabel"
                        type = objectProductCategoryLabel
                    Case "CustomerCategoryLabel"
                        type = objectCustomerCategoryLabel
                    Case "ValidityCategoryLabel"
                        type = objectValidityCategoryLabel
                End Select
                ' Text keys are compared with their TranslateLikeCriteria literal, and a
                ' one-character result is wrapped in quotes. For Ticket_Usage, type stays Nothing,
                ' so the numeric usage is used in both the comparison and the equality.
                value = If(type IsNot Nothing, type.TranslateLikeCriteria(False), Nothing)
                If value IsNot Nothing AndAlso value.Length = 1 Then
                    value = "'" & value & "'"
                End If

                ' "<" for ascending and ">" for descending, so "before" follows the same direction
                ' as orderByClause.
                Dim clauseTmp As String = field & IIf(sortDirections.Item(property1) = GBasic.GDeclaration.ESortDirection.ASC, "<", ">") & IIf(value IsNot Nothing, value, usage)
                If clauseTwo.Length > 0 Then
                    clauseTmp = " OR (" & clauseOne.ToString & clauseTmp & ")"
                End If
                clauseTwo.Append(clauseTmp)

                clauseOne.Append(field.ToString() & If(type IsNot Nothing, type.VBtoSQLEgal, "=" & usage))
            Next
        End If

        If clauseOne.Length > 0 Then
            clauseOne.Append(" AND")
        End If
        ' With no sort keys, clauseTwo starts as 1=0, so only the tie-break term below can select
        ' rows.
        If clauseTwo.Length = 0 Then clauseTwo.Append("1=0")
        If clauseTwo.Length > 0 Then
            ' The tie-break term keeps rows equal on every sort key whose FormatId expression,
            ' built from MyCompanyCode, MyCode and Ticket_Usage, is at or below the object's Id.
            ' The comparison uses <=, so the object itself is counted and the row count equals its
            ' 1-based position.
            clauseTwo.Append(" OR (" & clauseOne.ToString())
            clauseTwo.Append(" '" & GBasic.GGBasic.FormatId(
                                       New GBasic.GBString("' & RTRIM(" & tableName & ".MyCompanyCode) & '"),
                                       New GBasic.GBString("' & RTRIM(" & tableName & ".MyCode) & '"),
                                       New GBasic.GBString("' & " & tableName & ".Ticket_Usage")) &
                    " <= " & objectId1.TranslateLikeCriteria(False) & ")")

            If whereClause.Length > 0 Then
                whereClause.Append(" AND (" & clauseTwo.ToString() & ")")
            Else
                whereClause.Append(clauseTwo.ToString())
            End If
        End If

        ' Only MyCode is selected because just the returned row count, Nbr, is used.
        resultObjectSql.Append("SELECT " & tableName & ".MyCode " & fromClause.ToString & whereClause.ToString & countObjectClause.ToString)

        Dim count1 As Integer = -1
        Dim rds1 As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer = -1
        If MDB.ExecuteQueryWithResult(resultObjectSql.ToString, rds1, Nbr) Then
            rds1.Close()
            ' Verify if the row was returned by the engine.
            If Nbr = 0 Then
                Return 1
            ElseIf (Nbr Mod 50) = 0 Then
                Return Nbr \ 50
            Else
                Return Nbr \ 50 + 1
            End If
        Else
            If rds1 IsNot Nothing Then rds1.Close()

            ' count1 is never changed, so a failed query returns -1.
            Return count1
        End If
    End Function

    ''' <summary>
    ''' Produces the clauses shared by both pad queries. It replaces the caller's four
    ''' StringBuilders with new ones and returns False only when view creation fails, in which case
    ''' they are left untouched. sortDirections is iterated without a null check, so callers must
    ''' pass a dictionary, even an empty one.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, ByVal cashDeskCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBasic.GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBasic.GBDouble), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal limitedIds As GBasic.GCollectionGBString, ByVal createView As Boolean, ByRef selectClause As StringBuilder, ByRef orderByClause As StringBuilder, ByRef reverseOrderByClause As StringBuilder, ByRef whereClause As StringBuilder) As Boolean
        '# Create the temporary view.
        If createView AndAlso Not Me.CreateTicketsView(companyCode, cashDeskCode, limitedIds) Then
            Return False
        End If

        '# Get the view name.
        Dim tableName As String = GetTicketsViewTableName(companyCode, cashDeskCode)

        '# Get object descriptor fields.
        selectClause = New StringBuilder("SELECT " & tableName & ".Id,")
        selectClause.Append(tableName & ".Name,")

        Dim company As GCompany = GDataProxy.GetCompany(companyCode)
        ' MyCompanyCode is only selected for companies with IsOtherConfigSuppliers, so the
        ' result's column set varies by company.
        If company IsNot Nothing AndAlso company.IsOtherConfigSuppliers Then
            selectClause.Append(tableName & ".MyCompanyCode,")
        End If

        selectClause.Append(tableName & ".MyCode,")
        selectClause.Append(tableName & ".Ticket_Usage,")
        selectClause.Append(tableName & ".ProductCategoryLabel,")
        selectClause.Append(tableName & ".CustomerCategoryLabel,")
        selectClause.Append(tableName & ".ValidityCategoryLabel")

        '# Build SELECT by page.
        '## Get order fields for show or paginate.
        orderByClause = New StringBuilder()
        reverseOrderByClause = New StringBuilder()
        ' Each sort key is written with its direction in orderByClause and the opposite direction
        ' in reverseOrderByClause. For example, {Name: DESC} yields " ORDER BY v.Name DESC, v.Id
        ' ASC" and " ORDER BY v.Name ASC, v.Id DESC".
        For Each propertyName As String In sortDirections.Keys
            If orderByClause.Length > 0 Then
                orderByClause.Append(", ")
            End If
            If reverseOrderByClause.Length > 0 Then
                reverseOrderByClause.Append(", ")
            End If

            orderByClause.Append(tableName & "." & propertyName & "")
            reverseOrderByClause.Append(tableName & "." & propertyName & "")
            If sortDirections.Item(propertyName) = GBasic.GDeclaration.ESortDirection.DESC Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next
        If orderByClause.Length > 0 Then
            orderByClause.Append(", ")
        End If
        If reverseOrderByClause.Length > 0 Then
            reverseOrderByClause.Append(", ")
        End If
        ' Id is always the last key. It makes the ordering total, so the nested TOP paging and the
        ' keyset tie-break both land on a single row sequence.
        orderByClause.Append(tableName & ".Id ASC")
        reverseOrderByClause.Append(tableName & ".Id DESC")

        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")


        Dim localClause As New StringBuilder()
        ' Text filters become LIKE tests on the same-named column, ANDed together.
        If filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each propertyName As String In filtersFromString.Keys
                If localClause.Length > 0 Then
                    localClause.Append(" AND ")
                End If

                localClause.Append(tableName & "." & propertyName & " LIKE " & filtersFromString.Item(propertyName).TranslateLikeCriteria(False))
            Next
        End If

        If filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each propertyName As String In filtersFromInfoList.Keys
                If localClause.Length > 0 Then
                    localClause.Append(" AND ")
                End If

                Dim localCriteria As New GBasic.GBString()
                ' The three category labels are filtered on their code columns rather than the
                ' label, using the child code that GetChildCodeFromId extracts from the supplied
                ' id. Any other key compares its value directly.
                If propertyName = "ProductCategoryLabel" Then
                    localClause.Append(tableName & ".ProductType_Code")
                    localCriteria.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(propertyName).Value).Value
                ElseIf propertyName = "CustomerCategoryLabel" Then
                    localClause.Append(tableName & ".CustomerType_Code")
                    localCriteria.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(propertyName).Value).Value
                ElseIf propertyName = "ValidityCategoryLabel" Then
                    localClause.Append(tableName & ".Unit_Code")
                    localCriteria.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(propertyName).Value).Value
                Else
                    localClause.Append(tableName & "." & propertyName)
                    localCriteria.Value = filtersFromInfoList(propertyName).Value
                End If

                ' For the category codes, an empty criterion is replaced by a single space before
                ' the equality is built.
                If (propertyName = "ProductCategoryLabel" OrElse propertyName = "CustomerCategoryLabel" OrElse propertyName = "ValidityCategoryLabel") AndAlso String.IsNullOrEmpty(localCriteria.Value) Then
                    localCriteria.Value = " "
                End If

                localClause.Append(localCriteria.VBtoSQLEgal)
            Next
        End If

        ' Traitement du filtre sur les dates de saisie.
        If filtersFromStartDouble IsNot Nothing AndAlso filtersFromStartDouble.Count > 0 Then
            For Each propertyName As String In filtersFromStartDouble.Keys
                If localClause.Length > 0 Then
                    localClause.Append(" AND ")
                End If

                localClause.Append("(" & tableName & "." & propertyName & " >= " & filtersFromStartDouble.Item(propertyName).VBtoSQL)
                If filtersFromEndDouble.ContainsKey(propertyName) Then
                    localClause.Append(" AND " & tableName & "." & propertyName & " <= " & filtersFromEndDouble.Item(propertyName).VBtoSQL)
                End If
                localClause.Append(")")
            Next
        End If

        If filtersFromEndDouble IsNot Nothing AndAlso filtersFromEndDouble.Count > 0 Then
            For Each propertyName As String In filtersFromEndDouble.Keys
                ' Keys that already received both bounds above are skipped, so each key appears
                ' once. filtersFromStartDouble must be non-null here whenever end bounds are
                ' given.
                If Not filtersFromStartDouble.ContainsKey(propertyName) Then
                    If localClause.Length > 0 Then
                        localClause.Append(" AND ")
                    End If

                    localClause.Append(tableName & "." & propertyName & " <= " & filtersFromEndDouble.Item(propertyName).VBtoSQL)
                End If
            Next
        End If

        ' All filters are wrapped as " AND (...)" so they attach after the company restriction.
        If localClause.Length > 0 Then
            localClause.Insert(0, " AND (")
            localClause.Append(")")
        End If

        '# Get the requested objects, following the criterias from the PAD rules.
        whereClause = New StringBuilder(" WHERE " & tableName & ".MyCompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal)
        whereClause.Append(localClause.ToString())

        Return True
    End Function
End Class
