' Stores, reads and deletes non-linear pay-later contracts in the PaylaterNoLinear table, and
' manages their ticket links in PaylaterNoLinearTicket, where each link is keyed by ticket company
' code, code and MinUnit. Every write method can open and end its own transaction through MDB when
' GCommit is true, or run inside a transaction the caller already holds when it is false. On
' failure, each method records the class, method and contract key on GDI.Error. GetPaylaterData
' builds on GetIncludedTickets to choose which linked hour ticket should cover a negative credit
' balance, and returns that ticket's price.
Imports GData.GDeclaration
Imports GBasic
Imports GSafe

Friend Class GMPaylaterNoLinearContract

    ''' <summary>
    ''' Error domain passed to GDI.Error.Init together with an Error_Renamed code; FindContract is
    ''' the only method that uses it.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPaylaterNoLinearContract

    ''' <summary>
    ''' Error codes local to this class within MyDomain.
    ''' </summary>
    Private Enum Error_Renamed
        EFindContract
    End Enum

    ''' <summary>
    ''' Inserts one contract row built by concatenating the values' SQL literals; it returns False
    ''' if the transaction cannot be opened or the insert fails.
    ''' </summary>
    Public Function AddNewContract(ByVal Contract As GPaylaterNoLinearContract, ByVal GCommit As Boolean) As Boolean

        ' A single timestamp is taken once and written to both InsertDate and UpdateDate, so a new
        ' row has equal dates.
        Dim myBDate As New GBDate(Now)
        Dim mySQL As String = " INSERT INTO PaylaterNoLinear (CompanyCode,Code,Label,InsertDate,UpdateDate)"

        Dim ReturnValue As Boolean = True
        mySQL = mySQL & " VALUES (" & Contract.CompanyCode.VBtoSQL
        mySQL = mySQL & "," & Contract.Code.VBtoSQL
        mySQL = mySQL & "," & Contract.Label.VBtoSQL
        mySQL = mySQL & "," & myBDate.DateTimeVBtoSQL(MDB.BaseType)
        mySQL = mySQL & "," & myBDate.DateTimeVBtoSQL(MDB.BaseType)
        mySQL = mySQL & ")"
        ' The transaction is opened only when GCommit is set. EndTransaction then receives the
        ' success flag, so the insert and its outcome are settled in one place.
        If GCommit Then ReturnValue = MDB.BeginTransaction
        If ReturnValue Then ReturnValue = MDB.ExecuteQuery(mySQL)

        If GCommit Then Call MDB.EndTransaction(ReturnValue)

        ' The error record is filled only after the transaction has ended, so the caller sees the
        ' contract key that failed.
        If Not ReturnValue Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
        End If

        AddNewContract = ReturnValue
    End Function

    ''' <summary>
    ''' Rewrites only the Label of the row that matches the contract's CompanyCode and Code. The key
    ''' columns select the row and are never changed here.
    ''' </summary>
    Public Function UpdateContract(ByVal Contract As GPaylaterNoLinearContract, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean = True
        Dim myBDate As New GBDate(Now)
        Dim mySQL As String = "UPDATE PaylaterNoLinear SET Label=" & Contract.Label.VBtoSQL

        mySQL = mySQL & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
        mySQL = mySQL & " AND Code" & Contract.Code.VBtoSQLEgal

        If GCommit Then ReturnValue = MDB.BeginTransaction
        If ReturnValue Then ReturnValue = MDB.ExecuteQuery(mySQL)

        If GCommit Then Call MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
        End If

        UpdateContract = ReturnValue
    End Function

    ''' <summary>
    ''' Removes a contract together with its ticket links, in one transaction when GCommit is set.
    ''' </summary>
    Public Function DeleteContract(ByVal Contract As GPaylaterNoLinearContract, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean = True
        Dim mySQL As String

        If GCommit Then ReturnValue = MDB.BeginTransaction

        ' Link rows are deleted before the contract row. If this first delete fails, the contract
        ' row is left in place and the failure is passed to EndTransaction.
        If ReturnValue Then
            mySQL = "DELETE FROM PaylaterNoLinearTicket"
            mySQL = mySQL & " WHERE Contract_CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND Contract_Code" & Contract.Code.VBtoSQLEgal
            ReturnValue = MDB.ExecuteQuery(mySQL)
        End If

        If ReturnValue Then
            mySQL = "DELETE FROM PaylaterNoLinear"
            mySQL = mySQL & " WHERE CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND Code" & Contract.Code.VBtoSQLEgal
            ReturnValue = MDB.ExecuteQuery(mySQL)
        End If

        If GCommit Then Call MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
        End If

        DeleteContract = ReturnValue
    End Function

    ''' <summary>
    ''' Loads every contract for the company, or also for its suppliers when WithSuppliers is set,
    ''' adding them to List in the order the database returns them.
    ''' </summary>
    Public Function FindAllContracts(ByVal Company As GData.GCompany, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean

        Dim ReturnValue As Boolean = True
        Dim myQuery As String
        Dim myResult As GMDBResultSet = Nothing

        ' List is always replaced with a new collection, even when the query then fails, so the
        ' caller never receives stale entries.
        List = New GCollectionGAbstractGPaylaterContract
        myQuery = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate"
        myQuery = myQuery & " FROM PaylaterNoLinear "
        ' The company condition comes entirely from the company object, including the comparison
        ' that follows the column name.
        myQuery = myQuery & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ReturnValue = MDB.ExecuteQueryWithResultNoNbr(myQuery, myResult)

        If ReturnValue Then
            If Not myResult Is Nothing Then
                While Not myResult.EOF
                    Dim myContract As GPaylaterNoLinearContract = New GPaylaterNoLinearContract
                    InitWithResult(myResult, myContract)
                    List.Add(myContract)
                    myContract = Nothing
                    myResult.MoveNext()
                End While
            End If
        End If

        If Not myResult Is Nothing Then myResult.Close()
        FindAllContracts = ReturnValue
    End Function

    ''' <summary>
    ''' Looks up a single contract by its two-part key. On success, Contract is replaced with a
    ''' newly filled object; on failure it is left as passed, and an EFindContract error is
    ''' recorded.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Contract As GPaylaterNoLinearContract) As Boolean

        Dim ReturnValue As Boolean
        Dim myQuery As String
        Dim myResult As GMDBResultSet = Nothing
        Dim myRC As Integer

        myQuery = "SELECT CompanyCode,Code,Label,InsertDate,UpdateDate"
        myQuery = myQuery & " FROM PaylaterNoLinear "
        myQuery = myQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        myQuery = myQuery & " AND Code" & Code.VBtoSQLEgal
        ReturnValue = MDB.ExecuteQueryWithResult(myQuery, myResult, myRC)
        ' A row count other than exactly 1 counts as not found, so zero matches and duplicate
        ' matches both take the error branch.
        ReturnValue = ReturnValue AndAlso (myRC = 1)

        If ReturnValue Then
            If Not myResult Is Nothing Then
                Contract = New GPaylaterNoLinearContract
                InitWithResult(myResult, Contract)
            End If
        Else
            Call GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EFindContract, , "GMPaylaterNoLinearContract", "FindContract", CompanyCode.Value & " " & Code.Value)
        End If

        If Not myResult Is Nothing Then myResult.Close()
        FindContract = ReturnValue
    End Function

    ''' <summary>
    ''' Picks the linked hour ticket that covers the negative credit with the fewest units. It
    ''' returns that ticket's code and usage, and sets its unit count and current price in the ByRef
    ''' outputs. The outputs are reset to 0 first, so every early Nothing return leaves them at 0.
    ''' </summary>
    Public Function GetPaylaterData(ByVal Contract As GPaylaterNoLinearContract, ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GTicketCodeUsage
        PermissionNumberOfUnits = 0
        Amount = New GBDouble(0)
        If Contract Is Nothing Then Return Nothing
        ' Only a negative RemainingCredit triggers a purchase. Zero or a positive balance returns
        ' Nothing.
        If RemainingCredit >= 0 Then Return Nothing
        If PriceGroup Is Nothing Then Return Nothing

        Dim includedTickets As New Dictionary(Of GTicketCodeUsage, GTicket)
        ' GetIncludedTickets treats a contract with no links as failure, so both cases end here.
        If Not GetIncludedTickets(Contract, includedTickets) OrElse includedTickets.Count = 0 Then Return Nothing

        ' Both lists are keyed by the ticket's PermissionNumberOfUnits. SortedList keeps the keys
        ' in ascending order, which the search below relies on.
        Dim prices As New SortedList(Of Long, GBasic.GTicketCodeUsage)
        Dim pricesAmount As New SortedList(Of Long, GBasic.GBDouble)

        For Each ticketCU As GTicketCodeUsage In includedTickets.Keys
            Dim ticket As New GTicket
            If Not GDI.FindTicketInPG(PriceGroup.CompanyCode, PriceGroup.Code, New GBasic.GBString(ticketCU.CompanyCode), New GBasic.GBString(ticketCU.Code), ticketCU.Usage, ticket) Then ticket = Nothing
            ' A ticket is skipped when it is not in the price group, is not an hour permission, or
            ' has a null or non-positive unit count.
            If ticket Is Nothing OrElse ticket.PermissionType <> ETicketPermissionType.ETPTHour OrElse ticket.PermissionNumberOfUnits.Value <= 0 OrElse ticket.PermissionNumberOfUnits.LongIsNull Then Continue For
            Dim priceAmount As New GBasic.GBDouble(0)
            ' The price is looked up in the main currency at the current date. A ticket with no
            ' such price is skipped.
            If Not PriceGroup.FindPriceWithDate(ticket, ticketCU.Usage, GDI.MainCurrency.Code, New GBasic.GBDate(Now), priceAmount, False) Then Continue For
            ' Assigning through Item overwrites the entry, so when two tickets share a unit count,
            ' the last one seen replaces the earlier one.
            prices.Item(ticket.PermissionNumberOfUnits.Value) = ticketCU
            pricesAmount.Item(ticket.PermissionNumberOfUnits.Value) = priceAmount
        Next

        If prices.Count = 0 Then Return Nothing

        ' Takes the first unit count that reaches the deficit. Example: units 2, 5 and 10 with
        ' RemainingCredit -4 gives Abs 4; 2 is skipped, 5 is returned, and PermissionNumberOfUnits
        ' is 5.
        For Each number As Long In prices.Keys
            If number >= Math.Abs(RemainingCredit) Then
                PermissionNumberOfUnits = number
                Amount = pricesAmount.Item(number)
                Return prices.Item(number)
            End If
        Next

        ' No ticket is large enough, so the largest one is used. Example: units 2, 5 and 10 with
        ' RemainingCredit -12 returns the 10-unit ticket and its price, but
        ' PermissionNumberOfUnits is set to 12.
        PermissionNumberOfUnits = Math.Abs(RemainingCredit)
        Amount = pricesAmount.Values(prices.Count - 1)
        Return prices.Values(prices.Count - 1)
    End Function

    ''' <summary>
    ''' Copies the five selected columns into the contract. The column names must match the SELECT
    ''' lists in FindAllContracts and FindContract.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef contract As GPaylaterNoLinearContract)
        contract.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        contract.Code.SQLToVB(result.rdoColumns("Code").Value)
        contract.Label.SQLToVB(result.rdoColumns("Label").Value)
        contract.InsertDate.SQLToVB(result.rdoColumns("InsertDate").Value)
        contract.UpdateDate.SQLToVB(result.rdoColumns("UpdateDate").Value)
    End Sub

    ''' <summary>
    ''' Adds one link row between the contract and the ticket. The ticket's MinUnit forms part of
    ''' the link, so the same ticket code with different MinUnit values gives separate links.
    ''' </summary>
    Public Function LinkTicket(ByVal Contract As GPaylaterNoLinearContract, ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim ReturnValue As Boolean = True
        If GCommit Then ReturnValue = MDB.BeginTransaction

        If ReturnValue Then
            Dim myQuery As String = "INSERT INTO PaylaterNoLinearTicket (Contract_CompanyCode,Contract_Code,Ticket_CompanyCode, Ticket_Code,Ticket_MinUnit)"
            myQuery = myQuery & " VALUES (" & Contract.CompanyCode.VBtoSQL
            myQuery = myQuery & "," & Contract.Code.VBtoSQL
            myQuery = myQuery & "," & Ticket.CompanyCode.VBtoSQL
            myQuery = myQuery & "," & Ticket.Code.VBtoSQL
            myQuery = myQuery & "," & CStr(Ticket.MinUnit)
            myQuery = myQuery & ")"
            ReturnValue = MDB.ExecuteQuery(myQuery)
        End If

        If GCommit Then Call MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Deletes the one link whose contract key and all three ticket key columns match the given
    ''' ticket.
    ''' </summary>
    Public Function UnLinkTicket(ByVal Contract As GPaylaterNoLinearContract, ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim ReturnValue As Boolean = True
        If GCommit Then ReturnValue = MDB.BeginTransaction

        If ReturnValue Then
            Dim myQuery As String = "DELETE FROM PaylaterNoLinearTicket"
            myQuery = myQuery & " WHERE Contract_CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            myQuery = myQuery & " AND Contract_Code" & Contract.Code.VBtoSQLEgal
            myQuery = myQuery & " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            myQuery = myQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            myQuery = myQuery & " AND Ticket_MinUnit" & "=" & CStr(Ticket.MinUnit)
            ReturnValue = MDB.ExecuteQuery(myQuery)
        End If

        If GCommit Then Call MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Fills tickets with the full Ticket rows linked to the contract, keyed by company code, code
    ''' and MinUnit. It returns False, and records an error, when the query fails or finds no links.
    ''' </summary>
    Public Function GetIncludedTickets(ByVal contract As GData.GPaylaterNoLinearContract, ByRef tickets As Dictionary(Of GBasic.GTicketCodeUsage, GData.GTicket)) As Boolean
        Dim result As GMDBResultSet = Nothing
        Dim num As Integer = 0

        ' The dictionary is created when Nothing or emptied otherwise, so earlier entries never
        ' survive the call.
        If tickets Is Nothing Then
            tickets = New Dictionary(Of GBasic.GTicketCodeUsage, GData.GTicket)
        Else
            tickets.Clear()
        End If

        ' The join matches all three link columns, so a link whose MinUnit differs from every
        ' Ticket row returns nothing for that ticket.
        Dim mySQL As String = "SELECT DISTINCT Ticket.*"
        mySQL = mySQL & " FROM Ticket, PaylaterNoLinearTicket"
        mySQL = mySQL & " WHERE PaylaterNoLinearTicket.Contract_CompanyCode" & contract.CompanyCode.VBtoSQLEgal
        mySQL = mySQL & " AND PaylaterNoLinearTicket.Contract_Code" & contract.Code.VBtoSQLEgal
        mySQL = mySQL & " AND PaylaterNoLinearTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        mySQL = mySQL & " AND PaylaterNoLinearTicket.Ticket_Code=Ticket.Code"
        mySQL = mySQL & " AND PaylaterNoLinearTicket.Ticket_MinUnit=Ticket.MinUnit"
        mySQL = mySQL & GDI.OrderByClause(GDI.CompanyCode, EDataType.EDTProduct)

        Dim success As Boolean = MDB.ExecuteQueryWithResult(mySQL, result, num)
        ' A row count of zero is treated as failure, even though the query itself succeeded.
        success = success AndAlso num <> 0

        If success Then
            If Not result Is Nothing Then
                While Not result.EOF
                    Dim ticket As New GData.GTicket
                    InitTicket(result, ticket)
                    ' Each key is built from the same three columns used in the join.
                    tickets.Add(New GBasic.GTicketCodeUsage(ticket.CompanyCode.Value, ticket.Code.Value, ticket.MinUnit), ticket)
                    result.MoveNext()
                End While
            End If
        End If

        If Not success Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = contract.CompanyCode.Value & " - " & contract.Code.Value
        End If

        If Not result Is Nothing Then result.Close()
        Return success
    End Function

    ''' <summary>
    ''' Removes every ticket link of the contract but keeps the contract row itself.
    ''' </summary>
    Public Function DeleteAllLinkContract(ByVal Contract As GPaylaterNoLinearContract, ByVal GCommit As Boolean) As Boolean

        Dim ReturnValue As Boolean = True
        Dim mySQL As String

        If GCommit Then ReturnValue = MDB.BeginTransaction

        If ReturnValue Then
            mySQL = "DELETE FROM PaylaterNoLinearTicket"
            mySQL = mySQL & " WHERE Contract_CompanyCode" & Contract.CompanyCode.VBtoSQLEgal
            mySQL = mySQL & " AND Contract_Code" & Contract.Code.VBtoSQLEgal
            ReturnValue = MDB.ExecuteQuery(mySQL)
        End If

        If GCommit Then Call MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
        End If

        DeleteAllLinkContract = ReturnValue
    End Function

    ''' <summary>
    ''' Copies the ticket links of CopyContract onto Contract: CopyContract is the source and
    ''' Contract is the target. Neither object is reassigned, even though both are passed ByRef.
    ''' </summary>
    Public Function CopyLinks(ByRef Contract As GPaylaterNoLinearContract, ByRef CopyContract As GPaylaterNoLinearContract, ByRef GCommit As Boolean) As Boolean
        Dim result As GMDBResultSet = Nothing
        Dim RC As Integer
        Dim ReturnValue As Boolean = True

        If GCommit Then ReturnValue = MDB.BeginTransaction

        Dim mySQL As String
        mySQL = " SELECT Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit"
        mySQL = mySQL & " FROM PaylaterNoLinearTicket"
        mySQL = mySQL & " WHERE Contract_CompanyCode" & CopyContract.CompanyCode.VBtoSQLEgal
        mySQL = mySQL & " AND Contract_Code" & CopyContract.Code.VBtoSQLEgal

        ' The SELECT is skipped if the transaction could not be opened.
        If ReturnValue Then ReturnValue = MDB.ExecuteQueryWithResult(mySQL, result, RC)

        If ReturnValue Then
            If Not result Is Nothing Then
                Dim Index As Short
                ' Loops once per row in the count reported by the query. The cursor is advanced
                ' before the failure check, and the first failed insert stops the copy.
                For Index = 0 To CDbl(RC - 1)
                    mySQL = "INSERT INTO PaylaterNoLinearTicket (Contract_CompanyCode,Contract_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
                    mySQL = mySQL & " VALUES (" & Contract.CompanyCode.VBtoSQL
                    mySQL = mySQL & "," & Contract.Code.VBtoSQL
                    mySQL = mySQL & "," & GBasic.GBString.VBtoSQL(GBasic.GBString.ConvertFromSQL(result.rdoColumns("Ticket_CompanyCode").Value))
                    mySQL = mySQL & "," & GBasic.GBString.VBtoSQL(GBasic.GBString.ConvertFromSQL(result.rdoColumns("Ticket_Code").Value))
                    mySQL = mySQL & "," & result.rdoColumns("Ticket_MinUnit").Value
                    mySQL = mySQL & ")"

                    ReturnValue = MDB.ExecuteQuery(mySQL)
                    result.MoveNext()
                    If Not ReturnValue Then Exit For
                Next
            End If
        End If

        If GCommit Then Call MDB.EndTransaction(ReturnValue)

        If Not ReturnValue Then
            GDI.Error.Class = Me.GetType.FullName
            GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GDI.Error.Info = Contract.CompanyCode.Value & " - " & Contract.Code.Value
        End If
        If Not result Is Nothing Then Call result.Close()

        CopyLinks = ReturnValue
    End Function

    ''' <summary>
    ''' Fills a ticket from a row of the Ticket table. The row must carry every column read here,
    ''' which the Ticket.* select in GetIncludedTickets provides.
    ''' </summary>
    Private Sub InitTicket(ByVal productResult As GBasic.GMDBResultSet, ByRef Ticket As GData.GTicket)
        Ticket.CompanyCode.SQLToVB(productResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(productResult.rdoColumns("Code").Value)
        Ticket.MinUnit = productResult.rdoColumns("MinUnit").Value
        Ticket.MaxUnit = productResult.rdoColumns("MaxUnit").Value
        Ticket.TType = productResult.rdoColumns("Type").Value
        Ticket.Label.SQLToVB(productResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(productResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(productResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(productResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.ProductType_Code.SQLToVB(productResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(productResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.CustomerType_Code.SQLToVB(productResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_CompanyCode.SQLToVB(productResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.Unit_Code.SQLToVB(productResult.rdoColumns("Unit_Code").Value)
        Ticket.SortOrder = productResult.rdoColumns("SortOrder").Value
    End Sub

End Class
