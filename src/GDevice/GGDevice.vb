' Entry point for device configuration and print requests. Init finds GDevice.ini (a per-season
' copy when a season is active), reads the version, message-database and DSN settings, opens the
' message catalogue and database, creates the PRINT working folders, and then loads printers,
' supports, readers, views, camera, payment terminal, display, invoicing printer, cash drawer and
' fiscal device. Save does the reverse, rewriting the whole GDevice.ini from the in-memory
' collections. Most other members pass straight to MRequest, MMessage, MDB, MPhoto or MDisplay, or
' build item lists from numbered message-catalogue domains. Init must succeed before those members
' are used, since the constructor only creates uninitialised objects.
Imports SelraLia
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Collections.Specialized

Public Class GGDevice
    ''' -------------------------------------------------------------------------------------------
    ''' <summary>Possible error codes</summary>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------------------------------
    Private Enum mError
        EFindReader = 1
    End Enum

    ''' <summary>
    ''' Copied from the global GB.Error in Init and again in Save. FindIWinPrinterInConfig writes to
    ''' it, and Init runs that method only after this field is set.
    ''' </summary>
    Public [Error] As GBasic.GError

    ''' <summary>
    ''' These are relative folders under GB.GLocalPath. CountRequestWait, CountRequestInProcess and
    ''' DeletePhoto combine them with that root, and Init creates them together with PRINT\OUT.
    ''' </summary>
    Public Const PathPrint As String = "PRINT"
    Public Const PathWait As String = "PRINT\WAIT"
    Public Const PathInProcess As String = "PRINT\INPROCESS"
    Public Const PathPhoto As String = "PRINT\PHOTO"

    ''' <summary>
    ''' Read from [Database] Message, with a default of Message\GMGDevice.mdb. It is resolved
    ''' against G7Path, not GLocalPath, and Save writes it back exactly as read.
    ''' </summary>
    Public PathMessage As String
    ''' <summary>
    ''' Read from [Database] GDevice, with a default of GDevice. ConnectDB passes it to MDB.Init, so
    ''' it must be read before ConnectDB runs.
    ''' </summary>
    Public DSN As String
    Public Config As GBasic.GConfig

    ''' <summary>
    ''' Holds the invoicing printer name. FindIWinPrinterInConfig sets it only when the configured
    ''' name matches an installed printer, and AddNewIWinPrinter sets it with no check. Save writes
    ''' it into [WinPrinters].
    ''' </summary>
    Private mvarIWinPrinterName As String
    ''' <summary>
    ''' A cached copy of [TouchScreen] Used. Save writes it back as the text True or False, because
    ''' &amp; converts a Boolean to its name.
    ''' </summary>
    Private mvarTouchScreen As Boolean

    Public FiscalDevice As GFiscalDevice

    ''' <summary>
    ''' Returns Nothing, which is the enum's zero value, when no MDB exists, for example after
    ''' DisconnectDB.
    ''' </summary>
    Public ReadOnly Property BaseType As GBasic.GDeclaration.EDBDriverType
        Get
            If MDB IsNot Nothing Then Return MDB.BaseType
            Return Nothing
        End Get
    End Property

    'Printer
    Private PrinterCode As Short

    'Missing PrinterType is the PrinterCode shared by all DistantPrinter
    Private DistantePrinterCode As Short
    Private NumberofDistantPrinter As Short

    'Readers
    Private ReaderCode As Short

    'Version de GDevice
    Private GVersion As String

    ''' <summary>
    ''' A shared trace source, so every instance writes request traces to the same GTSKPrinting
    ''' source through TraceWithRequest.
    ''' </summary>
    Public Shared TracePrintEngine As GTrace = New GTrace(TraceSourceEnum.GTSKPrinting)

    ''' <summary>
    ''' Looks up the label in message domain 23, using the enum's numeric value as the message code.
    ''' </summary>
    Public Function GetWaitForTicketModeLabel(ByVal mode As GDeclaration.WaitForTicketModeEnum) As String
        Return MMessage.FindMessage(23, mode)
    End Function

    ''' <summary>
    ''' The display types are domain 19 of the catalogue, the one that GuiDevice's display window lists.
    ''' </summary>
    Public Function GetDisplayTypeLabel(ByVal displayType As GDeclaration.EDisplayType) As String
        Return MMessage.FindMessage(19, displayType)
    End Function

    Public Function GetRequest(ByRef File As String, ByRef Request As GRequest) As Boolean
        Return MRequest.FindRequest(File, Request)
    End Function

    Public Function GetStatus(ByVal StatCode As GDeclaration.ERequestStatus) As String
        Return GRequest.GetStatus(StatCode)
    End Function

    Public Function GetRequestType(ByVal RequestType As GDeclaration.ERequestType) As String
        ' Negative request types are replaced by ERTNone, so the domain 13 lookup never receives a
        ' negative code.
        If RequestType < 0 Then RequestType = GDeclaration.ERequestType.ERTNone
        Return MMessage.FindMessage(13, RequestType)
    End Function

    Public Function ConnectDB() As Boolean
        ' Replaces MDB with a fresh GMDB on every call and returns MDB.Init's result. DSN must
        ' already hold the configured name.
        MDB = New GBasic.GMDB
        Return MDB.Init(DSN)
    End Function

    Public Sub DisconnectDB()
        ' Returns at once when there is no connection, so repeated calls do nothing. Clearing MDB
        ' makes BaseType report Nothing afterwards.
        If MDB Is Nothing Then Return
        MDB.Dispose()
        MDB = Nothing
    End Sub

    ''' <summary>
    ''' Only creates the objects. Config.Init and MMessage.Init run later in Init, and ConnectDB
    ''' there replaces this MDB with another instance.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'Set all declared classes
        Config = New GBasic.GConfig
        MDB = New GBasic.GMDB
        MMessage = New GBasic.GMMessage
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Function FindRequestInProcess(ByRef CashDeskCode As GBasic.GBString, ByRef NumRequest As GBasic.GBString, ByRef LocalPrinterCode As Short, ByRef DistantPrinterCode As Short, ByRef Request As GRequest) As Boolean
        Return MRequest.FindRequestInProcess(CashDeskCode, NumRequest, LocalPrinterCode, DistantPrinterCode, Request)
    End Function

    Public Function FindRequestInWait(ByRef CashDeskCode As GBasic.GBString, ByRef NumRequest As GBasic.GBString, ByRef LocalPrinterCode As Short, ByRef DistantPrinterCode As Short, ByRef Request As GRequest) As Boolean
        Return MRequest.FindRequestInWait(CashDeskCode, NumRequest, LocalPrinterCode, DistantPrinterCode, Request)
    End Function

    Public Function FindRequest(ByRef Path As String, ByRef Request As GRequest) As Boolean
        Return MRequest.FindRequest(Path, Request)
    End Function

    Public Function FindRequestWait(ByVal Request As GRequest) As Boolean
        Return MRequest.FindRequestWait(Request)
    End Function

    ''' <summary>
    ''' Counts the files matching pattern (all files by default) in GLocalPath\PRINT\WAIT.
    ''' </summary>
    Public Function CountRequestWait(Optional ByRef pattern As String = "*.*") As Integer
        Dim Dir As New GBasic.GDirectory
        Dir.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, PathWait)
        Return Dir.NumberOfFiles(pattern)
    End Function

    ''' <summary>
    ''' Counts the files matching pattern in GLocalPath\PRINT\INPROCESS.
    ''' </summary>
    Public Function CountRequestInProcess(Optional ByRef pattern As String = "*.*") As Integer
        Dim Dir As New GBasic.GDirectory
        Dir.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, PathInProcess)
        Return Dir.NumberOfFiles(pattern)
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>Initializes all referenced classes and the class itself.</summary>
    ''' <returns>True: on success, otherwise false</returns>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------------------------------
    Public Function Init() As Boolean
        ' GGlobal.InitOk is global, not per instance. Once any instance has initialised, Init on
        ' every instance returns True at once and reads nothing.
        If GGlobal.InitOk Then Return True
        ' GB.Init must succeed first, because GLocalPath, G7Path and ActiveSeasonCode used below
        ' come from it.
        If Not UpgradeSupport.GBasicGBGlobal_definst.GB.Init(True) Then Return False
        [Error] = UpgradeSupport.GBasicGBGlobal_definst.GB.Error

        Dim ConfigFile As String
        ' With an active season, for example S1, the file used is
        ' GLocalPath\LocalIni\S1\GDevice.ini. On first use it is created as a copy of
        ' LocalIni\GDevice.ini, and later runs keep the season copy even if the base file changes.
        If UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode <> "" Then
            'Mise à jour de GDevice.ini du répertoire de la saison active
            Dim DirSeason As New GBasic.GDirectory
            Dim FileSourceConfig As New GBasic.GBasicFile
            Dim FileTargetConfig As New GBasic.GBasicFile
            DirSeason.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni")
            DirSeason.Root = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(DirSeason.Root, UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode)
            If Not DirSeason.IsAccessible Then
                DirSeason.Create()
            End If
            FileTargetConfig.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(DirSeason.Root, "GDevice.ini")
            If Not FileTargetConfig.IsAccessible() Then
                FileSourceConfig.Path = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\GDevice.ini")
                FileSourceConfig.Copy(FileTargetConfig.Path, True)
            End If
            ConfigFile = FileTargetConfig.Path
        Else
            ConfigFile = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\GDevice.ini")
        End If

        Config.Init(ConfigFile)
        ' A missing Version key in [Ixnorel] is treated as an unreadable configuration file and
        ' stops Init.
        If Not Config.ReadString("Ixnorel", "Version", "", GVersion) Then
            UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMFile) & " GDevice.ini", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If

        ' The ReadString result is not checked here. Only a failing MMessage.Init stops Init.
        Config.ReadString("Database", "Message", "Message\GMGDevice.mdb", PathMessage)
        If Not MMessage.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, PathMessage)) Then
            UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMDataBase) & " GDevice", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If

        Config.ReadString("Database", "GDevice", "GDevice", DSN)
        If Not ConnectDB() Then
            UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMFile) & " GDevice.mdb", Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End If

        ' These run only after the message catalogue and database are open, and before the printer
        ' and reader loaders below.
        GPrinterType.Init()
        GReaderType.Init()

        Try
            ' Directory.CreateDirectory does nothing for a folder that already exists, so running
            ' Init again keeps any pending request files. Any exception makes Init fail without
            ' setting InitOk.
            Directory.CreateDirectory(Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "PRINT\INPROCESS"))
            Directory.CreateDirectory(Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "PRINT\OUT"))
            Directory.CreateDirectory(Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "PRINT\WAIT"))
            Directory.CreateDirectory(Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "PRINT\PHOTO"))
        Catch ex As Exception
            UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage("CreateDirectory Error: " & ex.ToString, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try

        GPrinter.LoadPrinters(Config)
        GDSupport.LoadSupports(Config, GDeclaration.SupportTypeEnum.Print)
        GDSupport.LoadSupports(Config, GDeclaration.SupportTypeEnum.Cancel)
        GReader.LoadAllReaders(Config)
        GDSupportView.LoadViewSupports(Config)
        MPhoto.LoadCameraConfig()
        GPT.LoadPT()
        MDisplay.FindDisplayInConfig()
        ' This must come after [Error] is assigned at the top of Init, because its catch block
        ' writes to [Error].
        FindIWinPrinterInConfig()
        GCashDrawer.LoadCashDrawer()
        ' A new GFiscalDevice is created on each successful pass through Init and filled from the
        ' same Config.
        FiscalDevice = New GFiscalDevice
        FiscalDevice.LoadConfig(Config)

        ' Set only at the very end, so a failure at any earlier step leaves it False and the next
        ' Init starts again from the beginning.
        GGlobal.InitOk = True
        Return True
    End Function

    ''' <summary>
    ''' Clears the four loaded collections but not GGlobal.InitOk. A following Init therefore
    ''' returns True without reloading them.
    ''' </summary>
    Public Sub ResetPrintersAndReaders()
        GDSupport.Reset()
        GDSupportView.Reset()
        GReader.Reset()
        GPrinter.Reset()
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>Save GDevice.ini</summary>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------------------------------
    Public Function Save() As Boolean
        Dim RefreshListPaper As New Collection
        [Error] = UpgradeSupport.GBasicGBGlobal_definst.GB.Error

        ' The target is always LocalIni\<ActiveSeasonCode>\GDevice.ini, built directly from the
        ' season code.
        Dim ConfigFile As String = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode)
        ConfigFile = UpgradeSupport.GBasicGBGlobal_definst.GB.ConcatDirectoryFile(ConfigFile, "GDevice.ini")
        Dim WriteFile As StreamWriter

        Dim ln As String
        Dim nbPrinter As Integer
        Dim i As Integer, j As Integer

        'Ouverture du fichier
        Try
            ' Opens the file for overwrite (append False) with UTF-16 encoding. If opening fails,
            ' [Error] is filled, False is returned and nothing is written.
            WriteFile = New StreamWriter(ConfigFile, False, System.Text.Encoding.Unicode)
        Catch ex As System.Exception
            'File open failure
            [Error].InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, "GGDevice", "Save", "GDevice.ini")
            Return False
        End Try

        'Récupère les sociétés des imprimantes principales et des répondeurs
        Dim companies = GDSupport.GetCompanies()

        'Ajoute les sociétés des vues au cas où il n'y aurait pas de réponse associée.
        For Each supportView In GDSupportView.GetAll
            If Not companies.Contains(supportView.CompanyCode) Then
                companies.Add(supportView.CompanyCode)
            End If
        Next

        ' Each section string ends with vbNewLine, and WriteLine adds another line break, which
        ' leaves a blank line between sections.
        ln = "[Ixnorel]" & vbNewLine
        ln = ln & "Version=" & GVersion & "" & vbNewLine

        WriteFile.WriteLine(ln)

        ln = "[Database]" & vbNewLine
        ln = ln & "GDevice=" & DSN & vbNewLine
        ' DriverType is always written with an empty value.
        ln = ln & "DriverType=" & vbNewLine
        ln = ln & "Message=" & PathMessage & vbNewLine

        WriteFile.WriteLine(ln)

        ln = "[Device]" & vbNewLine

        ' nbPrinter holds the company count, which is written as NumberOfCompany.
        nbPrinter = companies.Count

        ln = ln & "NumberOfCompany=" & nbPrinter & vbNewLine
        ln = ln & "NumberOfPrinter=" & GPrinter.GetAllPrinters.Length.ToString & vbNewLine
        ln = ln & "NumberOfReader=" & GReader.GetAllReaders.Length.ToString & vbNewLine

        WriteFile.WriteLine(ln)

        ''' ====================================== boucle imprimante
        For Each printer In GPrinter.GetAllPrinters
            ln = "[Printer" & printer.LocalPrinterCode & "]" & vbNewLine
            ln = ln & "Type=" & printer.PrinterTypeCode & vbNewLine

            ' A printer whose Connection differs from GLocalPath is written as distant
            ' (Connection, distant printer code and Name). Otherwise the local keys Name, Param,
            ' dx, dy and cut are written.
            If printer.Connection <> UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath Then
                ln = ln & "Connection=" & printer.Connection & vbNewLine

                ln = ln & "Printer=" & printer.DistantPrinterCode & vbNewLine

                ln = ln & "Name=" & printer.PrinterName & vbNewLine
            Else
                ln = ln & "Name=" & printer.PrinterName & vbNewLine
                ln = ln & "Param=" & printer.Param & vbNewLine
                ln = ln & "dx=" & printer.dx & vbNewLine
                ln = ln & "dy=" & printer.dy & vbNewLine
                ln = ln & "cut=" & printer.cut
            End If

            WriteFile.WriteLine(ln)

            ' For each paper source the printer type supports, the matching papers are joined into
            ' one line. For example, papers (C1,P1) and (C2,P5) on source X give
            ' PaperSource_X=C1-P1,C2-P5. A source with no matching paper writes no line.
            For Each papersource In printer.PrinterType.PrinterSources
                ln = ""
                ' Papers is indexed from 1 to Count.
                For j = 1 To printer.Papers.Count
                    If printer.Papers.Item(j).PaperSourceCode = papersource.Value Then
                        If ln = "" Then
                            ln = "PaperSource_" & papersource.ToSQL & "="
                        Else
                            ln = ln & ","
                        End If
                        ln = ln & printer.Papers.Item(j).CompanyCode.Value & "-" & printer.Papers.Item(j).PaperCode.Value
                    End If
                Next

                If ln <> "" Then
                    WriteFile.WriteLine(ln)
                    ln = ""
                End If
            Next

            ' WriteLine of vbNewLine emits two line breaks, which separates printer sections.
            ln = vbNewLine

            WriteFile.WriteLine(ln)
        Next

        ' Print and Cancel supports are written as separate section series, each numbered from 1
        ' over the same company list.
        SaveSupports(companies, WriteFile, GDeclaration.SupportTypeEnum.Print)
        SaveSupports(companies, WriteFile, GDeclaration.SupportTypeEnum.Cancel)

        ''' ====================================== boucle lecteur
        For Each Reader In GReader.GetAllReaders
            ln = "[Reader" & Reader.ReaderCode & "]" & vbNewLine

            ln = ln & "Type=" & Reader.ReaderType.Code & vbNewLine
            ln = ln & "Name=" & Reader.ReaderName & vbNewLine
            ln = ln & "Param=" & Reader.Param & vbNewLine
            ln = ln & "TimeOut=" & Reader.TimeOut & vbNewLine
            ' Swalling is stored as 1 or 0.
            If Reader.Swalling Then
                ln = ln & "Swalling=1" & vbNewLine
            Else
                ln = ln & "Swalling=0"
            End If

            WriteFile.WriteLine(ln)

            ln = vbNewLine

            WriteFile.WriteLine(ln)
        Next

        SaveSupportsView(companies, WriteFile)

        Dim Camera As New GCamera
        ' The [Camera] section is written only when MPhoto.FindCamera finds a camera. ExistCamera
        ' is then always 1, and DirectShow is written as 1 or 0.
        If MPhoto.FindCamera(Camera) Then
            ln = "[Camera]" & vbNewLine &
                 "ExistCamera=" & 1 & vbNewLine &
                 "NumDriver=" & Camera.NumDriver & vbNewLine &
                 "DirectShow=" & IIf(Camera.DirectShow, 1, 0) & vbNewLine
            WriteFile.WriteLine(ln)
        End If

        Dim PT As GPT = GPT.FindPT()
        ' CShort(True) is -1, so negating it writes 1 for True and 0 for False. Payment lines are
        ' numbered from 1. For example, two links give NbPayments=2 followed by Payment1 and
        ' Payment2, each written as G7Type,PTMode.
        ln = "[PaymentTerminal]" & vbNewLine &
             "Automatic=" & -CShort(PT.Automatic) & vbNewLine &
             "PTType_Code=" & PT.PTCode & vbNewLine &
             "Param=" & PT.Param & vbNewLine &
             "Wait=" & -CShort(PT.wait) & vbNewLine &
             "Question=" & PT.Question & vbNewLine &
             "NbPayments=" & PT.PaymentLinks.Length & vbNewLine
        For i = 0 To PT.PaymentLinks.Length - 1
            ln = ln & "Payment" & i + 1 & "=" & PT.PaymentLinks(i).G7Type & "," & PT.PaymentLinks(i).PTMode & vbNewLine
        Next
        WriteFile.WriteLine(ln)

        Dim Display As New GDisplay
        ' The FindDisplay result is not checked. The section is written from whatever Display
        ' holds afterwards.
        MDisplay.FindDisplay(Display)
        ln = "[Display]" & vbNewLine &
             "ExistDisplay=" & -CShort(Display.ExistDisplay) & vbNewLine &
             "DisplayType_Code=" & Display.DisplayType.Code & vbNewLine &
             "DisplayType_Label=" & Display.DisplayType.Label.Value & vbNewLine &
             "Param=" & Display.Param & vbNewLine &
             "Message=" & Display.Message & vbNewLine
        WriteFile.WriteLine(ln)

        ' The name is followed by two commas. FindIWinPrinterInConfig reads back only the first
        ' comma-separated item.
        ln = "[WinPrinters]" & vbNewLine &
             "Invoicing=" & mvarIWinPrinterName & ",," & vbNewLine
        WriteFile.WriteLine(ln)

        ln = "[TouchScreen]" & vbNewLine & _
             "Used=" & mvarTouchScreen & vbNewLine
        ' The cash drawer and fiscal device text is appended to the [TouchScreen] string, and all
        ' of it goes out in one final WriteLine.
        ln += GCashDrawer.SaveCashDrawer()

        ln += FiscalDevice.SaveConfig()

        WriteFile.WriteLine(ln)
        ' The file is flushed and closed only on this path. An exception thrown during the writes
        ' above leaves it to propagate.
        WriteFile.Flush()
        WriteFile.Close()
        WriteFile.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' For each company, writes a [Company&lt;i&gt;] or [CancelCompany&lt;i&gt;] header and
    ''' Company=&lt;code&gt;, then one SupportCode=PrinterCode,PaperSource line per support of that
    ''' type for that company. For example, support S on printer 2, source 1, gives S=2,1. A company
    ''' with no supports of this type still gets a header.
    ''' </summary>
    Private Sub SaveSupports(Companies As StringCollection, File As StreamWriter, type As GDeclaration.SupportTypeEnum)
        Dim company As String
        Dim i As Integer

        i = 1

        Dim enumerator = Companies.GetEnumerator
        While enumerator.MoveNext
            company = enumerator.Current
            ' IIf returns Object, so CStr turns the chosen section name back into a String before
            ' it is concatenated.
            Dim ln = "[" & CStr(IIf(type = GDeclaration.SupportTypeEnum.Cancel, "CancelCompany", "Company")) & i & "]" & vbNewLine
            ln = ln & "Company=" & company & vbNewLine

            For Each supp In GDSupport.GetAll(type)
                If supp.CompanyCode = company Then
                    ln = ln & supp.SupportCode & "=" & supp.PrinterCode
                    ln = ln & "," & supp.PaperSource & vbNewLine
                End If
            Next

            File.WriteLine(ln)
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Same layout as SaveSupports, but under [ViewCompany&lt;i&gt;] headers and with ReaderCode in
    ''' place of PrinterCode.
    ''' </summary>
    Private Sub SaveSupportsView(Companies As StringCollection, File As StreamWriter)
        Dim company As String
        Dim i As Integer

        i = 1
        Dim enumerator = Companies.GetEnumerator
        While enumerator.MoveNext
            company = enumerator.Current
            Dim ln = "[ViewCompany" & i & "]" & vbNewLine
            ln = ln & "Company=" & company & vbNewLine

            For Each supp In GDSupportView.GetAll()
                If supp.CompanyCode = company Then
                    ln = ln & supp.SupportCode & "=" & supp.ReaderCode
                    ln = ln & "," & supp.PaperSource & vbNewLine
                End If
            Next

            File.WriteLine(ln)
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Reads the printers from another configuration file through a separate GConfig. This
    ''' instance's Config and loaded printers are left untouched.
    ''' </summary>
    Public Shared Function FindAllDistantPrinters(filename As String) As GPrinter()
        Dim distantConfig = New GBasic.GConfig
        distantConfig.Init(filename)
        Return GPrinter.GetAllPrintersFromConfig(distantConfig).ToArray()
    End Function

    Public Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    ''' <summary>
    ''' The result flag is passed to MDB.EndTransaction unchanged.
    ''' </summary>
    Public Function EndTransaction(ByRef result As Boolean) As Boolean
        Return MDB.EndTransaction(result)
    End Function

    Public Function ExecuteQueryWithResult(ByRef Query As String, ByRef result As GBasic.GMDBResultSet, ByRef nbr As Integer) As Boolean
        Return MDB.ExecuteQueryWithResult(Query, result, nbr)
    End Function

    Public Function StartPausePrint(ByRef LocalPrinterCode As Short) As Boolean
        Return MRequest.StartPausePrint(LocalPrinterCode)
    End Function

    Public Function StopPausePrint(ByRef LocalPrinterCode As Short) As Boolean
        Return MRequest.StopPausePrint(LocalPrinterCode)
    End Function

    Public Function GetPausePrint() As Boolean
        Return MRequest.GetPausePrint()
    End Function

    ''' <summary>
    ''' The criterion string is passed to MRequest.CancelRequest as given.
    ''' </summary>
    Public Sub CancelRequest(ByRef Critere As String)
        MRequest.CancelRequest(Critere)
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>Delete Photo files depending on the pattern.</summary>
    ''' <param name="critere"></param>
    ''' <remarks></remarks>
    ''' <example>GGDevice.DeletePhoto("000-12345.bmp")</example>
    ''' -------------------------------------------------------------------------------------------
    Public Sub DeletePhoto(ByVal critere As String)
        ' The pattern is matched inside GLocalPath\PRINT\PHOTO. Any exception, such as a missing
        ' folder or a locked file, ends the loop silently and leaves the remaining matches in
        ' place.
        Try
            For Each photo In Directory.GetFiles(Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, PathPhoto), critere)
                File.Delete(photo)
            Next
        Catch
        End Try
    End Sub

    Public Function FindPapers(ByRef key As String, ByRef Papers As GCollectionGDevPaper, ByRef Paper As GDevPaper) As Boolean
        ' If Papers.Item raises for the key, control jumps to L0, which sets Paper to Nothing and
        ' returns False. Return True keeps the success path from reaching L0.
        On Error GoTo L0

        Paper = Papers.Item(key)
        Return True
L0:
        Paper = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Walks message domain 12 with FindFirstMessage and FindNextMessage, which share one GMessage
    ''' as a cursor. Each message code becomes an item Code and its text the Label. The list is
    ''' empty when the domain has no messages.
    ''' </summary>
    Public Function MakeItemListPaperSource() As GBasic.GItemList
        Dim result As New GBasic.GItemList

        Dim message As New GBasic.GMessage
        If MMessage.FindFirstMessage(12, message) Then
            Do
                Dim item As New GBasic.GItem
                item.Code = message.Code.ToString
                item.Label = message.Message
                result.Add(item)
            Loop While MMessage.FindNextMessage(message)
        End If
        Return result
    End Function

    ''' <summary>
    ''' A single lookup in the same domain 12 that MakeItemListPaperSource walks.
    ''' </summary>
    Public Function FindPaperSourceLabel(ByVal PaperSource As GDeclaration.EPaperSource) As String
        Return MMessage.FindMessage(12, PaperSource)
    End Function

    Public Function FindCamera(ByRef Camera As GCamera) As Boolean
        Return MPhoto.FindCamera(Camera)
    End Function

    Public Sub DeleteCamera()
        MPhoto.DeleteCamera()
    End Sub

    Public Sub AddNewCamera(ByVal numDriver As Integer, ByVal directShow As Boolean)
        MPhoto.AddNewCamera(numDriver, directShow)
    End Sub

    Public Function FindDisplay(ByVal Display As GDisplay) As Boolean
        Return MDisplay.FindDisplay(Display)
    End Function

    Public Sub AddNewDisplay(ByVal Display As GDisplay)
        MDisplay.AddNewDisplay(Display)
    End Sub

    ''' <summary>
    ''' Stores the name with no check against installed printers. It is written to disk only by
    ''' Save.
    ''' </summary>
    Public Sub AddNewIWinPrinter(ByVal IWinPrinterName As String)
        mvarIWinPrinterName = IWinPrinterName
    End Sub

    Public Function FindIWinPrinter() As String
        Return mvarIWinPrinterName
    End Function

    Private Sub FindIWinPrinterInConfig()
        Dim defvalue As String = ""
        mvarIWinPrinterName = ""
        ' defvalue serves as both the default and the output of ReadString. A value such as Name,,
        ' splits into three items, and only the first is used.
        If Config.ReadString("WinPrinters", "Invoicing", defvalue, defvalue) Then
            Dim items = Split(defvalue, ",")
            ' Skips the lookup only when the split yields a single empty item, in which case the
            ' name stays empty.
            If items.GetUpperBound(0) <> 0 OrElse items(0) <> "" Then
                Dim devName As String
                devName = items(0)
                Try
                    For Each printerName As String In PrinterSettings.InstalledPrinters
                        ' The comparison ignores case. The stored name keeps the configuration's
                        ' spelling, not the installed printer's.
                        If String.Compare(devName, printerName, True) = 0 Then
                            mvarIWinPrinterName = devName
                            Exit Sub
                        End If
                    Next
                Catch ex As Exception
                    ' If enumeration fails, the error is logged through [Error] and the name stays
                    ' empty.
                    [Error].InitWithStringAndLog(SelraLia.TraceLevel.Error, "Error enumerating Printing.PrinterSettings.InstalledPrinters", "GGDevice", "FindIWinPrinterInConfig", ex.ToString)
                End Try
            End If
        End If
    End Sub

    Public Function TouchScreenIsUsed() As Boolean
        ' Rereads the key on every call and refreshes mvarTouchScreen. If the read fails, it
        ' returns False.
        If Not Config.ReadBoolean("TouchScreen", "Used", False, mvarTouchScreen) Then
            Return False
        Else
            Return mvarTouchScreen
        End If
    End Function

    Public Sub AddNewTouchScreen(ByVal used As Boolean)
        If Config Is Nothing Then Exit Sub

        mvarTouchScreen = used
        ' Writes straight to Config as well as to the field, so the value does not depend on a
        ' later Save.
        Config.WriteBoolean("TouchScreen", "Used", used)
    End Sub

    'LastTicketNumberNumber
    '**********************
    Public Function FindLastTicketNumber(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskCode As GBasic.GBString, ByRef LastTicketNumber As GLastTicketNumber) As Boolean
        Dim Query As String
        Dim Results As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer

        Query = "SELECT * FROM LastTicketNumber"
        ' Both keys are rendered through VBtoSQL and concatenated into the query.
        Query = Query & " WHERE CompanyCode=" & CompanyCode.VBtoSQL
        Query = Query & " AND CashDeskCode=" & CashDeskCode.VBtoSQL

        ' Success needs the query to run and to return exactly one row. With zero or several rows
        ' the result is False and LastTicketNumber is left unchanged. And is not short-circuit, so
        ' Nbr is tested even when the query fails.
        FindLastTicketNumber = MDB.ExecuteQueryWithResult(Query, Results, Nbr) And Nbr = 1
        If FindLastTicketNumber Then
            ' A caller may pass Nothing, and a new GLastTicketNumber is then created and returned
            ' through the ByRef parameter.
            If LastTicketNumber Is Nothing Then LastTicketNumber = New GLastTicketNumber
            LastTicketNumber.CompanyCode.SQLToVB(Results.rdoColumns("CompanyCode").Value)
            LastTicketNumber.CashDeskCode.SQLToVB(Results.rdoColumns("CashDeskCode").Value)
            LastTicketNumber.TicketNumber.SQLToVB(Results.rdoColumns("TicketNumber").Value)
        End If
        ' The result set is closed on both the success and failure paths whenever one was
        ' returned.
        If Results IsNot Nothing Then Results.Close()
    End Function

    Public Function SaveLastTicketNumber(ByVal CompanyCode As GBasic.GBString, ByVal CashDeskCode As GBasic.GBString, ByVal LastTicketNumber As Integer) As Boolean
        Dim FirstDate As New GBasic.GBDate
        Dim Query As String

        Dim DbLastTicketNumber As New GLastTicketNumber

        'Cherche le n° compteur ticket dans la BD
        SaveLastTicketNumber = FindLastTicketNumber(CompanyCode, CashDeskCode, DbLastTicketNumber)

        'Si la clé est trouvée la modifie
        If SaveLastTicketNumber Then
            Query = "UPDATE LastTicketNumber SET TicketNumber=" & LastTicketNumber
            Query = Query & ", LastDate=" & FirstDate.DateTimeVBtoSQL(MDB.BaseType)
            Query = Query & " WHERE CompanyCode=" & CompanyCode.VBtoSQL
            Query = Query & " AND CashDeskCode=" & CashDeskCode.VBtoSQL
            SaveLastTicketNumber = MDB.ExecuteQuery(Query)
        End If

        'Si la clé n'est pas trouvée la créé
        If Not SaveLastTicketNumber Then
            Query = "INSERT INTO LastTicketNumber (CompanyCode, CashDeskCode, TicketNumber,"
            Query = Query & " FirstDate, LastDate) VALUES ("
            Query = Query & CompanyCode.VBtoSQL & ", "
            Query = Query & CashDeskCode.VBtoSQL & ", "
            Query = Query & LastTicketNumber & ", "
            Query = Query & FirstDate.DateTimeVBtoSQL(MDB.BaseType) & ", "
            Query = Query & FirstDate.DateTimeVBtoSQL(MDB.BaseType) & ")"
            SaveLastTicketNumber = MDB.ExecuteQuery(Query)
        End If
    End Function

    Public Function GetDefaultChips() As GDeclaration.EChipType()
        ' Ten chip types. Their order sets the order of the list MakeItemListChips builds when
        ' includeSerialOnly is False.
        Return {GDeclaration.EChipType.Flexspace,
                GDeclaration.EChipType.AxessCompatibleTI,
                GDeclaration.EChipType.AxessCompatibleInfineon,
                GDeclaration.EChipType.KCV4050,
                GDeclaration.EChipType.SwatchV4050,
                GDeclaration.EChipType.KCISOCombiLegic,
                GDeclaration.EChipType.KCEco,
                GDeclaration.EChipType.KeyTicket,
                GDeclaration.EChipType.KCISO,
                GDeclaration.EChipType.KCISODual}
    End Function

    Public Function MakeItemListChips(includeSerialOnly As Boolean) As GBasic.GItemList
        Dim result As New GBasic.GItemList

        ' When includeSerialOnly is False, the list holds only the default chips, each labelled
        ' from domain 16. Otherwise it holds every message in domain 16.
        If Not includeSerialOnly Then
            For Each id In GetDefaultChips()
                Dim item As New GBasic.GItem

                item.Code = CInt(id).ToString

                ' PadLeft(2) right-aligns the numeric code in two characters, so code 7 gives a
                ' label of " 7" plus a space and the text, while code 12 is unchanged.
                item.Label = item.Code.PadLeft(2) & " " & MMessage.FindMessage(16, id)

                result.Add(item)
            Next
            Return result
        End If

        Dim message As New GBasic.GMessage
        If MMessage.FindFirstMessage(16, message) Then
            Do
                Dim item As New GBasic.GItem

                item.Code = message.Code.ToString

                item.Label = item.Code.PadLeft(2) & " " & message.Message

                result.Add(item)
            Loop While MMessage.FindNextMessage(message)
        End If

        Return result
    End Function

    Public Function MakeItemListManufacturers(withCode As Boolean) As GBasic.GItemList
        Dim result As New GBasic.GItemList

        Dim message As New GBasic.GMessage
        If MMessage.FindFirstMessage(22, message) Then
            Do
                Dim item As New GBasic.GItem
                item.Code = message.Code.ToString
                ' withCode adds the same two-character padded code prefix used for chips.
                If withCode Then
                    item.Label = item.Code.PadLeft(2) & " " & message.Message
                Else
                    item.Label = message.Message
                End If
                result.Add(item)
            Loop While MMessage.FindNextMessage(message)
        End If
        Return result
    End Function


    Public Shared Function CalculateCheckDigit(ByVal ChipID As GDeclaration.EChipType, ByVal SerialNumber As String) As Integer
        ' The chip ID's numeric text and the serial number are both passed to GGBasic.LuhnCheck,
        ' which computes the digit.
        Return GBasic.GGBasic.LuhnCheck(CInt(ChipID).ToString, SerialNumber)
    End Function

    Public Shared Function MakeSerialNumberWithoutCheckDigit(ByVal ChipID As GDeclaration.EChipType, ByVal SerialNumber As String) As String
        Return CInt(ChipID).ToString & "-" & SerialNumber
    End Function

    Public Shared Function MakeSerialNumberWithCheckDigit(ByVal ChipID As GDeclaration.EChipType, ByVal SerialNumber As String) As String
        ' For a chip ID that converts to 5 and serial 123456, this returns 5-123456- followed by
        ' the check digit.
        Return CInt(ChipID).ToString & "-" & SerialNumber & "-" & CalculateCheckDigit(ChipID, SerialNumber).ToString
    End Function

    Public Shared Function ExtractChipIdAndSerialNumber(ByVal Value As String, ByRef ChipId As GDeclaration.EChipType, ByRef SerialNumber As String) As Boolean
        ' A Nothing value is rejected before any string operation.
        If Value Is Nothing Then Return False

        'Delete tag
        Dim ind = Value.LastIndexOf("_"c)
        ' Everything up to and including the last underscore is dropped. For example,
        ' TAG_5-123456-7 becomes 5-123456-7.
        If ind >= 0 Then Value = Value.Substring(ind + 1)
        ind = Value.IndexOf("-")

        If ind < 0 Then Return False

        Try
            ' A non-numeric prefix makes CType throw, and the method returns False. A numeric
            ' prefix is accepted even if it matches no defined member.
            ChipId = CType(Value.Substring(0, ind), GDeclaration.EChipType)
        Catch ex As Exception
            Return False
        End Try

        Dim temp = Value.Substring(ind + 1)
        ind = temp.IndexOf("-")

        ' The serial runs up to the next hyphen, so 5-123456-7 gives 123456. The trailing check
        ' digit is discarded without being verified.
        If ind >= 0 Then
            SerialNumber = temp.Substring(0, ind)
        Else
            SerialNumber = temp
        End If

        Return True
    End Function

    Public Shared Function ConvertGDevStyleToFontStyle(ByVal gdevStyle As GDeclaration.EFieldStyle) As Drawing.FontStyle
        Dim style = Drawing.FontStyle.Regular
        ' Each flag bit of EFieldStyle that is set adds the matching FontStyle bit. With no flags
        ' set, the style stays Regular.
        If gdevStyle And GDeclaration.EFieldStyle.EFSBold Then
            style = style Or Drawing.FontStyle.Bold
        End If

        If gdevStyle And GDeclaration.EFieldStyle.EFSItalic Then
            style = style Or Drawing.FontStyle.Italic
        End If

        If gdevStyle And GDeclaration.EFieldStyle.EFSUnderLine Then
            style = style Or Drawing.FontStyle.Underline
        End If
        Return style
    End Function

    Public Shared Sub TraceWithRequest(level As SelraLia.TraceLevel, msg As String, req As GRequest)
        ' The request is wrapped in GSerializeRequest so that the shared trace source can log its
        ' contents.
        TracePrintEngine.PrintObject(level, msg, New GSerializeRequest(req))
    End Sub


    ''' -------------------------------------------------------------------------------------------
    ''' <summary>Creates an item list with all the errors which can be raised by the print engine.</summary>
    ''' <returns>List of items</returns>
    ''' <remarks></remarks>
    ''' -------------------------------------------------------------------------------------------
    Public Function MakeErrorItemList() As GBasic.GItemList
        Dim result As New GBasic.GItemList

        Dim message As New GBasic.GMessage
        ' Lists every message in domain 0 except codes 17, 18 and 19, using the code as the item
        ' key and the text as its label.
        If MMessage.FindFirstMessage(0, message) Then
            Do
                If message.Code <> 17 AndAlso _
                   message.Code <> 18 AndAlso _
                   message.Code <> 19 Then
                    Dim item As New GBasic.GItem(message.Code.ToString, "", message.Message)
                    result.Add(item)
                End If
            Loop While MMessage.FindNextMessage(message)
        End If
        Return result
    End Function


End Class
