''' <summary>
''' Reads and writes ticket groups, group types and the ticket-to-group links behind them, each time
''' by building one SQL string and handing it to GGlobal.MDB. Every write method takes a GCommit
''' flag: when True it wraps its statements in BeginTransaction and EndTransaction(result), and when
''' False it opens and ends no transaction, so a caller can run several of these methods inside one
''' transaction it manages itself. Lookups fill caller-supplied objects through InitGroup and
''' InitTicket, which read result columns by name. The Is* checks return whether the query ran and
''' give their yes/no answer through a ByRef Result. Many methods record failures in
''' GGlobal.GDI.Error, either by setting Class, Method and Info or by calling Error.Init.
''' </summary>
Friend Class GMTicketGroup
    ''' <summary>
    ''' Domain passed to GDI.Error.Init together with an Error_Renamed value, so that together they
    ''' identify which lookup failed.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMTicketGroup

    ''' <summary>
    ''' Inserts one TGroup row from all seven GGroup fields. The two dates are formatted according
    ''' to GGlobal.MDB.BaseType, so the date literal follows the connected database's base type.
    ''' </summary>
    Public Function AddNewGroup(Group As GGroup, GCommit As Boolean) As Boolean
        Dim query As String
        Dim result As Boolean = True

        query = " Insert Into TGroup (CompanyCode,Code,Label,InsertDate,UpdateDate,GroupType_Code,ExternalRef)"
        query += " values (" & Group.CompanyCode.VBtoSQL
        query += "," & Group.Code.VBtoSQL
        query += "," & Group.Label.VBtoSQL
        query += "," & Group.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        query += "," & Group.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        query += "," & Group.GroupType_Code.VBtoSQL
        query += "," & Group.ExternalRef.VBtoSQL()
        query += ")"

        ' With GCommit False, result stays True here, so the insert runs without any transaction
        ' handling in this method.
        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If
        If result Then
            result = GGlobal.MDB.ExecuteQuery(query)
        End If
        ' EndTransaction is given the outcome of the insert. It is called even when
        ' BeginTransaction failed, because the check uses GCommit rather than result.
        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        ' On failure the error record names this class and method, for example "AddNewGroup", and
        ' the group key as "company - code".
        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Rewrites only Label, UpdateDate and ExternalRef. CompanyCode, GroupType_Code and Code are
    ''' the key that selects the row, so they cannot be changed through this method. The method
    ''' reports success even when no row matches the key.
    ''' </summary>
    Public Function UpdateGroup(Group As GGroup, GCommit As Boolean) As Boolean
        Dim query As String
        Dim result As Boolean = True

        query = " UPDATE TGroup SET Label = " & Group.Label.VBtoSQL
        query += ", UpdateDate = " & Group.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        query += ",ExternalRef=" & Group.ExternalRef.VBtoSQL
        ' The value returned by VBtoSQLEgal is appended right after the column name, so it
        ' supplies both the comparison and the literal. This is why no "=" appears in the string.
        query += " WHERE CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        query += " AND GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
        query += " AND Code" & Group.Code.VBtoSQLEgal

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If
        If result Then
            result = GGlobal.MDB.ExecuteQuery(query)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Deletes a group and its dependents in a fixed order: its GroupTicket links first, then, for
    ''' invoice-type groups only, the contract-customer invoice links, and finally the TGroup row.
    ''' Each step runs only if the previous one succeeded, and all three share the one transaction
    ''' opened here when GCommit is True.
    ''' </summary>
    Public Function DeleteGroup(Group As GGroup, GCommit As Boolean) As Boolean
        Dim query As String
        Dim result As Boolean = True

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If

        If result Then


            ' Unlike DeleteAllLinkGroup, this statement does not filter on the GroupTicket
            ' CompanyCode column. Links stored under any CompanyCode value for this group are
            ' therefore removed.
            query = "DELETE FROM GroupTicket"
            query += " WHERE Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            query += " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            query += " AND Group_Code" & Group.Code.VBtoSQLEgal

            result = GGlobal.MDB.ExecuteQuery(query)
        End If
        ' "And" does not short-circuit, so GetGroupTypeCode is evaluated even after a failed link
        ' delete. The call below still runs only when result is True.
        If result And Group.GroupType_Code.Value = GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCInvoice).Value Then
            ' False is passed as the commit flag so the contract-customer cleanup runs inside this
            ' method's transaction rather than opening its own.
            result = GGlobal.MContractCustomer.DeleteInvoiceGroupLinkForAllContractCustomers(Group, False)
        End If
        ' The TGroup row is removed last, after every row that refers to it by group key.
        If result Then
            ' delete group
            query = " DELETE FROM TGroup "
            query += " WHERE CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            query += " AND GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
            query += " AND Code" & Group.Code.VBtoSQLEgal

            result = GGlobal.MDB.ExecuteQuery(query)
        End If

        ' A single EndTransaction covers all the deletes. When GCommit is True, they are ended
        ' together with the final result.
        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Error numbers passed to GDI.Error.Init within MyDomain, one for each lookup that requires
    ''' exactly one matching row.
    ''' </summary>
    Private Enum Error_Renamed
        EFindGroupType = 0
        EFindGroup = 1
        EFindLinkTicket = 2
    End Enum

    ''' <summary>
    ''' Appends every TGroup row of one company, of any group type, to productGroups. If the list is
    ''' Nothing it is created here; a list passed in is added to, not cleared. When no rows match,
    ''' the method returns True and leaves productGroups as it was, possibly Nothing.
    ''' </summary>
    Public Function FindAllProductGroups(companyCode As GBasic.GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Dim query As String
        Dim result As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim count As Integer

        ' SELECT * is enough for InitGroup, because it returns every column InitGroup reads by
        ' name.
        query = " SELECT DISTINCT *"
        query += " FROM TGroup "
        query += " WHERE CompanyCode" & companyCode.VBtoSQLEgal


        result = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        ' The list is pre-sized from the row count, and Add grows it further as needed.
        If result AndAlso count > 0 Then
            If productGroups Is Nothing Then
                productGroups = New List(Of GGroup)(count - 1)
            End If

            ' Get values
            rs.MoveFirst()
            Do While Not rs.EOF
                Dim group As New GGroup
                InitGroup(rs, group)
                productGroups.Add(group)
                rs.MoveNext()
            Loop
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = companyCode.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Same as the overload above, with an extra filter on GroupType_Code. For example, company "A"
    ''' with type "T" returns only A's groups of type T.
    ''' </summary>
    Public Function FindAllProductGroups(companyCode As GBasic.GBString, groupType As GBasic.GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Dim query As String
        Dim result As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim count As Integer

        query = " SELECT DISTINCT *"
        query += " FROM TGroup "
        query += " WHERE CompanyCode" & companyCode.VBtoSQLEgal
        query += " AND GroupType_Code" & groupType.VBtoSQLEgal

        result = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        If result AndAlso count > 0 Then
            If productGroups Is Nothing Then
                productGroups = New List(Of GGroup)(count - 1)
            End If

            ' Get values
            rs.MoveFirst()
            Do While Not rs.EOF
                Dim group As New GGroup
                InitGroup(rs, group)
                productGroups.Add(group)
                rs.MoveNext()
            Loop
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = companyCode.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one row matches the full key. Zero rows or several rows both
    ''' raise EFindGroup through Error.Init and return False, and Group is then left untouched.
    ''' Group must already be an instance, because InitGroup writes into its existing members.
    ''' </summary>
    Public Function FindGroup(CompanyCode As GBasic.GBString, GroupType As GBasic.GBString, Code As GBasic.GBString, ByRef Group As GGroup) As Boolean
        Dim result As Boolean
        Dim query As String
        Dim count As Integer
        Dim rs As GBasic.GMDBResultSet = Nothing

        ' The column list matches exactly what InitGroup reads.
        query = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,GroupType_Code,ExternalRef"
        query += " FROM TGroup "
        query += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        query += " AND GroupType_Code" & GroupType.VBtoSQLEgal
        query += " AND Code" & Code.VBtoSQLEgal


        result = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        If result Then
            If count <> 1 Then
                ' Error.Init fills the error record itself, so the Class, Method and Info lines
                ' used elsewhere are not needed here.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindGroup, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketGroup", "FindGroup", CompanyCode.Value & " " & Code.Value)
                result = False
            Else
                InitGroup(rs, Group)
            End If
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        Return result
    End Function


    ''' <summary>
    ''' Searches by ExternalRef alone, so it can return groups from several companies and group
    ''' types. The result is Nothing when the query fails and an empty collection when nothing
    ''' matches, so callers can tell those two cases apart.
    ''' </summary>
    Public Function FindGroupByExternalRef(ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GGroup)
        Dim query As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim count As Integer
        Dim result As GBasic.GGenericCollection(Of GGroup) = Nothing

        query = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,GroupType_Code,ExternalRef"
        query += " FROM TGroup "
        query += " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        If GGlobal.MDB.ExecuteQueryWithResult(query, rs, count) Then
            result = New GBasic.GGenericCollection(Of GGroup)
            Do While Not rs.EOF
                Dim group As New GGroup
                InitGroup(rs, group)
                result.Add(group)
                rs.MoveNext()
            Loop
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If

        Return result
    End Function

    ''' <summary>
    ''' Copies the seven TGroup columns of the current row into Group through each field's SQLToVB.
    ''' It does not move the cursor; the callers' loops call MoveNext after it.
    ''' </summary>
    Private Sub InitGroup(MyResult As GBasic.GMDBResultSet, ByRef Group As GGroup)
        Group.CompanyCode.SQLToVB(MyResult.rdoColumns("CompanyCode").Value)
        Group.Code.SQLToVB(MyResult.rdoColumns("Code").Value)
        Group.GroupType_Code.SQLToVB(MyResult.rdoColumns("GroupType_Code").Value)

        Group.Label.SQLToVB(MyResult.rdoColumns("Label").Value)
        Group.InsertDate.SQLToVB(MyResult.rdoColumns("InsertDate").Value)
        Group.UpdateDate.SQLToVB(MyResult.rdoColumns("UpdateDate").Value)
        Group.ExternalRef.SQLToVB(MyResult.rdoColumns("ExternalRef").Value)

    End Sub

    ''' <summary>
    ''' Copies every ticket link of CopyGroup onto Group. It reads CopyGroup's GroupTicket rows and
    ''' inserts one row per link under Group's key, keeping the ticket triple. The link's own
    ''' CompanyCode column is set to the optional CompanyCode, or to Group.CompanyCode when that is
    ''' empty. For example, if CopyGroup holds 3 links, 3 inserts are made under Group.
    ''' </summary>
    Public Function CopyLinks(ByRef Group As GGroup, ByRef CopyGroup As GGroup, ByRef GCommit As Boolean, Optional CompanyCode As String = "") As Boolean
        Dim result As Boolean
        Dim query As String
        Dim query2 As String

        Dim Result1 As GBasic.GMDBResultSet = Nothing
        Dim i As Short
        Dim count As Integer
        Dim Result2 As Boolean

        Dim v1 As GBasic.GBString = New GBasic.GBString
        Dim v2 As GBasic.GBString = New GBasic.GBString
        If CompanyCode = "" Then
            v1.Value = Group.CompanyCode.Value
        Else
            v1.Value = CompanyCode
        End If
        Result2 = True

        If GCommit Then
            Result2 = GGlobal.MDB.BeginTransaction()
        End If

        ' Lecture des tickets existants
        query = " SELECT Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit"
        ' The source rows are selected by CopyGroup's key; their CompanyCode column is not read,
        ' because v1 replaces it on insert.
        query += " FROM GroupTicket"
        query += " WHERE Group_CompanyCode" & CopyGroup.CompanyCode.VBtoSQLEgal
        query += " AND Group_Type" & CopyGroup.GroupType_Code.VBtoSQLEgal
        query += " AND Group_Code" & CopyGroup.Code.VBtoSQLEgal

        If Result2 Then
            Result2 = GGlobal.MDB.ExecuteQueryWithResult(query, Result1, count)
        End If
        If Result2 Then
            ' The loop runs count times, using MoveNext to step through the rows, so count must
            ' equal the number of rows returned. If count is 0 the loop body never runs and
            ' Result2 stays True.
            For i = 0 To count - 1
                ' Ajout du ticket d'origine
                query2 = "INSERT INTO GroupTicket (CompanyCode,Group_CompanyCode,Group_Type,Group_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
                query2 = query2 & " VALUES (" & v1.VBtoSQL()
                query2 = query2 & "," & Group.CompanyCode.VBtoSQL
                query2 = query2 & "," & Group.GroupType_Code.VBtoSQL
                query2 = query2 & "," & Group.Code.VBtoSQL
                v2.SQLToVB(Result1.rdoColumns("Ticket_CompanyCode").Value)
                query2 = query2 & "," & v2.VBtoSQL
                v2.SQLToVB(Result1.rdoColumns("Ticket_Code").Value)
                query2 = query2 & "," & v2.VBtoSQL
                ' Ticket_MinUnit is concatenated as the raw column value, with no quoting.
                query2 = query2 & "," & Result1.rdoColumns("Ticket_MinUnit").Value
                query2 = query2 & ")"
                Result2 = GGlobal.MDB.ExecuteQuery(query2)

                Result1.MoveNext()

                ' The loop stops at the first failed insert, so Result2 False reaches
                ' EndTransaction and the error fields below.
                If Not Result2 Then Exit For
            Next i
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(Result2)
        End If

        If Not Result2 Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            ' The error information names the target group, Group, not the group being copied
            ' from.
            GGlobal.GDI.Error.Info = Group.CompanyCode.Value & " - " & Group.Code.Value
        End If

        If Result1 IsNot Nothing Then
            Result1.Close()
        End If
        Return Result2
    End Function

    ''' <summary>
    ''' Inserts one GroupType row. Exclusive is formatted using MDB.BaseType, so the boolean literal
    ''' follows the database's base type.
    ''' </summary>
    Public Function AddNewGroupType(ByRef GroupType As GGroupType, ByRef GCommit As Boolean) As Boolean
        Dim query As String
        Dim result As Boolean = True

        query = " INSERT INTO GroupType (Code,Label,Exclusive)"
        query += " values (" & GroupType.Code.VBtoSQL
        query += "," & GroupType.Label.VBtoSQL
        query += "," & GroupType.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)
        query += ")"

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If
        If result Then
            result = GGlobal.MDB.ExecuteQuery(query)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = GroupType.Code.Value & " - " & GroupType.Label.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Updates Label and Exclusive of the group type whose Code matches. Code itself is only the
    ''' key and is never changed here.
    ''' </summary>
    Public Function UpdateGroupType(GroupType As GGroupType, GCommit As Boolean) As Boolean
        Dim query As String
        Dim result As Boolean = True

        query = " Update GroupType set Label=" & GroupType.Label.VBtoSQL
        query += ",Exclusive=" & GroupType.Exclusive.VBtoSQL(GGlobal.MDB.BaseType)

        query += " WHERE Code" & GroupType.Code.VBtoSQLEgal

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If
        If result Then
            result = GGlobal.MDB.ExecuteQuery(query)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = GroupType.Code.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Fills GroupType only when exactly one row has this Code. Otherwise it raises EFindGroupType
    ''' and returns False. Exclusive is converted with CBool rather than SQLToVB, so the column
    ''' value must be convertible to Boolean.
    ''' </summary>
    Public Function FindGroupType(Code As GBasic.GBString, ByRef GroupType As GGroupType) As Boolean
        Dim result As Boolean
        Dim query As String
        Dim count As Integer
        Dim rs As GBasic.GMDBResultSet = Nothing


        query = " SELECT Code,Label,Exclusive FROM GroupType "
        query = query & " WHERE Code" & Code.VBtoSQLEgal
        result = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        If result = True Then
            If count <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindGroupType, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketGroup", "FindGroupType", Code.Value)
                result = False
            Else
                GroupType.Code.SQLToVB(rs.rdoColumns("Code").Value)
                GroupType.Label.SQLToVB(rs.rdoColumns("Label").Value)
                GroupType.Exclusive.Value = CBool(rs.rdoColumns("Exclusive").Value)
            End If
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If
        Return result
    End Function

    ''' <summary>
    ''' Inserts one GroupTicket row linking Ticket to Group. The link's CompanyCode column comes
    ''' from the optional argument, or from Group.CompanyCode when that is empty. Failure is
    ''' reported only through the return value; GDI.Error is not filled here.
    ''' </summary>
    Public Function LinkTicket(Group As GGroup, Ticket As GTicket, GCommit As Boolean, Optional CompanyCode As String = "") As Boolean
        Dim query As String
        Dim result As Boolean
        Dim v1 As GBasic.GBString = New GBasic.GBString
        If CompanyCode = "" Then
            v1.Value = Group.CompanyCode.Value
        Else
            v1.Value = CompanyCode
        End If

        result = True

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If

        If result Then
            query = "INSERT INTO GroupTicket (CompanyCode,Group_CompanyCode,Group_Type,Group_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
            query = query & " values (" & v1.VBtoSQL
            query = query & "," & Group.CompanyCode.VBtoSQL
            query = query & "," & Group.GroupType_Code.VBtoSQL
            query = query & "," & Group.Code.VBtoSQL
            query = query & "," & Ticket.CompanyCode.VBtoSQL
            query = query & "," & Ticket.Code.VBtoSQL
            ' MinUnit is appended as a number without quoting. Together with the ticket's company
            ' and code, it identifies the ticket, as in the join of GetIncludedTickets.
            query = query & "," & Ticket.MinUnit
            query = query & ")"

            result = GGlobal.MDB.ExecuteQuery(query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        Return result
    End Function
    ''' <summary>
    ''' Removes every ticket link of Group, but only those stored under the chosen CompanyCode
    ''' column value. For example, if links were added under "X" and "Y" and the call passes "X",
    ''' the "Y" rows stay.
    ''' </summary>
    Public Function DeleteAllLinkGroup(Group As GGroup, GCommit As Boolean, Optional CompanyCode As String = "") As Boolean
        Dim query As String
        Dim result As Boolean
        Dim v1 As GBasic.GBString = New GBasic.GBString
        If CompanyCode = "" Then
            v1.Value = Group.CompanyCode.Value
        Else
            v1.Value = CompanyCode
        End If

        result = True

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If

        If result Then
            query = "DELETE FROM GroupTicket"
            query = query & " WHERE CompanyCode" & v1.VBtoSQLEgal
            query = query & " AND Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            query = query & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            query = query & " AND Group_Code" & Group.Code.VBtoSQLEgal

            result = GGlobal.MDB.ExecuteQuery(query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Removes the single link of Ticket to Group, matched on the link's CompanyCode column, the
    ''' full group key and the full ticket triple. It returns True even when no row matched.
    ''' </summary>
    Public Function UnLinkTicket(Group As GGroup, Ticket As GTicket, GCommit As Boolean, Optional CompanyCode As String = "") As Boolean
        Dim query As String
        Dim result As Boolean
        Dim v1 As GBasic.GBString = New GBasic.GBString
        If CompanyCode = "" Then
            v1.Value = Group.CompanyCode.Value
        Else
            v1.Value = CompanyCode
        End If

        result = True

        If GCommit Then
            result = GGlobal.MDB.BeginTransaction()
        End If

        If result Then
            query = "DELETE FROM GroupTicket"
            query = query & " WHERE CompanyCode" & v1.VBtoSQLEgal
            query = query & " AND Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
            query = query & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
            query = query & " AND Group_Code" & Group.Code.VBtoSQLEgal
            query = query & " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            query = query & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            query = query & " AND Ticket_MinUnit=" & Ticket.MinUnit

            result = GGlobal.MDB.ExecuteQuery(query)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(result)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Loads the Ticket rows linked to group into tickets, keyed by company, code and MinUnit. An
    ''' existing dictionary is cleared first, so the result holds only this group's tickets.
    ''' </summary>
    Public Function GetIncludedTickets(group As GGroup, ByRef tickets As Dictionary(Of GBasic.GTicketCodeUsage, GTicket)) As Boolean
        Dim query As String
        Dim result As Boolean

        Dim rs As GBasic.GMDBResultSet = Nothing

        If tickets Is Nothing Then
            tickets = New Dictionary(Of GBasic.GTicketCodeUsage, GTicket)
        Else
            tickets.Clear()
        End If

        ' Lecture des tickets existants
        query = " SELECT T.*"
        ' GroupTicket is joined to Ticket on the three columns that identify a ticket: company,
        ' code and MinUnit.
        query += " FROM [GroupTicket] AS GT, [Ticket] AS T"
        query += " WHERE GT.[Ticket_CompanyCode] = T.[CompanyCode]"
        query += " AND GT.[Ticket_Code] = T.[Code]"
        query += " AND GT.[Ticket_MinUnit] = T.[MinUnit]"
        query += " AND GT.[Group_CompanyCode]" & group.CompanyCode.VBtoSQLEgal
        query += " AND GT.[Group_Type]" & group.GroupType_Code.VBtoSQLEgal
        query += " AND GT.[Group_Code]" & group.Code.VBtoSQLEgal
        ' The ORDER BY clause comes from GDI, using its current CompanyCode and the product data
        ' type, qualified with the "T" alias. Rows therefore reach the dictionary in that order.
        query += GGlobal.GDI.OrderByClause(GGlobal.GDI.CompanyCode, GDeclaration.EDataType.EDTProduct, "T")

        ' The NoNbr variant returns no row count, so the loop relies on EOF alone. rs is also
        ' checked for Nothing before it is used.
        result = GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rs)
        If result AndAlso rs IsNot Nothing Then
            Do While Not rs.EOF
                Dim ticket As New GTicket()
                InitTicket(rs, ticket)

                ' The key is built from the same three values used in the join, so a caller can
                ' look a ticket up by its company, code and MinUnit.
                tickets.Add(New GBasic.GTicketCodeUsage(ticket.CompanyCode.Value, ticket.Code.Value, ticket.MinUnit), ticket)
                rs.MoveNext()
            Loop
        End If

        If rs IsNot Nothing Then
            rs.Close()
        End If

        If Not result Then
            GGlobal.GDI.Error.Class = Me.GetType().FullName
            GGlobal.GDI.Error.Method = System.Reflection.MethodBase.GetCurrentMethod().Name
            GGlobal.GDI.Error.Info = group.CompanyCode.Value & " - " & group.Code.Value & " - " & group.GroupType_Code.Value
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the groups of the given type that contain a ticket whose unit range covers
    ''' ticket.Usage. For example, a linked ticket with MinUnit 1 and MaxUnit 10 matches usage 5 but
    ''' not usage 12. The result is Nothing for a Nothing argument or a failed query, and an empty
    ''' list when nothing matches.
    ''' </summary>
    Public Function GetGroupFromTicket(ticket As GBasic.GTicketCodeUsage, GroupType As GDeclaration.EGroupTypeCode) As Collections.Generic.List(Of GGroup)
        If ticket Is Nothing Then
            Return Nothing
        End If

        Dim result As Collections.Generic.List(Of GGroup) = Nothing
        ' DISTINCT collapses the same group appearing once per matching ticket row into a single
        ' entry.
        Dim query As String = "SELECT DISTINCT GT.CompanyCode,GT.Group_Code, GT.Group_Type"
        query += " FROM [GroupTicket] AS GT, [Ticket] AS T"
        query += " WHERE GT.[Ticket_CompanyCode] = T.[CompanyCode]"
        query += " AND GT.[Ticket_Code] = T.[Code]"
        query += " AND GT.[Ticket_MinUnit] = T.[MinUnit]"
        ' The enum value is turned into the stored group-type code through GDI before it is
        ' compared.
        query += " AND GT.Group_Type" & GGlobal.GDI.GetGroupTypeCode(GroupType).VBtoSQLEgal
        query += " AND T.CompanyCode" & (New GBasic.GBString(ticket.CompanyCode)).VBtoSQLEgal
        query += " AND T.Code" & (New GBasic.GBString(ticket.Code)).VBtoSQLEgal
        query += " AND T.MinUnit <=" & ticket.Usage
        query += " AND T.MaxUnit >=" & ticket.Usage

        Dim rs As GBasic.GMDBResultSet = Nothing
        If GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rs) Then
            result = New Collections.Generic.List(Of GGroup)
            Do While Not rs.EOF
                Dim group As New GGroup
                ' Only the three key fields of each GGroup are filled. The group's CompanyCode is
                ' taken from the link row's CompanyCode column, not from Group_CompanyCode.
                group.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
                group.Code.SQLToVB(rs.rdoColumns("Group_Code").Value)
                group.GroupType_Code.SQLToVB(rs.rdoColumns("Group_Type").Value)

                result.Add(group)
                rs.MoveNext()
            Loop
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If

        Return result
    End Function

    ''' <summary>
    ''' Copies the Ticket columns of the current row into Ticket. MinUnit and MaxUnit are converted
    ''' with CShort, Type is cast to ETicketType, and SortOrder is converted with CLng, so these
    ''' columns must hold values those conversions accept.
    ''' </summary>
    Private Sub InitTicket(ticketResult As GBasic.GMDBResultSet, ByRef Ticket As GTicket)
        Ticket.CompanyCode.SQLToVB(ticketResult.rdoColumns("CompanyCode").Value)
        Ticket.Code.SQLToVB(ticketResult.rdoColumns("Code").Value)
        Ticket.MinUnit = CShort(ticketResult.rdoColumns("MinUnit").Value)
        Ticket.MaxUnit = CShort(ticketResult.rdoColumns("MaxUnit").Value)
        Ticket.TType = CType(ticketResult.rdoColumns("Type").Value, GDeclaration.ETicketType)
        Ticket.Label.SQLToVB(ticketResult.rdoColumns("Label").Value)
        Ticket.InsertDate.SQLToVB(ticketResult.rdoColumns("InsertDate").Value)
        Ticket.UpdateDate.SQLToVB(ticketResult.rdoColumns("UpdateDate").Value)
        Ticket.ProductType_CompanyCode.SQLToVB(ticketResult.rdoColumns("ProductType_CompanyCode").Value)
        Ticket.ProductType_Code.SQLToVB(ticketResult.rdoColumns("ProductType_Code").Value)
        Ticket.CustomerType_CompanyCode.SQLToVB(ticketResult.rdoColumns("CustomerType_CompanyCode").Value)
        Ticket.CustomerType_Code.SQLToVB(ticketResult.rdoColumns("CustomerType_Code").Value)
        Ticket.Unit_CompanyCode.SQLToVB(ticketResult.rdoColumns("Unit_CompanyCode").Value)
        Ticket.Unit_Code.SQLToVB(ticketResult.rdoColumns("Unit_Code").Value)
        Ticket.SortOrder = CLng(ticketResult.rdoColumns("SortOrder").Value)
    End Sub

    ''' <summary>
    ''' Returns True only when exactly one GroupTicket row links this ticket to this group. A
    ''' missing link or a duplicate link both raise EFindLinkTicket and return False.
    ''' </summary>
    Public Function FindLinkTicket(Group As GGroup, Ticket As GTicket) As Boolean
        Dim result As Boolean
        Dim query As String
        Dim count As Integer
        Dim RG As GBasic.GMDBResultSet = Nothing

        query = " SELECT * FROM GroupTicket"
        query += " WHERE Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        query += " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        query += " AND Group_Code" & Group.Code.VBtoSQLEgal
        query += " AND Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        query += " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
        query += " AND Ticket_MinUnit=" & Ticket.MinUnit


        result = GGlobal.MDB.ExecuteQueryWithResult(query, RG, count)
        If result Then
            If count <> 1 Then
                ' Str leaves a leading space before a non-negative number. For example, MinUnit 5
                ' becomes " 5", so the information text has two spaces before it.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindLinkTicket, GBasic.GDeclaration.EErrorLevel.ELError, "GMTicketGroup", "FindLinkTicket", Group.CompanyCode.Value _
                & " " & Group.Code.Value _
                & " " & Ticket.CompanyCode.Value _
                & " " & Str(Ticket.MinUnit))
                result = False
            End If
        End If

        If RG IsNot Nothing Then
            RG.Close()
        End If

        Return result
    End Function

    ''' <summary>
    ''' The return value says whether the query ran. Result is True when no group of Group's type
    ''' links this ticket at all, and False otherwise. Group itself is not excluded, so a ticket
    ''' linked only to Group still gives False. When the query fails, Result keeps its incoming
    ''' value.
    ''' </summary>
    Public Function IsLinkTicketOtherGroup(Group As GGroup, Ticket As GTicket, ByRef Result As Boolean) As Boolean
        Dim count As Integer
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim query As String = " SELECT COUNT(A.Ticket_Code) AS NBR "
        query += " FROM GroupTicket A, TGroup B "
        query += " WHERE A.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        query += " AND A.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        query += " AND A.Ticket_MinUnit=" & Ticket.MinUnit
        ' Joining TGroup counts only links whose group row still exists.
        query += " AND A.Group_CompanyCode=B.CompanyCode"
        query += " AND A.Group_Type=B.GroupType_Code"
        query += " AND A.Group_Code=B.Code"
        query += " AND B.GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
        Dim queryOk As Boolean
        queryOk = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        If queryOk Then
            If rs.rdoColumns("NBR").Value <> 0 Then
                Result = False
            Else
                Result = True
            End If
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If
        Return queryOk
    End Function

    ''' <summary>
    ''' Result is True when none of Group's tickets is also linked to another group of the same
    ''' type. A, the links of Group, is matched to B, the links of other groups with the same ticket
    ''' triple. For example, if G1 holds X and Y and G2 of the same type holds X, NBR is 1 and
    ''' Result is False.
    ''' </summary>
    Public Function IsLinkTicketsOtherGroup(Group As GGroup, ByRef Result As Boolean) As Boolean
        Dim count As Integer
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim query As String = " SELECT COUNT(B.Group_Code) AS NBR "
        query += " FROM GroupTicket A,GroupTicket B, TGroup C "
        query += " WHERE A.Group_CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        query += " AND A.Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        query += " AND A.Group_Code" & Group.Code.VBtoSQLEgal
        query += " AND A.Ticket_CompanyCode = B.Ticket_CompanyCode "
        query += " AND A.Ticket_Code = B.Ticket_Code "
        query += " AND A.Ticket_MinUnit=B.Ticket_MinUnit "
        ' A different group means a different company or a different code. The parentheses keep
        ' this OR from swallowing the AND conditions around it.
        query += " AND (B.Group_CompanyCode" & Group.CompanyCode.VBtoSQLDiff
        query += " OR B.Group_Code" & Group.Code.VBtoSQLDiff & ")"
        query += " AND B.Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        ' C checks that the other group still exists in TGroup with the same type.
        query += " AND B.Group_CompanyCode=C.CompanyCode "
        query += " AND B.Group_Type=C.GroupType_Code"
        query += " AND B.Group_Code=C.Code"
        query += " AND C.GroupType_Code" & Group.GroupType_Code.VBtoSQLEgal
        Dim queryOk As Boolean
        queryOk = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        If queryOk Then
            If rs.rdoColumns("NBR").Value <> 0 Then
                Result = False
            Else
                Result = True
            End If
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If
        Return queryOk
    End Function

    ''' <summary>
    ''' Result is True when at least one PriceGroup row refers to Group's key. The return value
    ''' reports only whether the query ran, and Result is left unchanged on failure.
    ''' </summary>
    Public Function IsLinkGroupInPriceGroup(ByRef Group As GGroup, ByRef Result As Boolean) As Boolean
        Dim RG As GBasic.GMDBResultSet = Nothing
        Dim queryOk As Boolean
        Dim query As String
        Dim count As Integer

        query = " SELECT COUNT(Code) AS NBR "
        query = query & " FROM PriceGroup  "
        query = query & " WHERE CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        query = query & " AND Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        query = query & " AND Group_Code" & Group.Code.VBtoSQLEgal

        queryOk = GGlobal.MDB.ExecuteQueryWithResult(query, RG, count)
        If queryOk Then
            If RG.rdoColumns("NBR").Value < 1 Then
                Result = False
            Else
                Result = True
            End If
        End If
        If RG IsNot Nothing Then
            RG.Close()
        End If
        Return queryOk
    End Function

    ''' <summary>
    ''' Result is True when at least one Price row exists for Ticket in a price group tied to Group.
    ''' COUNT(A.Price) skips rows whose Price is null, so only rows with a price value count.
    ''' </summary>
    Public Function IsPriceExist(ByRef Group As GGroup, ByRef Ticket As GTicket, ByRef Result As Boolean) As Boolean
        Dim count As Integer
        Dim query As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        query = " SELECT COUNT(A.Price) AS NBR "
        query += " FROM Price A, PriceGroup B  "
        query += " WHERE B.CompanyCode" & Group.CompanyCode.VBtoSQLEgal
        query += " AND B.Group_Type" & Group.GroupType_Code.VBtoSQLEgal
        query += " AND B.Group_Code" & Group.Code.VBtoSQLEgal
        query += " AND A.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        query += " AND A.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        query += " AND A.Ticket_MinUnit=" & Ticket.MinUnit
        ' Price rows are tied to a price group through its company and code. The group and ticket
        ' filters above then narrow the result to this pair.
        query += " AND A.PriceGroup_CompanyCode=B.CompanyCode"
        query += " AND A.PriceGroup_Code=B.Code"
        Dim queryOk As Boolean
        queryOk = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        If queryOk Then
            If rs.rdoColumns("NBR").Value < 1 Then
                Result = False
            Else
                Result = True
            End If
        End If
        If rs IsNot Nothing Then
            rs.Close()
        End If
        Return queryOk
    End Function

    ''' <summary>
    ''' Lists the company and code of each GEO-type group assigned to the cash-desk model. grpList
    ''' is replaced by a new collection before the query runs, so after a failed query it is empty
    ''' rather than Nothing.
    ''' </summary>
    Public Function GetGroupTicketListFromCashDeskModel(cdm As GCashDeskModel, ByRef grpList As GBasic.GCollectionGCodeAndCompany) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim v1 As New GBasic.GBString
        grpList = New GBasic.GCollectionGCodeAndCompany
        Dim query As String = "SELECT Group_CompanyCode,Group_Code"
        query += " FROM CashDeskModelGroup"
        query += " WHERE CashDeskModel_CompanyCode" & cdm.CompanyCode.VBtoSQLEgal
        query += " AND CashDeskModel_Code" & cdm.Code.VBtoSQLEgal
        query += " AND Group_Type" & GGlobal.GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCGEO).VBtoSQLEgal
        Dim count As Integer
        Dim result As Boolean : result = GGlobal.MDB.ExecuteQueryWithResult(query, rs, count)
        If result Then
            While Not rs.EOF
                Dim grpCode As New GBasic.GCodeAndCompany
                ' v1 is reused as a converter for each column. Its Value is copied out after each
                ' SQLToVB, before the next column overwrites it.
                v1.SQLToVB(rs.rdoColumns("Group_Code").Value)
                grpCode.Code = v1.Value
                v1.SQLToVB(rs.rdoColumns("Group_CompanyCode").Value)
                grpCode.CompanyCode = v1.Value
                grpList.Add(grpCode)
                rs.MoveNext()
            End While
            rs.Close()
        End If
        Return result
    End Function


End Class
