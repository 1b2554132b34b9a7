' Maintains the link tables that attach extra-information entries, printing formats and supports
' to a ticket within a price group, and finds which printing format applies to a ticket. Each
' write method builds one SQL statement by string concatenation and runs it through MDB. When
' GCommit is True, the method opens and closes its own transaction around that work; otherwise it
' runs inside whatever transaction the caller holds. On failure, each write method fills
' GDI.Error's Class, Method and Info with the identifying keys and reports the outcome through its
' Boolean result. FindPrintingFormat calls the private TicketPrintingFormat through a fixed
' sequence of ever looser searches, and the two copy methods read one ticket's link rows and
' reinsert them under another ticket's keys.
Partial Class GMTicket


    ''' <summary>
    ''' Inserts one PriceGroupTicketMoreInfo row that ties the MoreInfoKey entry to the ticket and
    ''' price group carried by ParamTicket, with its flags, validity dates, use, order and
    ''' ApplyForAll setting.
    ''' </summary>
    Public Function LinkMoreInfo(ByVal ParamTicket As GParamTicket, ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByVal Store As GBasic.GBBoolean, ByVal Obligatory As GBasic.GBBoolean,
    ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByVal Use As Short, ByVal Order As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean


        Dim success As Boolean
        Dim SQLQuery As String

        ' Debut de Transaction
        success = True

        ' The column list and the VALUES list below are matched only by position, so a column
        ' added, removed or moved here must be changed at the same place in the values.
        SQLQuery = "INSERT INTO PriceGroupTicketMoreInfo (CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,"
        ' Use is written as [Use] so that the column name is quoted as an identifier.
        SQLQuery = SQLQuery & "MoreInfo_CompanyCode,MoreInfo_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,Store,Obligatory,[Use],"
        SQLQuery = SQLQuery & "MIOrder,StartDate,EndDate,ApplyForAll) "
        SQLQuery = SQLQuery & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        ' The MoreInfo key parts are plain values, so they go through the shared GBString.VBtoSQL
        ' helper instead of an instance method.
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(MoreInfoKey.CompanyCode)
        SQLQuery = SQLQuery & "," & GBasic.GBString.VBtoSQL(MoreInfoKey.Code)
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
        ' Ticket_MinUnit, Use and Order are numeric and are appended unquoted through CStr.
        SQLQuery = SQLQuery & "," & CStr(ParamTicket.Ticket_MinUnit)
        ' Booleans and dates are rendered for MDB.BaseType, so the same call produces text that
        ' fits whichever database type is in use.
        SQLQuery = SQLQuery & "," & Store.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & Obligatory.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & "," & CStr(Use)
        SQLQuery = SQLQuery & "," & CStr(Order)
        SQLQuery = SQLQuery & "," & StartDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & EndDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        SQLQuery = SQLQuery & "," & ApplyForAll.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ")"

        ' BeginTransaction runs only when this call owns the transaction, and a failed begin skips
        ' the insert. EndTransaction is then given the outcome, so the transaction closes
        ' according to whether the statement ran. With GCommit False, the caller must end its own
        ' transaction.
        If GCommit Then success = MDB.BeginTransaction()
        If success Then success = MDB.ExecuteQuery(SQLQuery)
        If GCommit Then MDB.EndTransaction(success)

        ' Fin de Transaction
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "LinkMoreInfo"
            ' Str$ puts a leading space before a non-negative number, so this message has a double
            ' space before the minimum unit.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str$(ParamTicket.Ticket_MinUnit) & " " & MoreInfoKey.Code
        End If

        Return success

    End Function

    ''' <summary>
    ''' Rewrites the attributes of an existing ticket–extra-information link. The key columns
    ''' themselves are left unchanged.
    ''' </summary>
    Public Function UpdateLinkMoreInfo(ByVal ParamTicket As GParamTicket, ByVal MoreInfo As GMoreInfo, ByVal Store As GBasic.GBBoolean, ByVal Obligatory As GBasic.GBBoolean,
    ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByVal Use As Short, ByVal Order As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String

        ' Debut de Transaction
        success = True

        SQLQuery = " UPDATE PriceGroupTicketMoreInfo SET Store=" & Store.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", Obligatory=" & Obligatory.VBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", StartDate= " & StartDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", EndDate=" & EndDate.DateVBtoSQL(MDB.BaseType)
        SQLQuery = SQLQuery & ", [Use]=" & CStr(Use)
        SQLQuery = SQLQuery & ", MIOrder=" & CStr(Order)
        SQLQuery = SQLQuery & ", ApplyForAll=" & ApplyForAll.VBtoSQL(MDB.BaseType)
        ' The row is matched on CompanyCode, PriceGroup_Code, Ticket_Code, Ticket_MinUnit and
        ' MoreInfo_Code only. The price-group, ticket and extra-information company columns are
        ' not filtered, so every row that differs only in those columns is updated as well. Each
        ' VBtoSQLEgal call returns the comparison text that follows its column name.
        SQLQuery = SQLQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
        SQLQuery = SQLQuery & " AND MoreInfo_Code" & MoreInfo.Code.VBtoSQLEgal

        ' The statement is built before the transaction opens, so a failed begin leaves nothing
        ' run.
        If GCommit Then success = MDB.BeginTransaction()
        If success Then success = MDB.ExecuteQuery(SQLQuery)
        If GCommit Then MDB.EndTransaction(success)

        ' Fin de Transaction
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateLinkMoreInfo"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str$(ParamTicket.Ticket_MinUnit) & " " & MoreInfo.Code.Value
        End If

        Return success

    End Function


    ''' <summary>
    ''' Removes the link between one ticket and one extra-information entry. Unlike the update, this
    ''' delete also matches MoreInfo_CompanyCode, while still leaving the price-group and ticket
    ''' company columns unfiltered.
    ''' </summary>
    Public Function UnLinkMoreInfo(ByVal ParamTicket As GParamTicket, ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByVal GCommit As Boolean) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String

        ' Debut de Transaction
        success = True

        SQLQuery = " DELETE FROM PriceGroupTicketMoreInfo "
        SQLQuery = SQLQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
        ' The key parts are plain values, so the shared GBString.VBtoSQLEgal helper produces their
        ' comparison text.
        SQLQuery = SQLQuery & " AND MoreInfo_CompanyCode" & GBasic.GBString.VBtoSQLEgal(MoreInfoKey.CompanyCode)
        SQLQuery = SQLQuery & " AND MoreInfo_Code" & GBasic.GBString.VBtoSQLEgal(MoreInfoKey.Code)

        If GCommit Then success = MDB.BeginTransaction()
        If success Then success = MDB.ExecuteQuery(SQLQuery)
        If GCommit Then MDB.EndTransaction(success)

        ' Fin de Transaction
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UnLinkMoreInfo"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str$(ParamTicket.Ticket_MinUnit) & " " & MoreInfoKey.Code
        End If

        Return success

    End Function



    '********************************************************
    '*                  PRINTING FORMATS
    '*********************************************************
    Friend Function DeleteAllPrintMaskForTicket(ByVal Ticket As GTicket, ByVal gcommit As Boolean) As Boolean

        ' Removes every printing-format link of the ticket, across all price groups and all format
        ' types. Only the three ticket key columns are filtered.
        Dim SQLQuery As String
        Dim success As Boolean

        success = True
        ' Unlike the link methods, this opens the transaction before it builds the query, and it
        ' builds and runs the delete only when the begin succeeded.
        If gcommit Then success = MDB.BeginTransaction()
        If success Then
            SQLQuery = " DELETE FROM PriceGroupTicketPrintFormat "
            SQLQuery = SQLQuery & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            ' MinUnit is joined by implicit string conversion here, where the other methods use
            ' CStr.
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & Ticket.MinUnit
            success = MDB.ExecuteQuery(SQLQuery)
        End If

        If gcommit Then MDB.EndTransaction(success)
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllPrintMaskForTicket"
            GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str$(Ticket.MinUnit)
        End If

        Return success

    End Function

    ''' <summary>
    ''' Clears the printing-format links of one format type for a single ticket in a single price
    ''' group. CompanyCode is not part of the filter, although it is reported in the error info.
    ''' </summary>
    Public Function DeleteAllPrintingFormats(ByVal ParamTicket As GParamTicket, ByVal FormatType As GDeclaration.EPFType, ByVal GCommit As Boolean) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String

        success = True
        If GCommit Then success = MDB.BeginTransaction()
        If success Then
            SQLQuery = " DELETE FROM PriceGroupTicketPrintFormat "
            SQLQuery = SQLQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            ' CStr on the enum yields its numeric value, which is how PFType is stored.
            SQLQuery = SQLQuery & " AND PFType=" & CStr(FormatType)
            success = MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then MDB.EndTransaction(success)
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllPrintingFormats"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str$(ParamTicket.Ticket_MinUnit)
        End If

        Return success

    End Function

    ''' <summary>
    ''' CopyParamTicket is the source and ParamTicket is the destination. Each printing-format link
    ''' of the source ticket and price group is re-inserted with the destination's keys, and its
    ''' format company, code and type are kept.
    ''' </summary>
    Public Function CopyPrintingFormats(ByVal ParamTicket As GParamTicket, ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String
        Dim RDOQuery As GBasic.GMDBResultSet = Nothing
        Dim rowAffected As Integer
        Dim i As Short
        Dim SQLQueryIns As String

        success = True
        ' The transaction opens before the read, so the select and all inserts fall inside it when
        ' GCommit is True. A failed begin skips the select and leaves the loop unrun.
        If GCommit Then success = MDB.BeginTransaction()

        ' Lecture 
        SQLQuery = " SELECT PrintingFormat_CompanyCode,PrintingFormat_Code,PFType"
        SQLQuery = SQLQuery & " FROM PriceGroupTicketPrintFormat "
        SQLQuery = SQLQuery & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(CopyParamTicket.Ticket_MinUnit)
        ' rowAffected receives the row count that drives the insert loop below.
        If success Then success = MDB.ExecuteQueryWithResult(SQLQuery, RDOQuery, rowAffected)

        ' Ecriture 
        If success Then
            ' The loop runs once per source row. With zero rows it is skipped and success stays
            ' True, so copying from a ticket that has no formats counts as success.
            For i = 0 To rowAffected - 1
                SQLQueryIns = " INSERT INTO PriceGroupTicketPrintFormat "
                SQLQueryIns = SQLQueryIns & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,"
                SQLQueryIns = SQLQueryIns & "Ticket_Code,Ticket_MinUnit,PrintingFormat_CompanyCode,PrintingFormat_Code,PFType)"
                SQLQueryIns = SQLQueryIns & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.Ticket_Code.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & CStr(ParamTicket.Ticket_MinUnit)
                ' Values read back from the result set are trimmed, have each single quote doubled
                ' and are wrapped in quotes by hand, because they are raw strings rather than
                ' GBString values.
                SQLQueryIns = SQLQueryIns & ",'" & Replace(Trim$(CStr(RDOQuery.rdoColumns("PrintingFormat_CompanyCode").Value)), "'", "''") & "'"
                SQLQueryIns = SQLQueryIns & ",'" & Replace(Trim$(CStr(RDOQuery.rdoColumns("PrintingFormat_Code").Value)), "'", "''") & "'"
                ' PFType is appended as the raw column value, unquoted.
                SQLQueryIns = SQLQueryIns & "," & RDOQuery.rdoColumns("PFType").Value
                SQLQueryIns = SQLQueryIns & ")"

                success = MDB.ExecuteQuery(SQLQueryIns)

                ' The cursor advances before the success check. After a failed insert the loop
                ' stops, and the inserts already made stay pending under whatever EndTransaction
                ' does with a False outcome.
                RDOQuery.MoveNext()

                If Not success Then Exit For

            Next i
        End If

        ' The transaction is ended before the result set is closed. The Nothing check covers the
        ' case where the select was never run.
        If GCommit Then MDB.EndTransaction(success)
        If RDOQuery IsNot Nothing Then RDOQuery.Close()

        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "CopyPrintingFormats"
            ' CStr is used here instead of Str$, so there is no extra leading space before the
            ' minimum unit in this message.
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & CStr(ParamTicket.Ticket_MinUnit)
        End If

        Return success

    End Function

    ''' <summary>
    ''' Adds one link between the ticket in a price group and a printing format for the given format
    ''' type. A duplicate key fails at the insert and comes back as False.
    ''' </summary>
    Public Function LinkPrintingFormat(ByVal ParamTicket As GParamTicket, ByVal FormatType As GDeclaration.EPFType,
        ByVal PrintingFormatCompanyCode As GBasic.GBString, ByVal PrintingFormatCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String

        ' Debut de Transaction
        success = True

        SQLQuery = " INSERT INTO PriceGroupTicketPrintFormat "
        SQLQuery = SQLQuery & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit,"
        SQLQuery = SQLQuery & "PrintingFormat_CompanyCode,PrintingFormat_Code,PFType) VALUES (" & ParamTicket.CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.PriceGroup_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & ParamTicket.Ticket_Code.VBtoSQL
        SQLQuery = SQLQuery & "," & CStr(ParamTicket.Ticket_MinUnit)
        SQLQuery = SQLQuery & "," & PrintingFormatCompanyCode.VBtoSQL
        SQLQuery = SQLQuery & "," & PrintingFormatCode.VBtoSQL
        SQLQuery = SQLQuery & "," & CStr(FormatType)
        SQLQuery = SQLQuery & ")"

        ' Same transaction pattern as LinkMoreInfo: the begin happens only when GCommit is True,
        ' and the outcome is passed to EndTransaction.
        If GCommit Then success = MDB.BeginTransaction()
        If success Then success = MDB.ExecuteQuery(SQLQuery)
        If GCommit Then MDB.EndTransaction(success)

        ' Fin de Transaction
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "LinkPrintingFormat"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str$(ParamTicket.Ticket_MinUnit) & " " & PrintingFormatCode.Value
        End If

        Return success

    End Function

    ''' <summary>
    ''' Tries TicketPrintingFormat six times with looser criteria, and stops at the first match,
    ''' which fills PrintingFormat. Example: for a ticket whose only link has printer type 2 and
    ''' support S, a request for type 3 and support S fails the first three steps and succeeds at
    ''' the fourth (any type, support S). Each failed step calls GDI.Error.Init, so an error may
    ''' remain recorded even when the method returns True.
    ''' </summary>
    Function FindPrintingFormat(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString,
        ByVal Ticket As GTicket, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString,
        ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef FormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean

        Dim success As Boolean

        success = True

        ' Step one requires the exact printer type and the exact support, including its company.
        If TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, SupportCompanyCode, SupportCode, PrinterTypeCode, FormatType, PrintingFormat) Then Return success
        ' Step two keeps the printer type but asks for the undefined support. TicketPrintingFormat
        ' then filters on the support code alone, so the Nothing company is never read.
        If TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, Nothing, GGlobal.GDI.UndefinedSupport, PrinterTypeCode, FormatType, PrintingFormat) Then Return success
        ' Steps three to six pass literal printer codes. Although the parameter is ByRef, these
        ' literals leave the caller's PrinterTypeCode unchanged; step three uses printer type code
        ' 0.
        If TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, SupportCompanyCode, SupportCode, 0, FormatType, PrintingFormat) Then Return success
        ' A printer code of -1 removes the printer-type filter, so this matches any printer for
        ' the given support.
        If TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, SupportCompanyCode, SupportCode, -1, FormatType, PrintingFormat) Then Return success
        If TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, Nothing, GGlobal.GDI.UndefinedSupport, -1, FormatType, PrintingFormat) Then Return success
        ' The last step passes Nothing as the support code, which drops the support filter
        ' entirely. Its result is the method's result.
        success = TicketPrintingFormat(PGCompanyCode, PGCode, Ticket, Nothing, Nothing, -1, FormatType, PrintingFormat)

        Return success
    End Function

    '// existence d'un formatage pour le ticket
    Public Function FindLinkPrintingFormat(ByVal ParamTicket As GParamTicket, ByVal FormatType As GDeclaration.EPFType, ByVal PrintingFormatCompanyCode As GBasic.GBString, ByVal PrintingFormatCode As GBasic.GBString) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String
        Dim rowAffected As Integer
        Dim RDOQuery As GBasic.GMDBResultSet = Nothing

        ' Try/Finally closes the result set on every path, including the early Return and any
        ' exception thrown by the query.
        Try

            SQLQuery = " SELECT PrintingFormat_Code"
            SQLQuery = SQLQuery & " FROM PriceGroupTicketPrintFormat"
            SQLQuery = SQLQuery & " WHERE PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            SQLQuery = SQLQuery & " AND PFType=" & CStr(FormatType)
            SQLQuery = SQLQuery & " AND PrintingFormat_CompanyCode" & PrintingFormatCompanyCode.VBtoSQLEgal
            ' The match covers price group, ticket, format type and format key. CompanyCode is not
            ' filtered, and no transaction is used for this read.
            SQLQuery = SQLQuery & " AND PrintingFormat_Code" & PrintingFormatCode.VBtoSQLEgal

            success = MDB.ExecuteQueryWithResult(SQLQuery, RDOQuery, rowAffected)
            ' Success requires at least one matching row. A query that runs but finds nothing
            ' returns False, and unlike the write methods this method sets no GDI.Error fields.
            If success Then success = success And rowAffected > 0

            Return success

        Finally
            If RDOQuery IsNot Nothing Then RDOQuery.Close()
        End Try

    End Function

    ''' <summary>
    ''' Joins the format definitions with the ticket's links and loads the first match into
    ''' PrintingFormat. PrinterTypeCode -1 means any printer type, a Nothing SupportCode means any
    ''' support, and the undefined support compares the support code without its company.
    ''' </summary>
    Private Function TicketPrintingFormat(ByVal PGCompanyCode As GBasic.GBString, ByVal PGCode As GBasic.GBString,
        ByVal Ticket As GTicket, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString,
        ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType,
        ByRef FormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean

        Dim RDOQuery As GBasic.GMDBResultSet = Nothing
        Dim SQLQuery As String
        Dim success As Boolean
        Dim rowAffected As Integer

        SQLQuery = "SELECT P.* FROM PrintingFormat P,PriceGroupTicketPrintFormat T"
        SQLQuery = SQLQuery & " WHERE T.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND T.PriceGroup_Code" & PGCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND T.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND T.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND T.Ticket_MinUnit=" & CStr(Ticket.MinUnit)
        ' These two conditions form the join between the link row and the format definition it
        ' names.
        SQLQuery = SQLQuery & " AND T.PrintingFormat_CompanyCode=P.CompanyCode "
        SQLQuery = SQLQuery & " AND T.PrintingFormat_Code=P.Code "
        SQLQuery = SQLQuery & " AND T.PFType=" & CStr(FormatType)
        If PrinterTypeCode <> -1 Then
            ' FiscalPrinter and PDFP are treated as interchangeable: asking for either one matches
            ' formats defined for either.
            If PrinterTypeCode = GDevice.GDeclaration.EPrinterType.FiscalPrinter Or PrinterTypeCode = GDevice.GDeclaration.EPrinterType.PDFP Then
                SQLQuery = SQLQuery & " AND (P.PrinterType_Code=" & CStr(GDevice.GDeclaration.EPrinterType.FiscalPrinter) & " OR P.PrinterType_Code=" & CStr(GDevice.GDeclaration.EPrinterType.PDFP) & ")"
            Else
                SQLQuery = SQLQuery & " AND P.PrinterType_Code=" & CStr(PrinterTypeCode)
            End If
        End If
        If SupportCode IsNot Nothing Then
            ' The company filter is added only for a real support. For the undefined support only
            ' the code is compared, which lets FindPrintingFormat pass Nothing as the company
            ' without it being read.
            If SupportCode.Value <> GGlobal.GDI.UndefinedSupport.Value Then SQLQuery = SQLQuery & " AND P.Support_CompanyCode" & SupportCompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND P.Support_Code" & SupportCode.VBtoSQLEgal
        End If
        ' With several matches, this ordering decides which row comes first in the result set
        ' handed to InitPrintingFormat.
        SQLQuery = SQLQuery & " ORDER BY PrinterType_Code, Support_Code"

        success = MDB.ExecuteQueryWithResult(SQLQuery, RDOQuery, rowAffected)
        ' A query that runs but returns no rows counts as failure, so the caller moves on to its
        ' next, looser step.
        success = success And rowAffected > 0
        If success Then
            GMPrinting.InitPrintingFormat(RDOQuery, PrintingFormat)
        Else
            ' The error is recorded under the method name FindPrintingFormat, and the printer code
            ' is shown as passed, so a value of -1 appears as "-1".
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 5, GBasic.GDeclaration.EErrorLevel.ELError,
            "GMTicket", "FindPrintingFormat", Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & CStr(PrinterTypeCode), "", 0, "")
        End If

        ' The result set is closed whether or not a format was loaded.
        If RDOQuery IsNot Nothing Then RDOQuery.Close()

        Return success

    End Function



    '********************************************************
    '*                  SUPPORTS
    '*********************************************************
    Friend Function DeleteAllMediaForTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean

        ' Removes every support link of the ticket, across all price groups and all support types.
        ' Only the three ticket key columns are filtered.
        Dim SQLQuery As String
        Dim success As Boolean

        success = True
        ' The transaction opens before the delete is built, and the delete runs only if the begin
        ' succeeded.
        If GCommit Then success = MDB.BeginTransaction()
        If success Then
            SQLQuery = " DELETE FROM PriceGroupTicketSupport "
            SQLQuery = SQLQuery & " WHERE Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & Ticket.Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(Ticket.MinUnit)
            success = MDB.ExecuteQuery(SQLQuery)
        End If

        If GCommit Then MDB.EndTransaction(success)
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllMediaForTicket"
            GDI.Error.Info = Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str$(Ticket.MinUnit)
        End If

        Return success

    End Function

    ''' <summary>
    ''' Clears the support links of one support type for a single ticket in a single price group.
    ''' Unlike DeleteAllPrintingFormats, CompanyCode is also part of the filter.
    ''' </summary>
    Public Function DeleteAllSupports(ByVal ParamTicket As GParamTicket, ByVal SupportType As GDeclaration.ETicketSupportType, ByVal GCommit As Boolean) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String

        success = True
        If GCommit Then success = MDB.BeginTransaction()
        If success Then
            SQLQuery = " DELETE FROM PriceGroupTicketSupport "
            SQLQuery = SQLQuery & " WHERE CompanyCode" & ParamTicket.CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_CompanyCode" & ParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND PriceGroup_Code" & ParamTicket.PriceGroup_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & ParamTicket.Ticket_CompanyCode.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_Code" & ParamTicket.Ticket_Code.VBtoSQLEgal
            SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(ParamTicket.Ticket_MinUnit)
            SQLQuery = SQLQuery & " AND TicketSupportType=" & CStr(SupportType)
            success = MDB.ExecuteQuery(SQLQuery)
        End If
        If GCommit Then MDB.EndTransaction(success)
        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteAllSupports"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & Str$(ParamTicket.Ticket_MinUnit)
        End If

        Return success

    End Function

    ''' <summary>
    ''' Mirrors CopyPrintingFormats for the support links: CopyParamTicket is the source, and each
    ''' of its support rows is re-inserted under ParamTicket's keys with its support company, code
    ''' and type kept.
    ''' </summary>
    Public Function CopySupports(ByVal ParamTicket As GParamTicket, ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        Dim success As Boolean
        Dim SQLQuery As String
        Dim RDOQuery As GBasic.GMDBResultSet = Nothing
        Dim rowAffected As Integer
        Dim i As Short
        Dim SQLQueryIns As String

        success = True
        ' Opening the transaction first puts the read and every insert inside it. A failed begin
        ' skips both.
        If GCommit Then success = MDB.BeginTransaction()

        ' Lecture 
        SQLQuery = " SELECT Support_CompanyCode,Support_Code,TicketSupportType"
        SQLQuery = SQLQuery & " FROM PriceGroupTicketSupport "
        SQLQuery = SQLQuery & " WHERE PriceGroup_CompanyCode" & CopyParamTicket.PriceGroup_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND PriceGroup_Code" & CopyParamTicket.PriceGroup_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_CompanyCode" & CopyParamTicket.Ticket_CompanyCode.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_Code" & CopyParamTicket.Ticket_Code.VBtoSQLEgal
        SQLQuery = SQLQuery & " AND Ticket_MinUnit=" & CStr(CopyParamTicket.Ticket_MinUnit)
        If success Then success = MDB.ExecuteQueryWithResult(SQLQuery, RDOQuery, rowAffected)

        ' Ecriture 
        If success Then
            ' Zero source rows leave the loop unrun, and the method still returns True.
            For i = 0 To rowAffected - 1
                SQLQueryIns = " INSERT INTO PriceGroupTicketSupport "
                SQLQueryIns = SQLQueryIns & "(CompanyCode,PriceGroup_CompanyCode,PriceGroup_Code,Ticket_CompanyCode,"
                SQLQueryIns = SQLQueryIns & "Ticket_Code,Ticket_MinUnit,Support_CompanyCode,Support_Code,TicketSupportType)"
                SQLQueryIns = SQLQueryIns & " VALUES (" & ParamTicket.CompanyCode.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.PriceGroup_CompanyCode.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.PriceGroup_Code.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.Ticket_CompanyCode.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & ParamTicket.Ticket_Code.VBtoSQL
                SQLQueryIns = SQLQueryIns & "," & CStr(ParamTicket.Ticket_MinUnit)
                ' Raw result-set strings are trimmed, have each single quote doubled and are
                ' quoted by hand before insertion.
                SQLQueryIns = SQLQueryIns & ",'" & Replace(Trim$(CStr(RDOQuery.rdoColumns("Support_CompanyCode").Value)), "'", "''") & "'"
                SQLQueryIns = SQLQueryIns & ",'" & Replace(Trim$(CStr(RDOQuery.rdoColumns("Support_Code").Value)), "'", "''") & "'"
                SQLQueryIns = SQLQueryIns & "," & RDOQuery.rdoColumns("TicketSupportType").Value
                SQLQueryIns = SQLQueryIns & ")"

                success = MDB.ExecuteQuery(SQLQueryIns)

                ' The cursor advances before the check, and the loop stops at the first failing
                ' insert. Rows inserted before that failure depend on how EndTransaction treats a
                ' False outcome.
                RDOQuery.MoveNext()

                If Not success Then Exit For

            Next i
        End If

        ' The transaction ends before the result set is closed, and the Nothing check covers a
        ' select that never ran.
        If GCommit Then MDB.EndTransaction(success)
        If RDOQuery IsNot Nothing Then RDOQuery.Close()

        If Not success Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "CopySupports"
            GDI.Error.Info = ParamTicket.CompanyCode.Value & " " & ParamTicket.Ticket_Code.Value & " " & CStr(ParamTicket.Ticket_MinUnit)
        End If

        Return success

    End Function


End Class
