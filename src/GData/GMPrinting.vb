Imports GBasic
Imports GDevice

''' <summary>
''' Data access for printing: print layouts and their fields, backgrounds, preloaded pictures,
''' printer types, supports, support types, adverts, paper and coder heating. Every method builds
''' SQL text and runs it through GGlobal.MDB. Failures come back as a False or Nothing result, with
''' details written to GGlobal.GDI.Error.
''' </summary>
Friend Class GMPrinting
    ''' <summary>
    ''' Passed as the domain argument to every GGlobal.GDI.Error.Init call in this class. Together
    ''' with the Error_Renamed code, it tells which module and which lookup recorded a not-found
    ''' error.
    ''' </summary>
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMPrinting

    Public MyResult As GMDBResultSet

    ''' <summary>
    ''' These result sets stay open between a FindFirst* call and the FindNext* calls that follow
    ''' it. There is one field per kind, so starting a second iteration of the same kind on one
    ''' instance replaces the position of the first.
    ''' </summary>
    Private Advert_Result As GMDBResultSet
    ''' <summary>
    ''' FindFirstBackground fills this field and FindNextBackground advances it. Both close it and
    ''' set it back to Nothing when no rows remain, and Nothing is the state FindNextBackground
    ''' treats as finished.
    ''' </summary>
    Private Background_Result As GMDBResultSet
    ''' <summary>
    ''' Filled by FindFirstBarCodeField and advanced by FindNextBarCodeField. Neither method sets it
    ''' back to Nothing after closing it, so only the next FindFirstBarCodeField call replaces the
    ''' closed set with a live one.
    ''' </summary>
    Private BarCodeField_Result As GMDBResultSet
    ''' <summary>
    ''' Same life cycle as BarCodeField_Result, for the picture fields of one format.
    ''' FindFirstPictureField fills it, and FindNextPictureField steps through it and closes it
    ''' after the last row.
    ''' </summary>
    Private PictureField_Result As GMDBResultSet
    ''' <summary>
    ''' Holds every support of one company between FindFirstSupport and the FindNextSupport calls.
    ''' It is Nothing before the first call and again once the rows are exhausted or none were
    ''' found.
    ''' </summary>
    Private Support_Result As GMDBResultSet
    ''' <summary>
    ''' Opened by FindFirstTextField and stepped by FindNextTextField. FindNextTextField calls
    ''' MoveNext on it without testing for Nothing, so it may only be called after a
    ''' FindFirstTextField that returned True, and not after a FindNextTextField that returned
    ''' False.
    ''' </summary>
    Private TextField_Result As GMDBResultSet
    Private PictureLoaded_Result As GMDBResultSet
    ''' <summary>
    ''' Holds the papers selected by FindFirstPaper until FindNextPaper reaches the end, at which
    ''' point the set is closed and cleared. FindFirstPaper also closes a set left over from an
    ''' unfinished earlier walk before it queries again.
    ''' </summary>
    Private Paper_Result As GMDBResultSet

    ''' <summary>
    ''' Codes passed to GGlobal.GDI.Error.Init that tell the failing lookups apart.
    ''' </summary>
    Private Enum Error_Renamed
        ''' <summary>
        ''' Members take their values from declaration order, starting at zero. EFindFirstTextField
        ''' is 0, EFindPrintingFormat 2, EFindPaper 7 and EFindFirstPaper 9. Inserting a member in
        ''' the middle shifts the code of every member after it, and so changes the codes recorded
        ''' through Error.Init.
        ''' </summary>
        EFindFirstTextField
        EFindAdvert
        EFindPrintingFormat
        EFindSupport
        EFindBackground
        EFindPrinterType
        EfindAdvertMessage
        EFindPaper
        EFindPictureLoaded
        EFindFirstPaper
    End Enum

    ''' <summary>
    ''' Looks up one background by its full three-part key of company, printer type and code. On
    ''' True, Background has been overwritten from the single matching row. On False, either the
    ''' query failed, with no error recorded here, or the key did not match exactly one row.
    ''' </summary>
    Public Function FindBackground(ByVal CompanyCode As GBString,
    ByVal PrinterType_Code As Byte,
    ByVal Code As GBString,
    ByRef Background As GBackground) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        Ok = True
        ' These six columns are exactly the ones InitBackground reads by name. A column added to
        ' InitBackground must also be added here and to the B.-prefixed list in
        ' FindFirstBackground, or the read of the missing name fails.
        Sql = "SELECT CompanyCode, PrinterType_Code, Code, Label, InsertDate, UpdateDate "
        Sql = Sql & " FROM Background "
        ' VBtoSQLEgal supplies the comparison operator together with the value. That is why no "="
        ' follows the column name here, while numeric columns such as PrinterType_Code add "="
        ' themselves.
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrinterType_Code=" & PrinterType_Code
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal()

        ' Besides the success flag, this call sets AnSQLResult and the row count NbrEnr, and the
        ' one-row test below relies on that count. When the query itself fails, the not-found
        ' branch is skipped and the method simply returns False.
        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)

        If Ok Then
            ' Zero rows and more than one row are both treated as not found. An info-level error
            ' carrying the key is recorded, and Background is left unchanged.
            If NbrEnr <> 1 Then
                GGlobal.GDI.Error.Init( _
                        GGlobal.MMessage, MyDomain, Error_Renamed.EFindBackground, GBasic.GDeclaration.EErrorLevel.EInfo, _
                        "GMPrinting", "FindBackground", CompanyCode.Value & " " & PrinterType_Code & " " & Code.Value, "", 0, "")
                Ok = False
            Else
                InitBackground(AnSQLResult, Background)
            End If
        End If

        ' The result set is closed whether or not a row was found. The Nothing test covers the
        ' case where the query produced no result set to close.
        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

        FindBackground = Ok

    End Function

    ''' <summary>
    ''' Uses the same three-part key as FindBackground, applied to the PictureLoaded table.
    ''' PictureField rows store this kind of key in their PictureLoaded_CompanyCode,
    ''' PictureLoaded_PrinterTypeCode and PictureLoaded_Code columns.
    ''' </summary>
    Public Function FindPictureLoaded(ByVal CompanyCode As GBString,
                                        ByVal PrinterType_Code As Byte,
                                        ByVal Code As GBString,
                                        ByRef PictureLoaded As GPictureLoaded) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        Ok = True
        ' The six columns match what InitPictureLoaded reads by name, and that mapper is fed only
        ' by this query.
        Sql = "SELECT CompanyCode, PrinterType_Code, Code, Label, InsertDate, UpdateDate "
        Sql = Sql & " FROM PictureLoaded "
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrinterType_Code=" & PrinterType_Code
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal()

        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)

        If Ok Then
            ' Any count other than exactly one row is not found, and PictureLoaded is left
            ' unchanged.
            If NbrEnr <> 1 Then
                ' Info joins the three key parts with spaces. For example, company "C1", printer
                ' type 3 and code "P1" give "C1 3 P1", because the Byte is turned into its digits
                ' by the & operator.
                GGlobal.GDI.Error.Init(
                     GGlobal.MMessage, MyDomain, Error_Renamed.EFindPictureLoaded, GBasic.GDeclaration.EErrorLevel.EInfo,
                     "GMPrinting", "FindPictureLoaded", CompanyCode.Value & " " & PrinterType_Code & " " & Code.Value, "", 0, "")
                Ok = False
            Else
                InitPictureLoaded(AnSQLResult, PictureLoaded)
            End If
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

        FindPictureLoaded = Ok

    End Function


    ''' <summary>
    ''' Printer types have no company part: the Byte code alone is the key. That same code appears
    ''' in the PrinterType_Code columns of backgrounds, loaded pictures and printing formats.
    ''' </summary>
    Public Function FindPrinterType(ByVal Code As Byte,
    ByRef PrinterType As GPrinterType) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer

        FindPrinterType = True
        ' InitPrinterType reads these eight columns. PaperSource, Speed, LongWord, StopBit and
        ' ConnectType come back as raw column values, while Label and Parity go through SQLToVB.
        Sql = " SELECT Code, Label, PaperSource,speed,LongWord,Parity,StopBit,ConnectType "
        Sql = Sql & " FROM Printertype "
        Sql = Sql & " WHERE Code=" & Code

        ' The function's own name holds the result, so this assignment replaces the True set just
        ' above with the query outcome. Every later test reads it from there.
        FindPrinterType = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)

        If FindPrinterType Then
            ' Any count other than exactly one row is not found, and PrinterType is left
            ' unchanged.
            If NbrEnr <> 1 Then
                ' Info is the numeric code on its own, since this key has no company part.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindPrinterType,
                GBasic.GDeclaration.EErrorLevel.EInfo, "GMPrinting", "FindPrinterType", Code, "",
            0, "")
                FindPrinterType = False
            Else
                InitPrinterType(AnSQLResult, PrinterType)
            End If
        End If

        If Not AnSQLResult Is Nothing Then
            AnSQLResult.Close()
        End If

    End Function


    ''' <summary>
    ''' Looks up one printing format by company and code. On True, PrintingFormat holds the matching
    ''' row. Its PrinterType_Code then decides which backgrounds FindFirstBackground returns and
    ''' which links CountAllBackground counts.
    ''' </summary>
    Public Function FindPrintingFormat(ByVal CompanyCode As GBString,
                                       ByVal Code As GBString,
                                       ByRef PrintingFormat As GPrintingFormat) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer

        FindPrintingFormat = True

        ' The same twelve columns appear in FindPrintingFormatByExternalRef and, with the P.
        ' prefix, in GetAllPrintingFormatForOpos. InitPrintingFormat reads every one of them by
        ' name, so these lists and InitPrintingFormat must change together.
        Sql = " SELECT CompanyCode,Code,Label,XDim,YDim,InsertDate,UpdateDate,PrinterType_Code,"
        Sql = Sql & "Support_CompanyCode,Support_Code,OPOSUsage,ExternalRef"
        Sql = Sql & " FROM PrintingFormat "
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal()

        FindPrintingFormat = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)

        If FindPrintingFormat Then
            ' Any count other than exactly one row is not found, and PrintingFormat is left
            ' unchanged.
            If NbrEnr <> 1 Then
                ' Info carries company and code separated by a space, for example "C1 F1" for
                ' company "C1" and format "F1".
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindPrintingFormat,
                GBasic.GDeclaration.EErrorLevel.EInfo, "GMPrinting", "FindPrintingFormat", CompanyCode.Value & " " & Code.Value, "",
            0, "")
                FindPrintingFormat = False
            Else
                InitPrintingFormat(AnSQLResult, PrintingFormat)
            End If
        End If

        If Not AnSQLResult Is Nothing Then
            AnSQLResult.Close()
        End If

    End Function

    ''' <summary>
    ''' Returns every format that shares ExternalRef. Nothing means the query failed; an empty
    ''' collection means no format matched. No error is recorded in either case.
    ''' </summary>
    Public Function FindPrintingFormatByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GPrintingFormat)
        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer
        Dim PrintingFormatList As GGenericCollection(Of GPrintingFormat) = Nothing

        Sql = " SELECT CompanyCode,Code,Label,XDim,YDim,InsertDate,UpdateDate,PrinterType_Code,"
        Sql = Sql & "Support_CompanyCode,Support_Code,OPOSUsage,ExternalRef"
        Sql = Sql & " FROM PrintingFormat "
        ' ExternalRef alone filters the rows. There is no company condition, so formats of
        ' different companies that share the reference all come back in one collection.
        Sql = Sql & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()

        If GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr) Then
            ' The collection is created only after a successful query. That is what lets the
            ' caller tell a failed query (Nothing) from a query with no match (an empty
            ' collection).
            PrintingFormatList = New GGenericCollection(Of GPrintingFormat)
            Dim PF As GPrintingFormat
            ' The loop reads from the first row up to EOF. No ORDER BY is given, so the list
            ' follows whatever order the database returns.
            While AnSQLResult.EOF = False
                PF = New GPrintingFormat()
                InitPrintingFormat(AnSQLResult, PF)
                PrintingFormatList.Add(PF)
                AnSQLResult.MoveNext()
            End While
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

        Return PrintingFormatList

    End Function


    ''' <summary>
    ''' Example: price group "PG1" has no OPOS mapping for the ticket, and the reserved price group
    ''' has two. The first lookup returns an empty collection, the second fills PrintingFormats with
    ''' two formats, and the method returns True. If the first lookup's query fails, the method
    ''' returns False at once and the reserved group is never tried.
    ''' </summary>
    Public Function FindPrintingFormatForOPOS(ByVal PGCompanyCode As GBString,
                                              ByVal PGCode As GBString,
                                              ByVal Ticket As GTicket,
                                              ByVal SaleOrCancel As GDeclaration.EPFType,
                                              ByRef PrintingFormats As GGenericCollection(Of GPrintingFormat)) As Boolean

        ' Formats are first looked up for the given price group. The reserved global price group
        ' is tried only when that lookup returns no rows, so a mapping for the specific group
        ' always wins over the global one.
        FindPrintingFormatForOPOS = GetAllPrintingFormatForOpos(PGCompanyCode, PGCode, Ticket, SaleOrCancel, PrintingFormats)
        If FindPrintingFormatForOPOS Then
            ' Count is read on the collection the successful lookup just assigned, never on the
            ' one the caller passed in. If the reserved-group query then fails, PrintingFormats
            ' still holds the empty list from the first lookup.
            If PrintingFormats.Count = 0 Then
                'no OPOS format found for this PG
                'try with global price group
                FindPrintingFormatForOPOS = GetAllPrintingFormatForOpos(PGCompanyCode,
                                                                        GGlobal.GDI.ReservedPriceGroup,
                                                                        Ticket, SaleOrCancel, PrintingFormats)
            End If
            ' The result is True only when at least one format was found. A successful query with
            ' zero rows still reports False, and PrintingFormats then holds the empty collection
            ' from the last lookup.
            FindPrintingFormatForOPOS = PrintingFormats.Count > 0
        End If

    End Function


    ''' <summary>
    ''' Counts printing formats per OPOSUsage in one grouped query. Rows for usages other than the
    ''' three tested below are read but ignored.
    ''' </summary>
    Public Function CountOPOSFormat(ByRef OPOSBarCodeNumber As Integer, ByRef OPOSKeyCardNumber As Integer, ByRef OPOSPaperNumber As Integer) As Boolean
        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer

        ' These counts start at zero, so a usage with no formats reports zero rather than the
        ' value the caller passed in.
        OPOSKeyCardNumber = 0
        OPOSBarCodeNumber = 0
        OPOSPaperNumber = 0
        ' count(OPOSUsage) yields one row per distinct usage value. Example: three formats with
        ' EPaper and one with EBarCode give two rows, so OPOSPaperNumber becomes 3,
        ' OPOSBarCodeNumber 1, and OPOSKeyCardNumber stays 0. Formats whose OPOSUsage is NULL form
        ' a group whose count is 0.
        Sql = " SELECT count(OPOSUsage) AS Num,OPOSUsage  FROM PrintingFormat "
        Sql = Sql & " GROUP BY OPOSUsage"

        CountOPOSFormat = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)
        ' When the query fails, the three counters keep the zeros set above and the method returns
        ' False.
        If CountOPOSFormat Then
            While Not AnSQLResult.EOF
                If AnSQLResult.rdoColumns("OPOSUsage").Value = GDeclaration.EOPOSUsage.EBarCode Then
                    OPOSBarCodeNumber = AnSQLResult.rdoColumns("Num").Value
                End If
                If AnSQLResult.rdoColumns("OPOSUsage").Value = GDeclaration.EOPOSUsage.EKeycard Then
                    OPOSKeyCardNumber = AnSQLResult.rdoColumns("Num").Value
                End If
                If AnSQLResult.rdoColumns("OPOSUsage").Value = GDeclaration.EOPOSUsage.EPaper Then
                    OPOSPaperNumber = AnSQLResult.rdoColumns("Num").Value
                End If
                ' MoveNext after the three tests walks every group row until EOF. When the table
                ' is empty the loop body never runs, because EOF is already True, and all three
                ' counters stay 0.
                AnSQLResult.MoveNext()
            End While
        End If
        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If


    End Function

    ''' <summary>
    ''' Returns the OPOS formats tied to one price group, ticket, minimum unit and sale/cancel type
    ''' through PriceGroupTicketPrintFormat. PFList is replaced by a new collection only when the
    ''' query succeeds. On failure it is left as passed in and an info-level error is recorded.
    ''' </summary>
    Private Function GetAllPrintingFormatForOpos(ByVal PGCompanyCode As GBString,
                                                 ByVal PGCode As GBString,
                                                 ByVal Ticket As GTicket,
                                                 ByVal SaleOrCancel As GDeclaration.EPFType,
                                                 ByRef PFList As GGenericCollection(Of GPrintingFormat)) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer
        Dim TicketCode As New GBString

        ' The P. prefix ties every selected column to PrintingFormat in this two-table query. Only
        ' PrintingFormat columns are selected, so each row carries the twelve names
        ' InitPrintingFormat reads.
        Sql = " SELECT P.CompanyCode,P.Code,P.Label,P.XDim,P.YDim,P.InsertDate,P.UpdateDate,P.PrinterType_Code,"
        Sql = Sql & "P.Support_CompanyCode,P.Support_Code,P.OPOSUsage,P.ExternalRef"
        ' The two tables are joined in the WHERE clause through the PrintingFormat_CompanyCode and
        ' PrintingFormat_Code conditions below. Without those two conditions, each matching link
        ' row would pair with every format in the table.
        Sql = Sql & " FROM PrintingFormat P,PriceGroupTicketPrintFormat T"
        Sql = Sql & " WHERE T.PriceGroup_CompanyCode" & PGCompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND T.PriceGroup_Code" & PGCode.VBtoSQLEgal()
        ' The ticket is matched on company, code and MinUnit together. The same ticket code with
        ' another MinUnit therefore needs its own row in PriceGroupTicketPrintFormat.
        Sql = Sql & " AND T.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND T.Ticket_Code" & Ticket.Code.VBtoSQLEgal()
        Sql = Sql & " AND T.Ticket_MinUnit=" & Ticket.MinUnit
        Sql = Sql & " AND T.PrintingFormat_CompanyCode=P.CompanyCode "
        Sql = Sql & " AND T.PrintingFormat_Code=P.Code "
        ' PFType separates sale mappings from cancel mappings, so one ticket in one price group
        ' can print through different formats for each.
        Sql = Sql & " AND T.PFType=" & SaleOrCancel
        ' Formats whose OPOSUsage is ENone are excluded. A format linked to the ticket but not
        ' flagged for OPOS never reaches the caller.
        Sql = Sql & " AND P.OPosUsage<>" & GDeclaration.EOPOSUsage.ENone

        Dim Ok As Boolean = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)

        If Ok Then
            ' On success a new collection replaces PFList even when the loop adds nothing. That is
            ' how FindPrintingFormatForOPOS sees a Count of 0 and falls back to the reserved price
            ' group.
            PFList = New GGenericCollection(Of GPrintingFormat)
            While AnSQLResult.EOF = False
                Dim PF As GPrintingFormat = New GPrintingFormat
                InitPrintingFormat(AnSQLResult, PF)
                PFList.Add(PF)
                AnSQLResult.MoveNext()
            End While
        Else
            ' The error names the public method FindPrintingFormatForOPOS rather than this helper.
            ' Info holds only the ticket's company and code, so it does not show which price group
            ' was being tried.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindPrintingFormat,
                GBasic.GDeclaration.EErrorLevel.EInfo, "GMprinting", "FindPrintingFormatForOPOS", Ticket.CompanyCode.Value & " " & Ticket.Code.Value, "",
               0, "")
        End If

        If Not AnSQLResult Is Nothing Then
            AnSQLResult.Close()
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Looks up one support by company and code. On True, Support holds all thirteen columns of the
    ''' matching row as InitSupport reads them.
    ''' </summary>
    Public Function FindSupport(ByVal CompanyCode As GBString,
    ByVal Code As GBString,
    ByRef Support As GSupport) As Boolean

        Dim Sql As String
        Dim NbrEnr As Integer
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim Ok As Boolean

        Ok = True

        Sql = "SELECT * FROM Support"
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal()
        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)
        If Ok Then
            ' Any count other than exactly one row is not found, and Support is left unchanged.
            If NbrEnr <> 1 Then
                ' Info joins company and code with a space, for example "C1 S1".
                GGlobal.GDI.Error.Init(
                        GGlobal.MMessage, MyDomain, Error_Renamed.EFindSupport, GBasic.GDeclaration.EErrorLevel.EInfo,
                        "GMPrinting", "FindSupport", CompanyCode.Value & " " & Code.Value, "", 0, "")
                Ok = False
            Else
                InitSupport(AnSQLResult, Support)
            End If
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

        FindSupport = Ok

    End Function

    ''' <summary>
    ''' Nothing means the query failed; an empty collection means no support matched ExternalRef.
    ''' </summary>
    Public Function FindSupportByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GSupport)
        Dim Sql As String
        Dim NbrEnr As Integer
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim SupportList As GGenericCollection(Of GSupport) = Nothing

        Sql = "SELECT * FROM Support"
        ' No company condition is applied, so supports of every company that carry this
        ' ExternalRef are returned together.
        Sql = Sql & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()
        If GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr) Then
            SupportList = New GGenericCollection(Of GSupport)
            Dim sup As GSupport
            While Not AnSQLResult.EOF
                sup = New GSupport()
                InitSupport(AnSQLResult, sup)
                SupportList.Add(sup)
                AnSQLResult.MoveNext()
            End While
        End If
        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If
        Return SupportList
    End Function

    ''' <summary>
    ''' Opens the cursor over the format's text fields and returns the first one. Later rows come
    ''' from FindNextTextField on the same instance. Returns False with the cursor closed when the
    ''' format has no text fields.
    ''' </summary>
    Public Function FindFirstTextField(ByVal PrintingFormat As GPrintingFormat,
    ByRef TextField As GTextField) As Boolean

        Dim Sql As String
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        FindFirstTextField = True

        ' A set left open by an unfinished walk, for example after the caller stopped at the
        ' second of five fields, is closed before the field is reused for the new query.
        If TextField_Result IsNot Nothing Then
            TextField_Result.Close()
            TextField_Result = Nothing
        End If

        Sql = "SELECT * FROM TextField"
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
        ' Ordering by XPos, then by ascending YPos, fixes the order in which the FindNext* calls
        ' hand fields back.
        Sql = Sql & " ORDER BY XPos,YPos "

        ' The result set goes straight into TextField_Result rather than a local variable, because
        ' it must stay open for the FindNextTextField calls that follow.
        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, TextField_Result, NbrEnr)
        ' Only a successful query with zero rows lands here. The set is closed and cleared, so the
        ' next FindFirstTextField finds nothing to close. VB's And evaluates both sides, which
        ' makes no difference here since both are plain values.
        If NbrEnr = 0 And Ok Then
            TextField_Result.Close()
            TextField_Result = Nothing
            Ok = False
        End If

        If Ok Then
            ' TextField receives the first row in XPos, then YPos order. When the method returns
            ' False, TextField is left as the caller passed it.
            InitTextField(TextField_Result, TextField)
        End If

        ' Only Class, Method and Info are set on this path; Error.Init is not called. Info is
        ' built from the TextField the caller passed in, because that object was not filled here.
        If Not Ok Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstTextField"
            GGlobal.GDI.Error.Info = TextField.CompanyCode.Value & " " & TextField.InternalRef
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Returns the format's first barcode field in XPos, then YPos order. The rest of the set stays
    ''' open in BarCodeField_Result for FindNextBarCodeField.
    ''' </summary>
    Public Function FindFirstBarCodeField(ByVal PrintingFormat As GPrintingFormat,
    ByRef BarCodeField As GBarCodeField) As Boolean

        Dim Sql As String
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        FindFirstBarCodeField = True

        ' These thirteen columns are exactly the ones InitBarCodeField reads, in the same order as
        ' AddNewBarCodeField's column list.
        Sql = "SELECT CompanyCode,InternalRef,Label,XPos,YPos,XDim,YDim,"
        Sql = Sql & "Info,InfoCode,Style,WritingDirection,Format,PrintingFormat_Code"
        Sql = Sql & " FROM BarCodeField"
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
        Sql = Sql & " ORDER BY XPos,YPos "

        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, BarCodeField_Result, NbrEnr)
        ' Here the row count alone decides. Zero rows makes even a successful query return False,
        ' and the closed set stays referenced by BarCodeField_Result.
        If NbrEnr = 0 Then
            If Not BarCodeField_Result Is Nothing Then BarCodeField_Result.Close()
            Ok = False
        End If

        If Ok Then
            InitBarCodeField(BarCodeField_Result, BarCodeField)
        End If

        If Not Ok Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstBarCodeField"
            GGlobal.GDI.Error.Info = BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Returns the format's first picture field in XPos, then YPos order, and leaves the set open
    ''' in PictureField_Result for FindNextPictureField.
    ''' </summary>
    Public Function FindFirstPictureField(ByVal PrintingFormat As GPrintingFormat,
    ByRef PictureField As GPictureField) As Boolean

        Dim Sql As String
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        FindFirstPictureField = True

        ' These eighteen columns are exactly the ones InitPictureField reads by name, including
        ' the three PictureLoaded_* columns and the two MoreInfo_* columns.
        Sql = "SELECT CompanyCode, InternalRef, Label, XPos, YPos, ZoomX, ZoomY,"
        Sql = Sql & "Path,InfoCode,Style,Rotation,Format,PrintingFormat_Code,"
        Sql = Sql & "PictureLoaded_CompanyCode, PictureLoaded_PrinterTypeCode,"
        Sql = Sql & "PictureLoaded_Code, MoreInfo_CompanyCode, MoreInfo_Code"
        Sql = Sql & " FROM PictureField"
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
        Sql = Sql & " ORDER BY XPos,YPos "

        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, PictureField_Result, NbrEnr)
        ' As in FindFirstBarCodeField, zero rows means False and the closed set stays referenced
        ' by the field.
        If NbrEnr = 0 Then
            If Not PictureField_Result Is Nothing Then PictureField_Result.Close()
            Ok = False
        End If

        If Ok Then
            InitPictureField(PictureField_Result, PictureField)
        End If

        If Not Ok Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstPictureField"
            GGlobal.GDI.Error.Info = PictureField.CompanyCode.Value & " " & PictureField.InternalRef
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Walks the backgrounds linked to one format through PrintingFormatBackground, limited to the
    ''' format's printer type. FindNextBackground returns the remaining rows from the same set.
    ''' </summary>
    Public Function FindFirstBackground(ByVal PrintingFormat As GPrintingFormat,
                                        ByRef Background As GBackground) As Boolean
        Dim Sql As String
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        FindFirstBackground = True

        ' A cursor left over from an earlier, unfinished iteration is closed first, so restarting
        ' does not leave the old result set open.
        If Background_Result IsNot Nothing Then
            Background_Result.Close()
            Background_Result = Nothing
        End If

        ' The six B.-prefixed columns feed InitBackground, which reads the same names as it does
        ' for FindBackground.
        Sql = "SELECT B.CompanyCode,B.PrinterType_Code,B.Code,B.Label,"
        Sql = Sql & "B.InsertDate,B.UpdateDate"

        ' The join keeps only backgrounds whose PrinterType_Code equals the format's printer type.
        ' A background linked to the format for another printer type is not returned.
        Sql = Sql & " FROM Background B,PrintingFormatBackground P"
        Sql = Sql & " WHERE (P.CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        ' Link and Background rows are matched on company and code only. Example: a format of
        ' printer type 2 linked to background "B1", which exists for types 2 and 3, matches both
        ' Background rows, and the printer-type condition then keeps only the type 2 row.
        Sql = Sql & " AND B.CompanyCode=P.Background_CompanyCode And B.Code=P.Background_Code"
        Sql = Sql & " AND B.PrinterType_Code=" & PrintingFormat.PrinterType_Code
        Sql = Sql & " AND P.PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal() & ")"

        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, Background_Result, NbrEnr)
        If NbrEnr = 0 Then
            If Background_Result IsNot Nothing Then
                Background_Result.Close()
                Background_Result = Nothing
            End If
            Ok = False
        End If

        If Ok Then
            InitBackground(Background_Result, Background)
        End If

        ' Unlike the other FindFirst* methods, this failure path sets no Info.
        If Not Ok Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstBackground"
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Opens the cursor over all supports of one company and returns the first one. Later rows come
    ''' from FindNextSupport. Returns False with the cursor cleared when the company has none.
    ''' </summary>
    Public Function FindFirstSupport(ByVal CompanyCode As GBString,
                                     ByRef Support As GSupport) As Boolean
        Dim Sql As String
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        FindFirstSupport = True

        If Support_Result IsNot Nothing Then
            Support_Result.Close()
            Support_Result = Nothing
        End If

        ' No ORDER BY is given, so supports come back in the database's order.
        Sql = "SELECT * FROM Support"
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()

        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, Support_Result, NbrEnr)
        If NbrEnr = 0 Then
            If Support_Result IsNot Nothing Then
                Support_Result.Close()
                Support_Result = Nothing
            End If
            Ok = False
        End If

        If Ok Then
            InitSupport(Support_Result, Support)
        End If

        If Not Ok Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "FindFirstSupport"
            ' Info uses Support.Code as the caller passed it, since Support was not filled on this
            ' path.
            GGlobal.GDI.Error.Info = CompanyCode.Value & " " & Support.Code.Value
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Advances the cursor opened by FindFirstTextField. At the end of the rows it closes the
    ''' cursor and returns False, and TextField keeps the values of the previous row.
    ''' </summary>
    Public Function FindNextTextField(ByVal PrintingFormat As GPrintingFormat,
                                      ByRef TextField As GTextField) As Boolean

        Dim Ok As Boolean

        FindNextTextField = True

        Ok = True
        ' MoveNext comes before the EOF test. Example with three text fields: FindFirstTextField
        ' returns row 1, two FindNextTextField calls return rows 2 and 3, and the third call moves
        ' past row 3, sees EOF, closes the set and returns False.
        TextField_Result.MoveNext()
        If TextField_Result.EOF Then
            Ok = False
            TextField_Result.Close()
            TextField_Result = Nothing
        End If
        If Ok Then
            InitTextField(TextField_Result, TextField)
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Advances the set opened by FindFirstBarCodeField. Once this returns False, the field still
    ''' holds the closed set, so a new walk must start with FindFirstBarCodeField rather than
    ''' another call here.
    ''' </summary>
    Public Function FindNextBarCodeField(ByVal PrintingFormat As GPrintingFormat,
    ByRef BarCodeField As GBarCodeField) As Boolean

        Dim Ok As Boolean

        FindNextBarCodeField = True

        Ok = True
        ' Because the move comes first, the first call after FindFirstBarCodeField returns the
        ' second row, and a format with one barcode field makes the first call return False.
        BarCodeField_Result.MoveNext()
        If BarCodeField_Result.EOF Then
            BarCodeField_Result.Close()
            Ok = False
        End If

        If Ok Then
            InitBarCodeField(BarCodeField_Result, BarCodeField)
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Advances PictureField_Result by one row and fills PictureField from it. At EOF the set is
    ''' closed and False is returned, and PictureField keeps the previous row's values. A new walk
    ''' must start again with FindFirstPictureField.
    ''' </summary>
    Public Function FindNextPictureField(ByVal PrintingFormat As GPrintingFormat,
    ByRef PictureField As GPictureField) As Boolean

        Dim Ok As Boolean

        FindNextPictureField = True

        Ok = True
        PictureField_Result.MoveNext()
        If PictureField_Result.EOF Then
            PictureField_Result.Close()
            Ok = False
        End If

        If Ok Then
            InitPictureField(PictureField_Result, PictureField)
        End If

        Return Ok

    End Function


    ''' <summary>
    ''' Returns False without recording an error when FindFirstBackground was never called or the
    ''' iteration has already ended. The field is set to Nothing once the rows are exhausted.
    ''' </summary>
    Public Function FindNextBackground(ByVal PrintingFormat As GPrintingFormat,
                                       ByRef Background As GBackground) As Boolean
        Dim Ok As Boolean

        FindNextBackground = True

        Ok = True
        If Background_Result Is Nothing Then
            Ok = False
        Else
            ' The cursor moves only when it is not already at EOF, so a call on an empty or
            ' finished set never steps past the end.
            If Background_Result.EOF = False Then
                Background_Result.MoveNext()
            End If
            If Background_Result.EOF Then
                Ok = False
                Background_Result.Close()
                Background_Result = Nothing
            End If

            If Ok Then
                InitBackground(Background_Result, Background)
            End If
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Continues the walk started by FindFirstSupport. It returns False when Support_Result is
    ''' Nothing, so a call with no walk open, or after the end, ends like an exhausted set.
    ''' </summary>
    Public Function FindNextSupport(ByRef Support As GSupport) As Boolean
        Dim Ok As Boolean

        FindNextSupport = True

        Ok = True
        If Support_Result Is Nothing Then
            Ok = False
        Else
            ' Same guard as FindNextBackground: no move at EOF, then the cursor is closed and
            ' cleared.
            If Support_Result.EOF = False Then
                Support_Result.MoveNext()
            End If
            If Support_Result.EOF Then
                Ok = False
                Support_Result.Close()
                Support_Result = Nothing
            End If

            If Ok Then
                InitSupport(Support_Result, Support)
            End If
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Friend and Shared so other classes can fill a GSupport from their own result set. Result
    ''' must sit on a row that contains every column read here, which is why the Support queries
    ''' select every column.
    ''' </summary>
    Friend Shared Sub InitSupport(Result As GMDBResultSet, ByRef Support As GSupport)

        ' Every value goes through SQLToVB on Support's existing member objects, so those members
        ' must already exist before this call. The method only fills them and does not create
        ' them.
        Support.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Support.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Support.Label.SQLToVB(Result.rdoColumns("Label").Value)
        ' Duplicate is converted with GGlobal.MDB.BaseType, the same argument AddNewSupport and
        ' UpdateSupport pass when writing it, so reading and writing use matching conversions.
        Support.Duplicate.SQLToVB(Result.rdoColumns("Duplicate").Value, GGlobal.MDB.BaseType)
        Support.Logo.SQLToVB(Result.rdoColumns("Logo").Value)
        Support.Ticket_CompanyCode.SQLToVB(Result.rdoColumns("Ticket_CompanyCode").Value)
        Support.Ticket_Code.SQLToVB(Result.rdoColumns("Ticket_Code").Value)
        Support.Ticket_MinUnit.SQLToVB(Result.rdoColumns("Ticket_MinUnit").Value)
        Support.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").Value)
        Support.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").Value)
        Support.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)
        Support.SupportType_CompanyCode.SQLToVB(Result.rdoColumns("SupportType_CompanyCode").Value)
        Support.SupportType_Code.SQLToVB(Result.rdoColumns("SupportType_Code").Value)
    End Sub

    ''' <summary>
    ''' Result must contain every column read here; FindFirstTextField selects every column of
    ''' TextField to provide them.
    ''' </summary>
    Private Sub InitTextField(Result As GMDBResultSet, ByRef TextField As GTextField)

        TextField.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        ' InternalRef takes the raw column value. It is the numeric half of the key that
        ' DeleteTextField and UpdateTextField place after "=" in their WHERE clauses.
        TextField.InternalRef = Result.rdoColumns("InternalRef").Value
        TextField.Label.SQLToVB(Result.rdoColumns("Label").Value)
        TextField.XPos = Result.rdoColumns("XPos").Value
        TextField.YPos = Result.rdoColumns("YPos").Value
        TextField.XDim = Result.rdoColumns("XDim").Value
        TextField.YDim = Result.rdoColumns("YDim").Value
        TextField.FrameHeight = Result.rdoColumns("FrameHeight").Value
        TextField.FrameWidth = Result.rdoColumns("FrameWidth").Value
        TextField.Alignment = Result.rdoColumns("Alignment").Value
        TextField.LineAlignment = Result.rdoColumns("LineAlignment").Value
        TextField.Info.SQLToVB(Result.rdoColumns("Info").Value)
        TextField.InfoType = Result.rdoColumns("InfoType").Value
        TextField.TicketInfoType = Result.rdoColumns("TicketInfoType").Value
        TextField.InfoCode = Result.rdoColumns("InfoCode").Value
        TextField.FirstChar = Result.rdoColumns("FirstChar").Value
        TextField.NumberOfChar = Result.rdoColumns("NumberOfChar").Value
        TextField.DisplayFormat = Result.rdoColumns("DisplayFormat").Value
        TextField.BackColor = Result.rdoColumns("BackColor").Value
        TextField.TextColor = Result.rdoColumns("TextColor").Value
        TextField.WritingDirection = Result.rdoColumns("WritingDirection").Value
        TextField.Style = Result.rdoColumns("Style").Value
        TextField.Font.SQLToVB(Result.rdoColumns("Font").Value)
        TextField.ULCase = Result.rdoColumns("ULCase").Value
        TextField.AutoIncr = Result.rdoColumns("AutoIncr").Value
        ' Editable is read with GGlobal.MDB.BaseType, matching the conversion AddNewTextField and
        ' UpdateTextField use when they write it.
        TextField.Editable.SQLToVB(Result.rdoColumns("Editable").Value, GGlobal.MDB.BaseType)
        TextField.PrintingFormat_Code.SQLToVB(Result.rdoColumns("PrintingFormat_Code").Value)
        TextField.MoreInfo_CompanyCode.SQLToVB(Result.rdoColumns("MoreInfo_CompanyCode").Value)
        TextField.MoreInfo_Code.SQLToVB(Result.rdoColumns("MoreInfo_Code").Value)
        TextField.Advert_CompanyCode.SQLToVB(Result.rdoColumns("Advert_CompanyCode").Value)
        TextField.Advert_Code.SQLToVB(Result.rdoColumns("Advert_Code").Value)
        TextField.Ticket_CompanyCode.SQLToVB(Result.rdoColumns("Ticket_CompanyCode").Value)
        TextField.Ticket_Code.SQLToVB(Result.rdoColumns("Ticket_Code").Value)
        TextField.Ticket_MinUnit.SQLToVB(Result.rdoColumns("Ticket_MinUnit").Value)

    End Sub

    ''' <summary>
    ''' The column list in FindFirstBarCodeField must include every column read here.
    ''' </summary>
    Private Sub InitBarCodeField(Result As GMDBResultSet, ByRef BarCodeField As GBarCodeField)

        BarCodeField.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        BarCodeField.InternalRef = Result.rdoColumns("InternalRef").Value
        BarCodeField.Label.SQLToVB(Result.rdoColumns("Label").Value)
        BarCodeField.XPos = Result.rdoColumns("XPos").Value
        BarCodeField.YPos = Result.rdoColumns("YPos").Value
        BarCodeField.XDim = Result.rdoColumns("XDim").Value
        BarCodeField.YDim = Result.rdoColumns("YDim").Value
        BarCodeField.Info.SQLToVB(Result.rdoColumns("Info").Value)
        ' On barcode and picture fields, InfoCode goes through SQLToVB and VBtoSQL. On text
        ' fields, InfoCode is a plain value that the writes send through CInt.
        BarCodeField.InfoCode.SQLToVB(Result.rdoColumns("InfoCode").Value)
        BarCodeField.Style = Result.rdoColumns("Style").Value
        BarCodeField.WritingDirection = Result.rdoColumns("WritingDirection").Value
        BarCodeField.Format = Result.rdoColumns("Format").Value
        BarCodeField.PrintingFormat_Code.SQLToVB(Result.rdoColumns("PrintingFormat_Code").Value)

    End Sub

    ''' <summary>
    ''' The column list in FindFirstPictureField must include every column read here.
    ''' </summary>
    Private Sub InitPictureField(Result As GMDBResultSet, ByRef PictureField As GPictureField)

        PictureField.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        PictureField.InternalRef = Result.rdoColumns("InternalRef").Value
        PictureField.Label.SQLToVB(Result.rdoColumns("Label").Value)
        PictureField.XPos = Result.rdoColumns("XPos").Value
        PictureField.YPos = Result.rdoColumns("YPos").Value
        PictureField.ZoomX = Result.rdoColumns("ZoomX").Value
        PictureField.ZoomY = Result.rdoColumns("ZoomY").Value
        PictureField.Path.SQLToVB(Result.rdoColumns("Path").Value)
        PictureField.InfoCode.SQLToVB(Result.rdoColumns("InfoCode").Value)
        PictureField.Style = Result.rdoColumns("Style").Value
        PictureField.Rotation = Result.rdoColumns("Rotation").Value
        ' The Format column is stored in the Format_Renamed member. AddNewPictureField and
        ' UpdatePictureField write that member back to the Format column.
        PictureField.Format_Renamed = Result.rdoColumns("Format").Value
        PictureField.PrintingFormat_Code.SQLToVB(Result.rdoColumns("PrintingFormat_Code").Value)
        PictureField.PictureLoaded_Code.SQLToVB(Result.rdoColumns("PictureLoaded_Code").Value)
        PictureField.PictureLoaded_CompanyCode.SQLToVB(Result.rdoColumns("PictureLoaded_CompanyCode").Value)
        PictureField.PictureLoaded_PrinterTypeCode.SQLToVB(Result.rdoColumns("PictureLoaded_PrinterTypeCode").Value)
        PictureField.MoreInfo_Code.SQLToVB(Result.rdoColumns("MoreInfo_Code").Value)
        PictureField.MoreInfo_CompanyCode.SQLToVB(Result.rdoColumns("MoreInfo_CompanyCode").Value)

    End Sub

    ''' <summary>
    ''' Used by FindBackground and by both background walks. The SELECT in each of them supplies the
    ''' six column names read here.
    ''' </summary>
    Private Sub InitBackground(Result As GMDBResultSet, ByRef Background As GBackground)

        Background.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        ' PrinterType_Code is assigned without conversion. It is the numeric part of the key that
        ' the write methods concatenate after "=" without quoting.
        Background.PrinterType_Code = Result.rdoColumns("PrinterType_Code").Value
        Background.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Background.Label.SQLToVB(Result.rdoColumns("Label").Value)
        Background.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").Value)
        Background.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").Value)

    End Sub

    ''' <summary>
    ''' Fills PictureLoaded from the row FindPictureLoaded selected. The six names read here match
    ''' that query's column list.
    ''' </summary>
    Private Sub InitPictureLoaded(Result As GMDBResultSet, ByRef PictureLoaded As GPictureLoaded)

        PictureLoaded.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        PictureLoaded.PrinterType_Code = Result.rdoColumns("PrinterType_Code").Value
        PictureLoaded.Code.SQLToVB(Result.rdoColumns("Code").Value)
        PictureLoaded.Label.SQLToVB(Result.rdoColumns("Label").Value)
        PictureLoaded.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").Value)
        PictureLoaded.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").Value)

    End Sub

    ''' <summary>
    ''' The four columns read here are the four selected by FindAdvert and FindAdvertByExternalRef,
    ''' and the four written by AddNewAdvert.
    ''' </summary>
    Private Sub InitAdvert(Result As GMDBResultSet, ByRef Advert As GAdvert)

        Advert.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Advert.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Advert.Label.SQLToVB(Result.rdoColumns("Label").Value)
        Advert.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)

    End Sub

    ''' <summary>
    ''' Inserts one text field under the InternalRef the caller supplies; no new reference is
    ''' generated here, unlike AddNewAdvertPeriod. That InternalRef is what DeleteTextField and
    ''' UpdateTextField later match on.
    ''' </summary>
    Public Function AddNewTextField(ByVal TextField As GTextField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewTextField = True

        ' The 34 values below follow this column list position by position. TicketInfoType comes
        ' right after Editable in both lists, and any column added here needs its value at the
        ' same position.
        Sql = "INSERT INTO TextField (CompanyCode,InternalRef,Label,XPos"
        Sql = Sql & ",YPos,XDim,YDim,FrameWidth,FrameHeight,Alignment,LineAlignment,Info,InfoType,InfoCode,FirstChar"
        Sql = Sql & ",NumberOfChar,DisplayFormat,BackColor,TextColor"
        Sql = Sql & ",WritingDirection,Style,Font,ULCase,PrintingFormat_Code,AutoIncr,Editable,TicketInfoType, MoreInfo_CompanyCode,MoreInfo_Code,Advert_CompanyCode,Advert_Code"
        Sql = Sql & ",Ticket_CompanyCode,Ticket_Code,Ticket_MinUnit)"
        Sql = Sql & " VALUES (" & TextField.CompanyCode.VBtoSQL()
        ' InternalRef is concatenated as a plain number, the same form DeleteTextField and
        ' UpdateTextField use in their WHERE clauses.
        Sql = Sql & "," & TextField.InternalRef
        Sql = Sql & "," & TextField.Label.VBtoSQL()
        ' Coordinates and sizes are written through GBDouble to get their SQL form. InitTextField
        ' reads them back as plain values.
        Sql = Sql & "," & New GBDouble(TextField.XPos).VBtoSQL()
        Sql = Sql & "," & New GBDouble(TextField.YPos).VBtoSQL()
        Sql = Sql & "," & New GBDouble(TextField.XDim).VBtoSQL()
        Sql = Sql & "," & New GBDouble(TextField.YDim).VBtoSQL()
        Sql = Sql & "," & New GBDouble(TextField.FrameWidth).VBtoSQL()
        Sql = Sql & "," & New GBDouble(TextField.FrameHeight).VBtoSQL()
        ' Alignment, LineAlignment and InfoCode are written as Integer values, and InitTextField
        ' assigns the stored integers back.
        Sql = Sql & "," & CInt(TextField.Alignment).ToString()
        Sql = Sql & "," & CInt(TextField.LineAlignment).ToString()
        Sql = Sql & "," & TextField.Info.VBtoSQL()
        Sql = Sql & "," & TextField.InfoType
        Sql = Sql & "," & CInt(TextField.InfoCode).ToString()

        Sql = Sql & "," & TextField.FirstChar
        Sql = Sql & "," & TextField.NumberOfChar
        Sql = Sql & "," & TextField.DisplayFormat
        Sql = Sql & "," & TextField.BackColor
        Sql = Sql & "," & TextField.TextColor
        Sql = Sql & "," & TextField.WritingDirection
        Sql = Sql & "," & TextField.Style
        Sql = Sql & "," & TextField.Font.VBtoSQL()
        Sql = Sql & "," & TextField.ULCase
        Sql = Sql & "," & TextField.PrintingFormat_Code.VBtoSQL()
        Sql = Sql & "," & TextField.AutoIncr
        Sql = Sql & "," & TextField.Editable.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & TextField.TicketInfoType
        Sql = Sql & "," & TextField.MoreInfo_CompanyCode.VBtoSQL()
        Sql = Sql & "," & TextField.MoreInfo_Code.VBtoSQL()
        Sql = Sql & "," & TextField.Advert_CompanyCode.VBtoSQL()
        Sql = Sql & "," & TextField.Advert_Code.VBtoSQL()
        Sql = Sql & "," & TextField.Ticket_CompanyCode.VBtoSQL()
        Sql = Sql & "," & TextField.Ticket_Code.VBtoSQL()
        Sql = Sql & "," & TextField.Ticket_MinUnit.VBtoSQL()
        Sql = Sql & ")"

        ' With GCommit True this method owns the transaction; with False it runs inside the
        ' caller's. The insert is skipped when BeginTransaction fails.
        If GCommit Then
            AddNewTextField = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewTextField Then
            AddNewTextField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        ' EndTransaction is called whenever GCommit is True, even after a failed BeginTransaction,
        ' and it receives the final outcome of the method.
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewTextField)
        End If

        If Not AddNewTextField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewTextField"
            GGlobal.GDI.Error.Info = TextField.CompanyCode.Value & " " & TextField.InternalRef
        End If

    End Function

    ''' <summary>
    ''' Inserts one picture field. InternalRef is used as given and becomes the key that
    ''' DeletePictureField and UpdatePictureField look for together with CompanyCode.
    ''' </summary>
    Public Function AddNewPictureField(ByVal PictureField As GPictureField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewPictureField = True

        Sql = "INSERT INTO PictureField (CompanyCode, InternalRef, Label, XPos"
        Sql = Sql & ", YPos, ZoomX, ZoomY, Path, InfoCode, Style, Rotation, Format"
        Sql = Sql & ", PrintingFormat_Code"
        ' Here PictureLoaded_Code precedes PictureLoaded_PrinterTypeCode, while
        ' FindFirstPictureField selects them the other way round. The values below follow this
        ' INSERT order, and reads go by column name, so both orders hold.
        Sql = Sql & ", PictureLoaded_CompanyCode, PictureLoaded_Code, PictureLoaded_PrinterTypeCode"
        Sql = Sql & ", MoreInfo_CompanyCode, MoreInfo_Code)"
        Sql = Sql & " VALUES (" & PictureField.CompanyCode.VBtoSQL()
        Sql = Sql & "," & PictureField.InternalRef
        Sql = Sql & "," & PictureField.Label.VBtoSQL()
        Sql = Sql & "," & PictureField.XPos
        Sql = Sql & "," & PictureField.YPos
        Sql = Sql & "," & PictureField.ZoomX
        Sql = Sql & "," & PictureField.ZoomY
        Sql = Sql & "," & PictureField.Path.VBtoSQL()
        Sql = Sql & "," & PictureField.InfoCode.VBtoSQL()
        Sql = Sql & "," & PictureField.Style
        Sql = Sql & "," & PictureField.Rotation
        Sql = Sql & "," & PictureField.Format_Renamed
        Sql = Sql & "," & PictureField.PrintingFormat_Code.VBtoSQL()
        Sql = Sql & "," & PictureField.PictureLoaded_CompanyCode.VBtoSQL()
        Sql = Sql & "," & PictureField.PictureLoaded_Code.VBtoSQL()
        Sql = Sql & "," & PictureField.PictureLoaded_PrinterTypeCode.VBtoSQL()
        Sql = Sql & "," & PictureField.MoreInfo_CompanyCode.VBtoSQL()
        Sql = Sql & "," & PictureField.MoreInfo_Code.VBtoSQL()
        Sql = Sql & ")"

        If GCommit Then
            AddNewPictureField = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewPictureField Then
            AddNewPictureField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPictureField)
        End If

        If Not AddNewPictureField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPictureField"
            GGlobal.GDI.Error.Info = PictureField.CompanyCode.Value & " " & PictureField.InternalRef
        End If

    End Function

    Public Function AddNewBarCodeField(ByVal BarCodeField As GBarCodeField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewBarCodeField = True

        ' These thirteen columns appear in the same order that FindFirstBarCodeField selects them,
        ' so the two lists can be compared entry by entry when one changes.
        Sql = "INSERT INTO BarCodeField (CompanyCode,InternalRef,Label,XPos"
        Sql = Sql & ",YPos,XDim,YDim,Info,InfoCode,Style,WritingDirection,Format,PrintingFormat_Code)"
        Sql = Sql & " VALUES (" & BarCodeField.CompanyCode.VBtoSQL()
        Sql = Sql & "," & BarCodeField.InternalRef
        Sql = Sql & "," & BarCodeField.Label.VBtoSQL()
        Sql = Sql & "," & BarCodeField.XPos
        Sql = Sql & "," & BarCodeField.YPos
        Sql = Sql & "," & BarCodeField.XDim
        Sql = Sql & "," & BarCodeField.YDim
        Sql = Sql & "," & BarCodeField.Info.VBtoSQL()
        Sql = Sql & "," & BarCodeField.InfoCode.VBtoSQL()
        Sql = Sql & "," & BarCodeField.Style
        Sql = Sql & "," & BarCodeField.WritingDirection
        Sql = Sql & "," & BarCodeField.Format
        Sql = Sql & "," & BarCodeField.PrintingFormat_Code.VBtoSQL()
        Sql = Sql & ")"

        If GCommit Then
            AddNewBarCodeField = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewBarCodeField Then
            AddNewBarCodeField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewBarCodeField)
        End If

        If Not AddNewBarCodeField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewBarCodeField"
            GGlobal.GDI.Error.Info = BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef
        End If

    End Function

    Public Function AddNewPrintingFormat(ByVal PrintingFormat As GPrintingFormat,
                                         ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewPrintingFormat = True

        ' These twelve columns are the same twelve, in the same order, that the PrintingFormat
        ' SELECT lists read back through InitPrintingFormat.
        Sql = "INSERT INTO PrintingFormat(CompanyCode,Code,Label,XDim,YDim,InsertDate,UpdateDate,"
        Sql = Sql & "PrinterType_Code,Support_CompanyCode,Support_Code,OPOSUsage,ExternalRef) "
        Sql = Sql & " VALUES (" & PrintingFormat.CompanyCode.VBtoSQL()
        Sql = Sql & "," & PrintingFormat.Code.VBtoSQL()
        Sql = Sql & "," & PrintingFormat.Label.VBtoSQL()
        Sql = Sql & "," & PrintingFormat.XDim
        Sql = Sql & "," & PrintingFormat.YDim
        ' InsertDate and UpdateDate come from the object and are written in date form with
        ' DateVBtoSQL. UpdatePrintingFormat later stamps UpdateDate with the current time in
        ' DateTimeVBtoSQL form.
        Sql = Sql & "," & PrintingFormat.InsertDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & PrintingFormat.UpdateDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & PrintingFormat.PrinterType_Code
        Sql = Sql & "," & PrintingFormat.Support_CompanyCode.VBtoSQL()
        Sql = Sql & "," & PrintingFormat.Support_Code.VBtoSQL()
        ' OPOSUsage is written as a plain number. GetAllPrintingFormatForOpos skips formats whose
        ' stored value equals ENone, and CountOPOSFormat groups on this column.
        Sql = Sql & "," & PrintingFormat.OPOSUsage
        Sql = Sql & "," & PrintingFormat.ExternalRef.VBtoSQL()
        Sql = Sql & ")"

        If GCommit Then
            AddNewPrintingFormat = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewPrintingFormat Then
            AddNewPrintingFormat = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPrintingFormat)
        End If

        If Not AddNewPrintingFormat Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPrintingFormat"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Writes the link row only. The Background row is created by AddNewBackground, and its
    ''' existence is not checked here.
    ''' </summary>
    Public Function AddNewPrintingFormatBackground(ByVal PrintingFormat As GPrintingFormat,
                                                   ByVal Background As GBackground,
                                                   ByVal GCommit As Boolean) As Boolean
        Dim Sql As String

        AddNewPrintingFormatBackground = True

        ' Example: linking background "B1" of printer type 2 to format "F1" stores 2 in
        ' Background_Printer. CountAllBackground then counts this link only while F1's
        ' PrinterType_Code is 2.
        Sql = " INSERT INTO PrintingFormatbackground "
        Sql = Sql & " (CompanyCode, PrintingFormat_Code, "
        Sql = Sql & " Background_Printer, Background_CompanyCode, Background_Code) "
        Sql = Sql & " VALUES (" & PrintingFormat.CompanyCode.VBtoSQL()
        Sql = Sql & ", " & PrintingFormat.Code.VBtoSQL()
        ' The link stores the background's own printer type in Background_Printer.
        ' CountAllBackground compares that column with the format's printer type.
        Sql = Sql & ", " & Background.PrinterType_Code
        Sql = Sql & ", " & Background.CompanyCode.VBtoSQL()
        Sql = Sql & ", " & Background.Code.VBtoSQL()
        Sql = Sql & ")"

        If GCommit Then
            AddNewPrintingFormatBackground = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewPrintingFormatBackground Then
            AddNewPrintingFormatBackground = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPrintingFormatBackground)
        End If

        If Not AddNewPrintingFormatBackground Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPrintingFormatBackground"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value & " " &
                                     Background.Code.Value & " " & Background.PrinterType_Code

        End If

    End Function

    ''' <summary>
    ''' Deletes one text field by company and InternalRef, the same key UpdateTextField uses.
    ''' PrintingFormat_Code is not part of this key.
    ''' </summary>
    Public Function DeleteTextField(ByVal TextField As GTextField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteTextField = True

        Sql = " DELETE FROM TextField "
        Sql = Sql & " WHERE CompanyCode" & TextField.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND InternalRef=" & TextField.InternalRef

        If GCommit Then
            DeleteTextField = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteTextField Then
            DeleteTextField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteTextField)
        End If

        If Not DeleteTextField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteTextField"
            GGlobal.GDI.Error.Info = TextField.CompanyCode.Value & " " & TextField.InternalRef
        End If

    End Function

    ''' <summary>
    ''' Deletes one barcode field by company and InternalRef. This is the key UpdateBarCodeField
    ''' matches and AddNewBarCodeField writes.
    ''' </summary>
    Public Function DeleteBarCodeField(ByVal BarCodeField As GBarCodeField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteBarCodeField = True

        Sql = " DELETE FROM BarCodeField "
        Sql = Sql & " WHERE CompanyCode" & BarCodeField.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND InternalRef=" & BarCodeField.InternalRef

        If GCommit Then
            DeleteBarCodeField = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteBarCodeField Then
            DeleteBarCodeField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteBarCodeField)
        End If

        If Not DeleteBarCodeField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteBarCodeField"
            GGlobal.GDI.Error.Info = BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef
        End If

    End Function

    ''' <summary>
    ''' Deletes one picture field by company and InternalRef, the key UpdatePictureField also uses.
    ''' </summary>
    Public Function DeletePictureField(ByVal PictureField As GPictureField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeletePictureField = True

        Sql = " DELETE FROM PictureField "
        Sql = Sql & " WHERE CompanyCode" & PictureField.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND InternalRef=" & PictureField.InternalRef

        If GCommit Then
            DeletePictureField = GGlobal.MDB.BeginTransaction()
        End If

        If DeletePictureField Then
            DeletePictureField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeletePictureField)
        End If

        If Not DeletePictureField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePictureField"
            GGlobal.GDI.Error.Info = PictureField.CompanyCode.Value & " " & PictureField.InternalRef
        End If

    End Function

    ''' <summary>
    ''' Removes a format together with its text, picture and barcode fields. The child tables are
    ''' emptied before the PrintingFormat row, and each step runs only if the previous one
    ''' succeeded, so any failure leaves the format row in place. With GCommit True all four deletes
    ''' share one transaction.
    ''' </summary>
    Public Function DeletePrintingFormat(ByVal PrintingFormat As GPrintingFormat,
                                         ByVal GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim SQL1 As String
        Dim SQL2 As String
        Dim SQL3 As String

        DeletePrintingFormat = True

        ' With GCommit False no transaction is opened here. A failure in a later step then leaves
        ' the earlier child deletes executed inside the caller's transaction, and the caller's
        ' EndTransaction decides their fate.
        If GCommit Then
            DeletePrintingFormat = GGlobal.MDB.BeginTransaction()
        End If

        'TextField
        If DeletePrintingFormat Then
            ' This is the same statement DeleteAllTextField runs on its own.
            SQL1 = " DELETE FROM TextField "
            SQL1 = SQL1 & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
            SQL1 = SQL1 & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
            DeletePrintingFormat = GGlobal.MDB.ExecuteQuery(SQL1)
        End If

        'PictureField
        If DeletePrintingFormat Then
            SQL2 = " DELETE FROM PictureField "
            SQL2 = SQL2 & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
            SQL2 = SQL2 & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
            DeletePrintingFormat = GGlobal.MDB.ExecuteQuery(SQL2)
        End If

        'BarCodeField
        If DeletePrintingFormat Then
            SQL3 = " DELETE FROM BarCodeField "
            SQL3 = SQL3 & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
            SQL3 = SQL3 & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
            DeletePrintingFormat = GGlobal.MDB.ExecuteQuery(SQL3)
        End If

        'PrintingFormat
        If DeletePrintingFormat Then
            ' The PrintingFormat row goes last, after all three child tables. Rows in
            ' PrintingFormatBackground and PriceGroupTicketPrintFormat that name the format are
            ' not deleted here; DeleteAllPrintingFormatBackground removes the background links.
            Sql = " DELETE FROM PrintingFormat "
            Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
            Sql = Sql & " AND Code" & PrintingFormat.Code.VBtoSQLEgal()
            DeletePrintingFormat = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeletePrintingFormat)
        End If

        If Not DeletePrintingFormat Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePrintingFormat"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Nbr receives the row count that ExecuteQueryWithResult reports, and the rows themselves are
    ''' never read. Example: a format of printer type 2 with links whose Background_Printer values
    ''' are 2, 2 and 3 gives Nbr = 2.
    ''' </summary>
    Public Function CountAllBackground(ByVal PrintingFormat As GPrintingFormat, ByRef Nbr As Integer) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing

        ' SELECT * serves only to produce the count, and the result set is closed right after.
        Sql = " SELECT * FROM PrintingFormatBackground "
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
        ' Only links for the format's current printer type are counted, which matches the set
        ' FindFirstBackground iterates.
        Sql = Sql & " AND Background_Printer=" & PrintingFormat.PrinterType_Code

        CountAllBackground = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, Nbr)
        If Not CountAllBackground Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "CountAllBackground"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

    End Function

    ''' <summary>
    ''' Nbr equals the number of rows FindFirstTextField and FindNextTextField return together,
    ''' since both queries filter on the same company and format code.
    ''' </summary>
    Public Function CountAllTextField(ByVal PrintingFormat As GPrintingFormat, ByRef Nbr As Integer) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing

        Sql = " SELECT * FROM TextField "
        Sql = Sql & " WHERE PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
        Sql = Sql & " AND CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()

        CountAllTextField = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, Nbr)

        If Not CountAllTextField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "CountAllTextField"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

    End Function

    ''' <summary>
    ''' Nbr equals the number of barcode fields the FindFirstBarCodeField walk returns, since both
    ''' use the same two conditions.
    ''' </summary>
    Public Function CountAllBarCodeField(ByVal PrintingFormat As GPrintingFormat, ByRef Nbr As Integer) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing

        Sql = " SELECT * FROM BarCodeField "
        Sql = Sql & " WHERE PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()
        Sql = Sql & " AND CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()

        CountAllBarCodeField = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, Nbr)
        If Not CountAllBarCodeField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "CountAllBarCodeField"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

    End Function

    ''' <summary>
    ''' Removes every background link of the format, whatever the printer type. The Background rows
    ''' themselves stay.
    ''' </summary>
    Public Function DeleteAllPrintingFormatBackground(ByVal PrintingFormat As GPrintingFormat,
                                                      ByVal GCommit As Boolean) As Boolean
        Dim Sql As String
        DeleteAllPrintingFormatBackground = True

        Sql = " DELETE FROM PrintingFormatBackground"
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAllPrintingFormatBackground = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteAllPrintingFormatBackground Then
            DeleteAllPrintingFormatBackground = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAllPrintingFormatBackground)
        End If

        If Not DeleteAllPrintingFormatBackground Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllPrintingFormatBackground"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

    End Function


    ''' <summary>
    ''' This is the same statement DeletePrintingFormat runs as its first step, available here
    ''' without removing the format row.
    ''' </summary>
    Public Function DeleteAllTextField(ByVal PrintingFormat As GPrintingFormat,
                                       ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteAllTextField = True

        Sql = " DELETE FROM TextField"
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAllTextField = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteAllTextField Then
            DeleteAllTextField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAllTextField)
        End If

        If Not DeleteAllTextField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllTextField"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

    End Function

    ''' <summary>
    ''' This is the same statement DeletePrintingFormat runs as its third step; the format row and
    ''' its other fields stay.
    ''' </summary>
    Public Function DeleteAllBarCodeField(ByVal PrintingFormat As GPrintingFormat,
                                          ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteAllBarCodeField = True

        Sql = " DELETE FROM BarCodeField"
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAllBarCodeField = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteAllBarCodeField Then
            DeleteAllBarCodeField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAllBarCodeField)
        End If

        If Not DeleteAllBarCodeField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllBarCodeField"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

    End Function

    ''' <summary>
    ''' This is the same statement DeletePrintingFormat runs as its second step; the format row
    ''' stays.
    ''' </summary>
    Public Function DeleteAllPictureField(ByVal PrintingFormat As GPrintingFormat,
                                          ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteAllPictureField = True

        Sql = "DELETE FROM PictureField"
        Sql = Sql & " WHERE CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrintingFormat_Code" & PrintingFormat.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAllPictureField = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteAllPictureField Then
            DeleteAllPictureField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAllPictureField)
        End If

        If Not DeleteAllPictureField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllPictureField"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.Value & " " & PrintingFormat.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Removes the advert's periods first and then the advert, both inside one transaction when
    ''' GCommit is True.
    ''' </summary>
    Public Function DeleteAdvert(ByVal Advert As GAdvert,
                                 ByVal GCommit As Boolean) As Boolean
        Dim Sql As String

        DeleteAdvert = True

        ' This is the same period delete that DeleteAllAdvertPeriod performs on its own.
        Sql = " DELETE FROM AdvertPeriod "
        Sql = Sql & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Advert_Code" & Advert.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAdvert = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteAdvert Then
            DeleteAdvert = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        ' The Advert row goes second and only after its periods were deleted, so a failed period
        ' delete keeps the advert.
        Sql = " DELETE FROM Advert "
        Sql = Sql & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Advert.Code.VBtoSQLEgal()
        If DeleteAdvert Then
            DeleteAdvert = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAdvert)
        End If

        If Not DeleteAdvert Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAdvert"
            GGlobal.GDI.Error.Info = Advert.CompanyCode.Value & " " & Advert.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Removes every period of the advert and leaves the Advert row. Afterwards, FindAdvertMessage
    ''' finds no period for any date and returns False for this advert.
    ''' </summary>
    Public Function DeleteAllAdvertPeriod(ByVal Advert As GAdvert,
                                          ByVal GCommit As Boolean) As Boolean
        Dim Sql As String

        DeleteAllAdvertPeriod = True

        Sql = " DELETE FROM AdvertPeriod "
        Sql = Sql & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Advert_Code" & Advert.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteAllAdvertPeriod = GGlobal.MDB.BeginTransaction()
        End If
        If DeleteAllAdvertPeriod Then
            DeleteAllAdvertPeriod = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteAllAdvertPeriod)
        End If

        If Not DeleteAllAdvertPeriod Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteAllAdvertPeriod"
            GGlobal.GDI.Error.Info = Advert.CompanyCode.Value & " " & Advert.Code.Value
        End If

    End Function




    ''' <summary>
    ''' Deletes one Background row by its three-part key. Links in PrintingFormatBackground that
    ''' point to it stay. FindFirstBackground then no longer returns it, because its join needs the
    ''' Background row, while CountAllBackground still counts the link.
    ''' </summary>
    Public Function DeleteBackground(ByVal Background As GBackground, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteBackground = True


        Sql = " DELETE FROM Background "
        Sql = Sql & " WHERE (CompanyCode" & Background.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrinterType_Code = " & Background.PrinterType_Code
        Sql = Sql & " AND Code" & Background.Code.VBtoSQLEgal()
        Sql = Sql & ")"

        'Begin Transaction
        If GCommit Then
            DeleteBackground = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteBackground Then
            DeleteBackground = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        'End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteBackground)
        End If

        If Not DeleteBackground Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteBackground"
            GGlobal.GDI.Error.Info = Background.CompanyCode.Value & " " & Background.PrinterType_Code & " " &
                                                Background.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Deletes one loaded picture by the same three-part key FindPictureLoaded uses. PictureField
    ''' rows that name it in their PictureLoaded_* columns are not changed.
    ''' </summary>
    Public Function DeletePictureLoaded(ByVal PictureLoaded As GPictureLoaded, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeletePictureLoaded = True


        Sql = " DELETE FROM PictureLoaded "
        Sql = Sql & " WHERE (CompanyCode" & PictureLoaded.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrinterType_Code = " & PictureLoaded.PrinterType_Code
        Sql = Sql & " AND Code" & PictureLoaded.Code.VBtoSQLEgal()
        Sql = Sql & ")"

        'Begin Transaction
        If GCommit Then
            DeletePictureLoaded = GGlobal.MDB.BeginTransaction()
        End If

        If DeletePictureLoaded Then
            DeletePictureLoaded = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        'End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeletePictureLoaded)
        End If

        If Not DeletePictureLoaded Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePictureLoaded"
            GGlobal.GDI.Error.Info = PictureLoaded.CompanyCode.Value _
                    & " " & PictureLoaded.PrinterType_Code _
                    & " " & PictureLoaded.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Deletes one support by company and code. PrintingFormat rows that refer to it through
    ''' Support_CompanyCode and Support_Code are left as they are.
    ''' </summary>
    Public Function DeleteSupport(ByVal Support As GSupport, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteSupport = True

        Sql = " DELETE FROM Support "
        Sql = Sql & " WHERE CompanyCode" & Support.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Support.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteSupport = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteSupport Then
            DeleteSupport = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        'End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteSupport)
        End If

        If Not DeleteSupport Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteSupport"
            GGlobal.GDI.Error.Info = Support.CompanyCode.Value & " " & Support.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Deletes by the Byte code alone. Backgrounds, loaded pictures and printing formats that carry
    ''' this code in their PrinterType_Code columns are not touched.
    ''' </summary>
    Public Function DeletePrinterType(ByVal PrinterType As GPrinterType,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeletePrinterType = True

        Sql = " DELETE FROM PrinterType "
        Sql = Sql & " WHERE Code=" & PrinterType.Code

        'Begin Transaction
        If GCommit Then
            DeletePrinterType = GGlobal.MDB.BeginTransaction()
        End If

        If DeletePrinterType Then
            DeletePrinterType = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        'End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeletePrinterType)
        End If

        If Not DeletePrinterType Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePrinterType"
            GGlobal.GDI.Error.Info = PrinterType.Code
        End If

    End Function

    Public Function UpdateTextField(ByVal TextField As GTextField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        UpdateTextField = True

        ' The SET list holds 32 columns, every inserted column except the two key columns.
        ' PrintingFormat_Code is among them, so an update can move a text field to another format.
        Sql = " UPDATE TextField SET "
        Sql = Sql & " Label =" & TextField.Label.VBtoSQL()
        Sql = Sql & ", XPos =" & New GBDouble(TextField.XPos).VBtoSQL()
        Sql = Sql & ", YPos =" & New GBDouble(TextField.YPos).VBtoSQL()
        Sql = Sql & ", XDim =" & New GBDouble(TextField.XDim).VBtoSQL()
        Sql = Sql & ", YDim =" & New GBDouble(TextField.YDim).VBtoSQL()
        Sql = Sql & ", FrameWidth =" & New GBDouble(TextField.FrameWidth).VBtoSQL()
        Sql = Sql & ", FrameHeight =" & New GBDouble(TextField.FrameHeight).VBtoSQL()
        Sql = Sql & ", Alignment =" & CInt(TextField.Alignment).ToString()
        Sql = Sql & ", LineAlignment =" & CInt(TextField.LineAlignment).ToString()
        Sql = Sql & ", Info = " & TextField.Info.VBtoSQL()
        Sql = Sql & ", InfoType = " & TextField.InfoType
        Sql = Sql & ", TicketInfoType = " & TextField.TicketInfoType
        Sql = Sql & ", InfoCode = " & CInt(TextField.InfoCode).ToString()
        Sql = Sql & ", FirstChar = " & TextField.FirstChar
        Sql = Sql & ", NumberOfChar = " & TextField.NumberOfChar
        Sql = Sql & ", DisplayFormat = " & TextField.DisplayFormat
        Sql = Sql & ", BackColor = " & TextField.BackColor
        Sql = Sql & ", TextColor = " & TextField.TextColor
        Sql = Sql & ", WritingDirection = " & TextField.WritingDirection
        Sql = Sql & ", Style = " & TextField.Style
        Sql = Sql & ", Font = " & TextField.Font.VBtoSQL()
        Sql = Sql & ", ULCase = " & TextField.ULCase
        Sql = Sql & ", PrintingFormat_Code = " & TextField.PrintingFormat_Code.VBtoSQL()
        Sql = Sql & ", AutoIncr = " & TextField.AutoIncr
        Sql = Sql & ", Editable = " & TextField.Editable.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & ", MoreInfo_CompanyCode = " & TextField.MoreInfo_CompanyCode.VBtoSQL()
        Sql = Sql & ", MoreInfo_Code = " & TextField.MoreInfo_Code.VBtoSQL()
        Sql = Sql & ", Advert_CompanyCode = " & TextField.Advert_CompanyCode.VBtoSQL()
        Sql = Sql & ", Advert_Code = " & TextField.Advert_Code.VBtoSQL()
        Sql = Sql & ", Ticket_CompanyCode = " & TextField.Ticket_CompanyCode.VBtoSQL()
        Sql = Sql & ", Ticket_Code = " & TextField.Ticket_Code.VBtoSQL()
        Sql = Sql & ", Ticket_MinUnit = " & TextField.Ticket_MinUnit.VBtoSQL()

        ' CompanyCode and InternalRef are the key and are not in the SET list, so this method
        ' never changes them.
        Sql = Sql & " WHERE (CompanyCode" & TextField.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND InternalRef=" & TextField.InternalRef
        Sql = Sql & ")"

        If GCommit Then
            UpdateTextField = GGlobal.MDB.BeginTransaction()
        End If

        If UpdateTextField Then
            UpdateTextField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdateTextField)
        End If

        If Not UpdateTextField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateTextField"
            GGlobal.GDI.Error.Info = TextField.CompanyCode.Value & " " & TextField.InternalRef
        End If

    End Function

    Public Function UpdatePictureField(ByVal PictureField As GPictureField, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        UpdatePictureField = True

        ' PrintingFormat_Code and the three PictureLoaded_* columns are in the SET list, so an
        ' update can move the field to another format or point it at another loaded picture.
        Sql = " UPDATE PictureField SET"
        Sql = Sql & " Label = " & PictureField.Label.VBtoSQL()
        Sql = Sql & ", XPos = " & PictureField.XPos
        Sql = Sql & ", YPos = " & PictureField.YPos
        Sql = Sql & ", ZoomX =" & PictureField.ZoomX
        Sql = Sql & ", ZoomY =" & PictureField.ZoomY
        Sql = Sql & ", Path = " & PictureField.Path.VBtoSQL()
        Sql = Sql & ", InfoCode = " & PictureField.InfoCode.VBtoSQL()
        Sql = Sql & ", Style = " & PictureField.Style
        Sql = Sql & ", Rotation = " & PictureField.Rotation
        Sql = Sql & ", Format = " & PictureField.Format_Renamed
        Sql = Sql & ", PrintingFormat_Code = " & PictureField.PrintingFormat_Code.VBtoSQL()
        Sql = Sql & ", PictureLoaded_CompanyCode = " & PictureField.PictureLoaded_CompanyCode.VBtoSQL()
        Sql = Sql & ", PictureLoaded_Code = " & PictureField.PictureLoaded_Code.VBtoSQL()
        Sql = Sql & ", PictureLoaded_PrinterTypeCode = " & PictureField.PictureLoaded_PrinterTypeCode.VBtoSQL()
        Sql = Sql & ", MoreInfo_CompanyCode = " & PictureField.MoreInfo_CompanyCode.VBtoSQL()
        Sql = Sql & ", MoreInfo_Code = " & PictureField.MoreInfo_Code.VBtoSQL()
        ' CompanyCode and InternalRef identify the row and are never updated here.
        Sql = Sql & " WHERE (CompanyCode" & PictureField.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND InternalRef=" & PictureField.InternalRef
        Sql = Sql & ")"

        If GCommit Then
            UpdatePictureField = GGlobal.MDB.BeginTransaction()
        End If

        If UpdatePictureField Then
            UpdatePictureField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdatePictureField)
        End If

        If Not UpdatePictureField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePictureField"
            GGlobal.GDI.Error.Info = PictureField.CompanyCode.Value & " " & PictureField.InternalRef
        End If

    End Function

    Public Function UpdateBarCodeField(ByVal BarCodeField As GBarCodeField,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        UpdateBarCodeField = True

        ' Eleven columns are set: everything AddNewBarCodeField writes except CompanyCode and
        ' InternalRef, which form the WHERE key below.
        Sql = " UPDATE BarCodeField SET"
        Sql = Sql & " Label = " & BarCodeField.Label.VBtoSQL()
        Sql = Sql & ", XPos = " & BarCodeField.XPos
        Sql = Sql & ", YPos = " & BarCodeField.YPos
        Sql = Sql & ", XDim =" & BarCodeField.XDim
        Sql = Sql & ", YDim =" & BarCodeField.YDim
        Sql = Sql & ", Info = " & BarCodeField.Info.VBtoSQL()
        Sql = Sql & ", InfoCode = " & BarCodeField.InfoCode.VBtoSQL()
        Sql = Sql & ", Style = " & BarCodeField.Style
        Sql = Sql & ", WritingDirection = " & BarCodeField.WritingDirection
        Sql = Sql & ", Format = " & BarCodeField.Format
        Sql = Sql & ", PrintingFormat_Code = " & BarCodeField.PrintingFormat_Code.VBtoSQL()
        Sql = Sql & " WHERE (CompanyCode" & BarCodeField.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND InternalRef = " & BarCodeField.InternalRef
        Sql = Sql & ")"

        If GCommit Then
            UpdateBarCodeField = GGlobal.MDB.BeginTransaction()
        End If

        If UpdateBarCodeField Then
            UpdateBarCodeField = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdateBarCodeField)
        End If

        If Not UpdateBarCodeField Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateBarCodeField"
            GGlobal.GDI.Error.Info = BarCodeField.CompanyCode.Value & " " & BarCodeField.InternalRef
        End If

    End Function

    Public Function AddNewAdvert(ByVal Advert As GAdvert, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewAdvert = True

        ' These four columns match the four InitAdvert reads, so an advert written here comes back
        ' unchanged through FindAdvert.
        Sql = " INSERT INTO Advert (CompanyCode,Code,Label,ExternalRef)"
        Sql = Sql & " VALUES (" & Advert.CompanyCode.VBtoSQL()
        Sql = Sql & "," & Advert.Code.VBtoSQL()
        Sql = Sql & "," & Advert.Label.VBtoSQL()
        Sql = Sql & "," & Advert.ExternalRef.VBtoSQL()
        Sql = Sql & ")"

        If GCommit Then
            AddNewAdvert = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewAdvert Then
            AddNewAdvert = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewAdvert)
        End If

        If Not AddNewAdvert Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewAdvert"
            GGlobal.GDI.Error.Info = Advert.CompanyCode.Value & " " & Advert.Code.Value
        End If

    End Function


    ''' <summary>
    ''' Adds one message period to the advert. Whether the advert exists is not checked here; the
    ''' row is linked only through CompanyCode and Advert_Code.
    ''' </summary>
    Public Function AddNewAdvertPeriod(ByVal Advert As GAdvert, ByVal StartDate As GBDate, ByVal Message As GBString, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim NewInternalRef As Double

        ' A new InternalRef is taken for every period, so adding the same advert, date and message
        ' twice creates two rows.
        NewInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()

        AddNewAdvertPeriod = True
        Sql = " INSERT INTO AdvertPeriod (CompanyCode,InternalRef,Advert_Code,StartDate,Message)"
        Sql = Sql & " VALUES (" & Advert.CompanyCode.VBtoSQL()
        Sql = Sql & "," & NewInternalRef
        Sql = Sql & "," & Advert.Code.VBtoSQL()
        ' StartDate is written in date form with DateVBtoSQL, the same form FindAdvertMessage uses
        ' for TDate when it compares against StartDate.
        Sql = Sql & "," & StartDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & Message.VBtoSQL()
        Sql = Sql & ")"

        If GCommit Then
            AddNewAdvertPeriod = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewAdvertPeriod Then
            AddNewAdvertPeriod = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewAdvertPeriod)
        End If

        If Not AddNewAdvertPeriod Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewAdvertPeriod"
            GGlobal.GDI.Error.Info = Advert.CompanyCode.Value & " " & Advert.Code.Value
        End If

    End Function


    ''' <summary>
    ''' Inserts a background under its three-part key. To appear in FindFirstBackground for a
    ''' format, it also needs a link from AddNewPrintingFormatBackground and a PrinterType_Code
    ''' equal to the format's.
    ''' </summary>
    Public Function AddNewBackground(ByVal Background As GBackground, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewBackground = True

        Sql = "INSERT INTO Background (CompanyCode,PrinterType_Code"
        Sql = Sql & ",Code,Label,InsertDate,UpdateDate)"

        Sql = Sql & " VALUES (" & Background.CompanyCode.VBtoSQL()
        Sql = Sql & "," & Background.PrinterType_Code
        Sql = Sql & "," & Background.Code.VBtoSQL()
        Sql = Sql & "," & Background.Label.VBtoSQL()
        ' InsertDate and UpdateDate are taken from the object in DateTime form. UpdateBackground
        ' later replaces UpdateDate with the current time.
        Sql = Sql & "," & Background.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)

        Sql = Sql & "," & Background.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & ")"

        If GCommit Then
            AddNewBackground = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewBackground Then
            AddNewBackground = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewBackground)
        End If

        If Not AddNewBackground Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewBackground"
            GGlobal.GDI.Error.Info = Background.CompanyCode.Value
        End If

    End Function

    ''' <summary>
    ''' Inserts a loaded picture under the same three-part key FindPictureLoaded,
    ''' UpdatePictureLoaded and DeletePictureLoaded match on.
    ''' </summary>
    Public Function AddNewPictureLoaded(ByVal PictureLoaded As GPictureLoaded, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewPictureLoaded = True

        Sql = "INSERT INTO PictureLoaded (CompanyCode,PrinterType_Code"
        Sql = Sql & ",Code,Label,InsertDate,UpdateDate)"

        Sql = Sql & " VALUES (" & PictureLoaded.CompanyCode.VBtoSQL()
        Sql = Sql & "," & PictureLoaded.PrinterType_Code
        Sql = Sql & "," & PictureLoaded.Code.VBtoSQL()
        Sql = Sql & "," & PictureLoaded.Label.VBtoSQL()
        Sql = Sql & "," & PictureLoaded.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)

        Sql = Sql & "," & PictureLoaded.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & ")"

        If GCommit Then
            AddNewPictureLoaded = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewPictureLoaded Then
            AddNewPictureLoaded = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPictureLoaded)
        End If

        If Not AddNewPictureLoaded Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPictureLoaded"
            GGlobal.GDI.Error.Info = PictureLoaded.CompanyCode.Value
        End If

    End Function

    Public Function AddNewPrinterType(ByVal PrinterType As GPrinterType,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewPrinterType = True

        ' These are the eight columns FindPrinterType selects, with Code supplied by the caller as
        ' the key.
        Sql = "INSERT INTO PrinterType (Code, Label, PaperSource,Speed,LongWord,Parity,StopBit,Connecttype )"

        Sql = Sql & " VALUES (" & PrinterType.Code
        Sql = Sql & "," & PrinterType.Label.VBtoSQL()
        Sql = Sql & "," & PrinterType.PaperSource.ToString()
        Sql = Sql & "," & PrinterType.Speed
        Sql = Sql & "," & PrinterType.LongWord
        ' Parity goes through VBtoSQL here and in UpdatePrinterType, and InitPrinterType reads it
        ' back with SQLToVB.
        Sql = Sql & "," & PrinterType.Parity.VBtoSQL()
        Sql = Sql & "," & PrinterType.StopBit
        Sql = Sql & "," & PrinterType.ConnectType
        Sql = Sql & ")"

        'Begin Transaction
        If GCommit Then
            AddNewPrinterType = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewPrinterType Then
            AddNewPrinterType = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        'End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPrinterType)
        End If

        If Not AddNewPrinterType Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPrinterType"
            GGlobal.GDI.Error.Info = PrinterType.Code
        End If

    End Function

    Public Function AddNewSupport(ByVal Support As GSupport,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewSupport = True

        ' These thirteen columns are the same set InitSupport reads, so a support written here
        ' fills every member when it is found again.
        Sql = "INSERT INTO Support (CompanyCode,Code,Label,Duplicate,Logo,Ticket_CompanyCode,"
        Sql = Sql & "Ticket_Code,Ticket_MinUnit,SupportType_CompanyCode,SupportType_Code,InsertDate,UpdateDate,ExternalRef)"
        Sql = Sql & " VALUES (" & Support.CompanyCode.VBtoSQL()
        Sql = Sql & "," & Support.Code.VBtoSQL()
        Sql = Sql & "," & Support.Label.VBtoSQL()
        Sql = Sql & "," & Support.Duplicate.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & Support.Logo.VBtoSQL()
        Sql = Sql & "," & Support.Ticket_CompanyCode.VBtoSQL()
        Sql = Sql & "," & Support.Ticket_Code.VBtoSQL()
        Sql = Sql & "," & Support.Ticket_MinUnit.VBtoSQL()
        Sql = Sql & "," & Support.SupportType_CompanyCode.VBtoSQL()
        Sql = Sql & "," & Support.SupportType_Code.VBtoSQL()
        ' Both dates come from the object in DateTime form on insert. UpdateSupport then
        ' overwrites only UpdateDate, with the current time.
        Sql = Sql & "," & Support.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & Support.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & Support.ExternalRef.VBtoSQL()

        Sql = Sql & ")"

        If GCommit Then
            AddNewSupport = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewSupport Then
            AddNewSupport = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewSupport)
        End If

        If Not AddNewSupport Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewSupport"
            GGlobal.GDI.Error.Info = Support.CompanyCode.VBtoSQL() & " " & Support.Code.VBtoSQL()
        End If

    End Function

    ''' <summary>
    ''' Code and Type are concatenated directly. Label goes through the shared GBString.VBtoSQL,
    ''' which takes the value as an argument instead of being called on a GBString member.
    ''' </summary>
    Public Function AddNewRefInfo(ByVal RefInfo As GRefInfo,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewRefInfo = True

        Sql = "INSERT INTO RefInfo (Code,Type,Label)"
        Sql = Sql & " VALUES (" & RefInfo.Code
        Sql = Sql & "," & RefInfo.Type
        Sql = Sql & "," & GBString.VBtoSQL(RefInfo.Label)
        Sql = Sql & ")"

        If GCommit Then
            AddNewRefInfo = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewRefInfo Then
            AddNewRefInfo = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewRefInfo)
        End If

        If Not AddNewRefInfo Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewRefInfo"
            GGlobal.GDI.Error.Info = RefInfo.Code
        End If

    End Function

    Public Function UpdateAdvert(ByVal Advert As GAdvert, ByVal GCommit As Boolean) As Boolean
        Dim Sql As String

        UpdateAdvert = True

        ' Only Label and ExternalRef change. CompanyCode and Code are the key in the WHERE clause
        ' and stay as they are.
        Sql = " UPDATE Advert SET Label = " & Advert.Label.VBtoSQL()
        Sql = Sql & " , ExternalRef=" & Advert.ExternalRef.VBtoSQL()
        Sql = Sql & " WHERE CompanyCode" & Advert.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Advert.Code.VBtoSQLEgal()

        If GCommit Then
            UpdateAdvert = GGlobal.MDB.BeginTransaction()
        End If
        If UpdateAdvert Then
            UpdateAdvert = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdateAdvert)
        End If

        If Not UpdateAdvert Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateAdvert"
            GGlobal.GDI.Error.Info = Advert.CompanyCode.Value & " " & Advert.Code.Value
        End If

    End Function

    Public Function UpdateBackground(ByVal Background As GBackground,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim UpdateDate As GBDate

        UpdateDate = New GBDate
        UpdateBackground = True

        ' UpdateDate is stamped with the current time instead of being taken from Background.
        ' InsertDate is not touched.
        UpdateDate.Value = Now()

        Sql = " UPDATE Background SET "
        ' Only Label and UpdateDate are written. PrinterType_Code is part of the key in the WHERE
        ' clause, so this method cannot move a background to another printer type.
        Sql = Sql & " Label=" & Background.Label.VBtoSQL()
        Sql = Sql & ",UpdateDate=" & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & " WHERE (CompanyCode" & Background.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrinterType_Code=" & Background.PrinterType_Code
        Sql = Sql & " AND Code" & Background.Code.VBtoSQLEgal()
        Sql = Sql & ")"

        If GCommit Then
            UpdateBackground = GGlobal.MDB.BeginTransaction()
        End If

        If UpdateBackground Then
            UpdateBackground = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdateBackground)
        End If

        If Not UpdateBackground Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateBackground"
            GGlobal.GDI.Error.Info = Background.CompanyCode.VBtoSQL() & " " & Background.PrinterType_Code
        End If

    End Function

    Public Function UpdatePictureLoaded(ByVal PictureLoaded As GPictureLoaded,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim UpdateDate As GBDate

        UpdateDate = New GBDate

        UpdatePictureLoaded = True

        ' UpdateDate is stamped with the current time; the value held in PictureLoaded is not
        ' used.
        UpdateDate.Value = Now()

        Sql = " UPDATE PictureLoaded SET "
        ' As in UpdateBackground, only Label and the fresh UpdateDate change, and the three key
        ' columns select the row.
        Sql = Sql & " Label=" & PictureLoaded.Label.VBtoSQL()
        Sql = Sql & ",UpdateDate=" & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & " WHERE (CompanyCode" & PictureLoaded.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND PrinterType_Code = " & PictureLoaded.PrinterType_Code
        Sql = Sql & " AND Code" & PictureLoaded.Code.VBtoSQLEgal()
        Sql = Sql & ")"

        If GCommit Then
            UpdatePictureLoaded = GGlobal.MDB.BeginTransaction()
        End If

        If UpdatePictureLoaded Then
            UpdatePictureLoaded = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdatePictureLoaded)
        End If

        If Not UpdatePictureLoaded Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePictureLoaded"
            GGlobal.GDI.Error.Info = PictureLoaded.CompanyCode.VBtoSQL() & " " & PictureLoaded.PrinterType_Code
        End If

    End Function

    Public Function UpdateSupport(ByVal Support As GSupport,
                                  ByVal GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim UpdateDate As GBDate

        UpdateDate = New GBDate
        UpdateSupport = True

        ' UpdateDate is stamped with the current time; the InsertDate column is not touched.
        UpdateDate.Value = Now()

        Sql = " UPDATE Support SET "
        ' The ten columns set here are all of InitSupport's columns except CompanyCode, Code and
        ' InsertDate.
        Sql = Sql & " Duplicate = " & Support.Duplicate.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & ", Logo = " & Support.Logo.VBtoSQL()
        Sql = Sql & ", Ticket_CompanyCode = " & Support.Ticket_CompanyCode.VBtoSQL()
        Sql = Sql & ", Ticket_Code = " & Support.Ticket_Code.VBtoSQL()
        Sql = Sql & ", Ticket_MinUnit = " & Support.Ticket_MinUnit.VBtoSQL()
        Sql = Sql & ", Label = " & Support.Label.VBtoSQL()
        Sql = Sql & ", SupportType_CompanyCode = " & Support.SupportType_CompanyCode.VBtoSQL()
        Sql = Sql & ", SupportType_Code = " & Support.SupportType_Code.VBtoSQL()
        Sql = Sql & ", UpdateDate = " & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & ",ExternalRef=" & Support.ExternalRef.VBtoSQL()
        Sql = Sql & " WHERE (CompanyCode" & Support.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Support.Code.VBtoSQLEgal()
        Sql = Sql & ")"

        If GCommit Then
            UpdateSupport = GGlobal.MDB.BeginTransaction()
        End If

        If UpdateSupport Then
            UpdateSupport = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdateSupport)
        End If

        If Not UpdateSupport Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateSupport"
            GGlobal.GDI.Error.Info = Support.CompanyCode.Value & " " & Support.Code.Value
        End If

    End Function

    Public Function UpdatePrintingFormat(ByVal PrintingFormat As GPrintingFormat,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim UpdateDate As GBDate

        UpdateDate = New GBDate
        UpdatePrintingFormat = True

        ' UpdateDate is stamped with the current time; InsertDate keeps its original value.
        UpdateDate.Value = Now()

        Sql = " UPDATE PrintingFormat SET "
        Sql = Sql & " Label=" & PrintingFormat.Label.VBtoSQL()
        Sql = Sql & ",XDim=" & PrintingFormat.XDim
        Sql = Sql & ",YDim=" & PrintingFormat.YDim
        Sql = Sql & ",UpdateDate=" & UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        ' Changing PrinterType_Code changes which backgrounds the format sees. Example: a format
        ' moved from type 2 to 3 no longer has its type-2 links counted by CountAllBackground, and
        ' FindFirstBackground skips the type-2 backgrounds.
        Sql = Sql & ",PrinterType_Code=" & PrintingFormat.PrinterType_Code
        Sql = Sql & ",Support_CompanyCode=" & PrintingFormat.Support_CompanyCode.VBtoSQL()
        Sql = Sql & ",Support_Code=" & PrintingFormat.Support_Code.VBtoSQL()
        Sql = Sql & ",OPOSUsage=" & PrintingFormat.OPOSUsage
        Sql = Sql & ",ExternalRef=" & PrintingFormat.ExternalRef.VBtoSQL()
        Sql = Sql & " WHERE (CompanyCode" & PrintingFormat.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & PrintingFormat.Code.VBtoSQLEgal()
        Sql = Sql & ")"

        If GCommit Then
            UpdatePrintingFormat = GGlobal.MDB.BeginTransaction()
        End If

        If UpdatePrintingFormat Then
            UpdatePrintingFormat = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdatePrintingFormat)
        End If

        If Not UpdatePrintingFormat Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePrintingFormat"
            GGlobal.GDI.Error.Info = PrintingFormat.CompanyCode.VBtoSQL() & " " & PrintingFormat.Code.VBtoSQL()
        End If

    End Function

    Public Function UpdatePrinterType(ByVal PrinterType As GPrinterType,
    ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        UpdatePrinterType = True

        Sql = " UPDATE PrinterType SET "
        ' The seven non-key columns are rewritten. Code is the key in the WHERE clause and cannot
        ' be changed by this method.
        Sql = Sql & " Label = " & PrinterType.Label.VBtoSQL()
        Sql = Sql & ", PaperSource = " & PrinterType.PaperSource
        Sql = Sql & ", Speed = " & PrinterType.Speed
        Sql = Sql & ", LongWord = " & PrinterType.LongWord
        Sql = Sql & ", Parity = " & PrinterType.Parity.VBtoSQL()
        Sql = Sql & ", StopBit = " & PrinterType.StopBit
        Sql = Sql & ", ConnectType = " & PrinterType.ConnectType
        Sql = Sql & " WHERE Code=" & PrinterType.Code

        'Begin Transaction
        If GCommit Then
            UpdatePrinterType = GGlobal.MDB.BeginTransaction()
        End If

        If UpdatePrinterType Then
            UpdatePrinterType = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        'End Transaction
        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdatePrinterType)
        End If

        If Not UpdatePrinterType Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePrinterType"
            GGlobal.GDI.Error.Info = PrinterType.Code
        End If

    End Function

    Public Function FindAdvert(ByVal CompanyCode As GBString,
                               ByVal Code As GBString,
                               ByRef Advert As GAdvert) As Boolean

        Dim Sql As String
        Dim NbrEnr As Integer
        Dim AnSQLResult As GMDBResultSet = Nothing

        FindAdvert = True
        ' These four columns are exactly the ones InitAdvert reads.
        Sql = " SELECT CompanyCode,Code,Label,ExternalRef FROM Advert"
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal()
        FindAdvert = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)
        If FindAdvert Then
            If NbrEnr <> 1 Then
                ' Info joins company and code with no separator, so "C1" and "A7" give "C1A7".
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindAdvert,
                GBasic.GDeclaration.EErrorLevel.EInfo, "GMTicket", "FindAdvert", CompanyCode.Value & Code.Value, "",
           0, "")
                FindAdvert = False
            Else
                InitAdvert(AnSQLResult, Advert)
            End If
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

    End Function

    ''' <summary>
    ''' Nothing means the query failed; an empty collection means no advert matched ExternalRef.
    ''' </summary>
    Public Function FindAdvertByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GAdvert)
        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer
        Dim advertList As GGenericCollection(Of GAdvert) = Nothing
        Dim advert As GAdvert

        Sql = " SELECT CompanyCode,Code,Label,ExternalRef FROM Advert"
        ' ExternalRef alone selects the adverts; there is no company condition.
        Sql = Sql & " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal()
        If GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr) Then
            advertList = New GGenericCollection(Of GAdvert)
            While Not AnSQLResult.EOF
                advert = New GAdvert()
                InitAdvert(AnSQLResult, advert)
                advertList.Add(advert)
                AnSQLResult.MoveNext()
            End While
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

        Return advertList
    End Function


    Public Function FindAdvertMessage(ByVal CompanyCode As GBString,
                                      ByVal Code As GBString,
                                      ByVal TDate As GBDate,
                                      ByRef Message As GBString) As Boolean

        Dim Sql As String
        Dim NbrEnr As Integer
        Dim AnSQLResult As GMDBResultSet = Nothing

        FindAdvertMessage = True
        ' Only Message is selected, and it is copied into the caller's GBString on success. No
        ' other part of the period is returned.
        Sql = " SELECT Message FROM AdvertPeriod "
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Advert_Code" & Code.VBtoSQLEgal()
        ' The subquery picks the latest StartDate not after TDate, so the message in force is the
        ' most recent period that has already started. Example: with periods starting on day 10
        ' and day 20, a TDate of day 15 gives the day-10 message and a TDate of day 20 gives the
        ' day-20 message.
        Sql = Sql & " AND StartDate IN ( SELECT MAX(StartDate) FROM AdvertPeriod "
        ' The subquery repeats the company and advert conditions so the maximum is taken over this
        ' advert's periods only. Without them, another advert's later StartDate could be chosen,
        ' and the outer query would then match no row.
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Advert_Code" & Code.VBtoSQLEgal()
        ' With <=, a period that starts exactly on TDate is already in force on that date.
        Sql = Sql & " AND StartDate <= " & TDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & " )"

        FindAdvertMessage = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)
        If FindAdvertMessage Then
            ' Zero rows means no period has started yet. Two rows means two periods share the
            ' chosen StartDate. Both cases are reported as not found, and Message is left
            ' unchanged.
            If NbrEnr <> 1 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EfindAdvertMessage,
                            GBasic.GDeclaration.EErrorLevel.EInfo, "GMTicket", "FindAdvertMessage", CompanyCode.Value & Code.Value, "",
                       0, "")
                FindAdvertMessage = False
            Else
                Message.SQLToVB(AnSQLResult.rdoColumns("Message").Value)
            End If
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

    End Function

    Public Function AddNewPaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        AddNewPaper = True

        ' These eight columns are the ones FindPaper and FindFirstPaper select and InitPaper reads
        ' back.
        Sql = " Insert Into Paper (CompanyCode,Code,Label,Price,Currency_CompanyCode,CurrencyCode,CashDeskStock,SequentialPaper)"
        Sql = Sql & " values (" & Paper.CompanyCode.VBtoSQL()
        Sql = Sql & "," & Paper.Code.VBtoSQL()
        Sql = Sql & "," & Paper.Label.VBtoSQL()
        Sql = Sql & "," & Paper.Price.VBtoSQL()
        Sql = Sql & "," & Paper.Currency_CompanyCode.VBtoSQL()
        Sql = Sql & "," & Paper.CurrencyCode.VBtoSQL()
        ' These two columns are converted with GGlobal.MDB.BaseType. InitPaper reads them back
        ' with the same BaseType, so both sides must change together.
        Sql = Sql & "," & Paper.CashDeskStock.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & Paper.SequentialPaper.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & ")"

        If GCommit Then
            AddNewPaper = GGlobal.MDB.BeginTransaction()
        End If

        If AddNewPaper Then
            AddNewPaper = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewPaper)
        End If

        If Not AddNewPaper Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewPaper"
            GGlobal.GDI.Error.Info = Paper.CompanyCode.Value & " " & Paper.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Adds one stock row for the paper. StartNum, EndNum and Quantity are written as passed;
    ''' Quantity is not derived from the range here.
    ''' </summary>
    Public Function LinkPaperStock(ByVal Paper As GPaper, ByVal LStockDate As GBDate,
                                   ByVal LStartNum As Integer, ByVal LEndNum As Integer,
                                   ByVal LQuantity As Integer, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String
        Dim NewInternalRef As Double

        ' A new InternalRef is taken for every stock row, so the same paper can carry several
        ' stock ranges.
        NewInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()

        LinkPaperStock = True

        Sql = " INSERT INTO Stock (CompanyCode,InternalRef,StockDate,StartNum,EndNum,Quantity,Paper_Code)"
        Sql = Sql & " VALUES (" & Paper.CompanyCode.VBtoSQL()
        Sql = Sql & "," & NewInternalRef
        ' StockDate is written in date form with DateVBtoSQL, like AdvertPeriod.StartDate.
        Sql = Sql & "," & LStockDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & "," & LStartNum
        Sql = Sql & "," & LEndNum
        Sql = Sql & "," & LQuantity
        Sql = Sql & "," & Paper.Code.VBtoSQL()
        Sql = Sql & ")"

        If GCommit Then
            LinkPaperStock = GGlobal.MDB.BeginTransaction()
        End If

        If LinkPaperStock Then
            LinkPaperStock = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(LinkPaperStock)
        End If

        If Not LinkPaperStock Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "LinkPaperStock"
            GGlobal.GDI.Error.Info = Paper.CompanyCode.Value & " " & Paper.Code.Value
        End If

    End Function


    Public Function UpdatePaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        UpdatePaper = True

        Sql = " UPDATE Paper SET "
        ' Everything except the CompanyCode and Code key is rewritten, including the two
        ' BaseType-converted columns.
        Sql = Sql & " Label = " & Paper.Label.VBtoSQL()
        Sql = Sql & ", CashDeskStock = " & Paper.CashDeskStock.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & ", Price = " & Paper.Price.VBtoSQL()
        Sql = Sql & ", Currency_CompanyCode = " & Paper.Currency_CompanyCode.VBtoSQL()
        Sql = Sql & ", CurrencyCode = " & Paper.CurrencyCode.VBtoSQL()
        Sql = Sql & ", SequentialPaper = " & Paper.SequentialPaper.VBtoSQL(GGlobal.MDB.BaseType)
        Sql = Sql & " WHERE CompanyCode" & Paper.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Paper.Code.VBtoSQLEgal()

        If GCommit Then
            UpdatePaper = GGlobal.MDB.BeginTransaction()
        End If

        If UpdatePaper Then
            UpdatePaper = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdatePaper)
        End If

        If Not UpdatePaper Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdatePaper"
            GGlobal.GDI.Error.Info = Paper.CompanyCode.Value & " " & Paper.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Deletes only the Paper row. Its Stock rows are removed separately by DeleteLinkPaper.
    ''' </summary>
    Public Function DeletePaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeletePaper = True

        Sql = " DELETE FROM Paper "
        Sql = Sql & " WHERE CompanyCode" & Paper.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Paper.Code.VBtoSQLEgal()

        If GCommit Then
            DeletePaper = GGlobal.MDB.BeginTransaction()
        End If

        If DeletePaper Then
            DeletePaper = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeletePaper)
        End If

        If Not DeletePaper Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeletePaper"
            GGlobal.GDI.Error.Info = Paper.CompanyCode.Value & " " & Paper.Code.Value
        End If

    End Function

    ''' <summary>
    ''' Removes every Stock row of the paper; the Paper row itself stays.
    ''' </summary>
    Public Function DeleteLinkPaper(ByVal Paper As GPaper, ByVal GCommit As Boolean) As Boolean

        Dim Sql As String

        DeleteLinkPaper = True

        Sql = " DELETE FROM Stock "
        Sql = Sql & " WHERE CompanyCode" & Paper.CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Paper_Code" & Paper.Code.VBtoSQLEgal()

        If GCommit Then
            DeleteLinkPaper = GGlobal.MDB.BeginTransaction()
        End If

        If DeleteLinkPaper Then
            DeleteLinkPaper = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteLinkPaper)
        End If

        If Not DeleteLinkPaper Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteLinkPaper"
            GGlobal.GDI.Error.Info = Paper.CompanyCode.Value & " " & Paper.Code.Value
        End If

    End Function

    Public Function FindPaper(ByVal CompanyCode As GBString,
    ByVal Code As GBString,
    ByRef Paper As GPaper) As Boolean

        Dim Sql As String
        Dim AnSQLResult As GMDBResultSet = Nothing
        Dim NbrEnr As Integer

        FindPaper = True

        ' These eight columns match InitPaper and FindFirstPaper's list, so both lookups fill the
        ' same members.
        Sql = " SELECT CompanyCode,Code,Label,Price,Currency_CompanyCode,CurrencyCode,CashDeskStock,SequentialPaper"
        Sql = Sql & " FROM Paper "
        Sql = Sql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        Sql = Sql & " AND Code" & Code.VBtoSQLEgal()

        FindPaper = GGlobal.MDB.ExecuteQueryWithResult(Sql, AnSQLResult, NbrEnr)
        If FindPaper Then
            ' Any count other than exactly one row is not found, and Paper is left unchanged.
            If NbrEnr <> 1 Then
                ' Info joins company and code with no separator, as in FindAdvert.
                GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindPaper,
                              GBasic.GDeclaration.EErrorLevel.EInfo, "GMPrinting", "FindPaper", CompanyCode.Value & Code.Value, "",
                         0, "")
                FindPaper = False
            Else
                InitPaper(AnSQLResult, Paper)
            End If
        End If

        If AnSQLResult IsNot Nothing Then
            AnSQLResult.Close()
        End If

    End Function

    ''' <summary>
    ''' Opens the cursor over the papers selected by the company's config code and returns the first
    ''' one. Later rows come from FindNextPaper.
    ''' </summary>
    Public Function FindFirstPaper(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Paper As GPaper) As Boolean
        Dim Sql As String
        Dim NbrEnr As Integer
        Dim Ok As Boolean

        FindFirstPaper = True

        If Paper_Result IsNot Nothing Then
            Paper_Result.Close()
            Paper_Result = Nothing
        End If

        Sql = " SELECT CompanyCode,Code,Label,Price,Currency_CompanyCode,CurrencyCode,CashDeskStock,SequentialPaper"
        Sql = Sql & " FROM Paper "
        ' ConfigCodeToSQLEgal builds the whole company comparison; WithSuppliers is passed
        ' straight through to it.
        Sql = Sql & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' The zero-row test below looks at NbrEnr only, not at Ok. Zero rows always records the
        ' info-level error and returns False.
        Ok = GGlobal.MDB.ExecuteQueryWithResult(Sql, Paper_Result, NbrEnr)


        ' Zero rows records an info-level error and clears the cursor, so a following
        ' FindNextPaper returns False.
        If NbrEnr = 0 Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EFindFirstPaper,
                              GBasic.GDeclaration.EErrorLevel.EInfo, "GMPrinting", "FindFirstPaper", Company.Code.Value, "",
                         0, "")
            If Not Paper_Result Is Nothing Then
                Paper_Result.Close()
                Paper_Result = Nothing
            End If
            Ok = False
        End If

        If Ok Then
            ' Paper receives the first selected row. The rest stay in Paper_Result for
            ' FindNextPaper.
            InitPaper(Paper_Result, Paper)
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Continues FindFirstPaper's walk. It returns False once no rows remain, or when
    ''' FindFirstPaper found none, because Paper_Result is then Nothing.
    ''' </summary>
    Public Function FindNextPaper(ByRef Paper As GPaper) As Boolean
        Dim Ok As Boolean

        FindNextPaper = True

        Ok = True

        If Paper_Result Is Nothing Then
            Ok = False
        Else
            ' Same guard as the other FindNext* methods: no move at EOF, then the cursor is closed
            ' and cleared so later calls return False.
            If Paper_Result.EOF = False Then
                Paper_Result.MoveNext()
            End If
            If Paper_Result.EOF Then
                Ok = False
                Paper_Result.Close()
                Paper_Result = Nothing
            End If

            If Ok Then
                InitPaper(Paper_Result, Paper)
            End If
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' CashDeskStock and SequentialPaper are read with GGlobal.MDB.BaseType, matching AddNewPaper
    ''' and UpdatePaper. The other six members use the plain SQLToVB.
    ''' </summary>
    Private Sub InitPaper(Result As GMDBResultSet, ByRef Paper As GPaper)
        Paper.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        Paper.Code.SQLToVB(Result.rdoColumns("Code").Value)
        Paper.Label.SQLToVB(Result.rdoColumns("Label").Value)
        Paper.CashDeskStock.SQLToVB(Result.rdoColumns("CashDeskStock").Value, GGlobal.MDB.BaseType)
        Paper.Currency_CompanyCode.SQLToVB(Result.rdoColumns("Currency_CompanyCode").Value)
        Paper.CurrencyCode.SQLToVB(Result.rdoColumns("CurrencyCode").Value)
        Paper.Price.SQLToVB(Result.rdoColumns("Price").Value)
        Paper.SequentialPaper.SQLToVB(Result.rdoColumns("SequentialPaper").Value, GGlobal.MDB.BaseType)

    End Sub

    ''' <summary>
    ''' Code takes the raw column value. It is the key that DeletePrinterType and UpdatePrinterType
    ''' place after "=" without quoting.
    ''' </summary>
    Private Sub InitPrinterType(Result As GMDBResultSet, ByRef PrinterType As GPrinterType)

        PrinterType.Code = Result.rdoColumns("Code").Value
        PrinterType.Label.SQLToVB(Result.rdoColumns("Label").Value)
        PrinterType.PaperSource = Result.rdoColumns("PaperSource").Value
        PrinterType.Speed = Result.rdoColumns("Speed").Value
        PrinterType.LongWord = Result.rdoColumns("LongWord").Value
        PrinterType.Parity.SQLToVB(Result.rdoColumns("Parity").Value)
        PrinterType.StopBit = Result.rdoColumns("StopBit").Value
        PrinterType.ConnectType = Result.rdoColumns("Connecttype").Value

    End Sub

    ''' <summary>
    ''' Public and Shared for use outside this class. Result must sit on a row that has all twelve
    ''' columns named in the PrintingFormat SELECT lists.
    ''' </summary>
    Public Shared Sub InitPrintingFormat(Result As GMDBResultSet, ByVal PrintingFormat As GPrintingFormat)
        PrintingFormat.CompanyCode.SQLToVB(Result.rdoColumns("CompanyCode").Value)
        PrintingFormat.Code.SQLToVB(Result.rdoColumns("Code").Value)
        PrintingFormat.Label.SQLToVB(Result.rdoColumns("Label").Value)
        ' XDim, YDim, PrinterType_Code and OPOSUsage are assigned raw values, matching the write
        ' methods, which concatenate them without conversion.
        PrintingFormat.XDim = Result.rdoColumns("XDim").Value
        PrintingFormat.YDim = Result.rdoColumns("YDim").Value
        PrintingFormat.InsertDate.SQLToVB(Result.rdoColumns("InsertDate").Value)
        PrintingFormat.UpdateDate.SQLToVB(Result.rdoColumns("UpdateDate").Value)
        PrintingFormat.PrinterType_Code = Result.rdoColumns("PrinterType_Code").Value
        PrintingFormat.Support_CompanyCode.SQLToVB(Result.rdoColumns("Support_CompanyCode").Value)
        PrintingFormat.Support_Code.SQLToVB(Result.rdoColumns("Support_Code").Value)
        PrintingFormat.OPOSUsage = Result.rdoColumns("OPOSUsage").Value
        PrintingFormat.ExternalRef.SQLToVB(Result.rdoColumns("ExternalRef").Value)
    End Sub

#Region "SupportType"
    ''' <summary>
    ''' Takes plain Strings and uses the shared GBString helpers, as the rest of this region does.
    ''' Returns the support type or Nothing.
    ''' </summary>
    Public Function FindSupportType(ByVal CompanyCode As String,
                                    ByVal Code As String) As GSupportType
        Dim Sql As String

        Sql = "SELECT * FROM SupportType"
        Sql = Sql & " WHERE CompanyCode" & GBString.VBtoSQLEgal(CompanyCode)
        Sql = Sql & " AND Code" & GBString.VBtoSQLEgal(Code)

        Dim AnSQLResult As GMDBResultSet = Nothing
        ' This query variant takes no row count, so a missing row is detected through EOF below. A
        ' failed query returns Nothing without recording the not-found error.
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(Sql, AnSQLResult) Then Return Nothing

        Dim ResultSupportType As GSupportType = Nothing
        If AnSQLResult.EOF Then
            ' The error is recorded at level ENone. Class and method names come from reflection
            ' rather than fixed strings.
            GGlobal.GDI.Error.InitWithString("SupportType not found!",
                                             GBasic.GDeclaration.EErrorLevel.ENone, Me.GetType.ToString, Reflection.MethodBase.GetCurrentMethod.ToString, CompanyCode & " " & Code)
        Else
            ' Only the first row is mapped. Extra rows are not treated as not found, unlike the
            ' exactly-one rule in FindSupport.
            ResultSupportType = InitSupportType(AnSQLResult)
        End If

        ' Reached only after a successful query, so AnSQLResult is closed on both the found and
        ' the not-found path.
        AnSQLResult.Close()
        Return ResultSupportType

    End Function

    Public Function FindSupportTypeByKind(ByVal CompanyCode As String,
                                          ByVal Kind As MediaKind) As GGenericCollection(Of GSupportType)
        Dim Sql As String

        Sql = "SELECT * FROM SupportType"
        Sql = Sql & " WHERE CompanyCode" & GBString.VBtoSQLEgal(CompanyCode)
        ' Kind.ToSQL gives the stored form, and InitSupportType turns it back with
        ' MediaKind.FromSQL.
        Sql = Sql & " AND Kind=" & Kind.ToSQL

        Dim AnSQLResult As GMDBResultSet = Nothing
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(Sql, AnSQLResult) Then Return Nothing

        Dim ResultSupportType As GSupportType = Nothing
        Dim SupportTypes As GGenericCollection(Of GSupportType) = Nothing
        ' No match returns Nothing rather than an empty collection, so callers must test for
        ' Nothing before iterating.
        If AnSQLResult.EOF Then
            GGlobal.GDI.Error.InitWithString("SupportType not found!",
                                             GBasic.GDeclaration.EErrorLevel.ENone, Me.GetType.ToString, Reflection.MethodBase.GetCurrentMethod.ToString, CompanyCode & " " & Kind.ToString)
        Else
            SupportTypes = New GGenericCollection(Of GSupportType)
            ' Every support type of that kind is added, in database order, since no ORDER BY is
            ' given.
            While AnSQLResult.EOF = False
                ResultSupportType = InitSupportType(AnSQLResult)
                SupportTypes.Add(ResultSupportType)

                AnSQLResult.MoveNext()
            End While
        End If

        AnSQLResult.Close()
        Return SupportTypes

    End Function

    ''' <summary>
    ''' Builds a new GSupportType on each call, so every entry FindSupportTypeByKind adds is its own
    ''' instance. The five columns read here are the five AddNewSupportType writes.
    ''' </summary>
    Private Function InitSupportType(ByVal Result As GMDBResultSet) As GSupportType
        Dim SupportType As New GSupportType
        SupportType.CompanyCode = GBString.ConvertFromSQL(Result.rdoColumns("CompanyCode").Value)
        SupportType.Code = GBString.ConvertFromSQL(Result.rdoColumns("Code").Value)
        SupportType.Label = GBString.ConvertFromSQL(Result.rdoColumns("Label").Value)
        SupportType.Kind = GDevice.MediaKind.FromSQL(Result.rdoColumns("Kind").Value)
        SupportType.EraseLength = Result.rdoColumns("EraseLength").Value
        Return SupportType
    End Function

    ''' <summary>
    ''' Inserts the support type, then each heating row. Any failure skips the remaining steps, and
    ''' with GCommit True the single outcome goes to one EndTransaction.
    ''' </summary>
    Public Function AddNewSupportType(ByVal SupportType As GSupportType,
                                      ByVal coderHeatings As GCoderHeating(),
                                      ByVal GCommit As Boolean) As Boolean
        Dim Sql As String
        AddNewSupportType = True

        ' These five columns are exactly the ones InitSupportType reads.
        Sql = "INSERT INTO SupportType (CompanyCode,Code,Label,Kind,EraseLength)"
        Sql = Sql & " VALUES (" & GBString.VBtoSQL(SupportType.CompanyCode)
        Sql = Sql & "," & GBString.VBtoSQL(SupportType.Code)
        Sql = Sql & "," & GBString.VBtoSQL(SupportType.Label)
        Sql = Sql & "," & SupportType.Kind.ToSQL
        Sql = Sql & "," & SupportType.EraseLength.ToString
        Sql = Sql & ")"

        If GCommit Then AddNewSupportType = GGlobal.MDB.BeginTransaction()
        If AddNewSupportType Then AddNewSupportType = GGlobal.MDB.ExecuteQuery(Sql)
        ' Each heating row is added with False, in the same GCommit convention as this class. The
        ' loop stops at the first failed row, and that result is what reaches EndTransaction and
        ' the caller.
        If AddNewSupportType AndAlso coderHeatings IsNot Nothing Then
            For Each coderHeating As GCoderHeating In coderHeatings
                AddNewSupportType = coderHeating.AddNew(False)
                If Not AddNewSupportType Then Exit For
            Next
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(AddNewSupportType)

        If Not AddNewSupportType Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewSupportType"
            GGlobal.GDI.Error.Info = SupportType.CompanyCode & " " & SupportType.Code
        End If

    End Function


    Public Function UpdateSupportType(ByVal SupportType As GSupportType,
                                      ByVal coderHeatings As GCoderHeating(),
                                      ByVal GCommit As Boolean) As Boolean
        Dim Sql As String

        UpdateSupportType = True

        Sql = " UPDATE SupportType SET "
        ' Label, Kind and EraseLength are rewritten. CompanyCode and Code form the key and stay as
        ' they are.
        Sql = Sql & "  Label = " & GBString.VBtoSQL(SupportType.Label)
        Sql = Sql & ", Kind = " & SupportType.Kind.ToSQL
        Sql = Sql & ", EraseLength = " & SupportType.EraseLength.ToString

        Sql = Sql & " WHERE CompanyCode" & GBString.VBtoSQLEgal(SupportType.CompanyCode)
        Sql = Sql & " AND Code" & GBString.VBtoSQLEgal(SupportType.Code)

        If GCommit Then UpdateSupportType = GGlobal.MDB.BeginTransaction()
        If UpdateSupportType Then UpdateSupportType = GGlobal.MDB.ExecuteQuery(Sql)
        ' Heating rows are replaced, not merged: every row of the support type is deleted and the
        ' given array is inserted. A Nothing array leaves the type with no heating rows. With
        ' GCommit False, only the caller's transaction keeps the delete and the re-inserts
        ' together.
        If UpdateSupportType Then UpdateSupportType = Me.DeleteAllCoderHeating(SupportType.CompanyCode, SupportType.Code)
        If UpdateSupportType AndAlso coderHeatings IsNot Nothing Then
            For Each coderHeating As GCoderHeating In coderHeatings
                UpdateSupportType = coderHeating.AddNew(False)
                If Not UpdateSupportType Then Exit For
            Next
        End If
        If GCommit Then GGlobal.MDB.EndTransaction(UpdateSupportType)

        If Not UpdateSupportType Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateSupportType"
            GGlobal.GDI.Error.Info = SupportType.CompanyCode & " " & SupportType.Code
        End If

        Return UpdateSupportType
    End Function

    Public Function DeleteSupportType(ByVal SupportType As GSupportType,
                                      ByVal GCommit As Boolean) As Boolean
        Dim Sql As String
        DeleteSupportType = True

        ' The statement is built before the transaction starts, but it runs only after the heating
        ' rows are gone.
        Sql = " DELETE FROM SupportType "
        Sql = Sql & " WHERE CompanyCode" & GBString.VBtoSQLEgal(SupportType.CompanyCode)
        Sql = Sql & " AND Code" & GBString.VBtoSQLEgal(SupportType.Code)

        If GCommit Then
            DeleteSupportType = GGlobal.MDB.BeginTransaction()
        End If

        ' Coder heating rows of the support type are deleted before the SupportType row. The
        ' SupportType delete runs only if that step succeeded.
        If DeleteSupportType Then
            DeleteSupportType = DeleteAllCoderHeating(SupportType.CompanyCode, SupportType.Code)
        End If
        If DeleteSupportType Then
            DeleteSupportType = GGlobal.MDB.ExecuteQuery(Sql)
        End If

        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteSupportType)
        End If

        If Not DeleteSupportType Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteSupportType"
            GGlobal.GDI.Error.Info = SupportType.CompanyCode & " " & SupportType.Code
        End If
        Return DeleteSupportType
    End Function

#End Region

#Region "CoderHeating"

    ''' <summary>
    ''' Looks up the heating for one support type, coder family and cash desk. When cashDesk is
    ''' Nothing, the cash-desk filter uses the values a new GCoderHeating starts with. Returns
    ''' Nothing both when the query fails and when no row matches; only the second case records an
    ''' error string.
    ''' </summary>
    Public Function FindCoderHeating(ByVal supportType As GCodeAndCompany,
                                     ByVal CoderFamily As CoderFamily,
                                     ByVal cashDesk As GCodeAndCompany) As GCoderHeating

        Dim Sql As String
        ' This object only supplies the cash-desk filter values. The returned object is built from
        ' the row by InitCoderheating.
        Dim ResultCoderHeating As New GCoderHeating
        If cashDesk IsNot Nothing Then
            ResultCoderHeating.cashDesk_Code = cashDesk.Code
            ResultCoderHeating.CashDesk_CompanyCode = cashDesk.CompanyCode
        End If

        Sql = "SELECT * FROM CoderHeating"
        Sql = Sql & " WHERE SupportType_CompanyCode" & GBString.VBtoSQLEgal(supportType.CompanyCode)
        Sql = Sql & " AND SupportType_Code" & GBString.VBtoSQLEgal(supportType.Code)
        ' CoderFamily.ToSQL gives the stored form, which InitCoderheating turns back with
        ' CoderFamily.FromSQL.
        Sql = Sql & " AND CoderFamily=" & CoderFamily.ToSQL
        Sql = Sql & " AND CashDesk_CompanyCode" & GBString.VBtoSQLEgal(ResultCoderHeating._cashDesk_CompanyCode)
        Sql = Sql & " AND CashDesk_Code" & GBString.VBtoSQLEgal(ResultCoderHeating._cashDesk_Code)

        Dim AnSQLResult As GMDBResultSet = Nothing
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(Sql, AnSQLResult) Then Return Nothing

        Dim ResultSupportTypeParam As GCoderHeating = Nothing
        If AnSQLResult.EOF Then
            GGlobal.GDI.Error.InitWithString("CoderHeating not found!",
                                             GBasic.GDeclaration.EErrorLevel.ENone, Me.GetType.ToString, Reflection.MethodBase.GetCurrentMethod.ToString, supportType.CompanyCode & " " & supportType.Code & " " & CoderFamily.ToString)
        Else
            ' Only the first matching row is mapped, as in FindSupportType.
            ResultSupportTypeParam = InitCoderheating(AnSQLResult)
        End If

        AnSQLResult.Close()
        Return ResultSupportTypeParam

    End Function

    ''' <summary>
    ''' Begins and ends no transaction itself. Both callers run it between their own
    ''' BeginTransaction and EndTransaction when GCommit is True.
    ''' </summary>
    Private Function DeleteAllCoderHeating(ByVal SupportType_CompanyCode As String,
                                           ByVal SupportType_Code As String) As Boolean
        Dim Sql As String
        ' Removes heating rows of every coder family and cash desk for the support type;
        ' DeleteCoderHeating removes a single one. On failure it sets no error details itself.
        ' UpdateSupportType and DeleteSupportType record their own Class, Method and Info.
        Sql = "DELETE FROM CoderHeating"
        Sql = Sql & " WHERE SupportType_CompanyCode" & GBString.VBtoSQLEgal(SupportType_CompanyCode)
        Sql = Sql & " AND SupportType_Code" & GBString.VBtoSQLEgal(SupportType_Code)
        Return GGlobal.MDB.ExecuteQuery(Sql)

    End Function

    Public Function FindAllCoderHeating(ByVal SupportType_CompanyCode As String,
                                        ByVal SupportType_Code As String) As GCoderHeating()

        Dim Sql As String

        Sql = "SELECT * FROM CoderHeating"
        Sql = Sql & " WHERE SupportType_CompanyCode" & GBString.VBtoSQLEgal(SupportType_CompanyCode)
        Sql = Sql & " AND SupportType_Code" & GBString.VBtoSQLEgal(SupportType_Code)
        ' Sorted by cash desk, then coder family, so the rows of one cash desk come out together.
        Sql = Sql & " ORDER BY CashDesk_CompanyCode, CashDesk_Code, CoderFamily"

        Dim AnSQLResult As GMDBResultSet = Nothing
        ' Nothing means the query failed. An empty array means the support type has no heating
        ' rows.
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(Sql, AnSQLResult) Then Return Nothing

        ' Rows are gathered in a List and returned with ToArray. Example: two cash desks that each
        ' have two coder families give four elements, both rows of the first cash desk before both
        ' rows of the second.
        Dim SupportTypeList As List(Of GCoderHeating) = New List(Of GCoderHeating)
        While AnSQLResult.EOF = False
            SupportTypeList.Add(InitCoderheating(AnSQLResult))
            AnSQLResult.MoveNext()
        End While

        AnSQLResult.Close()
        Return SupportTypeList.ToArray

    End Function

    ''' <summary>
    ''' Each row becomes a new GCoderHeating. The cash desk goes into the underscore fields, the
    ''' same fields AddNewCoderHeating, UpdateCoderHeating and DeleteCoderHeating put into their
    ''' SQL. The ten columns read match the INSERT list.
    ''' </summary>
    Private Function InitCoderheating(ByVal Result As GMDBResultSet) As GCoderHeating

        Return New GCoderHeating() With {
            ._cashDesk_CompanyCode = GBString.ConvertFromSQL(Result.rdoColumns("CashDesk_CompanyCode").Value),
            ._cashDesk_Code = GBString.ConvertFromSQL(Result.rdoColumns("CashDesk_Code").Value),
            .SupportType_CompanyCode = GBString.ConvertFromSQL(Result.rdoColumns("SupportType_CompanyCode").Value),
            .SupportType_Code = GBString.ConvertFromSQL(Result.rdoColumns("SupportType_Code").Value),
            .CoderFamily = GDevice.CoderFamily.FromSQL(Result.rdoColumns("CoderFamily").Value),
            .UseMetamorphosis = Result.rdoColumns("UseMetamorphosis").Value,
            .PrintStrobe = Result.rdoColumns("PrintStrobe").Value,
            .EraseStrobe = Result.rdoColumns("EraseStrobe").Value,
            .FastEraseStrobe = Result.rdoColumns("FastEraseStrobe").Value,
            .Pressure = Result.rdoColumns("Pressure").Value}

    End Function

    Public Function AddNewCoderHeating(ByVal CoderHeating As GCoderHeating,
                                      ByVal GCommit As Boolean) As Boolean
        Dim Sql As String
        AddNewCoderHeating = True

        ' These ten columns are the ones InitCoderheating reads back.
        Sql = "INSERT INTO CoderHeating (CashDesk_CompanyCode,CashDesk_Code,SupportType_CompanyCode,SupportType_Code,CoderFamily,UseMetamorphosis,PrintStrobe,EraseStrobe,FastEraseStrobe,Pressure)"
        Sql = Sql & " VALUES ("
        Sql = Sql & GBString.VBtoSQL(CoderHeating._cashDesk_CompanyCode)
        Sql = Sql & "," & GBString.VBtoSQL(CoderHeating._cashDesk_Code)
        Sql = Sql & "," & GBString.VBtoSQL(CoderHeating.SupportType_CompanyCode)
        Sql = Sql & "," & GBString.VBtoSQL(CoderHeating.SupportType_Code)
        Sql = Sql & "," & CoderHeating.CoderFamily.ToSQL
        ' UseMetamorphosis is written through GBBoolean.VBtoSQL with GGlobal.MDB.BaseType, while
        ' InitCoderheating assigns the raw column value back. The strobes and Pressure are written
        ' with ToString.
        Sql = Sql & "," & GBBoolean.VBtoSQL(CoderHeating.UseMetamorphosis, GGlobal.MDB.BaseType)
        Sql = Sql & "," & CoderHeating.PrintStrobe.ToString
        Sql = Sql & "," & CoderHeating.EraseStrobe.ToString
        Sql = Sql & "," & CoderHeating.FastEraseStrobe.ToString
        Sql = Sql & "," & CoderHeating.Pressure.ToString
        Sql = Sql & ")"

        If GCommit Then
            AddNewCoderHeating = GGlobal.MDB.BeginTransaction()
        End If
        If AddNewCoderHeating Then
            AddNewCoderHeating = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewCoderHeating)
        End If

        If Not AddNewCoderHeating Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "AddNewCoderHeating"
            GGlobal.GDI.Error.Info = CoderHeating.SupportType_CompanyCode & " " & CoderHeating.SupportType_Code & " " & CoderHeating.CoderFamily.Value
        End If

        Return AddNewCoderHeating
    End Function

    Public Function UpdateCoderHeating(ByVal CoderHeating As GCoderHeating,
                                      ByVal GCommit As Boolean) As Boolean
        Dim Sql As String

        UpdateCoderHeating = True

        ' Only the five settings change. The other five columns form the key in the WHERE clause,
        ' so an update can move a row to neither another support type, family nor cash desk.
        Sql = " UPDATE CoderHeating SET "
        Sql = Sql & "  UseMetamorphosis=" & GBBoolean.VBtoSQL(CoderHeating.UseMetamorphosis, GGlobal.MDB.BaseType)
        Sql = Sql & ", PrintStrobe=" & CoderHeating.PrintStrobe.ToString
        Sql = Sql & ", EraseStrobe=" & CoderHeating.EraseStrobe.ToString
        Sql = Sql & ", FastEraseStrobe=" & CoderHeating.FastEraseStrobe.ToString
        Sql = Sql & ", Pressure=" & CoderHeating.Pressure.ToString

        Sql = Sql & " WHERE SupportType_CompanyCode" & GBString.VBtoSQLEgal(CoderHeating.SupportType_CompanyCode)
        Sql = Sql & " AND SupportType_Code" & GBString.VBtoSQLEgal(CoderHeating.SupportType_Code)
        Sql = Sql & " AND CoderFamily=" & CoderHeating.CoderFamily.ToSQL
        Sql = Sql & " AND CashDesk_CompanyCode" & GBString.VBtoSQLEgal(CoderHeating._cashDesk_CompanyCode)
        Sql = Sql & " AND CashDesk_Code" & GBString.VBtoSQLEgal(CoderHeating._cashDesk_Code)


        If GCommit Then
            UpdateCoderHeating = GGlobal.MDB.BeginTransaction()
        End If
        If UpdateCoderHeating Then
            UpdateCoderHeating = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(UpdateCoderHeating)
        End If

        If Not UpdateCoderHeating Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "UpdateCoderHeating"
            GGlobal.GDI.Error.Info = CoderHeating.SupportType_CompanyCode & " " & CoderHeating.SupportType_Code & " " & CoderHeating.CoderFamily.Value
        End If

        Return UpdateCoderHeating
    End Function

    Public Function DeleteCoderHeating(ByVal CoderHeating As GCoderHeating,
                                      ByVal GCommit As Boolean) As Boolean
        Dim Sql As String
        DeleteCoderHeating = True

        ' Uses the same five-column key as UpdateCoderHeating and FindCoderHeating, so at most the
        ' one heating row for that support type, family and cash desk is targeted.
        Sql = " DELETE FROM CoderHeating "
        Sql = Sql & " WHERE SupportType_CompanyCode" & GBString.VBtoSQLEgal(CoderHeating.SupportType_CompanyCode)
        Sql = Sql & " AND SupportType_Code" & GBString.VBtoSQLEgal(CoderHeating.SupportType_Code)
        Sql = Sql & " AND CoderFamily=" & CoderHeating.CoderFamily.ToSQL
        Sql = Sql & " AND CashDesk_CompanyCode" & GBString.VBtoSQLEgal(CoderHeating._cashDesk_CompanyCode)
        Sql = Sql & " AND CashDesk_Code" & GBString.VBtoSQLEgal(CoderHeating._cashDesk_Code)

        If GCommit Then
            DeleteCoderHeating = GGlobal.MDB.BeginTransaction()
        End If
        If DeleteCoderHeating Then
            DeleteCoderHeating = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(DeleteCoderHeating)
        End If

        If Not DeleteCoderHeating Then
            GGlobal.GDI.Error.Class = "GMPrinting"
            GGlobal.GDI.Error.Method = "DeleteCoderHeating"
            GGlobal.GDI.Error.Info = CoderHeating.SupportType_CompanyCode & " " & CoderHeating.SupportType_Code & " " & CoderHeating.CoderFamily.Value
        End If

        Return DeleteCoderHeating
    End Function

#End Region

End Class
