' Looks up ticket definitions in the Ticket table, usually joined to ParamTicket on company, code
' and MinUnit so that only tickets set up for a price group are returned. Single-ticket lookups
' succeed only when exactly one row matches; the row is then loaded into the caller's GTicket
' through InitAllPropertiesTicket. The cursor methods keep their result set in the shared
' TicketResult field: a FindFirst call opens it and loads the first row, each matching FindNext
' call moves forward one row, and the set is closed when the rows run out. ExtractAllTicket
' rebuilds the TmpAllTicket table with one row per usage value of each ticket.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData.GDeclaration

Partial Class GMTicket

    ''' <summary>
    ''' Exact-key lookup: company, code and MinUnit must all be equal, and a ParamTicket row must
    ''' exist for the given price group. Zero or several rows register a fatal error and return
    ''' False, leaving Ticket as it was. The error info joins company, code and Str(MinUnit); Str
    ''' puts a space before a positive number, so "AB", "T1" and 3 give "AB" &amp; "T1" &amp; " 3".
    ''' </summary>
    Public Function FindTicket(PGCompanyCode As GBString, PGCode As GBString, CompanyCode As GBString, Code As GBString, MinUnit As Short, ByRef Ticket As GTicket) As Boolean


        Dim SelectQuery As String
        Dim TicketResultSet As GMDBResultSet = Nothing
        Dim NbrTickets As Integer
        Dim OK As Boolean = True

        SelectQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        SelectQuery &= "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        SelectQuery &= "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        SelectQuery &= "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SelectQuery &= "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        SelectQuery &= "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,"
        SelectQuery &= "CRetraining,CRetrainingType,CDuplicate,"
        SelectQuery &= "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        SelectQuery &= "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SelectQuery &= "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        SelectQuery &= "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SelectQuery &= "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SelectQuery &= "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired,"
        SelectQuery &= "EndValidityReference_CompanyCode,EndValidityReference_Code"
        SelectQuery &= " FROM Ticket,ParamTicket"
        ' VBtoSQLEgal supplies its own comparison operator along with the value, since no "=" is
        ' written before it. The price-group filters below instead write "=" and use VBtoSQL.
        SelectQuery &= " WHERE Ticket.CompanyCode" & CompanyCode.VBtoSQLEgal
        SelectQuery &= " AND Code" & Code.VBtoSQLEgal
        SelectQuery &= " AND MinUnit=" & MinUnit
        SelectQuery &= " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        SelectQuery &= " AND ParamTicket.Ticket_Code=Ticket.Code"
        SelectQuery &= " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        SelectQuery &= " AND ParamTicket.PriceGroup_Code=" & PGCode.VBtoSQL
        SelectQuery &= " AND ParamTicket.PriceGroup_CompanyCode=" & PGCompanyCode.VBtoSQL
        ' Besides reporting success, ExecuteQueryWithResult returns the row count in NbrTickets,
        ' and the check below depends on that count.
        OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResultSet, NbrTickets)

        If OK Then
            If NbrTickets <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, 3, GBasic.GDeclaration.EErrorLevel.Fatal, "GMTicket", "FindTicket", (CompanyCode.Value & Code.Value & Str(MinUnit)), "", 0, "")
                OK = False
            Else
                ' The price group code is passed on so the loaded ticket is tied to the price
                ' group it was found under.
                Call InitAllPropertiesTicket(TicketResultSet, Ticket, PGCode.Value)
            End If
        End If

        ' The result set is closed on every path where it was created, including the error path
        ' for a wrong row count.
        If Not TicketResultSet Is Nothing Then
            TicketResultSet.Close()
        End If

        FindTicket = OK

    End Function

    ''' <summary>
    ''' Searches Ticket alone, with no ParamTicket join and no price group, for a ticket with the
    ''' six type and unit keys whose MinUnit..MaxUnit range contains Usage. Several matches are not
    ''' an error: only the first row in the ordering is returned. When nothing matches, or the query
    ''' fails, the function returns False and the ByRef outputs keep their incoming values.
    ''' </summary>
    Public Function IsExistTicket(ProductType_CompanyCode As String, ProductType_Code As String, CustomerType_CompanyCode As String, CustomerType_Code As String, Unit_CompanyCode As String, Unit_Code As String, Usage As Short, ByRef CompanyCode As String, ByRef TicketCode As String, Optional ByRef MinUnit As Short = 0, Optional ByRef MaxUnit As Short = 0) As Boolean

        Dim ret As Boolean = False

        Dim whereClause As String = "SELECT CompanyCode, Code, MinUnit,MaxUnit FROM Ticket"
        whereClause &= " WHERE ProductType_CompanyCode" & GBString.VBtoSQLEgal(ProductType_CompanyCode)
        whereClause &= " AND ProductType_Code" & GBString.VBtoSQLEgal(ProductType_Code)
        whereClause &= " AND CustomerType_CompanyCode" & GBString.VBtoSQLEgal(CustomerType_CompanyCode)
        whereClause &= " AND CustomerType_Code" & GBString.VBtoSQLEgal(CustomerType_Code)
        whereClause &= " AND Unit_CompanyCode" & GBString.VBtoSQLEgal(Unit_CompanyCode)
        whereClause &= " AND Unit_Code" & GBString.VBtoSQLEgal(Unit_Code)
        ' Both bounds are inclusive. For example, Usage 3 matches a row with range 1-5 and also
        ' one with range 3-3.
        whereClause &= " AND MinUnit<=" & Usage
        whereClause &= " AND MaxUnit>=" & Usage
        ' When several tickets match, this ordering decides which one is reported back.
        whereClause &= GDI.OrderByClause(New GBString(ProductType_CompanyCode), EDataType.EDTProduct, "")

        Dim resultSet As GMDBResultSet = Nothing
        If (Not MDB.ExecuteQueryWithResultNoNbr(whereClause, resultSet)) Then Return False

        If (Not resultSet.EOF) Then
            ret = True
            CompanyCode = GBString.ConvertFromSQL(resultSet.rdoColumns("CompanyCode").Value)
            TicketCode = GBString.ConvertFromSQL(resultSet.rdoColumns("Code").Value)
            ' Option Strict is Off, so the column values are converted implicitly into the Short
            ' outputs.
            MinUnit = resultSet.rdoColumns("MinUnit").Value
            MaxUnit = resultSet.rdoColumns("MaxUnit").Value
        End If

        resultSet.Close()
        Return ret

    End Function


    ''' <summary>
    ''' Like FindTicket, but it takes the row whose MinUnit..MaxUnit range contains Usage instead of
    ''' an exact MinUnit. Exactly one row must match. With ranges 1-3 and 4-6, Usage 4 selects only
    ''' the second; if two ranges of the same code both contain Usage, the count is 2 and the lookup
    ''' fails. The error is recorded under the method name "FindTicketWithOutKey".
    ''' </summary>
    Public Function FindTicketWithoutKey(PGCompanyCode As GBString, PGCode As GBString, CompanyCode As GBString, Code As GBString, Usage As Short, ByRef Ticket As GTicket) As Boolean


        Dim SelectQuery As String
        Dim TicketResultSet As GMDBResultSet = Nothing
        Dim NbrTickets As Integer
        Dim OK As Boolean = True

        SelectQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        SelectQuery &= "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
        SelectQuery &= "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        SelectQuery &= "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SelectQuery &= "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        SelectQuery &= "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
        SelectQuery &= "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        SelectQuery &= "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SelectQuery &= "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        SelectQuery &= "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SelectQuery &= "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SelectQuery &= "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired,"
        SelectQuery &= "EndValidityReference_CompanyCode,EndValidityReference_Code"
        SelectQuery &= " FROM Ticket,ParamTicket"
        SelectQuery &= " WHERE Ticket.CompanyCode" & CompanyCode.VBtoSQLEgal
        SelectQuery &= " AND Code" & Code.VBtoSQLEgal
        SelectQuery &= " AND MinUnit<=" & Usage
        SelectQuery &= " AND MaxUnit>=" & Usage
        SelectQuery &= " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        SelectQuery &= " AND ParamTicket.Ticket_Code=Ticket.Code"
        SelectQuery &= " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        SelectQuery &= " AND ParamTicket.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        SelectQuery &= " AND ParamTicket.PriceGroup_Code" & PGCode.VBtoSQLEgal
        ' The ordering does not affect success, because any result other than a single row is
        ' rejected.
        SelectQuery &= GDI.OrderByClause(CompanyCode, EDataType.EDTProduct, "Ticket")
        OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResultSet, NbrTickets)

        If OK Then
            If NbrTickets <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, 3, GBasic.GDeclaration.EErrorLevel.Fatal, "GMTicket", "FindTicketWithOutKey", (CompanyCode.Value & Code.Value & Str(Usage)), "", 0, "")
                OK = False
            Else
                Call InitAllPropertiesTicket(TicketResultSet, Ticket, PGCode.Value)
            End If
        End If

        If Not TicketResultSet Is Nothing Then
            TicketResultSet.Close()
        End If

        FindTicketWithoutKey = OK

    End Function

    ''' <summary>
    ''' Finds the one ticket matching the product type, customer type and unit keys, with Usage
    ''' inside its range, that has a ParamTicket row for the price group. Ticket code and company
    ''' are not supplied; they come from the matched row. More or fewer than one row gives a fatal
    ''' error whose info is formatted from the keys and a two-digit usage. For example, "SKI", "AD",
    ''' "DAY" and usage 3 give "SKI-AD-DAY-03".
    ''' </summary>
    Public Function FindTicketWithoutKey(PriceGroupKey As GCodeAndCompany, ProductTypeKey As GCodeAndCompany, ConsumerTypeKey As GCodeAndCompany, UnitKey As GCodeAndCompany, Usage As Short, ByRef Ticket As GTicket) As Boolean


        Dim SelectQuery As String
        Dim TicketResultSet As GMDBResultSet = Nothing
        Dim NbrTickets As Integer
        Dim OK As Boolean = True

        SelectQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        SelectQuery &= "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,"
        SelectQuery &= "Tax_CompanyCode,TaxCode,DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        SelectQuery &= "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SelectQuery &= "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        SelectQuery &= "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,CDuplicate,"
        SelectQuery &= "CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        SelectQuery &= "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SelectQuery &= "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code, PermissionType, PermissionNumberOfUnits,"
        SelectQuery &= "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SelectQuery &= "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SelectQuery &= "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired,"
        SelectQuery &= "EndValidityReference_CompanyCode,EndValidityReference_Code"
        SelectQuery &= " FROM Ticket,ParamTicket"
        SelectQuery &= " WHERE Ticket.ProductType_CompanyCode" & GBString.VBtoSQLEgal(ProductTypeKey.CompanyCode)
        SelectQuery &= " AND Ticket.ProductType_Code" & GBString.VBtoSQLEgal(ProductTypeKey.Code)
        SelectQuery &= " AND Ticket.CustomerType_CompanyCode" & GBString.VBtoSQLEgal(ConsumerTypeKey.CompanyCode)
        SelectQuery &= " AND Ticket.CustomerType_Code" & GBString.VBtoSQLEgal(ConsumerTypeKey.Code)
        SelectQuery &= " AND Ticket.Unit_CompanyCode" & GBString.VBtoSQLEgal(UnitKey.CompanyCode)
        SelectQuery &= " AND Ticket.Unit_Code" & GBString.VBtoSQLEgal(UnitKey.Code)
        SelectQuery &= " AND MinUnit<=" & Usage
        SelectQuery &= " AND MaxUnit>=" & Usage
        SelectQuery &= " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        SelectQuery &= " AND ParamTicket.Ticket_Code=Ticket.Code"
        SelectQuery &= " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        SelectQuery &= " AND ParamTicket.PriceGroup_CompanyCode" & GBString.VBtoSQLEgal(PriceGroupKey.CompanyCode)
        SelectQuery &= " AND ParamTicket.PriceGroup_Code" & GBString.VBtoSQLEgal(PriceGroupKey.Code)

        ' The product-type company is wrapped in a new GBString, because the ordering helper takes
        ' a GBString rather than the raw key value.
        SelectQuery &= GDI.OrderByClause(New GBString(ProductTypeKey.CompanyCode), EDataType.EDTProduct, "Ticket")


        OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResultSet, NbrTickets)

        If OK Then
            If NbrTickets <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, 3, GBasic.GDeclaration.EErrorLevel.Fatal, "GMTicket", "FindTicketWithOutKey", String.Format("{0}-{1}-{2}-{3}", ProductTypeKey.Code, ConsumerTypeKey.Code, UnitKey.Code, Usage.ToString("00")), "", 0, "")
                OK = False
            Else
                Call InitAllPropertiesTicket(TicketResultSet, Ticket, PriceGroupKey.Code)
            End If
        End If

        If Not TicketResultSet Is Nothing Then
            TicketResultSet.Close()
        End If

        Return OK

    End Function

    ''' <summary>
    ''' Counts the other rows with the same company and code whose unit range intersects the given
    ''' ticket's MinUnit..MaxUnit. The ticket's own row is left out by excluding its MinUnit. For
    ''' example, for a ticket with range 3-5, stored rows 1-2, 4-8 and 3-5 give Overlap 1. Row 1-2
    ''' ends before 3, row 4-8 intersects, and 3-5 is excluded. Overlap is written only when the
    ''' query succeeds.
    ''' </summary>
    Public Function CountOverlapTicket(ByRef Ticket As GTicket, ByRef Overlap As Short) As Boolean

        Dim SelectQuery As String
        Dim TicketResultSet As GMDBResultSet = Nothing
        Dim NbrTickets As Integer
        Dim OK As Boolean

        SelectQuery = " SELECT Count(*) AS NBR"
        SelectQuery = SelectQuery & " FROM Ticket "
        SelectQuery = SelectQuery & " WHERE CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        SelectQuery = SelectQuery & " AND Code" & Ticket.Code.VBtoSQLEgal
        ' Two ranges intersect when each starts no later than the other ends. The OR combines two
        ' orderings of that same test.
        SelectQuery = SelectQuery & " AND ((MinUnit<=" & Ticket.MaxUnit
        SelectQuery = SelectQuery & " AND MaxUnit>=" & Ticket.MinUnit
        SelectQuery = SelectQuery & ") OR ( MaxUnit>=" & Ticket.MinUnit
        SelectQuery = SelectQuery & " AND MinUnit<=" & Ticket.MaxUnit
        ' Any other row that starts at the same MinUnit is excluded as well, not only the ticket's
        ' own row.
        SelectQuery = SelectQuery & " )) AND MinUnit <> " & Ticket.MinUnit
        OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResultSet, NbrTickets)

        If OK Then
            ' A COUNT(*) query always returns a single row, so NBR is read without an EOF check.
            ' The count is narrowed into a Short.
            Overlap = TicketResultSet.rdoColumns("NBR").Value
        End If

        If Not TicketResultSet Is Nothing Then
            TicketResultSet.Close()
        End If

        CountOverlapTicket = OK

    End Function

    ''' <summary>
    ''' Works in two steps: load the ticket's calendar by company, code and type, then ask that
    ''' calendar for the period type on SaleDate. The second step runs only if the calendar was
    ''' found, and a failure in either step returns False.
    ''' </summary>
    Public Function FindPeriodType(Ticket As GTicket, SaleDate As GBDate, ByRef PeriodType As GPeriodType) As Boolean

        Dim Calendar As New GCalendar
        Dim OK As Boolean

        OK = MPlanning.FindCalendar(Ticket.Calendar_CompanyCode, Ticket.Calendar_Code, Ticket.Calendar_Type.Value, Calendar)
        If OK Then
            OK = Calendar.FindPeriodType(SaleDate, PeriodType)
        End If

        FindPeriodType = OK

    End Function

    ''' <summary>
    ''' Empties TmpAllTicket, then inserts one row per usage value for each ticket of the company,
    ''' including supplier companies when WithSuppliers is set. For example, ticket T1 with range
    ''' 1-3 produces three rows, with usage 1, 2 and 3. The first failed statement stops the work,
    ''' and rows already inserted stay in the table.
    ''' </summary>
    Public Function ExtractAllTicket(ByRef Company As GCompany, WithSuppliers As Boolean) As Boolean

        Dim SelectQuery As String
        Dim InsertQuery As String
        Dim TicketResultSet As GMDBResultSet = Nothing
        Dim NbrTickets As Integer
        Dim OK As Boolean
        Dim TicketLabel As New GBString
        Dim TicketIndex As Short
        Dim TicketUsage As Short
        Dim TicketCode As New GBString
        Dim CompanyCode As New GBString

        ' The table is cleared first so it holds only this extraction. If the delete fails, OK is
        ' False and the select is skipped.
        SelectQuery = " Delete from TmpAllTicket "
        OK = MDB.ExecuteQuery(SelectQuery)

        SelectQuery = " SELECT CompanyCode,Code,MinUnit,MaxUnit,Label"
        SelectQuery &= " FROM Ticket"
        SelectQuery &= " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SelectQuery &= GDI.OrderByClause(CompanyCode, EDataType.EDTProduct, "")

        If OK Then OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResultSet, NbrTickets)

        If OK Then
            ' The outer loop is driven by the row count from the query, with MoveNext at the end
            ' of each pass, rather than by an EOF test.
            For TicketIndex = 1 To NbrTickets
                ' The bounds are read once when the inner loop starts. A ticket whose MinUnit is
                ' greater than its MaxUnit produces no rows.
                For TicketUsage = CShort(TicketResultSet.rdoColumns("MinUnit").Value) To CShort(TicketResultSet.rdoColumns("MaxUnit").Value)
                    ' Str gives a leading space to positive numbers, so Trim is needed. Code "T1"
                    ' with usage 2 becomes "T12" before Tabul is applied with width 7, and the
                    ' label then follows with width 26.
                    TicketLabel.Value = UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(Trim(CStr(TicketResultSet.rdoColumns("Code").Value)) & Trim(Str(TicketUsage)), 7) & UpgradeSupport.GBasicGBGlobal_definst.GB.Tabul(CStr(TicketResultSet.rdoColumns("label").Value), 26)
                    ' The raw column values are loaded into GBString objects so that VBtoSQL can
                    ' format them for the insert.
                    TicketCode.SQLToVB(TicketResultSet.rdoColumns("Code").Value)
                    CompanyCode.SQLToVB(TicketResultSet.rdoColumns("CompanyCode").Value)
                    InsertQuery = "Insert into TmpAllTicket (Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Ticket_MaxUnit,Ticket_Label, Ticket_Usage) values ("
                    InsertQuery = InsertQuery & " " & CompanyCode.VBtoSQL
                    InsertQuery = InsertQuery & ", " & TicketCode.VBtoSQL
                    InsertQuery = InsertQuery & ", " & TicketResultSet.rdoColumns("MinUnit").Value
                    InsertQuery = InsertQuery & ", " & TicketResultSet.rdoColumns("MaxUnit").Value
                    InsertQuery = InsertQuery & ", " & TicketLabel.VBtoSQL
                    InsertQuery = InsertQuery & ", " & TicketUsage
                    InsertQuery = InsertQuery & " )"
                    If OK Then OK = MDB.ExecuteQuery(InsertQuery)
                    If Not OK Then Exit For
                Next
                ' Exit For in the inner loop leaves only that loop, so the failure has to be
                ' checked again here to stop the outer loop.
                If Not OK Then Exit For
                TicketResultSet.MoveNext()
            Next
        End If

        If Not TicketResultSet Is Nothing Then
            TicketResultSet.Close()
        End If

        ExtractAllTicket = OK

    End Function

    ''' <summary>
    ''' Returns every ticket with the given label that has a ParamTicket row for the price group
    ''' code. The price group's company is not filtered, and CompanyCode is used only for ordering.
    ''' The caller's collection is always replaced by a new one, even when the query fails. No
    ''' matches gives an empty list and True.
    ''' </summary>
    Public Function FindTicketListWithLabel(CompanyCode As GBString, PriceGroupCode As GBString, Label As GBString, ByRef ticketList As GCollectionGTicket) As Boolean


        Dim selectQuery As String
        Dim sourceResult As GMDBResultSet = Nothing
        Dim ok As Boolean = True

        ticketList = New GCollectionGTicket

        selectQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,DurationUnit,"
        selectQuery &= "WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        selectQuery &= "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        selectQuery &= "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        selectQuery &= "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        selectQuery &= "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,"
        selectQuery &= "CDuplicate,CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        selectQuery &= "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        selectQuery &= "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code,PermissionType,PermissionNumberOfUnits,"
        selectQuery &= "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        selectQuery &= "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        selectQuery &= "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired,"
        selectQuery &= "EndValidityReference_CompanyCode,EndValidityReference_Code"
        selectQuery &= " FROM Ticket,ParamTicket "
        selectQuery &= " WHERE Ticket.Label" & Label.VBtoSQLEgal
        selectQuery &= " AND ParamTicket.PriceGroup_Code" & PriceGroupCode.VBtoSQLEgal
        selectQuery &= " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        selectQuery &= " AND ParamTicket.Ticket_Code=Ticket.Code"
        selectQuery &= " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        selectQuery &= GDI.OrderByClause(CompanyCode, EDataType.EDTProduct, "Ticket")
        ok = MDB.ExecuteQueryWithResultNoNbr(selectQuery, sourceResult)

        If ok Then
            While Not sourceResult.EOF
                ' Because the declaration is inside the loop, New runs on every pass, so each list
                ' entry is a separate GTicket.
                Dim ticket As New GTicket
                Call InitAllPropertiesTicket(sourceResult, ticket, PriceGroupCode.Value)
                ticketList.Add(ticket, Nothing, Nothing, Nothing)
                sourceResult.MoveNext()
            End While
        End If

        If Not sourceResult Is Nothing Then
            sourceResult.Close()
        End If

        Return ok

    End Function

    ''' <summary>
    ''' Opens the shared TicketResult cursor over every ticket of the company, plus supplier
    ''' companies when WithSuppliers is set, and loads the first row with InitTicket. Only the short
    ''' column list is selected, which is all InitTicket reads. Later rows come from FindNextTicket.
    ''' On failure, the error class, method and company code are recorded for the caller.
    ''' </summary>
    Public Function FindFirstTicket(ByRef Company As GCompany, WithSuppliers As Boolean, ByRef Ticket As GTicket) As Boolean

        Dim SelectQuery As String
        Dim NbrTickets As Integer
        Dim OK As Boolean = True

        SelectQuery = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Type,Label,InsertDate,UpdateDate,ProductType_CompanyCode,"
        SelectQuery &= "ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,Unit_CompanyCode,Unit_Code,UsedForStock,SortOrder"
        SelectQuery &= " FROM Ticket"
        SelectQuery &= " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SelectQuery &= GDI.OrderByClause(Company.Code, EDataType.EDTProduct, "")

        OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResult, NbrTickets)

        ' An empty result closes the cursor here and reports failure, so FindNextTicket is never
        ' needed for a company without tickets.
        If NbrTickets = 0 Then
            If Not TicketResult Is Nothing Then
                TicketResult.Close()
            End If
            OK = False
        End If

        If OK Then
            Call InitTicket(TicketResult, Ticket)
        End If

        If Not OK Then
            GDI.Error.[Class] = "GMTicket"
            GDI.Error.Method = "FindFirstTicket"
            GDI.Error.Info = Company.Code.Value
        End If

        FindFirstTicket = OK

    End Function


    ''' <summary>
    ''' Same as FindFirstTicket but over every company. The incoming Ticket must already be an
    ''' instance, because its CompanyCode is read to build the ordering before the ticket is filled.
    ''' </summary>
    Public Function FindFirstTicketAllCompanies(ByRef Ticket As GTicket) As Boolean

        Dim SelectQuery As String
        Dim NbrTickets As Integer
        Dim OK As Boolean = True

        SelectQuery = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Type,Label,InsertDate,UpdateDate,ProductType_CompanyCode,"
        SelectQuery &= "ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,Unit_CompanyCode,Unit_Code,UsedForStock,SortOrder"
        SelectQuery &= " FROM Ticket"

        SelectQuery &= GDI.OrderByClause(Ticket.CompanyCode, EDataType.EDTProduct, "")

        OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResult, NbrTickets)

        If NbrTickets = 0 Then
            If Not TicketResult Is Nothing Then
                TicketResult.Close()
            End If
            OK = False
        End If

        If OK Then
            Call InitTicket(TicketResult, Ticket)
        End If

        If Not OK Then
            GDI.Error.[Class] = "GMTicket"
            GDI.Error.Method = "FindFirstTicketAllCompanies"
            GDI.Error.Info = ""
        End If

        Return OK

    End Function

    ''' <summary>
    ''' Moves the shared cursor to the next row and loads it. At the end, the cursor is closed,
    ''' False is returned and Ticket keeps its previous values. It must follow a successful
    ''' FindFirstTicket or FindFirstTicketAllCompanies, and must not be called again once it has
    ''' returned False, because the cursor is then closed.
    ''' </summary>
    Public Function FindNextTicket(ByRef Ticket As GTicket) As Boolean

        Dim OK As Boolean = True

        TicketResult.MoveNext()
        If TicketResult.EOF Then
            OK = False
            TicketResult.Close()
        End If

        If OK Then
            Call InitTicket(TicketResult, Ticket)
        End If

        FindNextTicket = OK

    End Function


    ''' <summary>
    ''' Cursor version that loads every ticket property. Because of the ParamTicket join, a ticket
    ''' appears once for each ParamTicket row, so a ticket set up in several price groups is
    ''' returned several times. Errors are recorded under the method name "FindFirstTicket".
    ''' </summary>
    Public Function FindFirstTicketWithExternalRef(Company As GCompany, WithSuppliers As Boolean, ByRef Ticket As GTicket) As Boolean

        Dim SelectQuery As String
        Dim NbrTickets As Integer
        Dim OK As Boolean = True

        SelectQuery = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,DurationUnit,"
        SelectQuery &= "WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        SelectQuery &= "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        SelectQuery &= "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        SelectQuery &= "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        SelectQuery &= "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,CRetraining,CRetrainingType,"
        SelectQuery &= "CDuplicate,CSupport_CompanyCode,CSupport_Code,CVariableSupport,"
        SelectQuery &= "RefundTicket_CompanyCode,RefundTicket_Code,RefundTicket_MinUnit,"
        SelectQuery &= "ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code,PermissionType,PermissionNumberOfUnits,"
        SelectQuery &= "DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,ExternalRef,DepositAllowed,B2CRequired,"
        SelectQuery &= "PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,"
        SelectQuery &= "PaylaterContractRefund_Code,PaylaterContractRefund_Type,LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired,"
        SelectQuery &= "EndValidityReference_CompanyCode,EndValidityReference_Code"
        SelectQuery &= " FROM Ticket, ParamTicket "
        SelectQuery &= " WHERE Ticket.CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        SelectQuery &= " AND ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        SelectQuery &= " AND ParamTicket.Ticket_Code=Ticket.Code"
        SelectQuery &= " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"

        SelectQuery &= GDI.OrderByClause(Company.Code, EDataType.EDTProduct, "Ticket")

        OK = MDB.ExecuteQueryWithResult(SelectQuery, TicketResult, NbrTickets)

        If NbrTickets = 0 Then
            If Not TicketResult Is Nothing Then
                TicketResult.Close()
            End If
            OK = False
        End If

        If OK Then
            ' No price group is passed, since the query does not filter on one.
            Call InitAllPropertiesTicket(TicketResult, Ticket, Nothing)
        End If

        If Not OK Then
            GDI.Error.[Class] = "GMTicket"
            GDI.Error.Method = "FindFirstTicket"
            GDI.Error.Info = Company.Code.Value
        End If

        Return OK

    End Function


    ''' <summary>
    ''' Counterpart of FindFirstTicketWithExternalRef. It relies on the cursor having been opened
    ''' with the full column list, which InitAllPropertiesTicket reads. At the end of the rows, the
    ''' cursor is closed and False is returned.
    ''' </summary>
    Public Function FindNextTicketWithExternalRef(ByRef Ticket As GTicket) As Boolean

        Dim NotEOF As Boolean

        NotEOF = True
        TicketResult.MoveNext()
        If TicketResult.EOF Then
            NotEOF = False
            TicketResult.Close()
        End If

        If NotEOF Then
            Call InitAllPropertiesTicket(TicketResult, Ticket, Nothing)
        End If

        FindNextTicketWithExternalRef = NotEOF

    End Function

End Class
