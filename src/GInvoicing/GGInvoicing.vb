' Acts as the invoicing module's entry point. It implements IDatabaseConfigurator over the shared
' connection in GGlobal.MDB, and Init prepares the ini, messages, database and company settings
' that everything else uses. Most lookups simply forward to the GMInvoice, GMPayment, GMFollowUp
' and GMLetter managers that the constructor places in GGlobal, so building a new instance
' replaces those shared objects for every caller. Invoices are built along AddNewInvoice, then
' CalculateInvoice through the global GII instance, then CalculateInvoiceDetail,
' CalculateAdjustment and CalculatePaymentDetail. These read operations through GA, reference data
' through GD and invoicing rows through GGlobal.MDB. Generate and its helpers add follow-up totals
' into a GAbstractContractFollowup, while MakeControl and the customer-account methods build
' report collections.
Option Explicit On

Imports System.Reflection.MethodBase
Imports GBasic
Imports SelraLia
Imports GData
Imports GData.GDeclaration

Public Class GGInvoicing
    Implements IDatabaseConfigurator

    ''' <summary>
    ''' Receives the basic layer's error object during Init; CalculateInvoiceDetail reports a ticket
    ''' without label through the Error_Renamed of the global GII instance, so callers read errors
    ''' there.
    ''' </summary>
    Public Error_Renamed As GError
    ''' <summary>
    ''' Invoicing DSN name, set by InitDB to the ini's Database/GInvoicing value followed by the
    ''' company code; until InitDB has run it is empty and GetDSN builds the name itself from the
    ''' ini.
    ''' </summary>
    Private _DSN As String
    ''' <summary>
    ''' Invoicing settings of the current company, filled by FindConfig in Init or inserted as a new
    ''' row when none exists. Its CompanyCode scopes the ticket and group queries, its NullInvoice
    ''' bits decide which zero invoices AddNewInvoice keeps, and IMoreInfo takes part in the
    ''' more-info query choice.
    ''' </summary>
    Public IConfig As GIConfig
    ''' <summary>
    ''' Same instance as GGlobal.MMessage, assigned in Class_Initialize_Renamed; Init loads it from
    ''' the message file named by the ini, and CalculateInvoiceDetail reads the missing-ticket text
    ''' from it.
    ''' </summary>
    Public MMessage As GMMessage
    ''' <summary>
    ''' Handle on Ini\GInvoicing.ini under the basic path. Init opens it; InitDB reads the Database
    ''' section and the Ixnorel version from it, and WriteDriverTypeInConfig writes the driver and
    ''' server back so the next InitDB picks the matching branch.
    ''' </summary>
    Public config As GBasic.GConfig
    ''' <summary>
    ''' Contract-customer codes checked in CalculateInvoiceDetail during a global run (IGlobal
    ''' True): a listed code makes the order query add its remaining-quantity part. Both lists start
    ''' empty in New; this class never fills them.
    ''' </summary>
    Public ExistOrderMIs As GCollectionGBString
    ''' <summary>
    ''' Counterpart of ExistOrderMIs, checked in the same way when the customer's operations are
    ''' read from the sale tables.
    ''' </summary>
    Public ExistSaleMIs As GCollectionGBString

    'Invoice#######################################################################################
    Public MInvoice1 As EIDetailPresentation
    ''' <summary>
    ''' Together with MInvoice1 and MInvoice3, column masks built in Class_Initialize_Renamed by
    ''' OR-ing EIDetailPresentation flags: the first shows every column including the voucher, this
    ''' one drops the voucher, and MInvoice3 also drops the operation date.
    ''' </summary>
    Public MInvoice2 As EIDetailPresentation
    Public MInvoice3 As EIDetailPresentation
    'Invoice#######################################################################################
    Private Enum ECustomerAccountDetailSection
        ''' <summary>
        ''' Section numbers for account report lines; MakeCustomerAccountDetailReport assigns the
        ''' literal values 1, 2 and 3 to CA.Section rather than these members, and EGuarantee takes
        ''' 3 by following ENegativeInvoice.
        ''' </summary>
        EPaymentInvoice = 1
        ENegativeInvoice = 2
        EGuarantee
    End Enum

    Private Enum ErrorLablel
        ''' <summary>
        ''' Message identifier passed to MMessage.FindMessage when an operation's ticket has no row
        ''' in the Ticket table.
        ''' </summary>
        ETicketNotFound = 1
    End Enum


    ''' <summary>
    ''' Identifies this configurator as the invoicing module; the same word is the ini file's base
    ''' name, the default DSN root in GetDSN and the prefix of SQLServerDBName.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements IDatabaseConfigurator.Name
        Get
            Return "GInvoicing"
        End Get
    End Property

    Public ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType Implements IDatabaseConfigurator.BaseType
        Get
            ' With no shared connection yet the getter never assigns, so the enum's default value
            ' comes back instead of an error.
            If Not GGlobal.MDB Is Nothing Then
                BaseType = GGlobal.MDB.BaseType
            End If
        End Get
    End Property

    Public ReadOnly Property DSN() As String Implements IDatabaseConfigurator.DSN
        Get
            DSN = _DSN
        End Get
    End Property

    Function MakeQueryUnicode(ByVal query As String) As String Implements IDatabaseConfigurator.MakeQueryUnicode
        ' Before a connection exists the query is returned unchanged, so callers get the raw text
        ' rather than a failure.
        If Not GGlobal.MDB Is Nothing Then
            Return GGlobal.MDB.MakeQueryUnicode(query)
        Else
            Return query
        End If
    End Function

    Function IsDataBaseUnicode() As Boolean Implements IDatabaseConfigurator.IsDataBaseUnicode
        ' AndAlso keeps the Unicode check from touching a missing connection; the answer is False
        ' before ConnectDB or InitDB has created one.
        IsDataBaseUnicode = Not GGlobal.MDB Is Nothing AndAlso GGlobal.MDB.IsSQLServerUnicode
    End Function

    ''' <summary>
    ''' Replaces the shared connection with a fresh GMDB opened on the current DSN, so it belongs
    ''' after InitDB, which sets _DSN; every manager that reads GGlobal.MDB sees the new object from
    ''' then on.
    ''' </summary>
    Public Function ConnectDB() As Boolean Implements IDatabaseConfigurator.ConnectDB
        GGlobal.MDB = New GMDB
        ConnectDB = GGlobal.MDB.Init(DSN)
    End Function

    Public Sub DisconnectDB() Implements IDatabaseConfigurator.DisconnectDB
        ' Disposes the shared connection but leaves GGlobal.MDB pointing at the disposed object; a
        ' later ConnectDB installs a new one.
        GGlobal.MDB.Dispose()
    End Sub

    ReadOnly Property JobType() As GBasic.GDeclaration.EDBJob Implements IDatabaseConfigurator.JobType
        Get

        End Get
    End Property

    Public Function GetDSN(ByVal CompanyCode As String) As GDsn Implements IDatabaseConfigurator.GetDSN
        Dim d As String
        ' The DSN already set by InitDB wins and CompanyCode is then ignored; only when it is
        ' empty is the name rebuilt from the ini.
        d = DSN
        If String.IsNullOrEmpty(d) Then
            Dim IniConfig As GBasic.GConfig
            IniConfig = New GBasic.GConfig
            IniConfig.Init(GBasicGBGlobal_definst.GB.GPath + "\Ini\" + "GInvoicing.ini")
            ' Database/GInvoicing defaults to GInvoicing, and the company code is appended, so
            ' company 01 gives GInvoicing01, the same name InitDB would produce.
            IniConfig.ReadString("Database", "GInvoicing", "GInvoicing", d)
            d = GetDSNName(d, CompanyCode)
        End If
        ' The name is resolved into a GDsn through the shared GDsn lookup, whichever branch
        ' produced it.
        GetDSN = GDsn.GetDSN(d)
    End Function

    ReadOnly Property DataTransfertScriptName() As String Implements IDatabaseConfigurator.DataTransfertScriptName
        Get
            Return "CGInvoicing.G7"
        End Get
    End Property

    ReadOnly Property ScriptName() As String Implements IDatabaseConfigurator.ScriptName
        Get
            ' Schema script that InitDB passes to GSQLServer.GetScriptPath when it has to create
            ' the SQL Server database.
            Return "CGInvoicing.JPA"
        End Get
    End Property

    ReadOnly Property SQLServerDBName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String Implements IDatabaseConfigurator.SQLServerDBName
        Get
            ' One database per company and season: company 01 and season S1 give GInvoicing01_S1.
            ' InitDB passes the active season, so changing season points the DSN at another
            ' database.
            Return "GInvoicing" + CompanyCode + "_" + SeasonCode
        End Get
    End Property

    ReadOnly Property HasPhotoPath() As Boolean Implements IDatabaseConfigurator.HasPhotoPath
        Get
            Return False
        End Get
    End Property

    Property PhotoPath() As String Implements IDatabaseConfigurator.PhotoPath
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Function LockDatabase() As Boolean Implements IDatabaseConfigurator.LockDatabase
        ' Locking and transaction calls are forwarded unchanged to the shared connection and
        ' assume InitDB or ConnectDB has created it; the same holds for the query helpers below.
        Return GGlobal.MDB.LockDatabase
    End Function

    Public Function UnLockDatabase() As Boolean Implements IDatabaseConfigurator.UnLockDatabase
        Return GGlobal.MDB.UnLockDatabase
    End Function

    Public Function LockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.LockTable
        Return GGlobal.MDB.LockTable(table)
    End Function

    Public Function UnLockTable(ByRef table As String) As Boolean Implements IDatabaseConfigurator.UnLockTable
        Return GGlobal.MDB.UnLockTable(table)
    End Function

    Public Function BeginTransaction() As Boolean Implements IDatabaseConfigurator.BeginTransaction
        BeginTransaction = GGlobal.MDB.BeginTransaction()
    End Function

    Public Function EndTransaction(ByRef result As Boolean) As Boolean Implements IDatabaseConfigurator.EndTransaction
        EndTransaction = GGlobal.MDB.EndTransaction(result)
    End Function

    Public Function ExecuteQuery(ByRef query As String) As Boolean Implements IDatabaseConfigurator.ExecuteQuery
        ' These query helpers run on the invoicing database held by GGlobal.MDB, whereas the
        ' operation and cash-state tables are queried through GA.
        ExecuteQuery = GGlobal.MDB.ExecuteQuery(query)
    End Function

    Public Function ExecuteQueryWithResult(ByRef query As String, ByRef result As GMDBResultSet, ByRef Nbr As Integer) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResult
        ' Nbr receives the row count; GenerateSalePaymentInvoice uses it to know whether its
        ' aggregate returned a row.
        ExecuteQueryWithResult = GGlobal.MDB.ExecuteQueryWithResult(query, result, Nbr)
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByRef query As String, ByRef result As GMDBResultSet) As Boolean Implements IDatabaseConfigurator.ExecuteQueryWithResultNoNbr
        ExecuteQueryWithResultNoNbr = GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, result)
    End Function
    'CCFollowUp#######################################################################################
    Public Function FindCCFollowup(ByRef CompanyCode As GBString, ByRef CCCompanyCode As GBString, _
        ByRef CCCode As GBString, ByRef InvType As GDeclaration.EInvoiceType, ByRef CCFollowup As GCCFollowUp) As Boolean
        ' Delegates to the follow-up manager; AddNewInvoice calls it through GII to learn where
        ' the previous invoice of a contract customer ended.
        FindCCFollowup = GGlobal.MFollowUp.FindCCFollowup(CompanyCode, CCCompanyCode, CCCode, InvType, CCFollowup)
    End Function
    'CCFollowUp#######################################################################################

    'Invoice#######################################################################################

    Public Function FindInvoice(ByRef CompanyCode As GBString, ByRef Code As GBString, ByRef Invoice As GInvoice) As Boolean
        FindInvoice = GGlobal.MInvoice.FindInvoice(CompanyCode, Code, Invoice)
    End Function
    'Invoice#######################################################################################

    Public Function FindPayment(ByRef CompanyCode As GBString, ByRef Code As GBString, ByRef Payment As GPayment) As Boolean
        FindPayment = GGlobal.MPayment.FindPayment(CompanyCode, Code, Payment)
    End Function
    'AdjustmentOperation#######################################################################################

    Public Function FindAdjustmentOperation(ByRef CompanyCode As GBString, ByRef InternalRef As Double, ByRef AdjustmentOperation As GAdjustmentOperation) As Boolean
        ' Adjustment operations are keyed by company and a numeric internal reference rather than
        ' a code.
        FindAdjustmentOperation = GGlobal.MInvoice.FindAdjustmentOperation(CompanyCode, InternalRef, AdjustmentOperation)
    End Function
    'AdjustmentOperation#######################################################################################

    Public Function FindConfig(ByRef CompanyCode As GBString, ByRef InvoiceConfig As GIConfig) As Boolean
        ' Init treats a False result as no settings for the company and inserts a new row.
        FindConfig = GGlobal.MInvoice.FindConfig(CompanyCode, InvoiceConfig)
    End Function
    'Invoice#######################################################################################

    Public Function FindInvoiceWithContractCustomer(ByRef CCCompanyCode As GBString, ByRef CCCode As GBString, ByRef group As GGroup, ByRef InvType As EInvoiceType, ByRef Invoice As GInvoice) As Boolean
        ' Forwards to the manager's FindControlInvoiceWithContractCustomer, so the lookup rules
        ' are those of that method, filtered by customer, group and invoice type.
        FindInvoiceWithContractCustomer = GGlobal.MInvoice.FindControlInvoiceWithContractCustomer(CCCompanyCode, CCCode, group, InvType, Invoice)
    End Function
    'Invoice#######################################################################################


    Public Function FindLastInvoiceDateBeforeMe(ByRef CCCompanyCode As GBString, ByRef CCCode As GBString, _
         ByRef InvoiceCode As GBString, ByRef group As GGroup, ByRef InvType As GDeclaration.EInvoiceType, _
         ByRef Code As GBString, ByRef LDate As GBDate) As Boolean
        FindLastInvoiceDateBeforeMe = GGlobal.MInvoice.FindLastInvoiceDateBeforeMe(CCCompanyCode, CCCode, InvoiceCode, _
            group, InvType, Code, LDate)
    End Function

    'Payment#######################################################################################

    Public Function GetPaymentTotal(ByRef ContractCustomer As GData.GContractCustomer, _
        ByRef Amount As GBasic.GBDouble) As Boolean
        ' Total paid by the customer; CalculateInvoice copies it into PaymentAmountTotal and
        ' MakeCustomerAccount uses it for the balance.
        GetPaymentTotal = GGlobal.MPayment.GetPaymentTotal(ContractCustomer, Amount)
    End Function

    'Payment#######################################################################################

    'Guarantee#######################################################################################

    Public Function GetGuaranteeTotal(ByRef ContractCustomer As GData.GContractCustomer, _
            ByRef Guarantee As GBasic.GBDouble) As Boolean
        ' Feeds the Guarantee column in MakeCustomerAccount.
        GetGuaranteeTotal = GGlobal.MPayment.GetGuaranteeTotal(ContractCustomer, Guarantee)
    End Function

    'Guarantee#######################################################################################

    'LAstPayment########################################################################################
    Public Function GetLastPaymentDate(ByVal B2B As GContractCustomer, ByRef PaymentDate As GBDate) As Boolean
        ' Takes the customer by value and returns the date through PaymentDate; the Boolean
        ' reports whether the manager succeeded.
        Return GGlobal.MPayment.GetLastPaymentDate(B2B, PaymentDate)
    End Function
    'LAstPayment########################################################################################

    'Invoice#######################################################################################
    Public Function GetInvoiceTotal(ByRef ContractCustomer As GData.GContractCustomer, _
        ByRef Amount As GBasic.GBDouble) As Boolean
        ' Total invoiced for the customer; CalculateInvoice stores it in InvoiceAmountTotal and
        ' MakeCustomerAccount subtracts it from payments to get the balance.
        GetInvoiceTotal = GGlobal.MInvoice.GetInvoiceTotal(ContractCustomer, Amount)
    End Function

    Public Function GetSaleAmountTotal(ByRef ContractCustomer As GData.GContractCustomer, _
        ByRef SaleAmount As GBasic.GBDouble) As Boolean
        ' Feeds the SaleAmount column in MakeCustomerAccount.
        GetSaleAmountTotal = GGlobal.MInvoice.GetSaleAmountTotal(ContractCustomer, SaleAmount)
    End Function
    'Invoice#######################################################################################

    Public Function GetRemainMax(ByVal B2B As GCodeAndCompany, ByRef RemainMax As GBDouble) As Boolean
        ' Takes only the code-and-company pair, so no full customer object needs loading.
        Return GGlobal.MInvoice.GetRemainMax(B2B, RemainMax)
    End Function

    Public Function FindFirstInformationDetailByCustomer(ByRef CompanyCode As GBString, ByRef InfoDetail As GInformationDetail, ByRef CustomerCode As GBString) As Boolean
        ' First/Next pair: the Next call receives no company code, so the position of the walk
        ' lives inside GMInvoice and this First call has to come before it.
        FindFirstInformationDetailByCustomer = GGlobal.MInvoice.FindFirstInformationDetailByCustomer(CompanyCode, InfoDetail, CustomerCode)
    End Function

    Public Function FindNextInformationDetailByCustomer(ByRef InfoDetail As GInformationDetail, ByRef CustomerCode As GBString) As Boolean
        FindNextInformationDetailByCustomer = GGlobal.MInvoice.FindNextInformationDetailByCustomer(InfoDetail, CustomerCode)
    End Function

    Public Function FindFirstInvoiceDetailByCustomer(ByRef CompanyCode As GBString, _
        ByRef InvoiceDetail As GInvoiceDetail, _
        ByRef CustomerCode As GBString) As Boolean
        ' Overload for callers that pass no validation choice: it asks for Validated = False.
        FindFirstInvoiceDetailByCustomer = GGlobal.MInvoice.FindFirstInvoiceDetailByCustomer(CompanyCode, InvoiceDetail, CustomerCode, False)
    End Function

    Public Function FindFirstInvoiceDetailByCustomer(ByRef CompanyCode As GBString, _
       ByRef InvoiceDetail As GInvoiceDetail, _
       ByRef CustomerCode As GBString, ByVal Validated As Boolean) As Boolean
        FindFirstInvoiceDetailByCustomer = GGlobal.MInvoice.FindFirstInvoiceDetailByCustomer(CompanyCode, InvoiceDetail, CustomerCode, Validated)
    End Function

    Public Function FindNextInvoiceDetailByCustomer(ByRef InvoiceDetail As GInvoiceDetail, ByRef CustomerCode As GBString) As Boolean
        FindNextInvoiceDetailByCustomer = GGlobal.MInvoice.FindNextInvoiceDetailByCustomer(InvoiceDetail, CustomerCode)
    End Function

    Public Function FindFirstTicketByTax(ByRef CompanyCode As GBString, ByRef CType_Renamed As GDeclaration.ECommissionType, ByRef AdjAccount As GAdjAccount) As Boolean
        ' Same First/Next walk, here over adjustment accounts filtered by commission type; the
        ' type is given only to the First call.
        FindFirstTicketByTax = GGlobal.MInvoice.FindFirstTicketByTax(CompanyCode, CType_Renamed, AdjAccount)
    End Function

    Public Function FindNextTicketByTax(ByRef AdjAccount As GAdjAccount) As Boolean
        FindNextTicketByTax = GGlobal.MInvoice.FindNextTicketByTax(AdjAccount)
    End Function

    Public Function FindFirstMoreCommission(ByRef CompanyCode As GBString, ByRef MoreComm As GMoreCommission) As Boolean
        ' Another First/Next walk; MoreCommissionIsEmpty lets a caller test for rows before
        ' starting it.
        FindFirstMoreCommission = GGlobal.MInvoice.FindFirstMoreCommission(CompanyCode, MoreComm)
    End Function

    Public Function FindNextMoreCommission(ByRef MoreComm As GMoreCommission) As Boolean
        FindNextMoreCommission = GGlobal.MInvoice.FindNextMoreCommission(MoreComm)
    End Function

    Public Function MoreCommissionIsEmpty(ByRef CompanyCode As GBString) As Boolean
        MoreCommissionIsEmpty = GGlobal.MInvoice.MoreCommissionIsEmpty(CompanyCode)
    End Function

    Public Function FindFirstAdjBedContractbycustomer(ByRef CompanyCode As GBString, ByRef AdjBedContract As GAdjBedContract, ByRef CustomerCode As GBString, ByRef AdjType As EInvoiceType) As Boolean
        ' AdjType filters only at the start of the walk; FindNextAdjBedContractbycustomer receives
        ' just the record and customer code.
        FindFirstAdjBedContractbycustomer = GGlobal.MInvoice.FindFirstAdjBedContractbycustomer(CompanyCode, AdjBedContract, CustomerCode, AdjType)
    End Function

    Public Function FindNextAdjBedContractbycustomer(ByRef AdjBedContract As GAdjBedContract, ByRef CustomerCode As GBString) As Boolean
        FindNextAdjBedContractbycustomer = GGlobal.MInvoice.FindNextAdjBedContractbycustomer(AdjBedContract, CustomerCode)
    End Function


    Public Function FindAllAdjInvoiceRide(ByVal CompanyCode As GBString, ByRef AdjInvoiceRides As GGenericCollection(Of GAdjInvoiceRide), ByVal AdjType As EInvoiceType) As Boolean
        ' Fills the whole collection in one call instead of a First/Next walk; AdjType selects
        ' which adjustment type is read.
        Return GGlobal.MInvoice.FindAllAdjInvoiceRide(CompanyCode, AdjInvoiceRides, AdjType)
    End Function

    Public Function DeleteUnprintLetter(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MLetter.DeleteUnprintLetter(GCommit)
    End Function

    Public Function GetUnprintLetters() As List(Of GLetter)
        Return GGlobal.MLetter.GetUnprintLetters()
    End Function

    Public Shared Function GetAllInvoiceRides(ByVal B2B As GContractCustomer) As GGenericCollection(Of GInvoiceRide)
        ' Shared and calling a shared GMInvoice member, so it can be used without a GGInvoicing
        ' instance.
        Return GMInvoice.GetAllInvoiceRides(B2B)
    End Function

    ''' <summary>
    ''' Runs the start-up chain: basic layer, data layer, accounting layer for the company, the ini,
    ''' the message file, the invoicing database and the company's invoice settings. Each step runs
    ''' only if all earlier ones succeeded, so the first failure stops the rest. The result is
    ''' stored in InitOK, so a failed Init runs again on the next call while a successful one makes
    ''' later calls return True at once, until InitForInventory clears the flag.
    ''' </summary>
    Public Function Init(ByRef CompanyCode As GBString) As Boolean
        Dim d As String
        Dim DSN As GDsn
        d = ""
        DSN = New GDsn

        Init = True

        If Not InitOK Then
            Init = GBasicGBGlobal_definst.GB.Init()
            ' The error object is taken right after GB.Init, before its result is tested, so it is
            ' available even when the chain stops here.
            Error_Renamed = GBasicGBGlobal_definst.GB.Error
            If Init Then
                Init = GDataGDGlobal_definst.GD.Init
            End If
            If Init Then
                Init = GAccountGAGlobal_definst.GA.Init(CompanyCode)
            End If
            If Init Then
                ' The ini lives under GPath\Ini; its Database section drives the message file and
                ' InitDB.
                config.Init(GBasicGBGlobal_definst.GB.GPath + "\Ini\" + "GInvoicing.ini")
            End If
            If Init Then
                ' Database/Message names the message file relative to G7Path; a failed read stops
                ' Init with an init error naming the ini file.
                Init = config.ReadString("Database", "Message", "", d)
                If Not Init Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMMessageError) + " GInvoicing.ini", GetType(GGInvoicing).Name, GetCurrentMethod.Name)
                End If
                If Init Then
                    ' The file path is G7Path, a backslash and the ini value, so the value is
                    ' expected to be a relative name.
                    Init = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path + "\" + d)
                    If Not Init Then
                        GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMMessageError) + " GInvoicing", _
                            GetType(GGInvoicing).Name, GetCurrentMethod.Name)
                    End If
                End If
            End If

            If Init Then
                ' The database is connected only after the ini and messages, because InitDB reads
                ' its keys from config and reports through the basic layer's init messages.
                Init = InitDB(CompanyCode)
            End If

            If Init Then
                ' When no settings row exists for the company a new one is inserted carrying only
                ' the company code, and Init's result becomes that insert's result.
                Init = FindConfig(CompanyCode, IConfig)
                If Not Init Then
                    IConfig.CompanyCode.Value = CompanyCode.Value
                    Init = IConfig.AddNew(True)
                End If
            End If


            InitOK = Init
        End If

    End Function


    ''' <summary>
    ''' Builds the DSN from the ini and opens the shared connection, creating the database when
    ''' needed. For Access, the company file is copied from the model under G7Path when absent. For
    ''' SQL Server, a failed first connect leads to creating the database from ScriptName, stamping
    ''' Ixnorel with the ini version and copying configuration with CopyConf. A driver other than
    ''' ACCESS or SQL matches no case and returns True without connecting.
    ''' </summary>
    Public Function InitDB(ByRef CompanyCode As GBString) As Boolean
        Dim DBName, DriverType As String
        Dim Path, G7Path, Server As String
        Dim AccessDSN, SQLServerDSN As GDsn
        Dim SQLServer As GSQLServer
        Dim Success As Boolean
        Dim today As GBDate

        Dim v As String

        Success = True
        DBName = ""
        Server = ""
        DriverType = ""

        ' Defaults are an empty database name, ACCESS and (local); if any read fails, InitDB
        ' reports an init error naming the ini and exits with the function's default False.
        Success = config.ReadString("Database", "GInvoicing", "", DBName)
        If Success Then
            Success = config.ReadString("Database", "DriverType", "ACCESS", DriverType)
        End If

        If Success Then
            Success = config.ReadString("Database", "Server", "(local)", Server)
        End If

        If Not Success Then
            GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMMessageError) + " GInvoicing.ini", GetType(GGInvoicing).Name, GetCurrentMethod.Name)
            Exit Function
        End If

        ' From here the DSN property returns this name; with Database/GInvoicing = GInvoicing and
        ' company 01 it is GInvoicing01.
        _DSN = GetDSNName(DBName, CompanyCode.Value)

        ' Upper-casing lets sql or Access written in the ini match the cases below.
        DriverType = DriverType.ToUpper

        Select Case DriverType
            Case "ACCESS"
                ' Each company has its own Access file under GPath\DB\<company>, seeded from the
                ' model database in G7Path\ModelDB.
                Path = GBasicGBGlobal_definst.GB.GPath + "\DB\" + CompanyCode.Value + "\GInvoicing.mdb"
                G7Path = GBasicGBGlobal_definst.GB.G7Path + "\ModelDB\GInvoicing.mdb"
                AccessDSN = New GDsn()
                ' The DSN entry is saved on every start, before the file check, so it points at
                ' this path whether or not the file exists yet.
                AccessDSN.InitAccess(DSN, Path)
                AccessDSN.Save()
                ' The model copy happens only when the file is absent, so an existing company
                ' database is never overwritten; the company folder is created first because the
                ' copy needs it.
                If Not System.IO.File.Exists(Path) Then

                    GBasicGBGlobal_definst.GB.MakeDirectory(GBasicGBGlobal_definst.GB.GPath & "\DB\" & CompanyCode.Value)
                    Success = GBasicGBGlobal_definst.GB.CopyFile(G7Path, Path, True)
                End If
                If Success Then
                    ' The connection opens only if the copy succeeded or no copy was needed.
                    Success = GGlobal.MDB.Init(DSN)
                End If
            Case "SQL"
                SQLServerDSN = New GDsn
                ' The SQL Server database name includes the active season, so each season has its
                ' own database behind the same DSN name.
                SQLServerDSN.InitSQLServer(DSN, Server, SQLServerDBName(CompanyCode.Value, GBasicGBGlobal_definst.GB.ActiveSeasonCode))
                SQLServerDSN.Save()
                If Success Then
                    Success = GGlobal.MDB.Init(DSN)
                End If
                ' A failed connect is taken as a missing database: it is created from the schema
                ' script, and the server link is dropped whether or not creation succeeded.
                If Not Success Then

                    SQLServer = New GSQLServer

                    Success = SQLServer.Connect(Server, GBasicGBGlobal_definst.GB.UserName, GBasicGBGlobal_definst.GB.Password)

                    If Success Then
                        ' Creation uses the basic layer's user name and password, the same
                        ' credentials as the Connect call.
                        Success = SQLServer.CreateDatabase(SQLServerDBName(CompanyCode.Value, GBasicGBGlobal_definst.GB.ActiveSeasonCode), _
                            GSQLServer.GetScriptPath(ScriptName))
                    End If
                    SQLServer.Disconnect()

                    ' Success is overwritten by this second connect, so the later steps depend
                    ' only on whether the new connection opens.
                    Success = GGlobal.MDB.Init(DSN)

                    'Update Ixnorel From Config File

                    If Success Then
                        v = String.Empty
                        today = New GBDate(Now)
                        ' The version comes from the ini's Ixnorel/Version key. Single quotes are
                        ' doubled so a value such as 7'1 stays one SQL string literal, and today's
                        ' date is formatted for the connected driver.
                        Success = config.ReadString("Ixnorel", "Version", "", v)
                        If Success Then
                            Success = GGlobal.MDB.ExecuteQuery("UPDATE Ixnorel SET VersionNumber='" + Replace(v, "'", "''") + "', VersionDate=" & today.DateVBtoSQL(GGlobal.MDB.BaseType))
                        End If
                    End If

                    If Success Then
                        ' Only a freshly created SQL database gets configuration copied from the
                        ' company's Access folder; CopyConf itself does nothing when Config
                        ' already has rows.
                        Success = CopyConf(GBasicGBGlobal_definst.GB.GPath & "\DB\" & CompanyCode.Value)
                    End If
                End If
        End Select
        If Not Success Then
            ' The message quotes the DSN so a failed start can be traced back to the ini values.
            GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMMessageError) + " [DSN=" + DSN + "]", GetType(GGInvoicing).Name, GetCurrentMethod.Name)
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Records the chosen driver in the ini so the next InitDB takes the matching branch: Access
    ''' clears Server, SQL Server stores the given one. The returned value is that of the Server
    ''' write, and any other driver type writes nothing and returns False.
    ''' </summary>
    Public Function WriteDriverTypeInConfig(ByRef BaseType As GBasic.GDeclaration.EDBDriverType, ByRef Server As String) As Boolean Implements IDatabaseConfigurator.WriteDriverTypeInConfig
        Select Case BaseType
            Case GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
                WriteDriverTypeInConfig = config.WriteString("Database", "DriverType", "ACCESS")
                WriteDriverTypeInConfig = config.WriteString("Database", "Server", "")
            Case GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
                WriteDriverTypeInConfig = config.WriteString("Database", "DriverType", "SQL")
                WriteDriverTypeInConfig = config.WriteString("Database", "Server", Server)
        End Select
    End Function

    ''' <summary>
    ''' Fills a contract follow-up: turnover, sale payments (not for order-entry customers), term
    ''' payments and the sale amount of valid invoices, then what remains to invoice. Every helper
    ''' adds to CF's totals and detail lists rather than resetting them, so CF has to arrive with
    ''' zero totals and empty lists. The remainder and its conversion are computed even when an
    ''' earlier step failed.
    ''' </summary>
    Public Function Generate(ByRef CF As GAbstractContractFollowup, ByRef NotNullAmount As Boolean) As Boolean
        Dim tmp As Double
        Dim Success As Boolean

        Success = True

        Trace.WriteStart("GUIInvoicing.GGInvoicing.Generate")
        If Success Then
            Success = GenerateTurnOver(CF, NotNullAmount)
        End If

        ' Order-entry customers get no sale-payment step, so CF.SalePayment stays as it came in
        ' and the order formula below does not use it.
        If Not CF.ContractCustomer.OrderEntry.Value Then
            If Success Then
                Success = GenerateSalePayment(CF)
            End If
        End If
        ' Term payments are read for every customer; the order-entry formula below relies on them.
        If Success Then
            Success = GenerateTermPayment(CF)
        End If

        'Sale Payment
        If Success Then
            ' The invoiced sale amount comes from the invoicing database, not from the operation
            ' tables.
            Success = GenerateSalePaymentInvoice(CF)
        End If

        ' For order entry the two TurnOver terms cancel, leaving TermPayment minus TurnOverInvoice
        ' plus SalePaymentInvoice: TurnOver 1000, TermPayment 600, TurnOverInvoice 400 and
        ' SalePaymentInvoice 100 give 1000 - 400 - 300 = 300.
        If CF.ContractCustomer.OrderEntry.Value Then
            'On SG cette operation permet de definir le reste a facturer
            CF.InvoiceRest.Value = CF.TurnOver.Value - (CF.TurnOver.Value - CF.TermPayment.Value) - (CF.TurnOverInvoice.Value - CF.SalePaymentInvoice.Value)
        Else
            ' Turnover not yet invoiced minus sale payments not yet covered by invoices: TurnOver
            ' 1000, TurnOverInvoice 400, SalePayment 300 and SalePaymentInvoice 100 give 1000 -
            ' 400 - 200 = 400.
            CF.InvoiceRest.Value = CF.TurnOver.Value - CF.TurnOverInvoice.Value - (CF.SalePayment.Value - CF.SalePaymentInvoice.Value)
        End If


        If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
            ' The conversion result is ANDed into Success, so a failed conversion makes Generate
            ' return False while the remaining lines still run.
            Success = Success And GDataGDGlobal_definst.GD.MainCurrency.Convert(CF.InvoiceRest.Value, GDataGDGlobal_definst.GD.SecondCurrency, tmp)
            CF.InvoiceRestEUR.Value = tmp
        End If

        ' Closes the trace bracket opened with the same name at the start.
        Trace.WriteEnd("GUIInvoicing.GGInvoicing.Generate")
        Generate = Success
    End Function


    ''' <summary>
    ''' Maps each ticket of the customer's invoice groups to its group: the key is the trimmed
    ''' ticket code followed by the min unit, the value the group code. A customer that does not
    ''' invoice by group gets an empty collection without any query.
    ''' </summary>
    Public Function MakeGroupTicketCollection(ByVal CC As GContractCustomer) As GCollectionGBString

        If Not CC.InvoicingWithGroup.Value Then
            Return New GCollectionGBString
        End If
        Dim GroupCodes As String()
        Dim _Query As String
        Dim _GroupCode As GBString
        Dim _GroupTicketCode As String
        Dim _Result As GMDBResultSet
        Dim TicketGroupCollection As GCollectionGBString

        GroupCodes = CC.GetInvoiceGroups()
        TicketGroupCollection = New GCollectionGBString
        ' Rows are read once per invoice group of the customer, and each group's result set is
        ' closed before the next one is opened.
        For Each G In GroupCodes
            _Result = Nothing
            _Query = " SELECT Ticket_Code,Ticket_MinUnit "
            _Query += " FROM GroupTicket "
            ' Rows are scoped by the company of the global GII's IConfig, not by the customer's
            ' own company code.
            _Query += " WHERE CompanyCode " + GGlobal.GII.IConfig.CompanyCode.VBtoSQLEgal()
            _Query += " AND Group_Type " + GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal
            _Query += " AND Group_Code" + New GBString(G).VBtoSQLEgal

            GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(_Query, _Result)
            _GroupCode = New GBString(G)
            While Not _Result.EOF
                ' Key example: ticket code A1 with min unit 2 gives A12; lookups elsewhere build
                ' the same concatenation, so both sides must trim alike.
                _GroupTicketCode = Trim(_Result.rdoColumns("Ticket_Code").Value) + Trim(_Result.rdoColumns("Ticket_MinUnit").Value)
                Try
                    ' An Add that throws, as the note below says for a ticket found in two groups,
                    ' is swallowed, so the group read first keeps the ticket.
                    TicketGroupCollection.Add(_GroupCode, _GroupTicketCode)
                Catch ex As Exception
                    'It means that a TicketGroupCode is present in two differents groups
                End Try
                _Result.MoveNext()
            End While
            _Result.Close()
        Next
        Return TicketGroupCollection
    End Function

    ''' <summary>
    ''' Sums the customer's operations per accounting date, once for all rows and once for rows
    ''' linked to an invoice. The order or sale tables are chosen by OrderEntry. The invoiced sums
    ''' go into a local collection first, so each new entry in CF.TurnOverDetails can take its
    ''' AmountInvoice from the same key. With group invoicing the key is date plus group and tickets
    ''' outside every group are left out; without it the key is the date alone. TurnOver and
    ''' TurnOverInvoice accumulate into CF.
    ''' </summary>
    Public Function GenerateTurnOver(ByRef CF As GAbstractContractFollowup, ByRef NotNullAmount As Boolean) As Boolean
        Dim tmp As Double
        Dim Success As Boolean
        Dim _Str, TStr As String
        Dim GI As GMDBResultSet
        Dim AI As GMDBResultSet
        Dim TGI As GMDBResultSet
        Dim _DateF As GBDate
        Dim _GCollectionGTurnOverDetail As GCollectionGTurnOverDetail
        Dim _TurnOverDetailG As GTurnOverDetail
        Dim _TurnOverDetailS As GTurnOverDetail

        GI = Nothing
        TGI = Nothing
        AI = Nothing

        _GCollectionGTurnOverDetail = New GCollectionGTurnOverDetail
        _DateF = New GBDate

        If CF.ContractCustomer.InvoicingWithGroup.Value Then


            ' Order-entry customers are read from OrderOperation, others from SaleOperation; both
            ' tables are joined to CashState for the accounting date.
            If CF.ContractCustomer.OrderEntry.Value Then

                ' Amount plus Difference is the value summed for operations in every query of this
                ' class; NotNullAmount drops zero-priced tickets.
                _Str = " SELECT CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,"
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM OrderOperation AS S, CashState as CS "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode  " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                ' Rows stay per ticket here so each ticket can be mapped to its group in code
                ' before the per-group merge.
                _Str += " GROUP BY CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit "

            Else

                _Str = " SELECT CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,"
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM SaleOperation AS S, CashState as CS "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit "

            End If

            ' GA holds the operation and cash-state tables, unlike GGlobal.MDB, which holds
            ' invoices.
            Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, GI)

            Dim _GroupTicketCodeCollection As GCollectionGBString
            ' Built once and used for both loops below, so the ticket-to-group mapping stays the
            ' same for invoiced and total sums.
            _GroupTicketCodeCollection = MakeGroupTicketCollection(CF.ContractCustomer)

            ' Same shape as the first query, joined with the invoice link table on company, cash
            ' state and internal reference, so only operations already invoiced are summed.
            If CF.ContractCustomer.OrderEntry.Value Then

                _Str = " SELECT CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,"
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM OrderOperation AS S, CashState as CS, OrderOperationInvoice as SOI "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.CompanyCode = SOI.OrderOperation_CompanyCode "
                _Str += " AND S.CashState_InternalRef = SOI.OrderOperation_CashStateRef "
                _Str += " AND S.InternalRef = SOI.OrderOperation_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit "

            Else

                _Str = " SELECT CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit,"
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM SaleOperation AS S, CashState as CS, SaleOperationInvoice as SOI "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.CompanyCode = SOI.SaleOperation_CompanyCode "
                _Str += " AND S.CashState_InternalRef = SOI.SaleOperation_CashStateRef "
                _Str += " AND S.InternalRef = SOI.SaleOperation_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY CS.AccountingDate,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit "

            End If

            Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, TGI)

            ' Invoiced rows first: tickets of one group on one date merge into one entry keyed
            ' date plus group, and this loop has to finish before the total loop below reads these
            ' sums.
            While Not TGI.EOF

                Dim _GroupTicketCode As GBString
                ' Str on a number gives a leading space for non-negative values; Trim removes it
                ' so the key matches the one built from the GroupTicket table.
                _GroupTicketCode = _GroupTicketCodeCollection.FindItem(Trim(TGI.rdoColumns("TicketCode").Value) + Trim(Str(TGI.rdoColumns("TicketMinunit").Value)))

                If Not _GroupTicketCode Is Nothing Then
                    ' _DateF is reused only to format the key in the database date format.
                    _DateF.SQLToVB(TGI.rdoColumns("AccountingDate").Value)
                    TStr = _DateF.DateFormatStringDB() + _GroupTicketCode.Value
                    _TurnOverDetailS = _GCollectionGTurnOverDetail.FindItem(TStr)
                    If _TurnOverDetailS Is Nothing Then
                        _TurnOverDetailS = New GTurnOverDetail
                        _TurnOverDetailS.AccountingDate.SQLToVB(TGI.rdoColumns("AccountingDate").Value)
                        _TurnOverDetailS.Amount.SQLToVB(TGI.rdoColumns("SAmount").Value)
                        ' TurnOverInvoice is raised by every kept row, whether it creates an entry
                        ' or adds to one.
                        CF.TurnOverInvoice.Value += TGI.rdoColumns("SAmount").Value
                        If Not _GroupTicketCode Is Nothing Then
                            _TurnOverDetailS.Group_Code.Value = Trim(_GroupTicketCode.Value)
                            _GCollectionGTurnOverDetail.Add(_TurnOverDetailS, _TurnOverDetailS.AccountingDate.DateFormatStringDB() + _TurnOverDetailS.Group_Code.Value)
                        Else
                            _GCollectionGTurnOverDetail.Add(_TurnOverDetailS, _TurnOverDetailS.AccountingDate.DateFormatStringDB() + "GESHINOGROUP")
                        End If
                    Else
                        _TurnOverDetailS.Amount.Value += TGI.rdoColumns("SAmount").Value
                        CF.TurnOverInvoice.Value += TGI.rdoColumns("SAmount").Value
                    End If
                End If
                TGI.MoveNext()
            End While

            ' Total rows: the first row for a date and group creates the entry and copies
            ' AmountInvoice from the invoiced collection; later rows for the same key only add to
            ' Amount. Example: tickets A and B of group G on one date with 100 and 50 give one
            ' entry of 150.
            While Not GI.EOF
                Dim _GroupTicketCode As GBString
                _GroupTicketCode = _GroupTicketCodeCollection.FindItem(Trim(GI.rdoColumns("TicketCode").Value) + Trim(Str(GI.rdoColumns("TicketMinunit").Value)))
                If Not _GroupTicketCode Is Nothing Then
                    _DateF.SQLToVB(GI.rdoColumns("AccountingDate").Value)
                    TStr = _DateF.DateFormatStringDB() + _GroupTicketCode.Value
                    ' The lookup runs against CF.TurnOverDetails, so rows already in CF from an
                    ' earlier call would also be added to.
                    _TurnOverDetailG = CF.TurnOverDetails.FindItem(TStr)
                    If _TurnOverDetailG Is Nothing Then
                        _TurnOverDetailG = New GTurnOverDetail
                        _TurnOverDetailG.AccountingDate.SQLToVB(GI.rdoColumns("AccountingDate").Value)
                        _TurnOverDetailG.Amount.SQLToVB(GI.rdoColumns("SAmount").Value)
                        CF.TurnOver.Value += _TurnOverDetailG.Amount.Value
                        _TurnOverDetailS = _GCollectionGTurnOverDetail.FindItem(TStr)
                        If _TurnOverDetailS Is Nothing Then
                            _TurnOverDetailG.AmountInvoice.Value = 0
                        Else
                            _TurnOverDetailG.AmountInvoice.Value = _TurnOverDetailS.Amount.Value
                        End If
                        If Not _GroupTicketCode Is Nothing Then
                            _TurnOverDetailG.Group_Code.Value = Trim(_GroupTicketCode.Value)
                            CF.TurnOverDetails.Add(_TurnOverDetailG, _TurnOverDetailG.AccountingDate.DateFormatStringDB() + _TurnOverDetailG.Group_Code.Value)
                        Else
                            CF.TurnOverDetails.Add(_TurnOverDetailG, _TurnOverDetailG.AccountingDate.DateFormatStringDB() + "GESHINOGROUP")
                        End If
                    Else
                        _TurnOverDetailG.Amount.Value += GI.rdoColumns("SAmount").Value
                        CF.TurnOver.Value += GI.rdoColumns("SAmount").Value
                    End If
                End If
                GI.MoveNext()
            End While


        Else

            ' Without group invoicing the same two queries are grouped by accounting date only,
            ' giving one row per date.
            If CF.ContractCustomer.OrderEntry.Value Then

                _Str = " SELECT CS.AccountingDate, "
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM OrderOperation AS S, CashState as CS "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY CS.AccountingDate "

            Else

                _Str = " SELECT CS.AccountingDate, "
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM SaleOperation AS S, CashState as CS "
                _Str += " WHERE CS.CompanyCode=S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY CS.AccountingDate "

            End If

            ' The second query below again restricts to operations present in the invoice link
            ' table.
            Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, GI)


            If CF.ContractCustomer.OrderEntry.Value Then
                _Str = " SELECT CS.AccountingDate, "
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM OrderOperation AS S, CashState as CS,OrderOperationInvoice AS SOI "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.CompanyCode = SOI.OrderOperation_CompanyCode "
                _Str += " AND S.CashState_InternalRef = SOI.OrderOperation_CashStateRef "
                _Str += " AND S.InternalRef = SOI.OrderOperation_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY CS.AccountingDate "
            Else
                _Str = " SELECT CS.AccountingDate, "
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM SaleOperation AS S, CashState as CS,SaleOperationInvoice AS SOI "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND S.CompanyCode = SOI.SaleOperation_CompanyCode "
                _Str += " AND S.CashState_InternalRef = SOI.SaleOperation_CashStateRef "
                _Str += " AND S.InternalRef = SOI.SaleOperation_InternalRef "
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
                _Str += " AND S.TicketCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                If NotNullAmount Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY CS.AccountingDate "
            End If

            Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, TGI)

            ' Each date appears once in each result, so invoiced entries are added directly, keyed
            ' by the date string.
            While Not TGI.EOF

                _TurnOverDetailS = New GTurnOverDetail
                _TurnOverDetailS.AccountingDate.SQLToVB(TGI.rdoColumns("AccountingDate").Value)
                _TurnOverDetailS.Amount.SQLToVB(TGI.rdoColumns("SAmount").Value)
                CF.TurnOverInvoice.Value += TGI.rdoColumns("SAmount").Value
                _GCollectionGTurnOverDetail.Add(_TurnOverDetailS, _TurnOverDetailS.AccountingDate.DateFormatStringDB)
                TGI.MoveNext()
            End While

            While Not GI.EOF
                _TurnOverDetailG = New GTurnOverDetail
                _TurnOverDetailG.AccountingDate.SQLToVB(GI.rdoColumns("AccountingDate").Value)
                _TurnOverDetailG.Amount.SQLToVB(GI.rdoColumns("SAmount").Value)
                ' A date with no invoiced operation keeps AmountInvoice 0.
                _TurnOverDetailS = _GCollectionGTurnOverDetail.FindItem(_TurnOverDetailG.AccountingDate.DateFormatStringDB)
                If _TurnOverDetailS Is Nothing Then
                    _TurnOverDetailG.AmountInvoice.Value = 0
                Else
                    _TurnOverDetailG.AmountInvoice.Value = _TurnOverDetailS.Amount.Value
                End If
                ' Added without a key, unlike the group branch, so CF.TurnOverDetails cannot be
                ' searched by date here.
                CF.TurnOverDetails.Add(_TurnOverDetailG)
                CF.TurnOver.Value += _TurnOverDetailG.Amount.Value
                GI.MoveNext()
            End While

        End If
        ' The second-currency figure converts the whole TurnOver once, after every row is added.
        If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
            Success = GDataGDGlobal_definst.GD.MainCurrency.Convert(CF.TurnOver.Value, GDataGDGlobal_definst.GD.SecondCurrency, tmp)
            CF.TurnOverEUR.Value = tmp
        End If
        GenerateTurnOver = Success
    End Function

    ''' <summary>
    ''' Collects payments other than term payments per accounting date into CF.PaymentDetails and
    ''' CF.SalePayment. Customers whose group appears in CF.GroupOut are skipped, and the result is
    ''' then True with nothing added.
    ''' </summary>
    Public Function GenerateSalePayment(ByRef CF As GAbstractContractFollowup) As Boolean
        Dim tmp As Double
        Dim SPD As GPaymentDetail
        Dim Success As Boolean
        Dim _Str As String
        Dim GI As GMDBResultSet
        GI = Nothing
        Success = True
        If Not CF.GroupOut.ExistItem(CF.ContractCustomer.Group_Code.Value) Then
            _Str = " SELECT CS.AccountingDate, "
            _Str += " Sum(S.Amount+S.Difference) AS SAmount"
            _Str += " FROM PaymentOperation AS S, CashState as CS "
            _Str += " WHERE CS.CompanyCode = S.CompanyCode"
            _Str += " AND CS.InternalRef = S.CashState_InternalRef "
            _Str += " AND S.ContractCustomerCode IS NOT NULL "
            _Str += " AND S.ContractCustomerCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
            _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
            ' VBtoSQLDiff turns the type test into an inequality, the mirror of
            ' GenerateTermPayment, so every payment falls into exactly one of the two methods.
            _Str += " AND S.PaymentTypeCode " & GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.VBtoSQLDiff

            _Str += " GROUP BY CS.AccountingDate "
            Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, GI)

            ' Every row adds a detail and raises SalePayment by its amount.
            While Not GI.EOF
                SPD = New GPaymentDetail
                SPD.AccountingDate.SQLToVB(GI.rdoColumns("AccountingDate").Value)
                SPD.Amount.SQLToVB(GI.rdoColumns("SAmount").Value)
                CF.PaymentDetails.Add(SPD)
                CF.SalePayment.Value += SPD.Amount.Value
                GI.MoveNext()
            End While
            ' The second-currency total is converted once, after all rows are added.
            If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
                Success = GDataGDGlobal_definst.GD.MainCurrency.Convert(CF.SalePayment.Value, GDataGDGlobal_definst.GD.SecondCurrency, tmp)
                CF.SalePaymentEUR.Value = tmp
            End If
        End If
        GenerateSalePayment = Success
    End Function

    ''' <summary>
    ''' Reads the total SaleAmount of the customer's valid invoices from the invoicing database into
    ''' CF.SalePaymentInvoice.
    ''' </summary>
    Public Function GenerateSalePaymentInvoice(ByRef CF As GAbstractContractFollowup) As Boolean
        Dim Success As Boolean
        Dim declinason As Integer
        Dim _Str As String
        Dim GI As GMDBResultSet
        GI = Nothing
        Success = True

        _Str = " SELECT Sum(SaleAmount) AS SAmount"
        _Str += " FROM Invoice "
        _Str += " WHERE CompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
        _Str += " AND ContractCustomer_CompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
        _Str += " AND ContractCustomer_Code " & CF.ContractCustomer.Code.VBtoSQLEgal
        ' Only invoices with the valid status count; control invoices created by AddNewInvoice are
        ' left out.
        _Str += " AND (status=" & CStr(EInvoiceStatus.EISValid) + ")"
        Success = ExecuteQueryWithResult(_Str, GI, declinason)
        ' declinason is the row count. An aggregate query returns one row even when no invoice
        ' matches, with a NULL sum, so the NULL test is what handles the empty case and leaves the
        ' value untouched.
        If Success AndAlso declinason > 0 Then
            If Not IsDBNull(GI.rdoColumns("SAmount").Value) Then
                CF.SalePaymentInvoice.SQLToVB(GI.rdoColumns("SAmount").Value)
            End If
        End If
        GenerateSalePaymentInvoice = Success
    End Function

    ''' <summary>
    ''' Same per-date sum as GenerateSalePayment but keeping only the configured term payment type,
    ''' into TermPaymentDetails and TermPayment; unlike the sale-payment step it ignores GroupOut.
    ''' </summary>
    Public Function GenerateTermPayment(ByRef CF As GAbstractContractFollowup) As Boolean
        Dim tmp As Double
        Dim SPD As GPaymentDetail
        Dim Success As Boolean
        Dim _Str As String
        Dim GI As GMDBResultSet

        GI = Nothing
        Success = True

        _Str = " SELECT CS.AccountingDate, "
        _Str += " Sum(S.Amount+S.Difference) AS SAmount"
        _Str += " FROM PaymentOperation AS S, CashState as CS "
        _Str += " WHERE CS.CompanyCode = S.CompanyCode"
        _Str += " AND CS.InternalRef = S.CashState_InternalRef "
        _Str += " AND S.ContractCustomerCode IS NOT NULL "
        _Str += " AND S.ContractCustomerCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
        _Str += " AND S.ContractCustomerCode " & CF.ContractCustomer.Code.VBtoSQLEgal
        ' VBtoSQLEgal keeps only the term type, the opposite of the Diff test in
        ' GenerateSalePayment.
        _Str += " AND S.PaymentTypeCode " & GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.VBtoSQLEgal
        _Str += " GROUP BY CS.AccountingDate "

        Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, GI)

        While Not GI.EOF
            SPD = New GPaymentDetail
            SPD.AccountingDate.SQLToVB(GI.rdoColumns("AccountingDate").Value)
            SPD.Amount.SQLToVB(GI.rdoColumns("SAmount").Value)
            CF.TermPaymentDetails.Add(SPD)
            CF.TermPayment.Value += SPD.Amount.Value
            GI.MoveNext()
        End While

        If Not GDataGDGlobal_definst.GD.SecondCurrency Is Nothing Then
            Success = GDataGDGlobal_definst.GD.MainCurrency.Convert(CF.TermPayment.Value, GDataGDGlobal_definst.GD.SecondCurrency, tmp)
            CF.TermPaymentEUR.Value = tmp
        End If

        GenerateTermPayment = Success
    End Function


    ''' <summary>
    ''' Creates one control invoice for a contract customer and optional group. It finds where the
    ''' period starts, computes lines through CalculateInvoice, and saves the invoice with its
    ''' details unless the period is empty, no line was found or a zero invoice is not allowed.
    ''' NbInvoice is raised up front and lowered again on any skip, so it counts invoices that
    ''' reached the save step. A skip still returns Success, which is True unless the calculation
    ''' failed.
    ''' </summary>
    Public Function AddNewInvoice(ByRef StartDate As GBDate, ByRef EndDate As GBDate, ByRef Inv As GBDate, ByRef group As GGroup, _
        ByRef CF As GAbstractContractFollowup, _
        ByRef NotNullAmount As Boolean, _
        ByRef Invoice As GInvoice, ByRef NbInvoice As Short, Optional ByVal ExcludedPriceGroup As GCollectionGCodeAndCompany = Nothing) As Boolean
        Dim Success As Boolean
        Dim ACCF As GCCFollowUp
        Dim _str As String
        Dim StartPeriod As GBDate
        Dim Found As Boolean
        Dim _DateTime1 As DateTime

        Dim Skip As Boolean
        StartPeriod = New GBDate
        ACCF = New GCCFollowUp
        _str = "GInvoicing.GGInvoicing.AddNewInvoice"
        Trace.WriteStart(_str)
        Success = True
        Skip = False
        NbInvoice += 1

        ' The follow-up is looked up for the standard invoice type, with the customer's company
        ' used as both company codes.
        Found = GGlobal.GII.FindCCFollowup(CF.ContractCustomer.CompanyCode, CF.ContractCustomer.CompanyCode, CF.ContractCustomer.Code, GDeclaration.EInvoiceType.EITStandard, ACCF)

        ' With no follow-up the configured start date opens the period; otherwise the period
        ' starts one second after the last invoice, taken per group when invoicing by group.
        If Not Found Then
            StartPeriod.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
        Else
            If CF.ContractCustomer.InvoicingWithGroup.Value Then
                ' A missing or null last date for the group falls back to the configured start
                ' date as well.
                Found = ACCF.FindLastInvoiceDate(group, StartPeriod)
                If Not Found Or StartPeriod.DateIsNull Then
                    StartPeriod.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
                Else
                    ' Adding one second makes a previous end at 23:59:59 start the next period at
                    ' 00:00:00 of the following day, so no operation is invoiced twice.
                    StartPeriod.Value = DateAdd(DateInterval.Second, 1, StartPeriod.Value)
                End If
            Else
                'DatelastInvoice of B2B
                If ACCF.LastInvoiceDate.DateIsNull Then
                    StartPeriod.Value = GDataGDGlobal_definst.GD.GDConfig.StartDate.Value
                Else
                    StartPeriod.Value = DateAdd(DateInterval.Second, 1, ACCF.LastInvoiceDate.Value)
                End If
            End If
        End If

        ' An explicit StartDate can move the start back but not forward: a later one only marks
        ' the invoice skipped, while calculation still runs, and an earlier or equal one becomes
        ' the start.
        If Not StartDate.DateIsNull Then
            If StartDate.Value > StartPeriod.Value Then
                Skip = True
            Else
                StartPeriod.Value = StartDate.Value
            End If
        End If


        ' Header fields are filled before CalculateInvoice because its queries read the invoice's
        ' company, customer, group and dates.
        Invoice.CompanyCode.Value = CF.ContractCustomer.CompanyCode.Value

        Invoice.StartDate.Value = StartPeriod.Value

        ' The period ends at the last second of EndDate's day: midnight of day D plus one day
        ' minus one second gives D at 23:59:59, so the inclusive tests in the queries cover the
        ' whole day.
        _DateTime1 = EndDate.Value
        _DateTime1 = DateAdd(DateInterval.Day, 1, _DateTime1)
        _DateTime1 = DateAdd(DateInterval.Second, -1, _DateTime1)
        Invoice.EndDate.Value = _DateTime1

        Trace.WriteArgs(_str, TraceLevel.Info, "Real invoice period: [{0} - {1}]", Invoice.StartDate.DateFormatString(), Invoice.EndDate.DateFormatString())
        ' A start at or after the end, as when the last invoice already reaches EndDate, skips
        ' everything below.
        If Invoice.StartDate.Value >= Invoice.EndDate.Value Then
            Skip = True
            Trace.WriteAbortedReason(_str, Trace.AbortedReasonEnum.InvalidPeriod)
        Else

            ' New invoices start in control status and in the main currency.
            Invoice.Status = GDeclaration.EInvoiceStatus.EISControl

            Invoice.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value

            ' Without a group the invoice's group fields stay empty, so only tickets outside every
            ' group and adjustments without group reach it.
            If Not group Is Nothing Then
                Invoice.Group_CompanyCode.Value = group.CompanyCode.Value
                Invoice.Group_Type.Value = group.GroupType_Code.Value
                Invoice.Group_Code.Value = group.Code.Value
            End If

            Invoice.ContractCustomer_CompanyCode.Value = CF.ContractCustomer.CompanyCode.Value
            Invoice.ContractCustomer_Code.Value = CF.ContractCustomer.Code.Value
            Invoice.InvoiceDate.Value = Inv.Value
            ' Voucher limiting is on exactly when the caller pre-filled InvoiceVouchers; the
            ' detail and payment queries then keep only those vouchers.
            Invoice.LimitVoucher.Value = Invoice.InvoiceVouchers.Count > 0

            ' Called through the global GII instance rather than Me; WithPersist is False because
            ' details are saved below, only when the invoice is kept.
            Success = GGlobal.GII.CalculateInvoice(Invoice, False, True, CF, NotNullAmount, ExcludedPriceGroup)

            ' Recomputed here as DetailAmount minus SaleAmount; this is the value the zero tests
            ' below read and the one saved with the header.
            Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value
            If Invoice.InvoiceDetails.Count = 0 Then
                Skip = True
                Trace.WriteAbortedReason(_str, Trace.AbortedReasonEnum.NoData)
            Else
                If Invoice.InvoiceAmount.Value = 0 Then
                    ' A zero invoice is kept only when IConfig.NullInvoice holds the flag for its
                    ' case: all lines cancelled needs ENICancel, lines fully paid at sale (equal
                    ' non-zero amounts) need ENISalePay, and all lines free need ENIFree. Each
                    ' test masks one bit, so NullInvoice holding only ENIFree keeps an all-free
                    ' invoice but skips an all-cancelled one.
                    If Invoice.IsAllDetailCancelled And Not ((GII.IConfig.NullInvoice And ENullInvoice.ENICancel) = ENullInvoice.ENICancel) Then
                        Skip = True
                        Trace.WriteAbortedReason(_str, Trace.AbortedReasonEnum.CancellationNotAllowed)
                    ElseIf (Invoice.DetailAmount.Value = Invoice.SaleAmount.Value) And (Invoice.SaleAmount.Value <> 0) And Not ((GII.IConfig.NullInvoice And ENullInvoice.ENISalePay) = ENullInvoice.ENISalePay) Then
                        Skip = True
                        Trace.WriteAbortedReason(_str, Trace.AbortedReasonEnum.CashNotAllowed)
                    ElseIf Invoice.NumberOfDetailFree = Invoice.InvoiceDetails.Count And Not ((GII.IConfig.NullInvoice And ENullInvoice.ENIFree) = ENullInvoice.ENIFree) Then
                        Skip = True
                        Trace.WriteAbortedReason(_str, Trace.AbortedReasonEnum.FreeNotAllowed)
                    End If
                End If
            End If

            'Si pas de ligne, si invoice nulle => pas de creation
            If Success And Not Skip Then
                ' Header first, then invoice, payment and information details, each only if the
                ' previous insert succeeded; voucher links are added last when voucher limiting is
                ' on.
                If Success Then
                    Success = Invoice.AddNew(True)
                End If
                If Success Then
                    Success = Invoice.AddNewAllInvoiceDetail(True)
                End If
                If Success Then
                    Success = Invoice.AddNewAllPaymentDetail(True)
                End If
                If Success Then
                    Success = Invoice.AddNewAllInformationDetail(True)
                End If
                If Success And Invoice.LimitVoucher.Value Then
                    Invoice.AddAllInvoiceVouchers()
                End If
            End If
        End If
        ' Any skip gives back the count taken at the start, whether the reason was the period,
        ' missing lines or the zero rules.
        If Skip Then
            NbInvoice -= 1
        End If
        Trace.WriteEnd(_str)
        AddNewInvoice = Success
    End Function

    ''' <summary>
    ''' Rebuilds an invoice's figures: amounts and detail collections are zeroed and stored details
    ''' deleted. Standard and adjustment lines, then payments, are recalculated, customer totals
    ''' refreshed, payment and invoice dates computed, and the amounts derived and rounded.
    ''' WithPersist saves the new details at once, and IGlobal goes to CalculateInvoiceDetail to
    ''' choose how more-info rows are prepared.
    ''' </summary>
    Public Function CalculateInvoice(ByRef Invoice As GInvoice, ByRef WithPersist As Boolean, _
        ByRef IGlobal As Boolean, ByRef CF As GAbstractContractFollowup, _
        ByRef NotNullAmount As Boolean, _
        Optional ByVal ExcludedPriceGroup As GCollectionGCodeAndCompany = Nothing) As Boolean

        Dim tmp As GBDouble
        Dim Success As Boolean

        tmp = New GBDouble
        Success = True

        ' Every amount the later steps add to is zeroed first, since the detail and payment
        ' methods accumulate with +=.
        Invoice.InvoiceAmount.Value = 0
        Invoice.DetailAmount.Value = 0
        Invoice.SalePayDetailAmount.Value = 0
        Invoice.TermPayDetailAmount.Value = 0
        Invoice.InvoiceAmountTotal.Value = 0
        Invoice.TaxAmount.Value = 0
        Invoice.PaymentAmountTotal.Value = 0
        Invoice.AdjustmentAmount.Value = 0
        Invoice.ContractDiscount.Value = 0
        Invoice.InformationAmount.Value = 0
        Invoice.TaxInformationAmount.Value = 0
        Invoice.InformationDetails = Nothing
        Invoice.InvoiceDetails = New GCollectionGInvoiceDetail
        Invoice.SalePaymentDetails = New GCollectionGSalePaymentDetail
        Invoice.TermPaymentDetails = New GCollectionGSalePaymentDetail
        Invoice.InformationDetails = New GCollectionGInvoiceDetail

        ' Stored details are deleted before recomputing so a recalculation does not leave rows
        ' from the previous run; a failure here stops every later step except the amount formulas
        ' at the end.
        Success = Invoice.DeleteAllDetail(True)

        Trace.WriteStart("GInvoicing.GGInvoicing.CalculateInvoice")

        If Success Then
            Success = CalculateInvoiceDetail(Invoice, IGlobal, CF, NotNullAmount, ExcludedPriceGroup)
        End If

        If Success Then
            ' All payment types are taken when the invoice belongs to the customer's own group or
            ' the customer does not invoice by group; an invoice for another group only takes term
            ' payments.
            If (CF.ContractCustomer.InvoicingWithGroup.Value) And Not (CF.ContractCustomer.Group_Code.Value = "") Then

                If Invoice.Group_Code.Value = CF.ContractCustomer.Group_Code.Value Then
                    Success = CalculatePaymentDetail(Invoice, True, CF)
                Else
                    Success = CalculatePaymentDetail(Invoice, False, CF)
                End If

            Else
                Success = CalculatePaymentDetail(Invoice, True, CF)
            End If

        End If

        If Success Then
            ' tmp serves both totals; each call overwrites it before its value is copied.
            Success = GGlobal.GII.GetInvoiceTotal(CF.ContractCustomer, tmp)
            Invoice.InvoiceAmountTotal.Value = tmp.Value
        End If
        If Success Then
            Success = GGlobal.GII.GetPaymentTotal(CF.ContractCustomer, tmp)
            Invoice.PaymentAmountTotal.Value = tmp.Value
        End If

        If Success Then
            ' Dates are computed only after the amounts they may depend on; CalculateInvoiceDate's
            ' own result is not part of Success.
            Success = Invoice.CalculatePaymentDate()
            Invoice.CalculateInvoiceDate()
        End If

        ' Details are saved only when asked; AddNewInvoice passes False and saves them itself
        ' after deciding to keep the invoice.
        If WithPersist Then
            If Success Then
                Success = Invoice.AddNewAllInvoiceDetail(True)
            End If
            If Success Then
                Success = Invoice.AddNewAllPaymentDetail(True)
            End If
            If Success Then
                Success = Invoice.AddNewAllInformationDetail(True)
            End If

        End If

        ' A stored SaleAmount stays when SaveSaleAmount is set. Otherwise, for order entry without
        ' group, it is the lines' value minus what term payments cover: DetailAmount 500,
        ' ContractDiscount 0, AdjustmentAmount 50 and TermPayDetailAmount 200 give 250. In every
        ' other case it is the sum of sale payments.
        If Not Invoice.SaveSaleAmount.Value Then
            If CF.ContractCustomer.OrderEntry.Value And Invoice.Group_Code.Value = "" Then
                Invoice.SaleAmount.Value = Invoice.DetailAmount.Value + Invoice.ContractDiscount.Value - Invoice.AdjustmentAmount.Value - Invoice.TermPayDetailAmount.Value
            Else
                Invoice.SaleAmount.Value = Invoice.SalePayDetailAmount.Value
            End If
        End If

        ' With DetailAmount 500 and SaleAmount 250, an ExtraDiscount of 20 and a PartialPayment of
        ' 30 leave 200 before rounding.
        Invoice.InvoiceAmount.Value = Invoice.DetailAmount.Value - Invoice.SaleAmount.Value
        Invoice.InvoiceAmount.Value -= Invoice.ExtraDiscount.Value
        Invoice.InvoiceAmount.Value -= Invoice.PartialPayment.Value


        ' Rounding comes last so it applies to the final amounts rather than to intermediate sums.
        Invoice.RoundAmount()


        Trace.WriteEnd("GInvoicing.GGInvoicing.CalculateInvoice")

        CalculateInvoice = Success
    End Function

    ''' <summary>
    ''' Turns the customer's uninvoiced operations in the invoice period into numbered standard
    ''' lines, then appends adjustment lines and the follow-up's extra lines under the same counter.
    ''' It first loads two lookups keyed by trimmed ticket code plus min unit: group per ticket
    ''' (group invoicing only) and label per ticket. One query is built from four shapes: order or
    ''' sale table, with or without more-info splitting. A row becomes a line only if its ticket's
    ''' group equals the invoice's group, its voucher is allowed and its price group is not
    ''' excluded.
    ''' </summary>
    Private Function CalculateInvoiceDetail(ByRef Invoice As GInvoice, ByRef IGlobal As Boolean, _
        ByRef CF As GAbstractContractFollowup, ByRef NotNullAmount As Boolean, ByVal ExcludedPriceGroup As GCollectionGCodeAndCompany) As Boolean

        Dim SaveAmount, tmp, Total As Double
        Dim ATaxs As GGenericCollection(Of Double)
        Dim BMI, FalseConfig As GBBoolean
        Dim BuildIt As Boolean
        Dim Success As Boolean
        Dim TargetCodeAndCompany As GCodeAndCompany
        Dim Company As GData.GCompany

        Dim tmpStr1, Query, _str As String
        Dim _Code, _Code2 As GBString
        Dim _GCollectionGBString, _GCollectionGBString2 As GCollectionGBString
        Dim Success2 As Boolean
        Dim _GBString As GBString
        Dim InvoiceDetail As GInvoiceDetail
        Dim tmpStr As GBString
        Dim _Num, _NumInit As Short
        Dim _TicketGroupCode As GBString
        Dim _MIInfo As GBString

        Dim _GBString2 As GBString
        Dim _Result2, _Result3, _Result As GMDBResultSet

        _MIInfo = New GBString
        _GCollectionGBString = New GCollectionGBString
        _GCollectionGBString2 = New GCollectionGBString

        _Result2 = Nothing
        _Result3 = Nothing
        _Result = Nothing

        tmpStr = New GBString

        _TicketGroupCode = New GBString

        BMI = New GBBoolean
        FalseConfig = New GBBoolean

        ' Company settings decide more-info mode: a non-blank TermBookInfo_Code together with
        ' Invoice.MoreInfo.
        Company = GData.GCompany.GetCompanyByCode(Invoice.CompanyCode.Value)

        _Code = New GBString
        _Code2 = New GBString

        BMI.Value = True
        FalseConfig.Value = False
        _TicketGroupCode.Value = ""

        Success = True

        _str = "GInvoicing.CalculateInvoiceDetail"
        Trace.WriteStart(_str)

        ' DATEFORM is a shared format string filled on first use; the other calculation methods
        ' fill it the same way.
        If DATEFORM = "" Then
            DATEFORM = GBDate.StringFormatOfDate()
        End If

        _NumInit = 1


        ' Without group invoicing this lookup stays empty, so every ticket gets an empty group and
        ' matches only an invoice whose group code is empty.
        If CF.ContractCustomer.InvoicingWithGroup.Value Then
            Query = " SELECT Group_Code,Ticket_Code,Ticket_MinUnit "
            Query += " FROM GroupTicket "
            Query += " WHERE CompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
            Query += " AND Group_Type " & GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal
            Query += " AND Group_Code " & Invoice.Group_Code.VBtoSQLEgal
            ' Only the invoice's own group is loaded, so a ticket of another group also ends up
            ' with an empty group and is dropped unless the invoice has no group.
            Success2 = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Query, _Result)

            While Not _Result.EOF
                _Code.SQLToVB(_Result.rdoColumns("Ticket_Code").Value)
                _GBString2 = New GBString
                _GBString2.SQLToVB(_Result.rdoColumns("Group_Code").Value)
                ' The min unit is trimmed straight from the column, giving the same digits as the
                ' Str-and-Trim form used in the label lookup below.
                _GCollectionGBString.Add(_GBString2, Trim(_Code.Value) + Trim(_Result.rdoColumns("Ticket_MinUnit").Value))
                _Result.MoveNext()
            End While
            _Result.Close()

        End If


        ' Labels of every ticket of the company; an operation whose ticket is missing here aborts
        ' the whole calculation below.
        Query = "SELECT Code,MinUnit,Label"
        Query += " FROM Ticket"
        Query += " WHERE CompanyCode" & Invoice.CompanyCode.VBtoSQLEgal
        Success2 = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Query, _Result2)
        While Not _Result2.EOF
            _Code.SQLToVB(_Result2.rdoColumns("Code").Value)
            _GBString2 = New GBString
            _GBString2.SQLToVB(_Result2.rdoColumns("Label").Value)
            ' Keyed like the group lookup, code followed by min unit.
            _GCollectionGBString2.Add(_GBString2, Trim(_Code.Value) + Trim(_Result2.rdoColumns("MinUnit").Value))
            _Result2.MoveNext()
        End While
        _Result2.Close()

        If CF.ContractCustomer.OrderEntry.Value Then

            ' Plain mode: one line per ticket, usage, price, voucher, price group and formatted
            ' accounting and operation dates, leaving out operations already flagged BInvoice.
            If Not ((Trim(Company.TermBookInfo_Code.Value) <> "") And Invoice.MoreInfo.Value) Then

                Query = "SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += ", " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                Query += ", " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += ",Sum(S.TicketQuantity) AS Quantity"
                Query += ",Sum(S.Amount+ S.Difference) AS SAmount"
                Query += " FROM OrderOperation AS S, CashState as CS "
                Query += " WHERE CS.CompanyCode = S.CompanyCode"
                Query += " AND CS.InternalRef = S.CashState_InternalRef "
                ' Start and end include their boundaries; AddNewInvoice sets the end to the last
                ' second of the day.
                Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.TicketCompanyCode = " & Invoice.CompanyCode.VBtoSQL
                Query += " AND S.ContractCustomerCode IS NOT NULL"
                Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                If NotNullAmount Then
                    Query += " AND S.TicketPrice <>0 "
                End If
                ' FalseConfig supplies the driver's False literal, so only operations not yet
                ' invoiced are read.
                Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                ' The yyyy/mm/dd form is grouped as well because a grouped query may only order by
                ' grouped expressions, and it sorts chronologically where DATEFORM need not.
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += ",S.Voucher,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit"
            Else

                ' Outside a global run, BMoreInfo is first cleared on all the customer's
                ' operations and then set where a more-info row with the company's term-book code
                ' exists, so the UNION parts below split the operations correctly.
                If Not IGlobal Then


                    Query = "UPDATE OrderOperation SET BMoreInfo=" + FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    Query += " WHERE OrderOperation.ContractCustomerCode IS NOT NULL "
                    Query += " AND OrderOperation.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal

                    Success2 = GAccountGAGlobal_definst.GA.ExecuteQuery(Query)

                    Select Case GAccountGAGlobal_definst.GA.BaseType
                        Case GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
                            ' The UPDATE-with-join syntax differs by driver: Access names both
                            ' tables after UPDATE, SQL Server uses UPDATE ... FROM; the shared
                            ' WHERE text follows for both.
                            Query = "UPDATE OrderOperation,OrderMoreInfo SET OrderOperation.BMoreInfo=" + BMI.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                        Case GBasic.GDeclaration.EDBDriverType.GDBOSQLServer
                            Query = "UPDATE OrderOperation"
                            Query += " SET OrderOperation.BMoreInfo=" & BMI.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                            Query += " FROM OrderMoreInfo"
                    End Select
                    Query += " WHERE OrderOperation.ContractCustomerCode IS NOT NULL"
                    Query += " AND OrderOperation.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                    Query += " AND OrderMoreInfo.MoreInfoCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                    Query += " AND OrderMoreInfo.MoreInfoCode " & Company.TermBookInfo_Code.VBtoSQLEgal
                    Query += " AND OrderOperation.CompanyCode = OrderMoreInfo.OrderOperation_CompanyCode"
                    Query += " AND OrderOperation.CashState_InternalRef = OrderMoreInfo.OrderOperation_CashStateRef"
                    Query += " AND OrderOperation.InternalRef = OrderMoreInfo.OrderOperation_InternalRef"
                    Success2 = GAccountGAGlobal_definst.GA.ExecuteQuery(Query)

                End If

                ' More-info mode is a UNION of up to three parts. Flagged operations are split by
                ' their more-info rows, with quantity from MI, amount MI.Quantity times
                ' TicketPrice and the info text upper-cased. Quantity not covered by more-info
                ' rows comes through the QOrderMoreInfo view, and unflagged operations come at
                ' full amount.
                Query = "( SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode,CS.AccountingDate as CSADate"
                Query += ",Sum(MI.Quantity) AS Quantity"
                Query += ",Sum(MI.Quantity*S.TicketPrice) AS SAmount"
                ' Upper-casing the info text in both select and group-by merges entries that
                ' differ only in letter case into one line.
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GUCase(GAccountGAGlobal_definst.GA.BaseType, "MI.Info") + " AS MIInfo"
                Query += " FROM OrderOperation AS S, CashState as CS,OrderMoreInfo as MI "
                Query += " WHERE CS.CompanyCode = S.CompanyCode"
                Query += " AND CS.InternalRef = S.CashState_InternalRef "
                Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.TicketCompanyCode" & Invoice.CompanyCode.VBtoSQLEgal
                Query += " AND S.ContractCustomerCode IS NOT NULL"
                Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                ' Only operations flagged by the update above, or by an earlier run, are split
                ' here.
                Query += " AND S.BMoreInfo=" & BMI.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                If NotNullAmount Then
                    Query += " AND S.TicketPrice <>0 "
                End If
                Query += " AND S.CompanyCode = MI.OrderOperation_CompanyCode"
                Query += " AND S.CashState_InternalRef = MI.OrderOperation_CashStateRef"
                Query += " AND S.InternalRef = MI.OrderOperation_InternalRef"
                Query += " AND MI.MoreInfoCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                Query += " AND MI.MoreInfoCode " & Company.TermBookInfo_Code.VBtoSQLEgal
                Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher,CS.AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                Query += "," + GBasicGBGlobal_definst.GB.SQLConverter.GUCase(GAccountGAGlobal_definst.GA.BaseType, "MI.Info")
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += ")"

                ' The remaining-quantity part is added outside a global run, or in a global run
                ' when the customer is listed in ExistOrderMIs, or when the global settings have
                ' IMoreInfo off while this invoice has MoreInfo on.
                If (Not IGlobal) Or (IGlobal And ExistOrderMIs.ExistItem(Invoice.ContractCustomer_Code.Value)) Or (IGlobal And Not GII.IConfig.IMoreInfo.Value And Invoice.MoreInfo.Value) Then

                    Query += " UNION "
                    Query += "( SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                    Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode,CS.AccountingDate as CSADate"
                    ' The view's Q column is taken off the ticket quantity: TicketQuantity 10 with
                    ' Q 7 and price 5 gives a line of 3 for 15.
                    Query += ",Sum(S.TicketQuantity-Q) AS Quantity"
                    Query += ",Sum((S.TicketQuantity-Q)*S.TicketPrice) AS SAmount,NULL AS MIInfo"
                    Query += " FROM OrderOperation AS S, CashState as CS,QOrderMoreInfo "
                    Query += " WHERE CS.CompanyCode = S.CompanyCode"
                    Query += " AND CS.InternalRef = S.CashState_InternalRef "
                    Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    Query += " AND S.TicketCompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
                    Query += " AND S.ContractCustomerCode IS NOT NULL "
                    Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                    If NotNullAmount Then
                        Query += " AND S.TicketPrice <>0 "
                    End If
                    Query += " AND S.CompanyCode = QOrderMoreInfo.CC"
                    Query += " AND S.CashState_InternalRef = QOrderMoreInfo.CI"
                    Query += " AND S.InternalRef = QOrderMoreInfo.I"
                    Query += " AND QOrderMoreInfo.MICC " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                    Query += " AND QOrderMoreInfo.MIC " & Company.TermBookInfo_Code.VBtoSQLEgal
                    Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    ' Fully covered operations are excluded so no zero-quantity line appears.
                    Query += " AND S.TicketQuantity <> Q "
                    Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher,CS.AccountingDate"
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                    Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                    Query += ") "
                End If
                Query += " UNION "
                Query += "( SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode,CS.AccountingDate as CSADate"
                Query += ",Sum(S.TicketQuantity) AS Quantity"
                Query += ",Sum(S.Amount+ S.Difference) AS SAmount,NULL AS MIInfo"
                Query += " FROM OrderOperation AS S, CashState as CS "
                Query += " WHERE CS.CompanyCode = S.CompanyCode"
                Query += " AND CS.InternalRef = S.CashState_InternalRef "
                Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.TicketCompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
                Query += " AND S.ContractCustomerCode IS NOT NULL "
                Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                If NotNullAmount Then
                    Query += " AND S.TicketPrice <>0 "
                End If
                Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                ' Unflagged operations come at their full Amount plus Difference, like plain mode.
                Query += " AND S.BMoreInfo=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher,CS.AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += ")"
                ' The raw accounting date, exposed as CSADate in every part, orders the union
                ' newest first; plain mode sorts oldest first.
                Query += " ORDER BY CSADate DESC"
                Query += ",S.Voucher,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit"
            End If
        Else
            ' Sale-table counterpart of the order branch, with the same shapes and conditions.
            If Not ((Trim(Company.TermBookInfo_Code.Value) <> "") And Invoice.MoreInfo.Value) Then
                Query = "SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += ",Sum(S.TicketQuantity) AS Quantity"
                Query += ",Sum(S.Amount+ S.Difference) AS SAmount"
                Query += " FROM SaleOperation AS S, CashState as CS "
                Query += " WHERE CS.CompanyCode = S.CompanyCode"
                Query += " AND CS.InternalRef = S.CashState_InternalRef "
                Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.TicketCompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
                Query += " AND S.ContractCustomerCode IS NOT NULL "
                Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                If NotNullAmount Then
                    Query += " AND S.TicketPrice <>0 "
                End If
                Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += ",S.Voucher,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit"
            Else

                If Not IGlobal Then

                    Query = "UPDATE SaleOperation SET BMoreInfo=" + FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    Query += " WHERE SaleOperation.ContractCustomerCode IS NOT NULL"
                    Query += " AND SaleOperation.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                    Success2 = GAccountGAGlobal_definst.GA.ExecuteQuery(Query)

                    Select Case GAccountGAGlobal_definst.GA.BaseType
                        Case GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess
                            Query = "UPDATE SaleOperation,SaleMoreInfo SET SaleOperation.BMoreInfo=" + BMI.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                        Case GBasic.GDeclaration.EDBDriverType.GDBOSQLServer

                            Query = "UPDATE SaleOperation"
                            Query += " SET SaleOperation.BMoreInfo=" + BMI.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                            Query += " FROM SaleMoreInfo"
                    End Select
                    Query += " WHERE SaleOperation.ContractCustomerCode IS NOT NULL"
                    Query += " AND SaleOperation.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                    Query += " AND SaleMoreInfo.MoreInfoCompanyCode " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                    Query += " AND SaleMoreInfo.MoreInfoCode " & Company.TermBookInfo_Code.VBtoSQLEgal

                    Query += " AND SaleOperation.CompanyCode = SaleMoreInfo.SaleOperation_CompanyCode"
                    Query += " AND SaleOperation.CashState_InternalRef = SaleMoreInfo.SaleOperation_CashStateRef"
                    Query += " AND SaleOperation.InternalRef=SaleMoreInfo.SaleOperation_InternalRef"

                    Success2 = GAccountGAGlobal_definst.GA.ExecuteQuery(Query)
                End If

                Query = " ( SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                Query += ",S.PriceGroupCode, S.PriceGroupCompanyCode, CS.AccountingDate as CSADate"
                Query += ",Sum(MI.Quantity) AS Quantity"
                Query += ",Sum(MI.Quantity*S.TicketPrice) AS SAmount"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GUCase(GAccountGAGlobal_definst.GA.BaseType, "MI.Info") + " as MIInfo"
                Query += " FROM SaleOperation AS S, CashState as CS,SaleMoreInfo as MI "
                Query += " WHERE CS.CompanyCode=S.CompanyCode"
                Query += " AND CS.InternalRef = S.CashState_InternalRef "
                Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.TicketCompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
                Query += " AND S.ContractCustomerCode IS NOT NULL "
                Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.BMoreInfo=" & BMI.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                If NotNullAmount Then
                    Query += " AND S.TicketPrice <>0 "
                End If
                Query += " AND S.CompanyCode=MI.SaleOperation_CompanyCode"
                Query += " AND S.CashState_InternalRef=MI.SaleOperation_CashStateRef"
                Query += " AND S.InternalRef=MI.SaleOperation_InternalRef"
                Query += " AND MI.MoreInfoCompanyCode=" & CF.ContractCustomer.CompanyCode.VBtoSQL
                Query += " AND MI.MoreInfoCode=" & Company.TermBookInfo_Code.VBtoSQL
                Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher,CS.AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                Query += "," + GBasicGBGlobal_definst.GB.SQLConverter.GUCase(GAccountGAGlobal_definst.GA.BaseType, "MI.Info")
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += ")"

                ' Same condition as the order branch, checked against ExistSaleMIs.
                If (Not IGlobal) Or (IGlobal And ExistSaleMIs.ExistItem(Invoice.ContractCustomer_Code.Value)) Or (IGlobal And Not GII.IConfig.IMoreInfo.Value And Invoice.MoreInfo.Value) Then
                    Query += " UNION "
                    Query += "( SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                    Query += ",S.PriceGroupCode, S.PriceGroupCompanyCode, CS.AccountingDate as CSADate"
                    Query += ",Sum(S.TicketQuantity-Q) AS Quantity"
                    Query += ",Sum((S.TicketQuantity-Q)*S.TicketPrice) AS SAmount,NULL AS MIInfo"
                    Query += " FROM SaleOperation AS S, CashState as CS,QSaleMoreInfo "
                    Query += " WHERE CS.CompanyCode = S.CompanyCode"
                    Query += " AND CS.InternalRef = S.CashState_InternalRef "
                    Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    Query += " AND S.TicketCompanyCode  " & Invoice.CompanyCode.VBtoSQLEgal
                    Query += " AND S.ContractCustomerCode IS NOT NULL "
                    Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                    If NotNullAmount Then
                        Query += " AND S.TicketPrice <> 0  "
                    End If
                    Query += " AND S.CompanyCode = QSaleMoreInfo.CC"
                    Query += " AND S.CashState_InternalRef = QSaleMoreInfo.CI"
                    Query += " AND S.InternalRef = QSaleMoreInfo.I"
                    Query += " AND QSaleMoreInfo.MICC " & CF.ContractCustomer.CompanyCode.VBtoSQLEgal
                    Query += " AND QSaleMoreInfo.MIC " & Company.TermBookInfo_Code.VBtoSQLEgal
                    Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                    Query += " AND S.TicketQuantity <> Q "
                    Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher,CS.AccountingDate"
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                    Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                    Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                    Query += ")"
                End If
                Query += " UNION "
                Query += "( SELECT S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
                Query += ",S.PriceGroupCode, S.PriceGroupCompanyCode, CS.AccountingDate as CSADate"
                Query += ",Sum(S.TicketQuantity) AS Quantity"
                Query += ",Sum(S.Amount+ S.Difference) AS SAmount,NULL AS MIInfo"
                Query += " FROM SaleOperation AS S, CashState as CS "
                Query += " WHERE CS.CompanyCode = S.CompanyCode"
                Query += " AND CS.InternalRef = S.CashState_InternalRef "
                Query += " AND CS.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND CS.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.TicketCompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
                Query += " AND S.ContractCustomerCode IS NOT NULL"
                Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
                Query += " AND S.BInvoice=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                Query += " AND S.BMoreInfo=" & FalseConfig.VBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                If NotNullAmount Then
                    Query += " AND S.TicketPrice <>0 "
                End If
                Query += " GROUP BY S.TicketCompanyCode,S.RateTax,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.TicketPrice,S.Voucher,CS.AccountingDate"
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
                Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
                Query += ",S.PriceGroupCode,S.PriceGroupCompanyCode"
                Query += ")"
                Query += " ORDER BY CSADate Desc"
                Query += ",S.Voucher,S.TicketCompanyCode,S.TicketCode,S.TicketMinUnit"
            End If
        End If

        ' A failed query ends the method with False before any line is created.
        Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(Query, _Result3)

        _Num = _NumInit

        If Not Success Then
            Return False
        End If

        ATaxs = New GGenericCollection(Of Double)


        ' Each row is filtered, then built. Numbers start at 1 and only kept rows take one, so
        ' lines are numbered without gaps; the same counter later numbers adjustment and extra
        ' lines.
        While Not _Result3.EOF
            If CF.ContractCustomer.InvoicingWithGroup.Value Then

                _Code.SQLToVB(_Result3.rdoColumns("TicketCode").Value)
                ' The ticket's group is looked up with the same code-plus-min-unit key as the
                ' loaded lookup.
                _GBString2 = _GCollectionGBString.FindItem(Trim(_Code.Value) + Trim(_Result3.rdoColumns("TicketMinUnit").Value))
                If _GBString2 Is Nothing Then
                    _TicketGroupCode.Value = ""
                Else
                    _TicketGroupCode.Value = _GBString2.Value
                End If
            Else
                _TicketGroupCode.Value = ""
            End If

            ' A ticket without group gets an empty code, so it only lands on an invoice whose
            ' group code is empty.
            BuildIt = _TicketGroupCode.Value = Invoice.Group_Code.Value

            ' With voucher limiting, only rows whose voucher is in InvoiceVouchers are kept.
            If BuildIt And Invoice.LimitVoucher.Value Then
                _Code.SQLToVB(_Result3.rdoColumns("Voucher").Value)
                _GBString2 = Invoice.InvoiceVouchers.FindItem(_Code.Value)
                If _GBString2 Is Nothing Then
                    BuildIt = False
                End If
            End If

            If (BuildIt) And (CF.ContractCustomer.ContractType = EContractCUType.ECCUTRideContract) Then
                _Code.SQLToVB(_Result3.rdoColumns("PriceGroupCompanyCode").Value)
                _Code2.SQLToVB(_Result3.rdoColumns("PriceGroupCode").Value)
                ' Ride contracts drop rows whose price group is listed in ExcludedPriceGroup under
                ' the key company-code, such as 01-PG3; for these contracts the caller has to pass
                ' the collection, because it is looked up without a null test.
                TargetCodeAndCompany = ExcludedPriceGroup.FindItem(Trim(_Code.Value) + "-" + Trim(_Code2.Value))
                If Not TargetCodeAndCompany Is Nothing Then
                    BuildIt = False
                End If
            End If

            If BuildIt Then

                InvoiceDetail = New GInvoiceDetail

                ' Standard type separates these lines from the adjustment lines that
                ' CalculateAdjustment adds with the same counter.
                InvoiceDetail.IDType = EInvoiceDetailType.EIDTStandard

                InvoiceDetail.CompanyCode.SQLToVB(_Result3.rdoColumns("TicketCompanyCode").Value)

                InvoiceDetail.Invoice_Code.Value = Invoice.Code.Value

                ' The number is taken before the increment, so the first kept row is 1.
                InvoiceDetail.Num = _Num
                _Num += 1

                InvoiceDetail.AccountingDate.SQLToVB(_Result3.rdoColumns("AccountingDate").Value)
                InvoiceDetail.OperationDate.SQLToVB(_Result3.rdoColumns("OperationDate").Value)

                InvoiceDetail.Reference.SQLToVB(_Result3.rdoColumns("TicketCode").Value)
                ' Reference is the ticket code followed by the usage number with Str's leading
                ' space trimmed: code A1 with usage 2 gives A12.
                InvoiceDetail.Reference.Value += Trim(Str(_Result3.rdoColumns("TicketUsage").Value))

                _GBString = _GCollectionGBString2.FindItem(Trim(_Result3.rdoColumns("TicketCode").Value) + Trim(Str(_Result3.rdoColumns("TicketMinUnit").Value)))
                If _GBString Is Nothing Then
                    ' A ticket without label raises ETicketNotFound with its reference and date,
                    ' closes the result set and returns False, leaving the lines built so far in
                    ' the invoice.
                    Query = MMessage.FindMessage(ErrorLablel.ETicketNotFound, EMessageType.EMessError)
                    tmpStr1 = InvoiceDetail.Reference.Value + " " + InvoiceDetail.AccountingDate.DateFormatString()
                    GGlobal.GII.Error_Renamed.InitWithString(Query, GBasic.GDeclaration.EErrorLevel.ELError, "GGinvoicing", "CalculateInvoiceDetail", tmpStr1)
                    _Result3.Close()
                    Return False
                Else
                    InvoiceDetail.Label.Value = _GBString.Value
                End If

                ' With PriceGroup set, the label ends with the price group code in parentheses.
                If Invoice.PriceGroup.Value Then

                    tmpStr.SQLToVB(_Result3.rdoColumns("PriceGroupCode").Value)
                    InvoiceDetail.Label.Value += " (" + tmpStr.Value + ")"
                    tmpStr.Value = ""
                End If

                ' In more-info mode the info text goes on a second line of the label, unless it is
                ' empty or a lone dot.
                If (Trim(Company.TermBookInfo_Code.Value) <> "") And Invoice.MoreInfo.Value Then
                    _MIInfo.SQLToVB(_Result3.rdoColumns("MIInfo").Value)

                    If _MIInfo.Value <> "" And _MIInfo.Value <> "." Then
                        InvoiceDetail.Label.Value += vbCrLf + _MIInfo.Value
                    End If
                    _MIInfo.Value = ""
                End If


                ' Quantity comes from the query, so in more-info mode it is the split quantity,
                ' not the operation's full quantity.
                InvoiceDetail.Quantity.SQLToVB(_Result3.rdoColumns("Quantity").Value)

                InvoiceDetail.UnitPrice.SQLToVB(_Result3.rdoColumns("TicketPrice").Value)

                InvoiceDetail.TaxRate.SQLToVB(_Result3.rdoColumns("RateTax").Value)

                InvoiceDetail.Amount.SQLToVB(_Result3.rdoColumns("SAmount").Value)

                ' Line amounts are rounded to currency precision before tax and totals, so
                ' DetailAmount is a sum of rounded values.
                InvoiceDetail.Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(InvoiceDetail.Amount.Value)

                ' Amounts include tax, so the tax is Amount times rate over (100 + rate): 120 at
                ' 20 gives a net of 100 and a tax of 20.
                tmp = 100 * InvoiceDetail.Amount.Value / (100 + InvoiceDetail.TaxRate.Value)
                Total = tmp * (InvoiceDetail.TaxRate.Value * 0.01)

                'Taxs
                If ATaxs.ExistItem(InvoiceDetail.TaxRate.Value.ToString) Then
                    ' Tax is summed per rate under the rate's string; the Double is removed and
                    ' added back because the collection holds values, not references.
                    SaveAmount = ATaxs.FindItem(InvoiceDetail.TaxRate.Value.ToString)
                    SaveAmount += Total
                    ATaxs.Remove(InvoiceDetail.TaxRate.Value.ToString)
                    ATaxs.Add(SaveAmount, InvoiceDetail.TaxRate.Value.ToString)
                Else
                    ATaxs.Add(Total, InvoiceDetail.TaxRate.Value.ToString)
                End If

                ' Only kept rows raise DetailAmount; dropped rows leave no trace in the totals.
                Invoice.DetailAmount.Value += InvoiceDetail.Amount.Value
                InvoiceDetail.Voucher.SQLToVB(_Result3.rdoColumns("Voucher").Value)
                ' Lines are keyed by their number as a string, so numbers must stay unique across
                ' standard, adjustment and extra lines.
                Invoice.InvoiceDetails.Add(InvoiceDetail, Trim(Str$(InvoiceDetail.Num)))
                Trace.WriteArgs(_str, TraceLevel.Info, "Add new item [{0} {1}]", InvoiceDetail.Label, GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(InvoiceDetail.Amount.Value, True))
            End If
            _Result3.MoveNext()
        End While
        ' The result set is closed only after the loop; the early return above closes it itself.
        _Result3.Close()

        ' Rounding happens once per rate on the summed tax, not per line: three lines of 10.004 at
        ' one rate give 30.01, where rounding each line would give 30.00.
        For Each Total In ATaxs
            Invoice.TaxAmount.Value += GDataGDGlobal_definst.GD.MainCurrency.RoundCurrencyPrecision(Total)
        Next

        If Success Then
            ' _Num goes on ByRef, so adjustment lines and then the follow-up's extra lines
            ' continue the numbering.
            Success = CalculateAdjustment(Invoice, _Num)
        End If

        If Success Then
            Success = CF.CalculateMoreInvoiceDetail(Invoice, _Num)
        End If

        Trace.WriteEnd(_str)

        CalculateInvoiceDetail = Success
    End Function


    ''' <summary>
    ''' Adds one line per group of adjustment operations in the invoice period that are not yet
    ''' attached to an invoice, for the invoice's customer and group. Each line has quantity 1 and a
    ''' unit price equal to its summed amount, and its amount goes into both DetailAmount and
    ''' AdjustmentAmount. Unlike standard lines, its tax is added to TaxAmount directly, without
    ''' rounding.
    ''' </summary>
    Public Function CalculateAdjustment(ByRef Invoice As GInvoice, ByRef n As Short) As Boolean
        Dim _Result As GMDBResultSet
        Dim InvoiceDetail As GInvoiceDetail
        Dim Success As Boolean
        Dim Query As String
        Dim Amount As GBString
        Dim tmp, Total As Double
        Dim _InvoiceDetailLabel As GBString

        Amount = New GBString
        _InvoiceDetailLabel = New GBString

        _Result = Nothing

        If DATEFORM = "" Then
            DATEFORM = GBDate.StringFormatOfDate()
        End If

        Success = True

        ' Adjustments are read from the invoicing database, so dates are formatted for
        ' GGlobal.MDB's driver rather than GA's.
        Query = "SELECT S.CompanyCode,S.TaxRate,S.Reference,S.Label,S.Voucher,"
        Query += GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GGlobal.MDB.BaseType, "S.AccountingDate", DATEFORM) & " as AccountingDate,"
        Query += " Sum(S.Amount) AS SAmount"
        Query += " FROM AdjustmentOperation AS S "
        Query += " WHERE S.CompanyCode " & Invoice.CompanyCode.VBtoSQLEgal
        Query += " AND S.AccountingDate >= " & Invoice.StartDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Query += " AND S.AccountingDate <= " & Invoice.EndDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        Query += " AND S.ContractCustomerCode " & Invoice.ContractCustomer_Code.VBtoSQLEgal
        ' A null Invoice_Code keeps adjustments not yet billed.
        Query += " AND S.Invoice_Code IS NULL "
        ' Adjustments have to carry the invoice's group code to appear on it.
        Query += " AND S.GroupCode " & Invoice.Group_Code.VBtoSQLEgal
        Query += " GROUP BY S.CompanyCode,S.TaxRate,S.Reference,S.Label,S.Voucher,"
        Query += GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GGlobal.MDB.BaseType, "S.AccountingDate", DATEFORM) & ","
        Query += GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GGlobal.MDB.BaseType, "S.AccountingDate", "yyyy/mm/dd")
        Query += " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GGlobal.MDB.BaseType, "S.AccountingDate", "yyyy/mm/dd")
        Query += ",S.Voucher,S.Reference,S.Label"

        ' Unlike the detail query, a failure here is not turned into an early return.
        Success = GGlobal.MDB.ExecuteQueryWithResultNoNbr(Query, _Result)

        While Not _Result.EOF
            InvoiceDetail = New GInvoiceDetail
            InvoiceDetail.CompanyCode.SQLToVB(_Result.rdoColumns("CompanyCode").Value)
            InvoiceDetail.IDType = EInvoiceDetailType.EIDTAdjustment
            InvoiceDetail.Invoice_Code.Value = Invoice.Code.Value
            InvoiceDetail.Num = n
            n += 1

            InvoiceDetail.AccountingDate.SQLToVB(_Result.rdoColumns("AccountingDate"))
            ' Adjustments have no separate operation date, so the accounting date fills both.
            InvoiceDetail.OperationDate.SQLToVB(_Result.rdoColumns("AccountingDate"))

            InvoiceDetail.Reference.SQLToVB(_Result.rdoColumns("Reference").Value)
            InvoiceDetail.Label.SQLToVB(_Result.rdoColumns("Label").Value)
            ' With quantity 1 and unit price equal to the amount, the line's product equals its
            ' amount.
            InvoiceDetail.Quantity.Value = 1
            InvoiceDetail.UnitPrice.SQLToVB(_Result.rdoColumns("SAmount").Value)
            InvoiceDetail.TaxRate.SQLToVB(_Result.rdoColumns("TaxRate").Value)

            InvoiceDetail.Amount.SQLToVB(_Result.rdoColumns("SAmount").Value)

            ' Same tax extraction as standard lines: 55 at 10 gives a net of 50 and a tax of 5.
            tmp = 100 * InvoiceDetail.Amount.Value / (100 + InvoiceDetail.TaxRate.Value)
            Total = tmp * (InvoiceDetail.TaxRate.Value * 0.01)

            Invoice.TaxAmount.Value = Invoice.TaxAmount.Value + Total


            Invoice.DetailAmount.Value += InvoiceDetail.Amount.Value
            ' AdjustmentAmount lets CalculateInvoice take adjustments back out of SaleAmount for
            ' order-entry customers.
            Invoice.AdjustmentAmount.Value += InvoiceDetail.Amount.Value
            InvoiceDetail.Voucher.SQLToVB(_Result.rdoColumns("Voucher").Value)
            Invoice.InvoiceDetails.Add(InvoiceDetail, Trim(Str$(InvoiceDetail.Num)))
            _Result.MoveNext()
        End While

        CalculateAdjustment = Success
    End Function

    ''' <summary>
    ''' Adds the customer's payments in the invoice period as numbered payment lines, split into
    ''' term and sale payments by type code. When WithAll is False or the customer uses order entry,
    ''' only term payments are read. Otherwise every type is read except vouchers already attached
    ''' to another invoice of the customer, and voucher limiting narrows the rows further to
    ''' InvoiceVouchers.
    ''' </summary>
    Public Function CalculatePaymentDetail(ByRef Invoice As GInvoice, ByRef WithAll As Boolean, ByRef CF As GAbstractContractFollowup) As Boolean
        Dim SPD As GSalePaymentDetail
        Dim Success As Boolean

        Dim _str As String
        Dim Query As String

        Dim _Result3, _Result As GMDBResultSet
        Dim _PaymentTypesColCode As GCollectionGBString
        _Result3 = Nothing
        _Result = Nothing
        _PaymentTypesColCode = New GCollectionGBString
        Success = True

        If DATEFORM = "" Then
            DATEFORM = GBDate.StringFormatOfDate()
        End If

        _str = "GInvoicing.GGInvoicing.CalculatePaymentDetail"
        Trace.WriteStart(_str)

        Query = "SELECT Code,Label"
        Query += " FROM PaymentType"

        Dim NbII, II As Integer
        ' Every payment type code met below must exist here, since its label is read through
        ' FindItem without a null test.
        Success = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Query, _Result3, NbII)

        For II = 1 To NbII
            Dim _GBString2 As GBString
            _GBString2 = New GBString
            _GBString2.SQLToVB(_Result3.rdoColumns("Label").Value)
            _PaymentTypesColCode.Add(_GBString2, Trim(_Result3.rdoColumns("Code").Value))
            _Result3.MoveNext()
        Next

        Query = "SELECT S.ContractCustomerCompanyCode,S.PaymentTypeCode,S.Voucher"
        Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM) & " as AccountingDate"
        Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM) & " as OperationDate"
        Query += ", Sum(S.Amount+ S.Difference) AS SAmount"
        Query += " FROM PaymentOperation AS S, CashState as CS"
        Query += " WHERE CS.CompanyCode = S.CompanyCode"
        Query += " AND CS.InternalRef = S.CashState_InternalRef"
        Query += " AND CS.AccountingDate >= " + Invoice.StartDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
        Query += " AND CS.AccountingDate <= " + Invoice.EndDate.DateTimeVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
        Query += " AND S.ContractCustomerCode IS NOT NULL"
        Query += " AND S.ContractCustomerCompanyCode " + Invoice.ContractCustomer_CompanyCode.VBtoSQLEgal
        Query += " AND S.ContractCustomerCode " + Invoice.ContractCustomer_Code.VBtoSQLEgal
        If Not WithAll Or CF.ContractCustomer.OrderEntry.Value Then
            Query += " AND S.PaymentTypeCode " + GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.VBtoSQLEgal
        Else
            Dim OldInvoiceVouchersList As String
            ' Vouchers of the customer's other invoices (same group when invoicing by group) are
            ' excluded so one payment is not counted on two invoices.
            OldInvoiceVouchersList = GetOldInvoiceVouchersList(Invoice, CF.ContractCustomer)
            If OldInvoiceVouchersList <> "" Then
                Query += " AND S.Voucher NOT IN (" & OldInvoiceVouchersList & ")"
            End If
        End If

        ' Voucher limiting restricts the rows to the vouchers the caller pre-filled in the
        ' invoice.
        If Invoice.LimitVoucher.Value And Invoice.InvoiceVouchers.Count > 0 Then
            Query += "AND S.Voucher IN(" & Invoice.GetInvoiceVouchersString & ")"
        End If

        Query += " GROUP BY S.ContractCustomerCompanyCode,S.PaymentTypeCode,S.Voucher"
        Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", DATEFORM)
        Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
        Query += "," & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "S.OperationDate", DATEFORM)
        Query += " ORDER BY " & GBasicGBGlobal_definst.GB.SQLConverter.GFormatDate(GAccountGAGlobal_definst.GA.BaseType, "CS.AccountingDate", "yyyy/mm/dd")
        Query += ",S.Voucher,S.PaymentTypeCode"

        ' Rows are built only if the query succeeded; otherwise the method returns False with no
        ' payment line.
        Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(Query, _Result)

        If Success Then
            II = 1
            While Not _Result.EOF

                SPD = New GSalePaymentDetail
                SPD.CompanyCode.SQLToVB(_Result.rdoColumns("ContractCustomerCompanyCode").Value)
                SPD.Invoice_Code.Value = Invoice.Code.Value

                ' One counter numbers both collections, so term and sale lines never share a
                ' number, for example 1 term, 2 sale, 3 term.
                SPD.Num = II
                II += 1
                SPD.AccountingDate.SQLToVB(_Result.rdoColumns("AccountingDate").Value)
                SPD.OperationDate.SQLToVB(_Result.rdoColumns("OperationDate").Value)

                SPD.PaymentTypeCode.SQLToVB(_Result.rdoColumns("PaymentTypeCode").Value)
                ' The payment type's label becomes the line's label.
                SPD.Label.Value = _PaymentTypesColCode.FindItem(Trim(_Result.rdoColumns("PaymentTypeCode").Value)).Value
                SPD.Amount.SQLToVB(_Result.rdoColumns("SAmount").Value)

                SPD.Amount.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(SPD.Amount.Value)

                SPD.Voucher.SQLToVB(_Result.rdoColumns("Voucher").Value)
                ' The type code picks the bucket: the configured term code adds to
                ' TermPayDetailAmount, anything else to SalePayDetailAmount, which
                ' CalculateInvoice uses as SaleAmount outside order entry.
                If SPD.PaymentTypeCode.Value = GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.Value Then
                    Invoice.TermPayDetailAmount.Value += SPD.Amount.Value
                    Invoice.TermPaymentDetails.Add(SPD, Trim(Str$(SPD.Num)))
                Else
                    Invoice.SalePayDetailAmount.Value += SPD.Amount.Value
                    Invoice.SalePaymentDetails.Add(SPD, Trim(Str$(SPD.Num)))
                End If
                Trace.WriteArgs(_str, TraceLevel.Info, "Add new item [{0} {1}]", SPD.PaymentTypeCode, GDataGDGlobal_definst.GD.MainCurrency.FormatCurrency(SPD.Amount.Value, True))
                _Result.MoveNext()
            End While
        End If

        Trace.WriteEnd(_str)

        CalculatePaymentDetail = Success
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of vouchers linked to the customer's other invoices, each
    ''' formatted by VBtoSQL, for a NOT IN clause. An empty string, on no rows or a failed query,
    ''' means no filter is added.
    ''' </summary>
    Private Function GetOldInvoiceVouchersList(ByRef Invoice As GInvoice, ByRef CC As GContractCustomer) As String
        Dim Success As Boolean
        Dim _Str As String
        Dim GI As GMDBResultSet
        Dim _GBString As GBString
        Dim TicketLabels As String = ""
        GI = Nothing
        _GBString = New GBString
        _Str = "SELECT Voucher"
        _Str += " FROM InvoiceVoucher"
        _Str += " WHERE CompanyCode" + Invoice.CompanyCode.VBtoSQLEgal
        _Str += " AND ContractCustomer_CompanyCode" + CC.CompanyCode.VBtoSQLEgal
        _Str += " AND ContractCustomer_Code" + CC.Code.VBtoSQLEgal
        ' VBtoSQLDiff leaves out the invoice being calculated, so a recalculation does not exclude
        ' its own vouchers.
        _Str += " AND Invoice_Code" + Invoice.Code.VBtoSQLDiff
        ' With group invoicing only invoices of the customer's own group count.
        If CC.InvoicingWithGroup.Value And CC.Group_Code.Value <> "" Then
            _Str += " AND Group_Code" + CC.Group_Code.VBtoSQLEgal
        End If
        Success = GGlobal.MDB.ExecuteQueryWithResultNoNbr(_Str, GI)
        If Success Then
            While Not GI.EOF
                _GBString.SQLToVB(GI.rdoColumns("Voucher"))
                ' The comma goes before every value but the first, so two vouchers give their two
                ' VBtoSQL forms joined by one comma.
                TicketLabels += IIf(TicketLabels <> "", ",", "") & _GBString.VBtoSQL
                GI.MoveNext()
            End While
        End If
        GetOldInvoiceVouchersList = TicketLabels
    End Function


    ''' <summary>
    ''' Builds control lines for one accounting date and the given customer codes. For each customer
    ''' it adds ticket sales grouped by voucher, cashier and ticket, then term payments per voucher
    ''' and, outside order entry, other payments per voucher. Unknown customer codes are dropped. It
    ''' returns False at once only when a ticket query fails; otherwise the result is that of the
    ''' customer's last payment query.
    ''' </summary>
    Public Function MakeControl(ByVal CCodes As GCollectionGBString, ByRef CCType As GData.GDeclaration.EContractCUType, _
        ByRef ControlDate As GBDate, ByRef ColCI As GCollectionGControlDetail) As Boolean
        Dim _CD As GControlDetail
        Dim _GBString As GBString
        Dim _CCol As GCollectionGBString
        Dim _CCCol As GData.GCollectionGContractCustomer
        Dim Success, BuildIt As Boolean
        Dim _CC As GData.GContractCustomer
        Dim _Str As String
        Dim _GI As GMDBResultSet
        Dim _GIT As GMDBResultSet
        Dim II As Integer
        Dim _CodeGroupTicket As GBString

        _CCol = New GCollectionGBString
        _CCCol = New GData.GCollectionGContractCustomer

        _GIT = Nothing
        _GI = Nothing
        Success = True
        ' Ticket labels of the config company, keyed by code plus min unit, are looked up for
        ' every ticket line.
        _Str = " SELECT Code,MinUnit,Label "
        _Str += " FROM Ticket "
        _Str += " WHERE CompanyCode " & GII.IConfig.CompanyCode.VBtoSQLEgal
        Success = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(_Str, _GIT)
        While Not _GIT.EOF
            _GBString = New GBString
            _GBString.SQLToVB(_GIT.rdoColumns("Label").Value)
            _CCol.Add(_GBString, Trim(_GIT.rdoColumns("Code").Value) + Trim(_GIT.rdoColumns("MinUnit").Value))
            _GIT.MoveNext()
        End While
        _GIT.Close()

        'Create CCCollection
        For Each CC As GBString In CCodes
            Dim _CCC As GData.GContractCustomer
            ' Customers are read for the global settings' company; codes that return no customer
            ' are not added.
            _CCC = GData.GDataProxy.GetContractCustomer(GGlobal.GII.IConfig.CompanyCode, CC)
            If Not _CCC Is Nothing Then
                _CCCol.Add(_CCC)
            End If
        Next

        For II = 1 To _CCCol.Count
            _CC = _CCCol(II)
            Dim _CCol2 As GCollectionGBString
            ' The group lookup is built per customer, and stays empty for those not invoicing by
            ' group.
            _CCol2 = MakeGroupTicketCollection(_CC)
            ' The ticket source table follows each customer's OrderEntry flag, as in
            ' GenerateTurnOver.
            If _CC.OrderEntry.Value Then
                _Str = "SELECT S.Voucher,CS.UserCode,CS.CashDeskCode,CS.CashDeskModelCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.PriceGroupCode,S.TicketPrice,"
                _Str += " Sum(S.TicketQuantity) AS Quantity,"
                _Str += " Sum(S.Amount+ S.Difference) AS SAmount"
                _Str += " FROM OrderOperation AS S, CashState as CS "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                ' The control date is matched exactly as a date, so one call covers a single
                ' accounting day.
                _Str += " AND CS.AccountingDate = " & ControlDate.DateVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                _Str += " AND S.TicketCompanyCode " & GII.IConfig.CompanyCode.VBtoSQLEgal
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & _CC.Code.VBtoSQLEgal
                ' Green card contracts leave out zero-priced tickets.
                If CCType = EContractCUType.ECCUTGreenCardContract Then
                    _Str += " AND S.TicketPrice <>0 "
                End If
                _Str += " GROUP BY S.Voucher,CS.UserCode,CS.CashDeskCode,CS.CashDeskModelCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.PriceGroupCode,S.TicketPrice"
                _Str += " ORDER BY S.Voucher,S.TicketCode,S.TicketMinUnit"

            Else
                _Str = "SELECT S.Voucher,CS.UserCode,CS.CashDeskCode,CS.CashDeskModelCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.PriceGroupCode,S.TicketPrice,"
                _Str += " Sum(S.TicketQuantity) AS Quantity,"
                _Str += " Sum(S.Amount+ S.Difference) AS SAmount"
                _Str += " FROM SaleOperation AS S, CashState as CS "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND CS.AccountingDate = " & ControlDate.DateVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                _Str += " AND S.TicketCompanyCode " & GII.IConfig.CompanyCode.VBtoSQLEgal
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & _CC.Code.VBtoSQLEgal
                If CCType = EContractCUType.ECCUTGreenCardContract Then
                    _Str += " AND S.TicketPrice <>0 "
                End If

                _Str += " GROUP BY S.Voucher,CS.UserCode,CS.CashDeskCode,CS.CashDeskModelCode,S.TicketCode,S.TicketMinUnit,S.TicketUsage,S.PriceGroupCode,S.TicketPrice"
                _Str += " ORDER BY S.Voucher,S.TicketCode,S.TicketMinUnit"
            End If

            'Ticket
            Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, _GI)
            ' A failed ticket query returns at once, leaving in ColCI the lines already added for
            ' earlier customers.
            If Not Success Then
                Return False
            End If
            While Not _GI.EOF
                BuildIt = True
                ' Customers not invoicing by group keep this empty string as group code; with
                ' group invoicing, tickets outside every group are skipped.
                _CodeGroupTicket = New GBString
                If _CC.InvoicingWithGroup.Value Then
                    _CodeGroupTicket = _CCol2.FindItem(Trim(_GI.rdoColumns("TicketCode").Value) + Trim(_GI.rdoColumns("TicketMinUnit").Value))
                    BuildIt = Not _CodeGroupTicket Is Nothing
                End If
                If BuildIt Then
                    _CD = New GControlDetail

                    _CD.GroupCode.Value = _CodeGroupTicket.Value
                    _CD.ContractCustomerCode.Value = _CC.Code.Value
                    _CD.ContractCustomerName.Value = _CC.Name.Value

                    _CD.Voucher.SQLToVB(_GI.rdoColumns("Voucher").Value)
                    _CD.UserCode.SQLToVB(_GI.rdoColumns("UserCode").Value)
                    _CD.CashDeskCode.SQLToVB(_GI.rdoColumns("CashDeskCode").Value)
                    _CD.CashDeskModelCode.SQLToVB(_GI.rdoColumns("CashDeskModelCode").Value)
                    _CD.TicketCode.SQLToVB(_GI.rdoColumns("TicketCode").Value)
                    _CD.TicketUsage = _GI.rdoColumns("TicketUsage").Value

                    ' Each ticket needs a label row, since FindItem's result is used without a
                    ' null test.
                    _CD.TicketLabel.Value = _CCol.FindItem(Trim(_GI.rdoColumns("TicketCode").Value) + Trim(Str(_GI.rdoColumns("TicketMinUnit").Value))).Value
                    _CD.Quantity = _GI.rdoColumns("Quantity").Value
                    _CD.PriceGroupCode.SQLToVB(_GI.rdoColumns("PriceGroupCode").Value)
                    _CD.UnitPrice.SQLToVB(_GI.rdoColumns("TicketPrice").Value)
                    _CD.Amount.SQLToVB(_GI.rdoColumns("SAmount").Value)


                    ' Ticket lines carry no payment amounts, and payment lines below carry no
                    ' ticket data, so each line type fills only its own columns.
                    _CD.TermAmount.Value = 0
                    _CD.SaleAmount.Value = 0
                    _CD.OperationType = EControlDetailType.ECDTOp

                    ColCI.Add(_CD)
                End If
                _GI.MoveNext()
            End While

            _GI.Close()

            ' Term payments are read per voucher for every customer, order entry included.
            _Str = " SELECT S.Voucher, "
            _Str += " Sum(S.Amount+S.Difference) AS SAmount"
            _Str += " FROM PaymentOperation AS S, CashState as CS "
            _Str += " WHERE CS.CompanyCode = S.CompanyCode"
            _Str += " AND CS.InternalRef = S.CashState_InternalRef "
            _Str += " AND CS.AccountingDate = " & ControlDate.DateVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
            _Str += " AND S.ContractCustomerCode IS NOT NULL "
            _Str += " AND S.ContractCustomerCode " & _CC.Code.VBtoSQLEgal
            _Str += " AND S.PaymentTypeCode " & GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.VBtoSQLEgal
            _Str += " GROUP BY S.Voucher "
            ' Success is overwritten by each payment query, so the last one decides the method's
            ' result.
            Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, _GI)

            While Not _GI.EOF
                _CD = New GControlDetail
                _CD.GroupCode.Value = ""
                _CD.ContractCustomerCode.Value = _CC.Code.Value
                _CD.ContractCustomerName.Value = _CC.Name.Value
                _CD.Voucher.SQLToVB(_GI.rdoColumns("Voucher").Value)
                _CD.UserCode.Value = ""
                _CD.CashDeskCode.Value = ""
                _CD.CashDeskModelCode.Value = ""
                _CD.TicketCode.Value = ""
                _CD.TicketUsage = 0
                _CD.TicketLabel.Value = ""
                _CD.Quantity = 0
                _CD.PriceGroupCode.Value = 0
                _CD.UnitPrice.Value = 0
                _CD.Amount.Value = 0
                _CD.TermAmount.SQLToVB(_GI.rdoColumns("SAmount").Value)
                _CD.SaleAmount.Value = 0

                _CD.OperationType = EControlDetailType.ECDTTermPay
                ColCI.Add(_CD)
                _GI.MoveNext()
            End While

            _GI.Close()
            ' Other payments are read only outside order entry, matching Generate's handling of
            ' sale payments.
            If Not _CC.OrderEntry.Value Then
                _Str = " SELECT S.Voucher, "
                _Str += " Sum(S.Amount+S.Difference) AS SAmount"
                _Str += " FROM PaymentOperation AS S, CashState as CS "
                _Str += " WHERE CS.CompanyCode = S.CompanyCode"
                _Str += " AND CS.InternalRef = S.CashState_InternalRef "
                _Str += " AND CS.AccountingDate = " & ControlDate.DateVBtoSQL(GAccountGAGlobal_definst.GA.BaseType)
                _Str += " AND S.ContractCustomerCode IS NOT NULL "
                _Str += " AND S.ContractCustomerCode " & _CC.Code.VBtoSQLEgal
                ' Everything that is not the term type counts as a sale payment, the same split as
                ' GenerateSalePayment.
                _Str += " AND S.PaymentTypeCode " & GDataGDGlobal_definst.GD.GDConfig.TermPayment_Code.VBtoSQLDiff
                _Str += " GROUP BY S.Voucher "
                Success = GAccountGAGlobal_definst.GA.ExecuteQueryWithResultNoNbr(_Str, _GI)

                While Not _GI.EOF
                    _CD = New GControlDetail
                    _CD.GroupCode.Value = ""
                    _CD.ContractCustomerCode.Value = _CC.Code.Value
                    _CD.ContractCustomerName.Value = _CC.Name.Value
                    _CD.Voucher.SQLToVB(_GI.rdoColumns("Voucher").Value)
                    _CD.UserCode.Value = ""
                    _CD.CashDeskCode.Value = ""
                    _CD.CashDeskModelCode.Value = ""
                    _CD.TicketCode.Value = ""
                    _CD.TicketUsage = 0
                    _CD.TicketLabel.Value = ""
                    _CD.Quantity = 0
                    _CD.PriceGroupCode.Value = 0
                    _CD.UnitPrice.Value = 0
                    _CD.Amount.Value = 0
                    _CD.TermAmount.Value = 0
                    _CD.SaleAmount.SQLToVB(_GI.rdoColumns("SAmount").Value)

                    _CD.OperationType = EControlDetailType.ECDTSalePay
                    ColCI.Add(_CD)
                    _GI.MoveNext()
                End While
                _GI.Close()
            End If

        Next
        MakeControl = Success
    End Function

    ''' <summary>
    ''' Lists the valid invoices and all payments of a company, or of one customer when Code is not
    ''' empty, as account lines. Invoices are debits in section 1, or 3 when their amount is
    ''' negative. Payments are credits in section 2 when PType is 3 and section 1 otherwise, with
    ''' the payment type label appended to the code: code P12 with label Cash reads P12 - Cash.
    ''' </summary>
    Public Function MakeCustomerAccountDetailReport(ByRef CompanyCode As GBString, ByRef Code As GBString, _
        ByRef CustomerAccounts As GCollectionGCustomerAccountDetail) As Boolean
        Dim CA As GCustomerAccountDetail
        Dim _CCCol As GCollectionGBString
        Dim _NCol As GCollectionGBString
        Dim _GBString As GBString
        Dim _Label, _PaymentTypeCode As GBString
        Dim _Label2 As String
        Dim Success As Boolean

        Dim _GI As GMDBResultSet
        Dim _Str As String
        _GI = Nothing
        _NCol = New GCollectionGBString

        _CCCol = New GCollectionGBString
        _GBString = New GBString
        _Label = New GBString
        _PaymentTypeCode = New GBString

        Success = True
        _Str = "SELECT Code,Name "
        _Str += " FROM ContractCustomer"
        ' Customer names are keyed by trimmed code; a code missing here leaves
        ' ContractCustomerName as Nothing.
        _Str += " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal

        Success = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(_Str, _GI)

        While Not _GI.EOF
            _GBString = New GBString
            _GBString.SQLToVB(_GI.rdoColumns("Name").Value)
            _CCCol.Add(_GBString, Trim(_GI.rdoColumns("Code").Value))
            _GI.MoveNext()
        End While

        _Str = "SELECT Code,Label"
        _Str += " FROM PaymentType"
        ' Payment type labels are keyed by trimmed code; an unknown type leaves the operation code
        ' without suffix.
        Success = GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(_Str, _GI)
        While Not _GI.EOF
            _GBString = New GBString
            _GBString.SQLToVB(_GI.rdoColumns("Label").Value)
            _NCol.Add(_GBString, Trim(_GI.rdoColumns("Code").Value))
            _GI.MoveNext()
        End While

        'Voir invoice
        _Str = "SELECT Code,InvoiceDate,ExternalRef,ContractCustomer_Code,InvoiceAmount"

        ' Only valid invoices are read, so control invoices never appear in the account report.
        _Str += ",SaleAmount,PaymentAmountRest,Comment "
        _Str += " FROM Invoice"
        _Str += " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
        _Str += " AND status = " & EInvoiceStatus.EISValid
        ' An empty Code lists every customer of the company.
        If Code.Value <> "" Then
            _Str += " AND ContractCustomer_CompanyCode " & CompanyCode.VBtoSQLEgal
            _Str += " AND ContractCustomer_Code " & Code.VBtoSQLEgal
        End If
        Success = GGlobal.MDB.ExecuteQueryWithResultNoNbr(_Str, _GI)
        While Not _GI.EOF
            CA = New GCustomerAccountDetail
            CA.ContractCustomerCode.SQLToVB(_GI.rdoColumns("ContractCustomer_Code").Value)
            CA.ContractCustomerName = _CCCol.FindItem(CA.ContractCustomerCode.Value)

            CA.Amount.Value = _GI.rdoColumns("InvoiceAmount").Value
            CA.PaymentAmountRest.Value = _GI.rdoColumns("PaymentAmountRest").Value

            CA.SaleAmount.Value = _GI.rdoColumns("SaleAmount").Value
            ' An invoice of 150 goes to section 1, a credit invoice of -40 to section 3.
            CA.Section = IIf(CA.Amount.Value >= 0, 1, 3)
            CA.Comment.SQLToVB(_GI.rdoColumns("Comment").Value)
            CA.OperationCode.SQLToVB(_GI.rdoColumns("Code").Value)

            CA.OperationDate.SQLToVB(_GI.rdoColumns("InvoiceDate"))

            CA.OperationType = GDeclaration.ECustomerAccountDetailType.ECADTInvoice
            CA.ExternalRef.SQLToVB(_GI.rdoColumns("ExternalRef").Value)
            CA.Credit.Value = False
            CustomerAccounts.Add(CA)
            _GI.MoveNext()
        End While

        ' Payments are read with no status filter, unlike invoices.
        _Str = "SELECT Code,PaymentDate,ContractCustomer_Code,Amount,PaymentType_Code,Comment,ExternalRef,PType"
        _Str += " FROM Payment"
        _Str += " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
        If Code.Value <> "" Then
            _Str += " AND ContractCustomer_CompanyCode " & CompanyCode.VBtoSQLEgal
            _Str += " AND ContractCustomer_Code " & Code.VBtoSQLEgal
        End If

        Success = GGlobal.MDB.ExecuteQueryWithResultNoNbr(_Str, _GI)

        While Not _GI.EOF
            CA = New GCustomerAccountDetail
            CA.ContractCustomerCode.SQLToVB(_GI.rdoColumns("ContractCustomer_Code").Value)
            CA.ContractCustomerName = _CCCol.FindItem(CA.ContractCustomerCode.Value)
            CA.Amount.SQLToVB(_GI.rdoColumns("Amount").Value)

            ' Payments have nothing left to pay, so their remaining amount is 0.
            CA.PaymentAmountRest.Value = 0

            ' PType 3 sends a payment to section 2 and makes it a guarantee; any other value gives
            ' section 1 and a plain payment.
            CA.Section = IIf(CInt(_GI.rdoColumns("PType").Value) = 3, 2, 1)
            _PaymentTypeCode.SQLToVB(_GI.rdoColumns("PaymentType_Code"))
            _Label = _NCol.FindItem(_PaymentTypeCode.Value)
            If _Label Is Nothing Then
                _Label2 = ""
            Else
                _Label2 = _Label.Value
            End If
            CA.OperationCode.SQLToVB(_GI.rdoColumns("Code").Value)
            ' The label is appended only when the payment type has one.
            If _Label2 <> "" Then
                CA.OperationCode.Value += " - " + _Label2
            End If
            CA.ExternalRef.SQLToVB(_GI.rdoColumns("ExternalRef"))
            CA.Comment.SQLToVB(_GI.rdoColumns("Comment").Value)

            CA.OperationDate.SQLToVB(_GI.rdoColumns("PaymentDate").Value)

            CA.OperationType = IIf(CInt(_GI.rdoColumns("PType").Value) = 3, GDeclaration.ECustomerAccountDetailType.ECADTGuarantee, GDeclaration.ECustomerAccountDetailType.ECADTPayment)

            CA.Credit.Value = True
            CustomerAccounts.Add(CA)
            _GI.MoveNext()
        End While

        MakeCustomerAccountDetailReport = Success
    End Function

    Public Function MakeCustomerAccountReport(ByRef CompanyCode As GBString, _
        ByRef Codes As GCollectionGBString, _
        ByRef CustomerAccounts As GCollectionGCustomerAccount) As Boolean
        Dim CA As GCustomerAccount
        Dim Success As Boolean
        Dim II As Integer
        ' Builds one account per code in order and stops at the first failure; accounts added
        ' before it stay in the collection and False is returned. An empty Codes collection
        ' returns False, since Success keeps its default.
        For II = 1 To Codes.Count
            CA = New GCustomerAccount
            Success = MakeCustomerAccount(CompanyCode, Codes(II), CA)
            If Not Success Then
                Exit For
            End If
            CustomerAccounts.Add(CA)
        Next
        MakeCustomerAccountReport = Success
    End Function

    ''' <summary>
    ''' Fills one account from the customer's totals: the balance is payments minus invoices.
    ''' Guarantee and sale amount follow only while every earlier total succeeded. A customer that
    ''' is not found returns False and leaves CA untouched.
    ''' </summary>
    Private Function MakeCustomerAccount(ByRef CompanyCode As GBString, _
        ByRef Code As GBString, ByRef CA As GCustomerAccount) As Boolean
        Dim _ContractCustomer As GData.GContractCustomer
        Dim _Amount As GBDouble
        Dim Success As Boolean

        _ContractCustomer = New GData.GContractCustomer
        _Amount = New GBDouble
        Success = True
        'Balance Now
        Success = GDataGDGlobal_definst.GD.FindContractCustomer(CompanyCode, Code, _ContractCustomer)
        If Success Then
            CA.ContractCustomerCode.Value = _ContractCustomer.Code.Value
            CA.ContractCustomerName.Value = _ContractCustomer.Name.Value

            'Calcul Invoices
            _Amount = New GBDouble
            Success = GGlobal.GII.GetInvoiceTotal(_ContractCustomer, _Amount)
            If Success Then
                CA.InvoiceAmount.Value = _Amount.Value
                'Calcul Payments

                _Amount = New GBDouble
                Success = GGlobal.GII.GetPaymentTotal(_ContractCustomer, _Amount)
                If Success Then

                    CA.PaymentAmount.Value = _Amount.Value
                    CA.CreditAmount.Value = 0

                    ' Payments 800 against invoices 1000 give a balance of -200.
                    CA.Balance.Value = CA.PaymentAmount.Value - CA.InvoiceAmount.Value

                End If
                'Guarantee
                If Success Then
                    ' _Amount is reused here; the call writes the guarantee total into it before
                    ' it is copied.
                    Success = GGlobal.GII.GetGuaranteeTotal(_ContractCustomer, _Amount)
                    If Success Then
                        CA.Guarantee.Value = _Amount.Value
                    End If
                End If
                If Success Then
                    Success = GGlobal.GII.GetSaleAmountTotal(_ContractCustomer, _Amount)
                    If Success Then
                        CA.SaleAmount.Value = _Amount.Value
                    End If
                End If
            End If
        End If
        MakeCustomerAccount = Success
    End Function


    ''' <summary>
    ''' Copies configuration tables from the company's Access invoicing file into the current
    ''' database: Config, with its Logo column rewritten row by row through UpdateBlob, then
    ''' GroupConfig, PaymentDateCalculation and StartPaymentDateCalculation. It returns True at once
    ''' when Config already has rows, and False when that first check fails. The source is opened
    ''' through a temporary DSN named tmpinv, deleted again at the end.
    ''' </summary>
    Private Function CopyConf(ByRef root As String) As Boolean

        Dim _BasicFile As New GBasicFile
        Dim _BslCon As Boolean
        Dim _Config As New GBasic.GConfig
        Dim _DSN As GDsn
        Dim dt As DataTable
        Dim DriverType2 As GBasic.GDeclaration.EDBDriverType
        Dim _Query As String
        Dim MDB2 As New GMDB

        _DSN = New GDsn()

        dt = New DataTable()

        _Query = "SELECT * FROM Config"
        ' This check makes the copy run only on an empty Config, so a database that already has
        ' settings keeps them.
        _BslCon = GGlobal.MDB.ExecuteQueryWithResultNoNbr(_Query, dt)

        If _BslCon Then
            If dt.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If

        If _BslCon Then
            DriverType2 = 0
            ' An existing tmpinv entry is reused as it stands; only a missing one is created,
            ' pointing at root\GInvoicing.mdb.
            _BslCon = _DSN.Find("tmpinv", DriverType2)
            If Not _BslCon Then

                _DSN.InitAccess("tmpinv", root & "\GInvoicing.mdb")
                _BslCon = _DSN.AddNew()
            End If
        End If

        If _BslCon Then
            ' A second GMDB opens the source, so the shared connection stays on the target
            ' database.
            _BslCon = MDB2.Init("tmpinv")
        End If
        If _BslCon Then
            _Query = "SELECT * FROM Config"
            _BslCon = MDB2.ExecuteQueryWithResultNoNbr(_Query, dt)
        End If

        ' Each table is inserted only when the source returned rows, and each copy step runs only
        ' while all earlier ones succeeded.
        If _BslCon And dt.Rows.Count > 0 Then
            GGlobal.MDB.InsertDataTable(dt, "Config")
        End If

        If _BslCon Then
            Dim CC As GBString
            Dim MR As GMDBResultSet
            Dim Buffer As Byte()

            MR = Nothing
            CC = New GBString
            _Query = "SELECT CompanyCode, Logo FROM Config"
            _BslCon = MDB2.ExecuteQueryWithResultNoNbr(_Query, MR)

            If _BslCon Then
                While Not MR.EOF
                    ' Null logos are skipped; every other logo is written to the Config row with
                    ' the same company code, which the insert above created.
                    If Not IsDBNull(MR.rdoColumns("Logo").Value) Then
                        Buffer = MR.rdoColumns("Logo").Value
                        CC.SQLToVB(MR.rdoColumns("CompanyCode").Value)
                        _BslCon = GGlobal.MDB.UpdateBlob("Config", "Logo", " WHERE CompanyCode " & CC.VBtoSQLEgal, Buffer)
                    End If
                    MR.MoveNext()
                End While
            End If
        End If

        If _BslCon Then
            _Query = "SELECT * FROM GroupConfig"
            _BslCon = MDB2.ExecuteQueryWithResultNoNbr(_Query, dt)
        End If

        If _BslCon And dt.Rows.Count > 0 Then
            GGlobal.MDB.InsertDataTable(dt, "GroupConfig")
        End If

        If _BslCon Then
            _Query = "SELECT * FROM PaymentDateCalculation"
            _BslCon = MDB2.ExecuteQueryWithResultNoNbr(_Query, dt)
        End If

        If _BslCon And dt.Rows.Count > 0 Then
            GGlobal.MDB.InsertDataTable(dt, "PaymentDateCalculation")
        End If

        If _BslCon Then
            _Query = "SELECT * FROM StartPaymentDateCalculation"
            _BslCon = MDB2.ExecuteQueryWithResultNoNbr(_Query, dt)
        End If

        If _BslCon And dt.Rows.Count > 0 Then
            GGlobal.MDB.InsertDataTable(dt, "StartPaymentDateCalculation")
        End If

        ' Cleanup runs whatever the outcome, so the temporary DSN does not outlive this call.
        MDB2.Dispose()
        _DSN.Delete()

        If dt IsNot Nothing Then
            dt.Dispose()
        End If

        Return _BslCon
    End Function

    ''' <summary>
    ''' Creates the ini handle, the settings object and the message store, and installs a fresh
    ''' connection and fresh managers in GGlobal. Every instance built therefore replaces the shared
    ''' objects that the delegating methods and the managers' other users reach through GGlobal.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        config = New GBasic.GConfig
        IConfig = New GIConfig
        ' The message store is placed in GGlobal first and then shared with this instance, so both
        ' names point at one object.
        GGlobal.MMessage = New GMMessage
        MMessage = GGlobal.MMessage

        ' A new, not yet opened connection; InitDB or ConnectDB opens it.
        GGlobal.MDB = New GMDB

        GGlobal.MInvoice = New GMInvoice
        GGlobal.MPayment = New GMPayment
        GGlobal.MFollowUp = New GMFollowUp
        GGlobal.MLetter = New GMLetter

        'Invoice#######################################################################################
        MInvoice1 = EIDetailPresentation.EIDPOperationDate Or _
                    EIDetailPresentation.EIDPRef Or _
                    EIDetailPresentation.EIDPLabel Or _
                    EIDetailPresentation.EIDPQuantity Or _
                    EIDetailPresentation.EIDPUnitPrice Or _
                    EIDetailPresentation.EIDPTax Or _
                    EIDetailPresentation.EIDPAmount Or _
                    EIDetailPresentation.EIDPVoucher

        ' Without the voucher column, otherwise the same flags as MInvoice1.
        MInvoice2 = EIDetailPresentation.EIDPOperationDate Or _
                    EIDetailPresentation.EIDPRef Or _
                    EIDetailPresentation.EIDPLabel Or _
                    EIDetailPresentation.EIDPQuantity Or _
                    EIDetailPresentation.EIDPUnitPrice Or _
                    EIDetailPresentation.EIDPTax Or _
                    EIDetailPresentation.EIDPAmount

        ' Drops the operation date as well, keeping reference, label, quantity, price, tax and
        ' amount.
        MInvoice3 = EIDetailPresentation.EIDPRef Or _
                    EIDetailPresentation.EIDPLabel Or _
                    EIDetailPresentation.EIDPQuantity Or _
                    EIDetailPresentation.EIDPUnitPrice Or _
                    EIDetailPresentation.EIDPTax Or _
                    EIDetailPresentation.EIDPAmount
        'Invoice#######################################################################################
    End Sub

    ''' <summary>
    ''' The two more-info lists are created before Class_Initialize_Renamed sets up everything else;
    ''' both start empty.
    ''' </summary>
    Public Sub New()
        ExistOrderMIs = New GCollectionGBString
        ExistSaleMIs = New GCollectionGBString
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Plain concatenation with no separator: GInvoicing and 01 give GInvoicing01.
    ''' </summary>
    Private Function GetDSNName(ByVal Root As String, ByVal CompanyCode As String) As String
        Return Root + CompanyCode
    End Function

    ''' <summary>
    ''' For the back office: connects the invoicing of the company it works on (again when it
    ''' changes company).
    ''' </summary>
    Public Function InitForInventory(ByVal CompanyCode As GBString) As Boolean
        ' Clearing the guard makes Init run its whole chain again, so the DSN, the connection and
        ' IConfig follow the new company.
        InitOK = False
        Return Init(CompanyCode)
    End Function

    ''' <summary>
    ''' True when the contract customer has invoices (the back office then keeps it and its
    ''' critical settings).
    ''' </summary>
    Public Function ExistInvoicesForInventory(ByVal B2B As GContractCustomer) As Boolean
        Dim Invoices As Generic.List(Of GInvoice) = GGlobal.MInvoice.GetAllInvoices(B2B)
        ' Nothing and an empty list both count as no invoices.
        Return Invoices IsNot Nothing AndAlso Invoices.Count > 0
    End Function

    Public Function GetAllInvoices(ByVal B2B As GContractCustomer) As Generic.List(Of GInvoice)
        Return GGlobal.MInvoice.GetAllInvoices(B2B)
    End Function

    Public Function GetAllInvoicesUnpaid(ByVal B2B As GContractCustomer) As Generic.List(Of GInvoice)
        Return GGlobal.MInvoice.GetAllInvoicesUnpaid(B2B)
    End Function

    Public Function GetLettersOfB2B(ByVal B2B As GData.GContractCustomer) As List(Of GLetter)
        Return GGlobal.MLetter.GetLetters(B2B)
    End Function

    Public Function GetAllLanguage(ByVal CompanyCode As GBString) As Dictionary(Of String, GLanguage)
        Return GGlobal.MLetter.GetAllLanguage(CompanyCode)
    End Function

    Public Function DeleteAllLanguages(ByVal CompanyCode As GBString, ByVal ListCode As GBString, ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MLetter.DeleteAllLanguages(CompanyCode, ListCode, GCommit)
    End Function

    ''' <summary>
    ''' A one-time schema change to Config.IComment, guarded by a marker string in
    ''' Ixnorel.Comment. The marker is written only after every step succeeds, so an
    ''' interrupted run is tried again next time.
    ''' </summary>
    Public Function UpdateDataBase() As Boolean
        Dim _Success As Boolean
        Dim declin As Integer
        Dim _Result As GMDBResultSet

        _Result = Nothing
        ' The Ixnorel Comment column holds the marker; a failed read returns False and nothing is
        ' changed.
        _Success = GGlobal.MDB.ExecuteQueryWithResult("SELECT Comment FROM Ixnorel", _Result, declin)
        If _Success Then
            ' A null comment counts as not yet migrated.
            If Not IsDBNull(_Result.rdoColumns("Comment").Value) Then
                Dim _Comment As String = Trim(_Result.rdoColumns("Comment").Value)
                If _Comment = "MAJ GSEV-4822" Then
                    _Result.Close()
                    Return True
                End If
            End If
        Else
            Return False
        End If

        ' The result set is closed on every path that carries on to the column change.
        If _Result IsNot Nothing Then
            _Result.Close()
        End If

        ' SQL Server changes the column type in place: nvarchar on a Unicode database, varchar
        ' otherwise.
        If GGlobal.MDB.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            If GGlobal.MDB.IsSQLServerUnicode Then
                _Success = GGlobal.MDB.ExecuteQuery("ALTER TABLE Config ALTER COLUMN IComment nvarchar(512) null")
            Else
                _Success = GGlobal.MDB.ExecuteQuery("ALTER TABLE Config ALTER COLUMN IComment varchar(512) null")
            End If
        Else


            ' Other drivers rebuild the column: copy into a temporary longtext column, drop
            ' IComment, add it back as longtext, copy back, then drop the temporary column. Each
            ' step returns False at once when it fails.
            _Success = GGlobal.MDB.ExecuteQuery("ALTER TABLE Config ADD colTmpBidon longtext null")
            If Not _Success Then
                Return False
            End If

            _Success = GGlobal.MDB.ExecuteQuery("UPDATE Config set ColTmpBidon = IComment")

            If Not _Success Then
                Return False
            End If

            _Success = GGlobal.MDB.ExecuteQuery("ALTER TABLE Config DROP COLUMN IComment")

            If Not _Success Then
                Return False
            End If


            _Success = GGlobal.MDB.ExecuteQuery("ALTER TABLE Config ADD IComment longtext null")

            If Not _Success Then
                Return False
            End If

            ' The data goes back only after the new IComment column exists, so no value is lost
            ' between the two copies.
            _Success = GGlobal.MDB.ExecuteQuery("UPDATE Config set IComment = ColTmpBidon")

            If Not _Success Then
                Return False
            End If

            _Success = GGlobal.MDB.ExecuteQuery("ALTER TABLE Config DROP COLUMN ColTmpBidon")

        End If

        If Not _Success Then
            Return False
        End If

        _Success = GGlobal.MDB.ExecuteQuery("UPDATE Ixnorel set Comment = 'MAJ GSEV-4822'")
        Return _Success

    End Function

End Class
