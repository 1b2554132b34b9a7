' Client-related database helpers: finding and storing client photos under the configured photo
' folder and in the Client.Photo column, resolving which client held a badge at a given date,
' moving sales and payments between work tables, and serving a paged, filtered, sorted client
' list. Most queries run through the shared GGlobal.GGCI object, which also supplies the photo
' path, database type, transaction calls and error record. The list functions share one request
' shape from BuildObjectsPadRequest: a select, a where clause and two order-by clauses.
' UpdateObjectsPadTable nests these to fetch one 50-row page, and GetObjectsPadPage uses them to
' find the page that holds a given row. Methods taking GCommit open and close their own
' transaction only when it is True.
Partial Public Class GMClient

    ''' <summary>
    ''' Builds &lt;PathPhoto&gt;\&lt;client code&gt;.jpg and asks Dir for it. Dir yields the
    ''' matching file name or an empty string, so the result is True only when the file is found.
    ''' ClientCode is only read, despite being passed ByRef.
    ''' </summary>
    Public Function IsPhotoExist(ByRef ClientCode As GBasic.GBString) As Boolean
        Dim Path As String
        Dim f As String
        Path = GGlobal.GGCI.PathPhoto
        ' The separator is added only when the configured folder lacks a trailing backslash, so
        ' "Photos" and "Photos\" give the same file path.
        If Microsoft.VisualBasic.Right(Path, 1) <> "\" Then Path = Path & "\"
        f = Path & ClientCode.Value & ".jpg"
        ' An error raised by Dir jumps to ErrorHandler, which ends the function with its default
        ' result False.
        On Error GoTo ErrorHandler
        f = Dir(f)
        On Error GoTo 0
        IsPhotoExist = f <> ""
        Exit Function
ErrorHandler:
    End Function

    ''' <summary>
    ''' Returns the full photo path only when IsPhotoExist finds the file, otherwise an empty
    ''' string. The path is rebuilt with the same trailing-backslash rule, so both functions agree
    ''' on the file name.
    ''' </summary>
    Public Function ClientPhotoPath(ClientCode As GBasic.GBString) As String
        If IsPhotoExist(ClientCode) Then
            Dim Path As String
            Path = GGlobal.GGCI.PathPhoto
            If Microsoft.VisualBasic.Right(Path, 1) <> "\" Then Path = Path & "\"
            ClientPhotoPath = Path & ClientCode.Value & ".jpg"
        Else
            ClientPhotoPath = ""
        End If
    End Function

    ''' <summary>
    ''' Finds which client held badge NumBadge of CompanyCode on OperationDate by reading valid
    ''' BadgeHisto rows delivered on or before that date. The return value reports whether the
    ''' queries ran, not whether a client was found. Zero matching rows still return True with
    ''' Client_Code cleared, and a failed first query leaves Client_Code unchanged.
    ''' </summary>
    Public Function FindClientFromOperationDate(CompanyCode As GBasic.GBString, _
          NumBadge As GBasic.GBString, _
          OperationDate As GBasic.GBDate, _
          ByRef Client_Code As GBasic.GBString) As Boolean

        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim n As Integer
        Dim Sql As String
        Dim GBValid As New GBasic.GBBoolean
        Dim FirstDate As New GBasic.GBDate
        Dim ret As Boolean

        ret = True
        ' Valid is compared against this True value, so only rows flagged valid are considered.
        GBValid.Value = True

        Sql = "SELECT Client_Code,NumBadge,CauseDate FROM BadgeHisto "
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND NumBadge" & NumBadge.VBtoSQLEgal()
        Sql = Sql & " AND DeliveryDate<=" & OperationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        Sql = Sql & " AND Valid=" & GBValid.VBtoSQL(GGlobal.GGCI.BaseType)

        ' n receives the row count. In the test below, a non-zero count is treated as True.
        ret = GGlobal.GGCI.ExecuteQueryWithResult(Sql, rs, n)
        If ret Then
            If n Then
                ' Only the CauseDate of the first returned row decides whether the narrower second
                ' query is needed.
                FirstDate.Value = CDate(rs.rdoColumns("CauseDate").Value)
                If Not FirstDate.DateIsNull() Then
                    rs.Close()
                    ' When that row carries a cause date, the same query is run again with
                    ' CauseDate on or after the operation date. This keeps only rows whose cause
                    ' date is not earlier than the operation.
                    Sql = Sql & " AND CauseDate>=" & OperationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
                    ret = GGlobal.GGCI.ExecuteQueryWithResult(Sql, rs, n)
                End If
                ' Reads Client_Code from the current row of whichever result set is open: the
                ' second query's when it ran, otherwise the first.
                Client_Code.SQLToVB(rs.rdoColumns("Client_Code").Value)
            Else
                Client_Code.Value = ""
            End If
        End If
        FindClientFromOperationDate = ret
        If Not rs Is Nothing Then rs.Close()
    End Function

    ''' <summary>
    ''' Moves a client's sales and then its payments for ArchiveDate from the source work tables to
    ''' the destination ones. When GCommit is True, both moves share one transaction and the
    ''' combined result is passed to EndTransaction; when it is False, the caller owns the
    ''' transaction. Each transfer is called with False as its last argument.
    ''' </summary>
    Public Function TransferSaleAndPayment(ByRef Client As GClient, _
             ByRef ArchiveDate As GBasic.GBDate, _
             ByRef SaleSourceTable As GDeclaration.EOrderWorkTable, _
             ByRef SaleDestinationTable As GDeclaration.EOrderWorkTable, _
             ByRef PaymentSourceTable As GDeclaration.EPaymentOrderWorkTable, _
             ByRef PaymentDestinationTable As GDeclaration.EPaymentOrderWorkTable, _
             ByRef GCommit As Boolean) As Boolean

        Dim ret As Boolean = True

        If GCommit Then
            ret = GGlobal.GGCI.BeginTransaction()
        End If
        ' Skipped when BeginTransaction failed, and payments are skipped when the sale transfer
        ' failed. EndTransaction is still called below with the False result.
        If ret Then ret = GGlobal.MOrder.TransferAllFromClient(Client, ArchiveDate, SaleSourceTable, SaleDestinationTable, False)
        If ret Then
            ret = GGlobal.MPaymentOrder.TransferAllFromClient(Client, ArchiveDate, PaymentSourceTable, PaymentDestinationTable, False)
        End If
        If GCommit Then
            GGlobal.GGCI.EndTransaction(ret)
        End If

        TransferSaleAndPayment = ret
    End Function

    ''' <summary>
    ''' Stores the file &lt;PathPhoto&gt;\&lt;code&gt;.jpg into the Photo column of the Client row
    ''' whose Code matches. A client with an empty code returns False without touching the database.
    ''' Here the separator is appended without checking the folder's trailing character.
    ''' </summary>
    Public Function AddNewPicture(Client As GClient) As Boolean
        Dim ret As Boolean
        If Client.Code.Value <> "" Then
            ret = GGlobal.GGCI.UpdateBlob("Client", "Photo", "WHERE Code" & Client.Code.VBtoSQLEgal(), GGlobal.GGCI.PathPhoto & "\" & Client.Code.Value & ".jpg")
        End If
        AddNewPicture = ret
    End Function

    ''' <summary>
    ''' Clears the photo of every client that has one. With ByQuery set, the UPDATE is sent through
    ''' a GQuery on the configured DSN and GCommit is not used. Otherwise it runs directly, inside
    ''' its own transaction when GCommit is True.
    ''' </summary>
    Public Function DeleteAllPicture(GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim ret As Boolean
        ret = True
        Sql = "UPDATE Client SET Photo=NULL"
        ' The IS NOT NULL filter limits the update to rows that actually hold a photo.
        Sql = Sql & " WHERE Photo IS NOT NULL"

        If GGlobal.GGCI.ByQuery Then
            Dim GQ As New GGQuery.GQuery
            GQ.DSN.Value = GGlobal.GGCI.DSN
            GQ.Query.Value = Sql
            ' AddNew(True) submits the UPDATE text through GQuery, and its result becomes the
            ' return value.
            If ret Then ret = GQ.AddNew(True)
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If ret Then ret = GGlobal.GGCI.ExecuteQuery(Sql)
            If GCommit Then GGlobal.GGCI.EndTransaction(ret)
            ' On failure, the class and method names are written to the shared GGCI.Error record
            ' for the caller. Info stays empty because no single client is involved.
            If Not ret Then
                GGlobal.GGCI.Error.Class = "GMClient"
                GGlobal.GGCI.Error.Method = "DeleteAllPicture"
                GGlobal.GGCI.Error.Info = ""
            End If
        End If

        DeleteAllPicture = ret
    End Function

    ''' <summary>
    ''' Clears the photo of one client, matched on both CompanyCode and Code. It follows the same
    ''' ByQuery or direct-execution paths as DeleteAllPicture.
    ''' </summary>
    Public Function DeletePicture(Client As GClient, GCommit As Boolean) As Boolean

        Dim Sql As String, ret As Boolean
        ret = True
        Sql = "UPDATE Client SET Photo=NULL"
        Sql = Sql & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Client.Code.VBtoSQLEgal()

        If GGlobal.GGCI.ByQuery Then
            Dim GQ As New GGQuery.GQuery
            GQ.DSN.Value = GGlobal.GGCI.DSN
            GQ.Query.Value = Sql
            If ret Then ret = GQ.AddNew(True)
        Else
            If GCommit Then GGlobal.GGCI.BeginTransaction()
            If ret Then ret = GGlobal.GGCI.ExecuteQuery(Sql)
            If GCommit Then GGlobal.GGCI.EndTransaction(ret)
            If Not ret Then
                GGlobal.GGCI.Error.Class = "GMClient"
                GGlobal.GGCI.Error.Method = "DeletePicture"
                ' Info identifies the client as company and code joined by a dash, for example
                ' "C1-1234" for company C1 and client 1234.
                GGlobal.GGCI.Error.Info = Client.CompanyCode.Value & "-" & Client.Code.Value
            End If
        End If

        DeletePicture = ret
    End Function

    ''' <summary>
    ''' Returns True when BadgeHisto holds at least one row whose Main_NumBadge equals SerialNumber
    ''' for this client code. A failed query gives False.
    ''' </summary>
    Public Function IsClone(CompanyCode As GBasic.GBString, _
              ClientCode As GBasic.GBString, _
              SerialNumber As GBasic.GBString) As Boolean

        Dim ret As Boolean

        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim n As Integer
        Dim sSQL As String

        ' A Nothing serial number exits with the default False before any query is built.
        If SerialNumber Is Nothing Then Exit Function

        sSQL = "SELECT Main_NumBadge FROM BadgeHisto WHERE Main_NumBadge" & SerialNumber.VBtoSQLEgal() & " AND Client_Code" & ClientCode.VBtoSQLEgal()

        ret = GGlobal.GGCI.ExecuteQueryWithResult(sSQL, rs, n)
        If ret Then
            IsClone = n > 0
        Else
            IsClone = False
        End If
        If Not rs Is Nothing Then rs.Close()
    End Function

#Region "Fonctions GClientTableView"

    ''' <summary>
    ''' Fills table with one 50-row page of the client view for the current filters and sort, sets
    ''' filteredObjectsNumber to the count of matching clients, and captions known columns with
    ''' translated labels. Without any filter or family selection, no rows are fetched: the table
    ''' gets only the columns and the count is 0. Returns False only when the page query or the
    ''' empty-table query fails.
    ''' </summary>
    Public Function UpdateObjectsPadTable( _
                                ByVal companyCode As GBasic.GBString, _
                                ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                ByVal currentPageNumber As Integer, _
                                ByRef table As DataTable, _
                                ByRef filteredObjectsNumber As Integer, _
                                ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                ByVal isMilesAccountLimitation As Boolean) As Boolean

        Dim select1 As New System.Text.StringBuilder

        Dim orderBy1 As New System.Text.StringBuilder
        Dim orderBy2 As New System.Text.StringBuilder
        Dim where2 As New System.Text.StringBuilder

        ' Fills select1, where2 and the two order-by builders. The page query below reuses them
        ' several times, renaming the view-name prefix to inner aliases.
        BuildObjectsPadRequest(companyCode, filtersFromString, filtersFromInfoList, _
                                    filtersFromTimePeriod, sortDirections, familyCodeAndCompany, _
                                    isMilesAccountLimitation, True, select1, _
                                    orderBy1, orderBy2, where2)

        Dim clientsViewTableName As String = GetClientsViewTableName(companyCode)

        ' A family selection counts as a filter only when both its code and its company code are
        ' non-empty.
        Dim thereAreFilters As Boolean = ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList, filtersFromTimePeriod) _
                  OrElse (Not familyCodeAndCompany Is Nothing AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.Code) AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.CompanyCode))

        If thereAreFilters Then
            filteredObjectsNumber = 0
            Dim selectCount As New System.Text.StringBuilder("SELECT COUNT(*) FROM " & clientsViewTableName & " " & where2.ToString())

            Dim nbTabl As DataTable = Nothing
            ' When the count query fails, filteredObjectsNumber stays 0, which leads to a single
            ' page.
            If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(selectCount.ToString(), nbTabl) Then
                filteredObjectsNumber = CInt(nbTabl.Rows(0).Item(0))
            End If

            ' The page count rounds up: 0 matches give 1 page, 100 give 2, and 120 give 3 (120 \
            ' 50 + 1).
            Dim lastPageNumber As Integer = 0
            If filteredObjectsNumber = 0 Then
                lastPageNumber = 1
            ElseIf filteredObjectsNumber Mod 50 = 0 Then
                lastPageNumber = filteredObjectsNumber \ 50
            Else
                lastPageNumber = filteredObjectsNumber \ 50 + 1
            End If

            Dim from1AndWhere2 As New System.Text.StringBuilder

            ' Each paging case wraps the view in a derived table aliased back to the view name.
            ' That way the view-prefixed columns in select1, where2 and orderBy1 still resolve in
            ' the outer query, which applies where2 and orderBy1 again. With no where clause or a
            ' negative page number, the whole view is read unpaged.
            If where2.Length = 0 OrElse currentPageNumber < 0 Then
                from1AndWhere2.Append(" FROM " & clientsViewTableName)
            ElseIf currentPageNumber = 1 Then
                from1AndWhere2.Append(" FROM (SELECT TOP ")
                from1AndWhere2.Append((50).ToString())
                from1AndWhere2.Append(" c.* FROM " & clientsViewTableName & " AS c")
                If where2.Length > 0 Then
                    Dim where21 As New System.Text.StringBuilder(where2.ToString())
                    ' Inner references are renamed from the view name to the alias c, so they bind
                    ' to the inner table rather than the outer alias.
                    where21.Replace(clientsViewTableName & ".", "c.")
                    from1AndWhere2.Append(where21.ToString())
                End If

                Dim orderBy11 As New System.Text.StringBuilder(orderBy1.ToString())
                orderBy11.Replace(clientsViewTableName & ".", "c.")
                from1AndWhere2.Append(orderBy11.ToString())
                from1AndWhere2.Append(") AS " & clientsViewTableName)
            ElseIf currentPageNumber = lastPageNumber Then

                Dim objectsNumberOfThisPage As Integer = filteredObjectsNumber - (lastPageNumber - 1) * 50
                ' Falls back to a full page of 50 so the query never asks for TOP 0.
                If objectsNumberOfThisPage = 0 Then
                    objectsNumberOfThisPage = 50
                End If

                from1AndWhere2.Append(" FROM (SELECT TOP " & objectsNumberOfThisPage.ToString() & " c.* FROM " & clientsViewTableName & " AS c")
                If where2.Length > 0 Then
                    Dim where21 As New System.Text.StringBuilder(where2.ToString())
                    where21.Replace(clientsViewTableName & ".", "c.")
                    from1AndWhere2.Append(where21.ToString())
                End If
                Dim orderBy21 As New System.Text.StringBuilder(orderBy2.ToString())
                orderBy21.Replace(clientsViewTableName & ".", "c.")
                from1AndWhere2.Append(orderBy21.ToString())
                from1AndWhere2.Append(") AS " & clientsViewTableName)
            ElseIf currentPageNumber > lastPageNumber / 2 Then
                Dim objectsNbr As Integer = filteredObjectsNumber - (currentPageNumber - 1) * 50
                from1AndWhere2.Append(" FROM (SELECT TOP ")
                from1AndWhere2.Append(50)
                from1AndWhere2.Append(" c1.* FROM (SELECT TOP ")
                from1AndWhere2.Append(objectsNbr.ToString())
                from1AndWhere2.Append(" c2.* FROM " & clientsViewTableName & " AS c2")
                If where2.Length > 0 Then
                    Dim where21 As New System.Text.StringBuilder(where2.ToString())
                    where21.Replace(clientsViewTableName & ".", "c2.")
                    from1AndWhere2.Append(where21.ToString())
                End If
                Dim orderBy22 As New System.Text.StringBuilder(orderBy2.ToString())
                orderBy22.Replace(clientsViewTableName & ".", "c2.")
                from1AndWhere2.Append(orderBy22.ToString())
                from1AndWhere2.Append(") AS c1 ")
                If where2.Length > 0 Then
                    Dim where11 As New System.Text.StringBuilder(where2.ToString())
                    where11.Replace(clientsViewTableName & ".", "c1.")
                    from1AndWhere2.Append(where11.ToString())
                End If
                Dim orderBy12 As New System.Text.StringBuilder(orderBy1.ToString())
                orderBy12.Replace(clientsViewTableName & ".", "c1.")
                from1AndWhere2.Append(orderBy12.ToString())
                from1AndWhere2.Append(") AS " & clientsViewTableName)
            Else
                Dim objectsNbr As Integer = currentPageNumber * 50
                from1AndWhere2.Append(" FROM (SELECT TOP ")
                from1AndWhere2.Append(50)
                from1AndWhere2.Append(" c1.* FROM (SELECT TOP ")
                from1AndWhere2.Append(objectsNbr.ToString())
                from1AndWhere2.Append(" c2.* FROM " & clientsViewTableName & " AS c2")
                If where2.Length > 0 Then
                    Dim where21 As New System.Text.StringBuilder(where2.ToString())
                    where21.Replace(clientsViewTableName & ".", "c2.")
                    from1AndWhere2.Append(where21.ToString())
                End If
                Dim orderBy12 As New System.Text.StringBuilder(orderBy1.ToString())
                orderBy12.Replace(clientsViewTableName & ".", "c2.")
                from1AndWhere2.Append(orderBy12.ToString())
                from1AndWhere2.Append(") AS c1 ")
                If where2.Length > 0 Then
                    Dim where11 As New System.Text.StringBuilder(where2.ToString())
                    where11.Replace(clientsViewTableName & ".", "c1.")
                    from1AndWhere2.Append(where11.ToString())
                End If
                Dim orderBy22 As New System.Text.StringBuilder(orderBy2.ToString())
                orderBy22.Replace(clientsViewTableName & ".", "c1.")
                from1AndWhere2.Append(orderBy22.ToString())
                from1AndWhere2.Append(") AS " & clientsViewTableName)
            End If

            ' The outer query filters the derived table by where2 once more and sorts it by
            ' orderBy1.
            Dim sql As String = select1.ToString() & from1AndWhere2.ToString() & where2.ToString() & orderBy1.ToString()
            If Not GGlobal.GGCI.ExecuteQueryWithResultNoNbr(sql, table) Then
                Return False
            End If

        Else
            filteredObjectsNumber = 0
            ' WHERE 1=2 matches nothing, so the table receives the view's column layout with no
            ' rows, and the captions below can still be set.
            Dim sql As String = select1.ToString() & " FROM " & clientsViewTableName & " WHERE 1=2"
            If Not GGlobal.GGCI.ExecuteQueryWithResultNoNbr(sql, table) Then
                Return False
            End If
        End If

        ' Traduction des entêtes
        For Each column As DataColumn In table.Columns
            ' Only the listed column names get a translated caption from the GMClient message
            ' domain. Any other column keeps its default caption.
            Select Case column.ColumnName
                Case "Code"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnCode)
                Case "Name"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnName)
                Case "SurName"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnFirstname)
                Case "PostCode"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnZipCode)
                Case "Town"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnTown)
                Case "CountryLabel"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnCountry)
                Case "ClientTypeLabel"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnClientType)
                Case "ContractCustomerLabel"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnContractCustomer)
                Case "CExternalRef"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnExternalReference)
                Case "BirthDate"
                    column.Caption = GGlobal.MMessage.FindMessage(EGGCDomain.EGGCGMClient, Error_Renamed.EColumnBirthDate)
            End Select
        Next

        Return True

    End Function

    ''' <summary>
    ''' Counts the clients of companyCode. With a complete family selection, the count is limited to
    ''' clients linked through Member rows to that family's company and code. When
    ''' isMilesAccountLimitation is also set, it counts clients without a BadgeHisto row of card
    ''' type 22 lacking a miles owner. Returns 0 when the query fails.
    ''' </summary>
    Public Function GetTotalObjectsNumber( _
                                            ByVal companyCode As GBasic.GBString, _
                                            ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                            ByVal isMilesAccountLimitation As Boolean) As Integer

        Dim Nb As DataTable = Nothing
        Dim SQL As String

        ' The family narrows the count only when both its code and company code are non-empty, the
        ' same rule UpdateObjectsPadTable uses to decide that filters exist.
        If Not familyCodeAndCompany Is Nothing AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.Code) AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.CompanyCode) Then
            If isMilesAccountLimitation Then
                SQL = "SELECT COUNT(*) FROM Client WHERE CompanyCode" & companyCode.VBtoSQL()
                SQL = SQL & " AND NOT EXISTS (SELECT * FROM BadgeHisto"
                SQL = SQL & " WHERE BadgeHisto.CompanyCode=Client.CompanyCode"
                SQL = SQL & " AND BadgeHisto.Client_Code=Client.Code"
                SQL = SQL & " AND BadgeHisto.CardType =" & 22
                SQL = SQL & " AND BadgeHisto.MilesOwner_CompanyCode IS NULL"
                SQL = SQL & " AND BadgeHisto.MilesOwner_Code IS NULL)"
                SQL = SQL & " AND MileHisto.CompanyCode=Client.CompanyCode"
                SQL = SQL & " AND MileHisto.ClientCode=Client.Code"
            Else
                SQL = "SELECT COUNT(*) FROM Client AS c, [Member] AS m WHERE c.CompanyCode" & companyCode.VBtoSQLEgal()
                SQL = SQL & " AND c.Code = m.Client_Code"
                SQL = SQL & " AND m.CompanyCode" & New GBasic.GBString(familyCodeAndCompany.CompanyCode).VBtoSQLEgal
                SQL = SQL & " AND m.Family_Code" & New GBasic.GBString(familyCodeAndCompany.Code).VBtoSQLEgal()
            End If
        Else
            ' Without a family selection every client of the
            ' company is counted.
            SQL = "SELECT COUNT(*) FROM Client WHERE CompanyCode" & companyCode.VBtoSQLEgal()
        End If

        If GGlobal.GGCI.ExecuteQueryWithResultNoNbr(SQL, Nb) Then

            ' The first cell of the single-row COUNT result is the total.
            Return CInt(Nb.Rows(0).Item(0))
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Fonction qui récupères les informations d'un client dans table CLient
    ''' le client doit à la fois correspondre au filtre et etre précédent ou suivant
    ''' com celui passé en paramettre
    ''' </summary>
    ''' <returns>Le numero de page en cours (entier de 1 à n) ou -1 si n'est pas trouvé</returns>
    Public Function GetObjectsPadPage(ByVal companyCode As GBasic.GBString, _
                                   ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
                                   ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
                                   ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), _
                                   ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
                                   ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, _
                                   ByVal isMilesAccountLimitation As Boolean, _
                                   ByVal objectId As String) As Integer

        ' Finds the page holding objectId by counting the filtered rows that sort at or before
        ' that row, then rounding up by the page size of 50. Returns -1 when the id does not match
        ' exactly one row of the view or the final query fails.
        If String.IsNullOrEmpty(objectId) Then
            Return -1
        Else
            Dim select1 As New System.Text.StringBuilder

            Dim orderBy1 As New System.Text.StringBuilder
            Dim orderBy2 As New System.Text.StringBuilder
            Dim where2 As New System.Text.StringBuilder

            BuildObjectsPadRequest(companyCode, filtersFromString, filtersFromInfoList, _
                                        filtersFromTimePeriod, sortDirections, familyCodeAndCompany, _
                                        isMilesAccountLimitation, True, select1, _
                                        orderBy1, orderBy2, where2)

            Dim clientsViewTableName As String = GetClientsViewTableName(companyCode)

            Dim fromReq As New System.Text.StringBuilder(" FROM " & clientsViewTableName)

            ' On récupère les infos du client
            Dim sqlOfFilteredObject As New System.Text.StringBuilder("SELECT * FROM " & clientsViewTableName & " WHERE " & clientsViewTableName & ".Id " & New GBasic.GBString(objectId).VBtoSQLEgal())
            Dim numberOfFilteredObjects As Integer = -1
            Dim rs As GBasic.GMDBResultSet = Nothing
            Dim filterIdValue As New GBasic.GBString
            Dim codeValue As New GBasic.GBString
            Dim nameValue As New GBasic.GBString
            Dim surnameValue As New GBasic.GBString
            Dim postcodeValue As New GBasic.GBString
            Dim townValue As New GBasic.GBString
            Dim countryValue As New GBasic.GBString
            Dim clientTypeValue As New GBasic.GBString
            Dim contractCustomerValue As New GBasic.GBString
            Dim cExternalRefValue As New GBasic.GBString
            Dim birthDateBirthDate As New GBasic.GBDate
            ' The target row's sort-key values are read here and become the boundaries of the
            ' before-or-equal test built below. The country and client type labels are passed
            ' through GGlobal.SetListCode after being read.
            If GGlobal.GGCI.ExecuteQueryWithResult(sqlOfFilteredObject.ToString(), rs, numberOfFilteredObjects) AndAlso numberOfFilteredObjects = 1 Then
                filterIdValue.SQLToVB(rs.rdoColumns("Id"))
                codeValue.SQLToVB(rs.rdoColumns("Code"))
                nameValue.SQLToVB(rs.rdoColumns("Name"))
                surnameValue.SQLToVB(rs.rdoColumns("SurName"))
                postcodeValue.SQLToVB(rs.rdoColumns("PostCode"))
                townValue.SQLToVB(rs.rdoColumns("Town"))
                countryValue.SQLToVB(rs.rdoColumns("CountryLabel"))
                GGlobal.SetListCode(countryValue)
                clientTypeValue.SQLToVB(rs.rdoColumns("ClientTypeLabel"))
                GGlobal.SetListCode(clientTypeValue)
                contractCustomerValue.SQLToVB(rs.rdoColumns("ContractCustomerLabel"))
                cExternalRefValue.SQLToVB(rs.rdoColumns("CExternalRef"))
                ' A null birth date is stored as a null GBDate, because CDate cannot convert
                ' DBNull.
                If IsDBNull(rs.rdoColumns("BirthDate").Value) Then
                    birthDateBirthDate.SetDateTimeNull()
                Else
                    birthDateBirthDate.Value = CDate(rs.rdoColumns("BirthDate").Value)
                End If
            Else
                Return -1
            End If
            If Not rs Is Nothing Then rs.Close()

            ' On applique les filtres précédent et suivant dans la requete
            Dim filtersPrevNext As New System.Text.StringBuilder("(SELECT COUNT(*) FROM " & clientsViewTableName)

            ' With a where clause, filtersPrevNext is appended after it with AND. It is a COUNT
            ' subquery over the view, restricted by where2 and by Id equal to objectId, that must
            ' equal 1, so the target row itself has to pass the filters.
            If where2.Length > 0 Then
                filtersPrevNext.Insert(0, " AND ")
                filtersPrevNext.Append(where2.ToString() & " AND ")
            Else
                filtersPrevNext.Insert(0, " WHERE ")
                filtersPrevNext.Append(" WHERE ")
            End If
            filtersPrevNext.Append("Id" & New GBasic.GBString(objectId).VBtoSQLEgal() & ")=1")

            Dim selectCount As New System.Text.StringBuilder
            Dim firstSelectAndWhereIdFamille As New System.Text.StringBuilder
            Dim prevNextOrderByClause As New System.Text.StringBuilder

            ' On construit une parti de la requete
            If Not sortDirections Is Nothing AndAlso sortDirections.Count > 0 Then
                ' Builds a keyset test over the sort keys in dictionary order. For Name ascending
                ' then Town descending, it yields Name<v1 OR (Name=v1 AND Town>v2), all prefixed
                ' with the view name. Meanwhile, firstSelectAndWhereIdFamille collects the
                ' equalities Name=v1 AND Town=v2 for the tie-break.
                For Each propertyName As String In sortDirections.Keys
                    If firstSelectAndWhereIdFamille.Length > 0 Then
                        firstSelectAndWhereIdFamille.Append(" AND ")
                    End If
                    Dim compare As String = clientsViewTableName & "." & propertyName & ""
                    Dim value As New GBasic.GBString
                    Dim valueDate As GBasic.GBDate = Nothing
                    Select Case propertyName
                        Case "Code"
                            value = codeValue
                        Case "Name"
                            value = nameValue
                        Case "SurName"
                            value = surnameValue
                        Case "PostCode"
                            value = postcodeValue
                        Case "Town"
                            value = townValue
                        Case "CountryLabel"
                            value = countryValue
                        Case "ClientTypeLabel"
                            value = clientTypeValue
                        Case "ContractCustomerLabel"
                            value = contractCustomerValue
                        Case "CExternalRef"
                            value = cExternalRefValue
                        Case "BirthDate"
                            valueDate = birthDateBirthDate
                    End Select
                    ' A one-character translated value is wrapped in single quotes before the
                    ' comparison.
                    Dim str1 As String = IIf(Not value Is Nothing, value.TranslateLikeCriteria(False), Nothing)
                    If (Not str1 Is Nothing AndAlso str1.Length = 1) Then
                        str1 = "'" & str1 & "'"
                    End If
                    ' Ascending keys use < and descending keys use >, so the test picks rows that
                    ' come before the target in the displayed order.
                    Dim str2 As String = compare + IIf(sortDirections.Item(propertyName) = GBasic.GDeclaration.ESortDirection.ASC, "<", ">") + IIf(Not str1 Is Nothing, str1, valueDate)
                    If prevNextOrderByClause.Length > 0 Then
                        str2 = " OR (" & firstSelectAndWhereIdFamille.ToString() & str2 & ")"
                    End If
                    prevNextOrderByClause.Append(str2)
                    firstSelectAndWhereIdFamille.Append(compare.ToString() & value.VBtoSQLEgal())
                Next
            End If

            If firstSelectAndWhereIdFamille.Length > 0 Then firstSelectAndWhereIdFamille.Append(" AND")

            ' On rajoute la construction précédente au reste de la condition
            If prevNextOrderByClause.Length = 0 Then prevNextOrderByClause.Append("1=0")
            If prevNextOrderByClause.Length > 0 Then
                prevNextOrderByClause.Append(" OR (" & firstSelectAndWhereIdFamille.ToString())
                ' This is the tie-break for rows equal on every sort key. FormatId rebuilds each
                ' row's id in SQL from the trimmed CompanyCode and Code, and rows whose id is at
                ' or before the target's id are counted, the target included.
                prevNextOrderByClause.Append(" '" & GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(" & clientsViewTableName & ".CompanyCode) + '"), New GBasic.GBString("' + RTRIM(" & clientsViewTableName & ".Code)")) & " <= " & filterIdValue.TranslateLikeCriteria(False) & ")")
                If where2.Length > 0 Then
                    where2.Append(" AND (" & prevNextOrderByClause.ToString() & ")")
                Else
                    where2.Append(prevNextOrderByClause.ToString())
                End If

            End If

            ' The query lists the codes of matching rows, and only the row count it returns is
            ' used.
            selectCount.Append("SELECT " & clientsViewTableName & ".Code " & fromReq.ToString() & where2.ToString() & filtersPrevNext.ToString())
            Dim rs2 As GBasic.GMDBResultSet = Nothing
            Dim numberOfFilteredObjects2 As Integer = -1
            Dim indexOfFilteredObject As Integer = -1
            If GGlobal.GGCI.ExecuteQueryWithResult(selectCount.ToString(), rs2, numberOfFilteredObjects2) Then
                ' The count includes the target row. Position 120 gives page 120 \ 50 + 1 = 3,
                ' position 100 gives page 2, and an empty result gives page 1.
                If numberOfFilteredObjects2 = 0 Then
                    Return 1
                ElseIf numberOfFilteredObjects2 Mod 50 = 0 Then
                    Return numberOfFilteredObjects2 \ 50
                Else
                    Return numberOfFilteredObjects2 \ 50 + 1
                End If
            Else
                ' On a failed query, the result set is closed if one was created, and -1 is
                ' returned.
                If Not rs2 Is Nothing Then rs2.Close()
                Return indexOfFilteredObject
            End If

        End If

    End Function

#End Region

End Class
