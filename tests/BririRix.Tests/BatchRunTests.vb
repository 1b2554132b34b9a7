Imports System.Data.Odbc
Imports System.IO
Imports BririRix.GDeclaration

''' <summary>
''' Runs export batches of contract customers (GData) and DallaBex clients through the export
''' component's own run code, as frmWorking does when a user runs a batch: definitions saved as the
''' forms save them, then GBatch.Run into ArchivePath\Code-yyyymmddhhmmss\Batch.txt, Trace.txt and
''' Summary.txt (needs a display: run under xvfb-run). The definitions and rows use the company
''' "BX", which no other test uses.
''' </summary>
Public Class BatchRunTests

    Private Const Company As String = "BX"
    Private Shared ReadOnly Archive As String = Path.Combine(Path.GetTempPath(), "BririRix.Tests")
    Private Shared ReadOnly Ready As Boolean = Prepare()

    ''' <summary>
    ''' Initialises the component and DallaBex as Start.Main does and puts the known rows in place:
    ''' three contract customers and three DallaBex clients (saved as DallaBex saves them) of
    ''' company BX, and no export definitions or counters of BX.
    ''' </summary>
    Private Shared Function Prepare() As Boolean
        If Not BririRix.UpgradeSupport.BririRixGlobal_definst.GGEXP.Init(False) Then Return False
        If Not BririRix.UpgradeSupport.DallaBexGGCGlobal_definst.GGC.Init(False, "") Then Return False
        BririRix.GGlobal.GGEXPI.Company.Code.Value = Company
        Exec("GData", "DELETE FROM ContractCustomer WHERE CompanyCode = ?", Company)
        For Each row As String() In {New String() {"BX1", "Alpine Tours", "Paris", "1"},
                                     New String() {"BX2", "Snow Club", "Lyon", "0"},
                                     New String() {"BX3", "Peak Travel", "Nice", "1"}}
            Exec("GData", "INSERT INTO ContractCustomer (CompanyCode, Code, Name, Town, OrderEntry) VALUES (?, ?, ?, ?, ?)", Company, row(0), row(1), row(2), CShort(row(3)))
        Next
        Exec("DallaBex", "DELETE FROM Client WHERE CompanyCode = ?", Company)
        For Each row As String() In {New String() {"BX0000001", "Martin", "1"}, New String() {"BX0000002", "Durand", "0"}, New String() {"BX0000003", "Petit", "1"}}
            Dim Client As New DallaBex.GClient
            Client.CompanyCode.Value = Company
            Client.Code.Value = row(0)
            Client.Name.Value = row(1)
            Client.Mailing.Value = row(2) = "1"
            If Not Client.AddNew(True) Then Return False
        Next
        For Each table As String In {"NumCounter", "Batch", "BatchExport", "Export", "ExportTableExp", "TableExp", "Line", "ColExp", "Translation", "TranslationItem", """limit""", "LimitCriteria"}
            Exec("BririRix", "DELETE FROM " & table & " WHERE CompanyCode = ?", Company)
        Next
        If Directory.Exists(Archive) Then Directory.Delete(Archive, True)
        Return True
    End Function

    Private Shared Sub Exec(ByVal Dsn As String, ByVal Sql As String, ByVal ParamArray Values As Object())
        Using cn As New OdbcConnection("DSN=" & Dsn)
            cn.Open()
            Using cmd As New OdbcCommand(Sql, cn)
                For Each v As Object In Values
                    cmd.Parameters.AddWithValue("?", v)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Function S(ByVal Value As String) As GBString
        Return New GBString(Value)
    End Function

    Private Shared Function Logged() As GBString
        Return S(BririRix.GGlobal.GGEXPI.Company.Code.Value)
    End Function

    ''' <summary>
    ''' A line of the columns given (RefInfo code, fixed value or counter code, translation code),
    ''' as frmLine saves it under the company the tool is logged in; the first column sorts the
    ''' lines.
    ''' </summary>
    Private Shared Sub DefineLine(ByVal Code As String, ByVal TypeExp As EExportType, ByVal ParamArray Cols As Object())
        Dim Line As New BririRix.GLine
        Line.CompanyCode = Logged()
        Line.Code = S(Code)
        Line.Label = S(Code)
        Line.TypeExp = TypeExp
        Assert.True(Line.AddNew(True))
        For i As Integer = 0 To Cols.Length - 1 Step 3
            Dim ColExp As New BririRix.GColExp
            ColExp.CompanyCode = Logged()
            ColExp.Line_Code = S(Code)
            ColExp.RefInfo_Code = CType(Cols(i), ERefInfoCode)
            ColExp.Val = S(CStr(Cols(i + 1)))
            If ColExp.RefInfo_Code = ERefInfoCode.ERINumCounter Then ColExp.NumCounter_Code = S(CStr(Cols(i + 1)))
            ColExp.Translation_Code = S(CStr(Cols(i + 2)))
            ColExp.Visible.Value = True
            ColExp.AllowEmpty.Value = True
            ColExp.NumOrder = CShort(i \ 3 + 1)
            If i = 0 Then ColExp.Sort = ESort.ESAsc
            Assert.True(BririRix.GGlobal.MColExp.AddNew(ColExp, True))
        Next
    End Sub

    ''' <summary>
    ''' A batch with one export of one table export of the line's type, as frmBatch, frmExport and
    ''' frmTableExp save them under the company the tool is logged in.
    ''' </summary>
    Private Shared Function DefineBatch(ByVal Code As String, ByVal TypeExp As EExportType, ByVal Line_Code As String, ByVal Limit_Code As String, Optional ByVal HeadLineType As EHeadLineType = EHeadLineType.EHLTNone) As BririRix.GBatch
        Dim TableExp As New BririRix.GTableExp
        TableExp.CompanyCode = Logged()
        TableExp.Code = S(Code)
        TableExp.Label = S(Code)
        TableExp.TypeExp = TypeExp
        TableExp.Line_Code = S(Line_Code)
        TableExp.Limit_Code = S(Limit_Code)
        TableExp.HeadLineType = HeadLineType
        Assert.True(TableExp.AddNew(True))
        Dim Export As New BririRix.GExport
        Export.CompanyCode = Logged()
        Export.Code = S(Code)
        Export.Label = S(Code)
        Assert.True(Export.AddNew(True))
        Assert.True(BririRix.GGlobal.MExport.LinkTableExpToExport(Export, TableExp.Code, 1, True))
        Dim Batch As New BririRix.GBatch
        Batch.CompanyCode = Logged()
        Batch.Code = S(Code)
        Batch.Label = S(Code)
        Batch.ArchivePath = S(Archive)
        Batch.TraceLevel = ETraceLevel.ETLLine
        Assert.True(Batch.AddNew(True))
        Assert.True(BririRix.GGlobal.MBatch.LinkExportToBatch(Batch, Export.Code, 1, True))
        Assert.True(Batch.Find(Logged(), Batch.Code))
        Return Batch
    End Function

    ''' <summary>
    ''' Runs the batch and returns the folder of this run (the only one of the batch).
    ''' </summary>
    Private Shared Function RunBatch(ByVal Batch As BririRix.GBatch) As String
        Assert.True(Ready)
        Assert.True(Batch.Run(), BririRix.GGlobal.ErrMessage)
        Dim runs As String() = Directory.GetDirectories(Archive, Batch.Code.Value & "-*")
        Assert.Single(runs)
        Return runs(0)
    End Function

    <Fact>
    Public Sub BatchRunWritesOneLinePerContractCustomer()
        Assert.True(Ready)
        DefineLine("LALL", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERI_CC_Name, "", "")
        Dim folder As String = RunBatch(DefineBatch("ALL", EExportType.EETContractCustomer, "LALL", ""))
        Assert.Equal({"BX1;Alpine Tours", "BX2;Snow Club", "BX3;Peak Travel"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")).OrderBy(Function(l) l).ToArray())
        Assert.NotEmpty(File.ReadAllLines(Path.Combine(folder, "Trace.txt")))
        Assert.NotEmpty(File.ReadAllLines(Path.Combine(folder, "Summary.txt")))
    End Sub

    ''' <summary>
    ''' A heading line of field names over a line without separator columns is written before the
    ''' rows.
    ''' </summary>
    <Fact>
    Public Sub TheHeadingLineIsWrittenOverALineWithoutSeparators()
        Assert.True(Ready)
        DefineLine("LHEAD", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "", ERefInfoCode.ERI_CC_Name, "", "")
        Dim folder As String = RunBatch(DefineBatch("HEAD", EExportType.EETContractCustomer, "LHEAD", "", EHeadLineType.EHLTRefInfoLabel))
        Assert.Equal({"Contract customer - CodeContract customer - Name", "BX1Alpine Tours", "BX2Snow Club", "BX3Peak Travel"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")))
    End Sub

    ''' <summary>
    ''' A table export saved with no line (frmTableExp accepts it) and a heading line: the run fails
    ''' with the line's error and writes nothing.
    ''' </summary>
    <Fact>
    Public Sub ATableExportWithoutItsLineFailsAlsoWithAHeadingLine()
        Assert.True(Ready)
        Dim Batch As BririRix.GBatch = DefineBatch("NOLINE", EExportType.EETContractCustomer, "", "", EHeadLineType.EHLTRefInfoLabel)
        Assert.False(Batch.Run())
        Assert.Contains("Line not found", BririRix.GGlobal.ErrMessage)
        Dim batchFile As String = Path.Combine(Assert.Single(Directory.GetDirectories(Archive, "NOLINE-*")), "Batch.txt")
        Assert.True(Not File.Exists(batchFile) OrElse File.ReadAllText(batchFile) = "")
    End Sub

    ''' <summary>
    ''' A table export naming a limit that is not there (a code typed in its limit box): the run
    ''' fails with the limit's error and exports no row.
    ''' </summary>
    <Fact>
    Public Sub ATableExportWithAMissingLimitFailsAndExportsNothing()
        Assert.True(Ready)
        DefineLine("LNOLIM", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "")
        Assert.False(DefineBatch("NOLIM", EExportType.EETContractCustomer, "LNOLIM", "NOSUC").Run())
        Dim batchFile As String = Path.Combine(Assert.Single(Directory.GetDirectories(Archive, "NOLIM-*")), "Batch.txt")
        Assert.True(Not File.Exists(batchFile) OrElse File.ReadAllText(batchFile) = "")
    End Sub

    ''' <summary>
    ''' An export with "Group the table exports" ticked over a contract-customer and a client table
    ''' export, "Balancing group" ticked on the first column of the first line: both's rows go
    ''' through Sort into the one file, sorted on that column.
    ''' </summary>
    <Fact>
    Public Sub AGroupedExportWritesTheRowsOfBothTableExports()
        Assert.True(Ready)
        DefineLine("LGC", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERI_CC_Name, "", "")
        DefineLine("LGK", EExportType.EEClient, ERefInfoCode.ERI_Client_Code, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERI_Client_Name, "", "")
        ' "Balancing group" ticked on LGC's first column, saved as frmLine saves a line's columns.
        Dim Balanced As New BririRix.GLine
        Assert.True(Balanced.Find(S(Company), S("LGC")) AndAlso BririRix.GGlobal.MColExp.GetAllColExpFromLine(Balanced))
        Balanced.ColExpList.Item(1).BalancingGroup.Value = True
        Assert.True(BririRix.GGlobal.MColExp.DeleteAllColExpFromLine(Balanced, True))
        For I As Integer = 1 To Balanced.ColExpList.Count
            Assert.True(BririRix.GGlobal.MColExp.AddNew(Balanced.ColExpList.Item(I), True))
        Next
        Dim Batch As BririRix.GBatch = DefineBatch("GRP", EExportType.EETContractCustomer, "LGC", "")
        Dim TableExp As New BririRix.GTableExp
        TableExp.CompanyCode = S(Company)
        TableExp.Code = S("GRPK")
        TableExp.Label = S("GRPK")
        TableExp.TypeExp = EExportType.EEClient
        TableExp.Line_Code = S("LGK")
        Assert.True(TableExp.AddNew(True))
        Dim Export As New BririRix.GExport
        Assert.True(Export.Find(S(Company), S("GRP")))
        Export.GroupTableExp.Value = True
        Assert.True(Export.Update(True))
        Assert.True(BririRix.GGlobal.MExport.LinkTableExpToExport(Export, TableExp.Code, 2, True))
        Dim folder As String = RunBatch(Batch)
        Assert.Equal({"BX0000001;Martin", "BX0000002;Durand", "BX0000003;Petit", "BX1;Alpine Tours", "BX2;Snow Club", "BX3;Peak Travel"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")))
    End Sub

    ''' <summary>
    ''' A Free time tickets export, logged in under GData's company (whose contracts the free-time
    ''' card component reads): a standard contract with two price groups, saved as GuiData's
    ''' windows save them, whose ticket group holds a ticket of usage units 1 to 2, writes one row
    ''' per usage unit of each price group's ticket, with the contract's code.
    ''' </summary>
    <Fact>
    Public Sub AFreeTimeTicketsExportWritesTheTicketsOfTheContractsPriceGroups()
        Assert.True(Ready)
        Dim GD As GData.GGData = BririRix.UpgradeSupport.GDataGDGlobal_definst.GD
        Dim Ticket As New GData.GTicket With {.MinUnit = 1, .MaxUnit = 2, .TType = GData.GDeclaration.ETicketType.ETTSimpleTicket}
        Dim Group As New GData.GGroup
        Dim PriceGroups As GData.GPriceGroup() = {New GData.GPriceGroup, New GData.GPriceGroup}
        Dim Contract As New GData.GContract
        Dim ProductType As New GData.GProductType
        Dim CustomerType As New GData.GCustomerType With {.AgeMin = -1, .AgeMax = -1}
        Dim Unit As New GData.GUnit With {.RefUnit = GData.GDeclaration.ERefUnit.ERUNone}
        BririRix.GGlobal.GGEXPI.Company.Code.Value = "1"
        Try
            For Each Field As GBString In {Ticket.CompanyCode, Ticket.ProductType_CompanyCode, Ticket.CustomerType_CompanyCode, Ticket.Unit_CompanyCode, Group.CompanyCode, Contract.CompanyCode, ProductType.CompanyCode, CustomerType.CompanyCode, Unit.CompanyCode}
                Field.Value = "1"
            Next
            ' The ticket's product type, customer type and unit, as their windows make them.
            ProductType.Code.Value = "F"
            CustomerType.Code.Value = "T"
            Unit.Code.Value = "X"
            For Each Category As Object In {ProductType, CustomerType, Unit}
                Category.Label.Value = "Free time"
                Assert.True(Category.AddNew(True), GD.Error.ToString())
            Next
            Ticket.Label.Value = "Free time"
            Ticket.ProductType_Code.Value = "F"
            Ticket.CustomerType_Code.Value = "T"
            Ticket.Unit_Code.Value = "X"
            Assert.True(Ticket.AddNew(True), GD.Error.ToString())
            Group.Code.Value = "FTG"
            Group.Label.Value = "Free time"
            Group.GroupType_Code.Value = GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTARIF).Value
            Assert.True(Group.AddNew(True) AndAlso Group.LinkTicket(Ticket, True), GD.Error.ToString())
            For i As Integer = 0 To 1
                With PriceGroups(i)
                    .CompanyCode.Value = "1"
                    .Code.Value = {"FTA", "FTB"}(i)
                    .Label.Value = "Free time"
                    .PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed
                    .Calendar_CompanyCode.Value = "1"
                    .Calendar_Code.Value = "STAND"
                    .Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
                    .Group_CompanyCode.Value = "1"
                    .Group_Code.Value = "FTG"
                    .Group_Type.Value = Group.GroupType_Code.Value
                    Assert.True(.AddNew(True), GD.Error.ToString())
                End With
            Next
            ' Saved as mdiStandardContract saves it: the contract, then its price groups anew.
            Contract.Code.Value = "FTC"
            Contract.Label.Value = "Free time"
            GD.BeginTransaction()
            Dim Saved As Boolean = Contract.AddNew(True) AndAlso Contract.DeleteAllPG(False) AndAlso PriceGroups.All(Function(PG) Contract.AddLinkPG(PG, False))
            GD.EndTransaction(Saved)
            Assert.True(Saved, GD.Error.ToString())
            DefineLine("FREE", EExportType.EEFreeTimeTickets, ERefInfoCode.ERI_Contract_Code, "", "", ERefInfoCode.ERIFixedText, ";", "",
                       ERefInfoCode.ERIPriceGroupCode, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERI_Ticket_UsageCode, "", "")
            Dim folder As String = RunBatch(DefineBatch("FREE", EExportType.EEFreeTimeTickets, "FREE", ""))
            ' The company's other contracts, if any, write rows of their own.
            Assert.Equal({"FTC;FTA;FTX01", "FTC;FTA;FTX02", "FTC;FTB;FTX01", "FTC;FTB;FTX02"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")).Where(Function(l) l.StartsWith("FTC;")).OrderBy(Function(l) l).ToArray())
        Finally
            ' Only what this test made goes, as the lists' Delete removes it.
            For Each Definition As Object In {New BririRix.GLine, New BririRix.GTableExp, New BririRix.GExport, New BririRix.GBatch}
                Definition.CompanyCode = S("1")
                Definition.Code = S("FREE")
                Definition.Delete(True)
            Next
            Contract.Delete(True)
            For Each PG As GData.GPriceGroup In PriceGroups
                PG.Delete(True, True)
            Next
            Group.Delete(True)
            Ticket.Delete(True, True)
            Unit.Delete(True)
            CustomerType.Delete(True)
            ProductType.Delete(True)
            BririRix.GGlobal.GGEXPI.Company.Code.Value = Company
        End Try
    End Sub

    <Fact>
    Public Sub TranslationAndLimitAreApplied()
        Assert.True(Ready)
        ' The town goes out through a translation table; the limit keeps the customers that take
        ' orders (BX1 and BX3).
        Dim Translation As New BririRix.GTranslation
        Translation.CompanyCode = S(Company)
        Translation.Code = S("TOWN")
        Translation.Label = S("Town codes")
        Translation.RefInfo_Code = ERefInfoCode.ERI_CC_Town
        Assert.True(Translation.AddNew(True))
        For Each item As String() In {New String() {"Paris", "PAR"}, New String() {"Nice", "NCE"}, New String() {"Lyon", "LYS"}}
            Dim TranslationItem As New BririRix.GTranslationItem
            TranslationItem.CompanyCode = S(Company)
            TranslationItem.Translation_Code = S("TOWN")
            TranslationItem.Val = S(item(0))
            TranslationItem.ValTrans = S(item(1))
            Assert.True(BririRix.GGlobal.MTranslationItem.AddNew(TranslationItem, True))
        Next
        Dim Limit As New BririRix.GLimit
        Limit.CompanyCode = S(Company)
        Limit.Code = S("ORD")
        Limit.Label = S("Takes orders")
        Assert.True(Limit.AddNew(True))
        ' frmLimit replaces the criteria of the limit it saves.
        Assert.True(BririRix.GGlobal.MLimitCriteria.DeleteAllCriteriaFromLimit(Limit, True), BririRix.GGlobal.ErrMessage)
        Dim Criteria As New BririRix.GLimitCriteria
        Criteria.CompanyCode = S(Company)
        Criteria.Limit_Code = S("ORD")
        Criteria.Criteria = ERefCriteria.ERCCCOrderEntry
        Criteria.Comparison = EComparison.ECEgal
        Criteria.Val = S("1")
        Assert.True(BririRix.GGlobal.MLimitCriteria.AddNew(Criteria, True))
        DefineLine("LTOWN", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERI_CC_Town, "", "TOWN")
        Dim folder As String = RunBatch(DefineBatch("TOWN", EExportType.EETContractCustomer, "LTOWN", "ORD"))
        Assert.Equal({"BX1;PAR", "BX3;NCE"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")).OrderBy(Function(l) l).ToArray())
    End Sub

    ''' <summary>
    ''' A run with dates chosen (as the dates window leaves them) whose archive folder can't be made
    ''' fails; the next run, of a batch that needs no dates, then stores no last end date.
    ''' </summary>
    <Fact>
    Public Sub AFailedRunLeavesItsDatesToNoLaterRun()
        Assert.True(Ready)
        DefineLine("LSTALE", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "")
        Dim Blocked As BririRix.GBatch = DefineBatch("STALEA", EExportType.EETContractCustomer, "LSTALE", "")
        ' The archive path is a file, so no folder can be made in it.
        Directory.CreateDirectory(Archive)
        File.WriteAllText(Path.Combine(Archive, "STALEA.txt"), "")
        Blocked.ArchivePath = S(Path.Combine(Archive, "STALEA.txt"))
        Assert.True(Blocked.Update(True))
        BririRix.GGlobal.MBatch.StartDate = New GBDate
        BririRix.GGlobal.MBatch.EndDate = New GBDate
        BririRix.GGlobal.MBatch.StartDate.Value = #3/1/2024#
        BririRix.GGlobal.MBatch.EndDate.Value = #3/31/2024 11:59:59 PM#
        Assert.False(Blocked.Run())
        Dim Dateless As BririRix.GBatch = DefineBatch("STALEB", EExportType.EETContractCustomer, "LSTALE", "")
        RunBatch(Dateless)
        Assert.True(Dateless.Find(Logged(), Dateless.Code))
        Assert.True(Dateless.LastEndDate.DateIsNull, Dateless.LastEndDate.DateFormatString)
    End Sub

    ''' <summary>
    ''' The dates window of a batch whose table export has a working date, cancelled (the batch
    ''' list's Run), leaves its dates to no later run: a batch that needs none then stores no last
    ''' end date.
    ''' </summary>
    <Fact>
    Public Sub CancelledDatesAreLeftToNoLaterRun()
        Assert.True(Ready)
        DefineLine("LCANC", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "")
        Dim Dated As BririRix.GBatch = DefineBatch("CANCA", EExportType.EETContractCustomer, "LCANC", "")
        Dim TableExp As New BririRix.GTableExp
        Assert.True(TableExp.Find(S(Company), S("CANCA")))
        TableExp.WorkingDate = EWorkingDate.EWDInsertDate
        Assert.True(TableExp.Update(True))
        Dim Ticker As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler Ticker.Tick, Sub()
                                    Dim f As frmDates = Windows.Forms.Application.OpenForms.OfType(Of frmDates)().FirstOrDefault()
                                    If f Is Nothing Then Return
                                    Ticker.Stop()
                                    f.cmdCancel.PerformClick()
                                End Sub
        Ticker.Start()
        Assert.False(BririRix.GGlobal.MBatch.RunNotAutomatic(Dated))
        Dim Dateless As BririRix.GBatch = DefineBatch("CANCB", EExportType.EETContractCustomer, "LCANC", "")
        RunBatch(Dateless)
        Assert.True(Dateless.Find(Logged(), Dateless.Code))
        Assert.True(Dateless.LastEndDate.DateIsNull, Dateless.LastEndDate.DateFormatString)
    End Sub

    ''' <summary>
    ''' A counter as frmNumCounter saves it: current value 7, step 1 and no end value.
    ''' </summary>
    Private Shared Function DefineCounter(ByVal Code As String) As BririRix.GNumCounter
        Dim Counter As New BririRix.GNumCounter
        Counter.CompanyCode = S(Company)
        Counter.Code = S(Code)
        Counter.Label = S(Code)
        Counter.CurrentValue.Value = 7
        Counter.EndValue.SetNull()
        Assert.True(Counter.AddNew(True), BririRix.GGlobal.ErrMessage)
        Return Counter
    End Function

    <Fact>
    Public Sub ClientExportNumbersTheDallaBexClientsByACounter()
        Assert.True(Ready)
        DefineCounter("CLN")
        DefineLine("LCLI", EExportType.EEClient, ERefInfoCode.ERI_Client_Code, "", "", ERefInfoCode.ERIFixedText, ";", "",
                   ERefInfoCode.ERI_Client_Mailing, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERINumCounter, "CLN", "")
        Dim folder As String = RunBatch(DefineBatch("CLI", EExportType.EEClient, "LCLI", ""))
        Assert.Equal({"BX0000001;1;7", "BX0000002;0;8", "BX0000003;1;9"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")))
        ' The batch saves the counter forward, still with no end value.
        Dim Counter As New BririRix.GNumCounter
        Assert.True(Counter.Find(S(Company), S("CLN")), BririRix.GGlobal.ErrMessage)
        Assert.Equal(10.0, CDbl(Counter.CurrentValue.Value))
        Assert.True(Counter.EndValue.DoubleIsNull())
    End Sub

    <Fact>
    Public Sub CounterWithNoEndValueIsReadBack()
        Assert.True(Ready)
        DefineCounter("OPEN")
        Dim Counter As New BririRix.GNumCounter
        Assert.True(Counter.Find(S(Company), S("OPEN")), BririRix.GGlobal.ErrMessage)
        Assert.True(Counter.EndValue.DoubleIsNull())
        Assert.False(Counter.IsExceeded())
        Assert.Equal(7.0, CDbl(Counter.CurrentValue.Value))
    End Sub

    ''' <summary>
    ''' The batch window, opened as the batch list's New opens it, keeps the size it was laid out
    ''' with in Tahoma (Mono scales a form whose font it lacks, and moves the controls of a tab page
    ''' twice) and shows the exports tab's Add, Delete, Up and Down on that tab.
    ''' </summary>
    <Fact>
    Public Sub TheBatchWindowShowsTheExportButtonsOnTheirTab()
        Assert.True(Ready)
        Dim Size As Drawing.Size, Outside As New List(Of String)
        Dim Ticker As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler Ticker.Tick, Sub()
                                    Dim f As frmBatch = Windows.Forms.Application.OpenForms.OfType(Of frmBatch)().FirstOrDefault()
                                    If f Is Nothing Then Return
                                    Ticker.Stop()
                                    Size = f.ClientSize
                                    For Each b As Windows.Forms.Button In {f.cmdAdd, f.cmdDelete, f.cmdUp, f.cmdDown}
                                        If Not f.TabPage0.ClientRectangle.Contains(b.Bounds) Then Outside.Add(b.Name & " " & b.Bounds.ToString())
                                    Next
                                    f.Close()
                                End Sub
        Ticker.Start()
        Call New BririRix.GBatch().Show()
        Assert.Equal(New Drawing.Size(598, 411), Size)
        Assert.Empty(Outside)
    End Sub

    ''' <summary>
    ''' After a run, the batch window (as the batch list's Open opens it) shows the run on its
    ''' Archive tab with the run's three files.
    ''' </summary>
    <Fact>
    Public Sub TheArchiveTabListsTheFilesOfARun()
        DefineLine("LARC", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "")
        Dim Batch As BririRix.GBatch = DefineBatch("ARC", EExportType.EETContractCustomer, "LARC", "")
        RunBatch(Batch)
        Dim Runs As Integer = -1, Files As Integer = -1
        Dim Ticker As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler Ticker.Tick, Sub()
                                    Dim f As frmBatch = Windows.Forms.Application.OpenForms.OfType(Of frmBatch)().FirstOrDefault()
                                    If f Is Nothing Then Return
                                    Ticker.Stop()
                                    f.SSTab.SelectedTab = f.TabPage3
                                    Runs = f.lstHistory.Items.Count
                                    Files = f.lstFiles.Items.Count
                                    f.Close()
                                End Sub
        Ticker.Start()
        Batch.Show()
        Assert.Equal(1, Runs)
        Assert.Equal(3, Files)
    End Sub

End Class
