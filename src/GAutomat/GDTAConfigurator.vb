' Sets up an unattended installation without user input. Each public Shared entry point first
' initialises the basic layer and, in most cases, checks for an active season and that no other
' module holds the .ldb lock files of the .mdb databases. It then resets model copies, opens the
' device, data and control databases, writes configuration and disconnects. The database objects
' live in Shared fields that are created on first use and only reconnected on later calls, so
' InitGData and InitControl must run before any code reads them. Progress text goes out through
' ImportEvent, including messages relayed from the catalogue importer.
Imports System.IO
Imports GBasic
Imports SelraLia
Imports GData
Imports GDevice
Imports GSDControl
Imports GACDTA
Imports GACDTA.InventoryService

''' <summary>
''' Every member is Shared, so all callers in a process share the same database objects and
''' configuration state.
''' </summary>
Public Class GDTAConfigurator
    ''' <summary>
    ''' GDev and GD are created by InitGData on the first call and kept afterwards; later calls only
    ''' reconnect them, and DisconnectDatabases closes them without clearing the fields.
    ''' </summary>
    Private Shared GDev As GGDevice
    Private Shared GD As GGData
    ''' <summary>
    ''' GGSDC follows the same create-once pattern in InitControl; ACDTA is reassigned on every
    ''' InitControl call from the current access control.
    ''' </summary>
    Private Shared GGSDC As GGSDControl
    Private Shared ACDTA As GAccessControlDTA
    Public Shared ReadOnly Property GPath() As String
        Get
            ' Exposed for callers; inside this class paths come from GB.GPath, GB.G7Path and
            ' GB.GLocalPath instead.
            Return GG7.GetGPath()
        End Get
    End Property

    ''' <summary>
    ''' This rebuilds all local databases from the model copies and initialises the QualaRix DTA.
    ''' Unlike the other entry points, it does not require an active season.
    ''' </summary>
    Public Shared Function CreateModel() As Boolean
        ' Each entry point sets a new trace so this run's log lines are tagged with the GAutomat
        ' source.
        MyTrace = New GTrace(TraceSourceEnum.GAutomat)
        If Not InitGBasic() Then
            LogError("Init GBasic")
            Return False
        End If
        ' Checked before copying because the copy overwrites the .mdb files; the check also
        ' deletes unlocked lock files.
        If IsG7Running() Then
            Return False
        End If
        ' A failure part way through leaves the databases copied before it already replaced.
        If Not ResetFromModelDB() Then
            Return False
        End If
        ' Unlike the other entry points, this path never calls DisconnectDatabases, so the
        ' connections opened here stay open after return.
        If Not InitGData() Then
            LogGError("InitGData failed")
            Return False
        End If

        ' Initialise la QualaRixDTA
        If Not GD.InitQualarixDTA Then
            LogGError("Error InitQualarixDTA")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Replaces the device configuration and the coder read mode, leaving the data databases as
    ''' they are. The steps run in order: reset GDevice.ini from its model, open data, open control,
    ''' write printers, readers and supports, then save the common control config. It returns True
    ''' only when every step succeeds; any failure after InitGData reaches L0 so the connections are
    ''' closed.
    ''' </summary>
    Public Shared Function ChangeDeviceConfig(devConfig As DeviceConfig, readSerialNumberOnly As Boolean) As Boolean
        MyTrace = New GTrace(TraceSourceEnum.GAutomat)
        ' devConfig.ToExtendedString is called before any check, so a Nothing devConfig throws
        ' here.
        Trace(SelraLia.TraceLevel.Info, "ChangeDeviceConfig begin. {0} readSerialNumberOnly:{1}", devConfig.ToExtendedString, readSerialNumberOnly)
        RaiseEvent ImportEvent("ChangeDeviceConfig - Initializing...")
        If Not InitGBasic() Then
            LogError("Init GBasic")
            Return False
        End If
        ' Needed because ResetDeviceConfig copies the ini into a folder named after the season.
        If String.IsNullOrEmpty(GB.ActiveSeasonCode) Then
            LogError("No Active Season")
            Return False
        End If
        If IsG7Running() Then
            Return False
        End If
        ' Runs before InitGData, which is where GDev is created or reconnected.
        If Not ResetDeviceConfig() Then
            Return False
        End If
        If Not InitGData() Then
            LogGError("InitGData failed")
            GoTo L0
        End If
        '' recuperation de la configuration DTA
        If Not InitControl() Then
            GoTo L0
        End If
        RaiseEvent ImportEvent("ChangeDeviceConfig - Updating config...")
        GDev.ResetPrintersAndReaders()
        If Not UpdateDeviceConfig(devConfig) Then
            GoTo L0
        End If
        ' When the common config cannot be saved, control falls through to L0 and the function
        ' returns False even though the device config was already saved.
        If Not UpdateGSDControl(readSerialNumberOnly) Then
            LogGError("UpdateGSDControl")
        Else
            DisconnectDatabases()
            Trace(SelraLia.TraceLevel.Info, "ChangeDeviceConfig done. {0} readSerialNumberOnly:{1}", devConfig.ToExtendedString, readSerialNumberOnly)
            Return True
        End If
' Failure exit. DisconnectDatabases only touches fields that are set, so it can run whatever step
' failed.
L0:
        DisconnectDatabases()
        Return False
    End Function

    ''' <summary>
    ''' Result of CheckImportNeeded. ErrorConnectionConcentrator comes only from a failed
    ''' ConnectInventory, so callers can tell that case apart from other errors.
    ''' </summary>
    Public Enum CheckImportNeededEnum
        ErrorOccured
        UpToDate
        ImportNeeded
        ErrorConnectionConcentrator
    End Enum
    ''' <summary>
    ''' A Shared event: a handler attached by any caller receives progress from every entry point,
    ''' and HandleDTAImport forwards importer messages through it.
    ''' </summary>
    Public Shared Event ImportEvent(ByVal message As String)
    ''' <summary>
    ''' Asks the catalogue importer whether contractors have changed, without importing them. Unlike
    ''' Import, it neither checks the lock files nor resets any database or ini file.
    ''' </summary>
    Public Shared Function CheckImportNeeded() As CheckImportNeededEnum
        MyTrace = New GTrace(TraceSourceEnum.GAutomat)
        RaiseEvent ImportEvent("CheckImportNeeded: Initializing...")
        If Not InitGBasic() Then
            LogError("Init GBasic")
            Return CheckImportNeededEnum.ErrorOccured
        End If
        If String.IsNullOrEmpty(GB.ActiveSeasonCode) Then
            LogError("No Active Season")
            Return CheckImportNeededEnum.ErrorOccured
        End If
        ' The Finally block runs DisconnectDatabases on every Return inside the Try and on
        ' exceptions.
        Try

            If Not InitGData() Then
                LogGError("InitGData failed")
                Return CheckImportNeededEnum.ErrorOccured
            End If
            ' Checked before InitControl, so an empty database fails without opening the control
            ' databases.
            If GD.NumberOfCompany = 0 Then
                LogError("Empty database (no company)")
                Return CheckImportNeededEnum.ErrorOccured
            End If
            If Not InitControl() Then
                Return CheckImportNeededEnum.ErrorOccured
            End If
            ' TryCast yields Nothing instead of throwing when the current access control is of
            ' another type.
            Dim DTACtrl = TryCast(GAccessControl.CurrentAccessControl, GAccessControlDTA)
            If DTACtrl Is Nothing Then
                LogGError("DTA access control is not configured")
                Return CheckImportNeededEnum.ErrorOccured
            End If
            ' This function never writes a configuration, so a missing one is an error here.
            ' GetCatalogInfos instead saves it with UpdateDTAConfig before this check.
            Dim ctrlConf As GCConfig = DTACtrl.FindConfig
            If ctrlConf Is Nothing Then
                LogGError("DTA is not configured (config is missing)")
                Return CheckImportNeededEnum.ErrorOccured
            End If
            Dim GDTAImp As New GDTAImport.GDTGlobal
            ' The company code comes from the CompanyCode property and is read from GAutomat.ini
            ' when the data holds several companies.
            If Not GDTAImp.GDTAImp.Init(CompanyCode.Value) Then
                LogGError("Error Init GDTAImport")
                Return CheckImportNeededEnum.ErrorOccured
            End If
            If Not GDTAImp.GDTAImp.ConnectInventory() Then
                LogGError("Error ConnectInventory")
                Return CheckImportNeededEnum.ErrorConnectionConcentrator
            End If
            Dim upToDate = False
            ' CheckContractors answers through both its result and the ByRef flag. True means an
            ' import is needed, False with upToDate set means nothing changed, and False otherwise
            ' is an error. For example, False with upToDate True returns UpToDate, not
            ' ErrorOccured.
            If Not GDTAImp.GDTAImp.Importer.CheckContractors(True, upToDate) Then
                If upToDate Then
                    Return CheckImportNeededEnum.UpToDate
                End If
                LogGError("Error CheckContractors")
                Return CheckImportNeededEnum.ErrorOccured
            End If
            Return CheckImportNeededEnum.ImportNeeded
        Finally
            DisconnectDatabases()
        End Try
    End Function

    ''' <summary>
    ''' Full setup. It may rebuild the databases from their models, then writes the GSDControl, DTA
    ''' and notification configs, imports catalogues, and finally writes the device config and the
    ''' central cash desk. UpdateDeviceConfig runs after ImportCatalogs, so print supports are built
    ''' from the supports present once the import is done.
    ''' </summary>
    Public Shared Function Import(resetInventory As Boolean, devConfig As DeviceConfig, scConfig As SaleChannelConfig, depot As Boolean) As Boolean
        MyTrace = New GTrace(TraceSourceEnum.GAutomat)
        Trace(SelraLia.TraceLevel.Info, "Import begin. resetInventory:{0} depot:{1} {2} {3} ", resetInventory, depot, devConfig.ToExtendedString, scConfig.ToExtendedString)
        RaiseEvent ImportEvent("Import started - Initializing...")
        If Not InitGBasic() Then
            LogError("Init GBasic")
            Return False
        End If
        If String.IsNullOrEmpty(GB.ActiveSeasonCode) Then
            LogError("No Active Season")
            Return False
        End If
        If IsG7Running() Then
            Return False
        End If
        ' With resetInventory False the existing databases are kept, and ImportCatalogs treats
        ' "nothing to import" as success; with True the same answer is a failure.
        If resetInventory Then
            RaiseEvent ImportEvent("Resetting Inventory...")
            If Not ResetFromModelDB() Then
                Return False
            End If
        End If
        ' The device ini is reset whatever resetInventory is.
        If Not ResetDeviceConfig() Then
            Return False
        End If
        If Not InitGData() Then
            LogGError("InitGData failed")
            GoTo L0
        End If
        ' Initialise la QualaRixDTA
        If resetInventory AndAlso Not GD.InitQualarixDTA Then
            LogGError("Error InitQualarixDTA")
            GoTo L0
        End If
        '' recuperation de la configuration DTA
        If Not InitControl() Then
            GoTo L0
        End If
        ' In the ElseIf chain the first config that fails is logged, the later ones are skipped,
        ' and control drops to L0.
        If Not UpdateGSDControl(scConfig.ReadSerialNumberOnly) Then
            LogGError("UpdateGSDControl")
        ElseIf Not UpdateDTAConfig(scConfig) Then
            LogGError("UpdateDTAConfig")
        ElseIf Not UpdateDTANotificationConfig(scConfig) Then
            LogGError("UpdateDTANotificationConfig")
        Else
            RaiseEvent ImportEvent("Importing Catalogs...")
            ' razModel receives resetInventory; after a reset, an up-to-date answer from the
            ' importer is an error, otherwise it is success.
            If Not ImportCatalogs(resetInventory) Then
                GoTo L0
            End If

            If Not UpdateDeviceConfig(devConfig) Then
                GoTo L0
            End If

            ' depot ends up as the central cash desk's AutomatForceDeposit flag.
            If Not UpdateCashDesk(depot) Then
                LogGError("UpdateCashDesk")
            Else
                DisconnectDatabases()
                Trace(SelraLia.TraceLevel.Info, "Import done. resetInventory:{0} depot:{1} {2} {3} ", resetInventory, depot, devConfig.ToExtendedString, scConfig.ToExtendedString)
                Return True
            End If
        End If
' Reached by GoTo, or by falling out of the ElseIf chains when a config or the cash desk update
' fails.
L0:
        DisconnectDatabases()
        Return False
    End Function

    ''' <summary>
    ''' Same meaning as CheckImportNeededEnum but without an up-to-date case.
    ''' </summary>
    Public Enum GetCatalogInfosStatusEnum
        Success
        ErrorOccured
        ErrorConnectionConcentrator
    End Enum


    ''' <summary>
    ''' Lists the catalogues offered by the inventory service without importing them. Before
    ''' contacting the service it saves scConfig's DTA and notification settings. catalogs is set to
    ''' Nothing first, so callers see Nothing on every result other than Success.
    ''' </summary>
    Public Shared Function GetCatalogInfos(scConfig As SaleChannelConfig, ByRef catalogs() As Catalog) As GetCatalogInfosStatusEnum
        MyTrace = New GTrace(TraceSourceEnum.GAutomat)
        catalogs = Nothing
        RaiseEvent ImportEvent("GetCatalogInfos: Initializing...")
        If Not InitGBasic() Then
            LogError("Init GBasic")
            Return GetCatalogInfosStatusEnum.ErrorOccured
        End If
        If String.IsNullOrEmpty(GB.ActiveSeasonCode) Then
            LogError("No Active Season")
            Return GetCatalogInfosStatusEnum.ErrorOccured
        End If
        Try

            ' The DTA is initialised only when no company exists yet; with existing companies the
            ' data are left as they are.
            If Not InitGData() Then
                LogGError("InitGData failed")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If
            ' Initialise la QualaRixDTA
            If GD.NumberOfCompany = 0 AndAlso Not GD.InitQualarixDTA Then
                LogGError("Error InitQualarixDTA")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If
            '' recuperation de la configuration DTA
            If Not InitControl() Then
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If

            If Not UpdateDTAConfig(scConfig) Then
                LogGError("UpdateDTAConfig")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If
            If Not UpdateDTANotificationConfig(scConfig) Then
                LogGError("UpdateDTANotificationConfig")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If

            Dim DTACtrl = TryCast(GAccessControl.CurrentAccessControl, GAccessControlDTA)
            If DTACtrl Is Nothing Then
                LogGError("DTA access control is not configured")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If
            Dim ctrlConf As GCConfig = DTACtrl.FindConfig
            If ctrlConf Is Nothing Then
                LogGError("DTA is not configured (config is missing)")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If
            Dim GDTAImp As New GDTAImport.GDTGlobal
            If Not GDTAImp.GDTAImp.Init(CompanyCode.Value) Then
                LogGError("Error Init GDTAImport")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If
            If Not GDTAImp.GDTAImp.ConnectInventory() Then
                LogGError("Error ConnectInventory")
                Return GetCatalogInfosStatusEnum.ErrorConnectionConcentrator
            End If

            ' A Nothing result is an error, while an empty collection still gives Success with an
            ' empty array.
            Dim catalogCatalogInfos = GDTAImp.GDTAImp.Importer.GetCatalogInfos()
            If catalogCatalogInfos Is Nothing Then
                LogGError("Error GetCatalogInfos")
                Return GetCatalogInfosStatusEnum.ErrorOccured
            End If

            Dim newCatalogs As New List(Of Catalog)
            For Each i In catalogCatalogInfos
                ' Each name is wrapped in square brackets and each entry gets True as its third
                ' argument; for example, id 12 named Winter becomes Catalog(12, "[Winter]", True).
                newCatalogs.Add(New Catalog(i.CatalogId, "[" & i.Name & "]", True))
            Next
            catalogs = newCatalogs.ToArray
            Return GetCatalogInfosStatusEnum.Success
        Finally
            DisconnectDatabases()
        End Try
    End Function

    ''' <summary>
    ''' Reads catalogues already imported, one per contractor of the kiosk company, together with
    ''' each contractor's SaleEnabled flag. It returns Nothing on any failure, and an empty array
    ''' when there are no contractors.
    ''' </summary>
    Public Shared Function GetCatalogs() As Catalog()
        MyTrace = New GTrace(TraceSourceEnum.GAutomat)
        If Not InitGBasic() Then
            LogError("Init GBasic")
            Return Nothing
        End If
        If String.IsNullOrEmpty(GB.ActiveSeasonCode) Then
            LogError("No Active Season")
            Return Nothing
        End If
        If Not InitGData() Then
            LogGError("InitGData failed")
            GoTo L0
        End If

        '' recuperation de la configuration DTA
        If Not InitControl() Then
            GoTo L0
        End If

        Dim catalogs As New List(Of Catalog)
        Dim contractors = GContractorCatalogue.GetAllContractors(CompanyCode)
        If contractors Is Nothing Then
            LogGError("GetAllContractors failed")
            GoTo L0
        End If
        For Each pContractor In contractors
            catalogs.Add(New Catalog(pContractor.CatalogId.Value, pContractor.Name.Value, pContractor.SaleEnabled.Value))
        Next
        ' The success path has to disconnect by itself, because L0 is reached only through GoTo.
        DisconnectDatabases()
        Return catalogs.ToArray
L0:
        DisconnectDatabases()
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets SaleEnabled to True exactly for the contractors whose CatalogId appears in catalogIds
    ''' and to False for all others. Nothing or an empty array disables every contractor, and ids
    ''' that match no contractor are ignored. Contractors are saved one at a time, so when an Update
    ''' fails, those before it keep their new flag and those after keep their old one.
    ''' </summary>
    Public Shared Function SetCatalogsEnabledForSale(catalogIds As String()) As Boolean
        MyTrace = New GTrace(TraceSourceEnum.GAutomat)
        If Not InitGBasic() Then
            LogError("Init GBasic")
            Return False
        End If
        If String.IsNullOrEmpty(GB.ActiveSeasonCode) Then
            LogError("No Active Season")
            Return False
        End If
        If Not InitGData() Then
            LogGError("InitGData failed")
            GoTo L0
        End If

        '' recuperation de la configuration DTA
        If Not InitControl() Then
            GoTo L0
        End If

        Dim contractors = GContractorCatalogue.GetAllContractors(CompanyCode)
        If contractors Is Nothing Then
            LogGError("GetAllContractors failed")
            GoTo L0
        End If
        For Each pContractor In contractors
            ' The flag is cleared first so the inner loop only has to find a match; Exit For stops
            ' at the first match, so duplicate ids change nothing.
            pContractor.SaleEnabled.Value = False
            If catalogIds IsNot Nothing Then
                For Each catalogId In catalogIds
                    If catalogId = pContractor.CatalogId.Value Then
                        pContractor.SaleEnabled.Value = True
                        Exit For
                    End If
                Next
            End If
            If Not pContractor.Update() Then
                LogGError("Contractor Update failed")
                GoTo L0
            End If
        Next
        DisconnectDatabases()
        Return True
L0:
        DisconnectDatabases()
        Return False
    End Function

    ''' <summary>
    ''' Detects other running modules by trying to delete each .ldb file in the DB folder; a file
    ''' still held open cannot be deleted, and that counts as a module running. Lock files that can
    ''' be deleted are removed as a side effect. An empty folder gives False, and a missing folder
    ''' makes Directory.GetFiles throw to the caller.
    ''' </summary>
    Private Shared Function IsG7Running() As Boolean
        Dim dbPath = Path.Combine(GB.GPath, "DB")
        Dim files = Directory.GetFiles(dbPath, "*.ldb")
        For Each ldbFile In files
            ' Returns on the first locked file, so the files after it are left in place.
            Try
                File.Delete(ldbFile)
            Catch ex As Exception
                LogError("Cannot proceed because some G7 modules are still running. File in use <" & ldbFile & "> " & ex.Message)
                Return True
            End Try
        Next ldbFile
        Return False
    End Function

    ''' <summary>
    ''' Copies the four models in a fixed order and stops at the first failure; for example, if
    ''' GSDControl cannot be copied, GData and GSafe are already replaced and GACDTA is not.
    ''' </summary>
    Private Shared Function ResetFromModelDB() As Boolean
        If Not CopyModelDB("GData") Then
            Return False
        End If
        If Not CopyModelDB("GSafe") Then
            Return False
        End If
        If Not CopyModelDB("GSDControl") Then
            Return False
        End If
        If Not CopyModelDB("GACDTA") Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds a new GCConfig from the sale-channel settings and saves it; the result is Update's
    ''' result.
    ''' </summary>
    Private Shared Function UpdateDTAConfig(scConfig As SaleChannelConfig) As Boolean
        Dim ctrlConf As New GCConfig
        With ctrlConf
            .ShortName = scConfig.ShortName
            .UserName = scConfig.UserName
            .Password = scConfig.Password
            .InventoryServiceURL = scConfig.InventoryServiceURL
            .PermissionServiceURL = scConfig.PermissionServiceURL
            .SalesServiceURL = scConfig.SalesServiceURL
            .ContactServiceURL = scConfig.ContactServiceURL
            .EncodingMode = GAccessControl.EncodingModeEnum.AutomaticLoading
            .EncodingMode = scConfig.EncodingMode
            .PointOfSaleName = scConfig.PointOfSaleName
            .WorkingClient = scConfig.WorkingClient
        End With
        If Not ctrlConf.Update Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' LastCall receives the value of a GBDate after SetDateNull, so saving this config overwrites
    ''' any stored last-call time with that null value.
    ''' </summary>
    Private Shared Function UpdateDTANotificationConfig(scConfig As SaleChannelConfig) As Boolean
        Dim ctrlNotifConf As New GACDTA.GNotificationConfig
        Dim zeroDate = New GBDate
        zeroDate.SetDateNull()
        With ctrlNotifConf
            .ShortName = scConfig.ShortName
            .UserName = scConfig.UserName
            .Password = scConfig.Password
            .LastCall = zeroDate.Value
            .ConfigurationServiceURL = scConfig.ConfigurationServiceURL
        End With
        If Not ctrlNotifConf.Update Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Looks up the central cash desk of the kiosk company, sets the force-deposit flag and the
    ''' fixed model code "00000", and saves with Update(True). It returns False when no central desk
    ''' is found or the save fails.
    ''' </summary>
    Private Shared Function UpdateCashDesk(deposit As Boolean) As Boolean
        Dim Central As New GCashDesk
        If Not GD.FindCentral(CompanyCode, Central) Then
            Return False
        End If
        With Central
            .AutomatForceDeposit.Value = deposit
            .AutomatCaskDeskModelCode.Value = "00000"
            If Not .Update(True) Then
                Return False
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Only GDevice.ini is reset; the other files in the season's LocalIni folder are kept.
    ''' </summary>
    Private Shared Function ResetDeviceConfig() As Boolean
        Return CopyModelLocalIni("GDevice")
    End Function

    ''' <summary>
    ''' Registers the main printer with a connection parameter chosen by printer type, and
    ''' optionally a second key-detector printer. It then links each company support to a printer
    ''' and paper source and saves everything with GDev.Save. ResetPrintersAndReaders runs first, so
    ''' the device tables hold only what devConfig describes.
    ''' </summary>
    Private Shared Function UpdateDeviceConfig(devConfig As DeviceConfig) As Boolean
        ' LPT1 is the default when no parallel port is reported; the port is used only for
        ' EPTSD370_TX_3.
        Dim ParallelPort = "LPT1"
        If Tool.GetParallelPortNames.Length > 0 Then
            ParallelPort = Tool.GetParallelPortNames(0)
        End If
        GDev.ResetPrintersAndReaders()

        ' dans cet état il y a 2 cas bien difféntents
        '  - les imprimante USB de printerdialog avec IsLocal = true
        '  - les imprimante qui ne sont pas sous windows avec IsLocal = false
        Dim PrinterRawDepos As New GPrinter
        With PrinterRawDepos
            ' GetKnownPrinterType returns Nothing for an unknown type, which ends the function
            ' before anything is added.
            .PrinterType = GPrinterType.GetKnownPrinterType(devConfig.PrinterType)
            If .PrinterType Is Nothing Then
                LogError("UpdateDeviceConfig - Invalid PrinterType : " & devConfig.PrinterType.ToString)
                Return False
            End If
            .PrinterName = .PrinterType.ToString
            .Connection = GB.GLocalPath
            .IsLocal = False
            ' Key-detector Param strings follow COM<n>,baud,parity,data bits,stop bits; for
            ' example, SerialPortKeyDetector 3 with EPTKeyDuo gives COM3,19200,N,8,1.
            Select Case devConfig.PrinterType
                Case EAutPrinterType.EPTKeyDuo
                    .Param = "COM" & devConfig.SerialPortKeyDetector.ToString & ",19200,N,8,1"
                Case EAutPrinterType.EPTKeyDetectorGate
                    .Param = "COM" & devConfig.SerialPortKeyDetector.ToString & ",115200,N,8,1"
                Case EAutPrinterType.EPTEvolisSBT
                    .Param = "LPT1,"
                Case EAutPrinterType.EPTEvolisSB
                    .Param = "LPT1,"
                    '  dans GEvoSbt.ini on doit avoir sans le print, la section [GEvosb] et Port=integer et RotatePrint=Boolean et KDModel=EvoKDModel ONITCOLECTEUR COM3 = 1 KDGate=2 
                    Dim GEvoSBIni As New GBasic.GConfig
                    ' For EPTEvolisSB the port, rotation and KDModel are also written under
                    ' [Param] of LocalIni\GEvoSB.ini, outside the season folder. CShort throws for
                    ' values above 32767.
                    GEvoSBIni.Init(GB.GLocalPath & "\LocalIni\GEvoSB.ini")
                    GEvoSBIni.WriteInteger("Param", "Port", CShort(devConfig.SerialPortKeyDetector)) '  un numero de port
                    GEvoSBIni.WriteBoolean("Param", "RotatePrint", devConfig.RotatePrint) ' un Boolean
                    GEvoSBIni.WriteInteger("Param", "KDModel", CShort(devConfig.EvolisKDModel)) '  un numero KDGate = 2 ou ONITCOLECTEUR = 1
                Case EAutPrinterType.EPTINTERMECPF4_USB
                    .Param = "USB,"
                Case EAutPrinterType.EPTVirtualPrinter
                    .Param = ""
                Case EAutPrinterType.EPTCoUnlimited1S, EAutPrinterType.EPTCoUnlimited3S
                    .Param = "USB,"
                Case EAutPrinterType.EPTSD370_TX_3
                    .Param = ParallelPort & ","
                ' Unsupported types return False before AddNew, after the printer and reader
                ' tables have already been reset.
                Case Else
                    LogError("UpdateDeviceConfig - PrinterType not supported: " & devConfig.PrinterType.ToString)
                    Return False
            End Select
            .AddNew()
        End With
        Dim PrinterRawDeposV As GPrinter
        ' PrinterRawDeposV serves contactless and badge supports. It is usually the main printer.
        ' For EPTEvolisSB with KDGate it is a separate gate printer on SerialPortKDGateExt, or
        ' Nothing when that port is 0 or less, in which case those supports get no printer.
        If devConfig.PrinterType = EAutPrinterType.EPTEvolisSB And devConfig.EvolisKDModel = EvoKDModel.KDGate Then
            ' c'est un cas particulier pour KDGate derriere Evolis SB, il faut creer une impirmante avec comme PrinterType = EPTKeyDetectorGate associé à "TOUT" ???
            If devConfig.SerialPortKDGateExt > 0 Then
                PrinterRawDeposV = New GPrinter
                With PrinterRawDeposV
                    .PrinterType = GPrinterType.GetKnownPrinterType(GDevice.GDeclaration.EPrinterType.EPTKeyDetectorGate)
                    .PrinterName = .PrinterType.ToString
                    .Connection = GB.GLocalPath
                    .IsLocal = False
                    ' For example, SerialPortKDGateExt 5 gives COM5,115200,N,8,1.
                    .Param = "COM" & devConfig.SerialPortKDGateExt.ToString & ",115200,N,8,1"
                    .AddNew()
                End With
            Else
                PrinterRawDeposV = Nothing
            End If
        Else
            PrinterRawDeposV = PrinterRawDepos
        End If


        Dim printSupports As New List(Of GData.GPrintSupport)
        Dim viewSupports As New List(Of GData.GViewSupport)
        ' Supports without a MediaKind are skipped; every other support adds at most one print
        ' support, and contactless or badge supports may also add one reader and view support.
        For Each support In GetAllSupports()
            If support.MediaKind Is Nothing Then
                Continue For
            End If
            Select Case support.MediaKind.Value
                Case GDevice.GDeclaration.MediaKindEnum.Contactless, GDevice.GDeclaration.MediaKindEnum.Badge
                    ' Contactless handling applies only if the printer type accepts SwatchGlove
                    ' media; a new GReader bound to that printer is added for each such support,
                    ' so N supports add N readers.
                    If PrinterRawDeposV IsNot Nothing AndAlso PrinterRawDeposV.PrinterType.IsMediaKindSupported(GDevice.MediaKind.SwatchGlove) Then
                        printSupports.Add(New GData.GPrintSupport(support, PrinterRawDeposV, PrinterSource.OnitContactLess))
                        Dim ReaderRawDeposV = New GReader
                        With ReaderRawDeposV
                            .SetReaderPrinter(PrinterRawDeposV)
                            .AddNew()
                            viewSupports.Add(New GData.GViewSupport(support, ReaderRawDeposV, PrinterSource.OnitContactLess))
                        End With
                    End If
                Case GDevice.GDeclaration.MediaKindEnum.Keycard, GDevice.GDeclaration.MediaKindEnum.FreeCard
                    ' Key-card and free-card supports get a source that depends on the printer type.
                    ' Types not listed here, such as EPTEvolisSBT, get no print support for these
                    ' media.
                    Select Case devConfig.PrinterType
                        Case EAutPrinterType.EPTKeyDuo, EAutPrinterType.EPTKeyDetectorGate
                            printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.OnitContactLess))
                        Case EAutPrinterType.EPTEvolisSB
                            ' Returns 0 when neither stack holds contactless media, and then no
                            ' support is added; for example, Stack1 Contactless with Stack2 Paper
                            ' gives CartesBAC.
                            Dim SourceBadge = GetPaperSourceEvolisSB(devConfig, True)
                            If SourceBadge <> 0 Then
                                printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.GetKnownPrinterSource(SourceBadge)))
                            End If
                        Case EAutPrinterType.EPTCoUnlimited1S, EAutPrinterType.EPTVirtualPrinter
                            printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.KeyCardStack))
                        Case EAutPrinterType.EPTSD370_TX_3, EAutPrinterType.EPTCoUnlimited3S
                            printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.PaperStack1))
                    End Select
                Case Else
                    Select Case devConfig.PrinterType
                        Case EAutPrinterType.EPTKeyDuo, EAutPrinterType.EPTKeyDetectorGate
                            ' rien 
                        Case EAutPrinterType.EPTEvolisSB
                            Dim SourcePaper = GetPaperSourceEvolisSB(devConfig, False)
                            If SourcePaper <> 0 Then
                                printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.GetKnownPrinterSource(SourcePaper)))
                            End If
                        Case EAutPrinterType.EPTCoUnlimited1S, EAutPrinterType.EPTVirtualPrinter
                            printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.PaperBack))
                        Case EAutPrinterType.EPTSD370_TX_3, EAutPrinterType.EPTCoUnlimited3S
                            printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.PaperStack1))
                        Case EAutPrinterType.EPTEvolisSBT, EAutPrinterType.EPTINTERMECPF4_USB
                            printSupports.Add(New GData.GPrintSupport(support, PrinterRawDepos, PrinterSource.Paper))
                    End Select
            End Select
        Next
        ' Both support lists are written before GDev.Save, whose result alone decides the return
        ' value.
        SavePrintSupports(printSupports)
        SaveViewSupports(viewSupports)

        If Not GDev.Save() Then
            LogGError("UpdateDeviceConfig")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Entries whose Printer is Nothing are dropped; the rest are keyed by company code and support
    ''' code and saved together as SupportTypeEnum.BOX.
    ''' </summary>
    Private Shared Sub SavePrintSupports(supports As List(Of GData.GPrintSupport))
        Dim devSupports As New List(Of GDevice.GDSupport)
        For Each supp In supports
            If supp.Printer IsNot Nothing Then
                devSupports.Add(New GDevice.GDSupport(supp.Support.CompanyCode.Value, supp.Support.Code.Value, supp.Printer, supp.PrinterSource))
            End If
        Next
        GDevice.GDSupport.SaveAll(devSupports.ToArray, GDevice.GDeclaration.SupportTypeEnum.BOX)
    End Sub

    ''' <summary>
    ''' Same as SavePrintSupports for readers: entries without a reader are dropped, and
    ''' ReaderSource is kept with each entry.
    ''' </summary>
    Private Shared Sub SaveViewSupports(ByVal supports As List(Of GData.GViewSupport))
        Dim devSupports As New List(Of GDevice.GDSupportView)
        For Each supp In supports
            If supp.Reader IsNot Nothing Then
                devSupports.Add(New GDevice.GDSupportView(supp.Support.CompanyCode.Value, supp.Support.Code.Value, supp.Reader, supp.ReaderSource))
            End If
        Next
        GDevice.GDSupportView.SaveAll(devSupports.ToArray())
    End Sub

    ''' <summary>
    ''' Returns an empty list rather than Nothing when the company is missing, so the loop in
    ''' UpdateDeviceConfig needs no null check. Items that GetSupport cannot resolve from their code
    ''' and suffix are skipped.
    ''' </summary>
    Private Shared Function GetAllSupports() As List(Of GData.GSupport)
        Dim company = GData.GDataProxy.GetCompany(CompanyCode)
        If company Is Nothing Then
            Return New List(Of GData.GSupport)
        End If
        Dim supports As New List(Of GData.GSupport)
        For Each item In GData.GSupport.MakeItemList(company, True)
            Dim support = GData.GDataProxy.GetSupport(New GCodeAndCompany(item.Code, item.Suffix))
            If support IsNot Nothing Then
                supports.Add(support)
            End If
        Next
        Return supports
    End Function

    ''' <summary>
    ''' Maps the two media stacks to a source. Both stacks of the wanted kind give the combined
    ''' source, one stack gives that stack's own source, and none gives 0. isContactless chooses
    ''' Contactless or Paper as the wanted kind; for example, two Paper stacks with isContactless
    ''' False give CartesDEnsemble.
    ''' </summary>
    Private Shared Function GetPaperSourceEvolisSB(devConfig As DeviceConfig, isContactless As Boolean) As GDevice.GDeclaration.EPaperSource
        If isContactless Then
            If devConfig.MediaStack1 = MediaType.Contactless And devConfig.MediaStack2 = MediaType.Contactless Then
                Return GDevice.GDeclaration.EPaperSource.CartesEnsembleBAC
            ElseIf devConfig.MediaStack1 = MediaType.Contactless Then
                Return GDevice.GDeclaration.EPaperSource.CartesBAC
            ElseIf devConfig.MediaStack2 = MediaType.Contactless Then
                Return GDevice.GDeclaration.EPaperSource.Cartes2BAC
            Else
                Return 0
            End If
        Else
            If devConfig.MediaStack1 = MediaType.Paper And devConfig.MediaStack2 = MediaType.Paper Then
                Return GDevice.GDeclaration.EPaperSource.CartesDEnsemble
            ElseIf devConfig.MediaStack1 = MediaType.Paper Then
                Return GDevice.GDeclaration.EPaperSource.Cartes
            ElseIf devConfig.MediaStack2 = MediaType.Paper Then
                Return GDevice.GDeclaration.EPaperSource.Cartes2
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Called first by every entry point; a False result stops the run before any file is touched.
    ''' </summary>
    Private Shared Function InitGBasic() As Boolean
        Return GB.Init(True, "", "")
    End Function

    ''' <summary>
    ''' On a failed Init the field is set back to Nothing, so the next call tries creation again
    ''' instead of reconnecting that object. GDev is handled first, so when GD fails, GDev is
    ''' already connected and is closed by the caller's DisconnectDatabases.
    ''' </summary>
    Private Shared Function InitGData() As Boolean
        If GDev Is Nothing Then
            GDev = New GDevGlobal().GDev
            If Not GDev.Init() Then
                GDev = Nothing
                Return False
            End If
        ElseIf Not GDev.ConnectDB Then
            Return False
        End If
        If GD Is Nothing Then
            GD = New GDGlobal().GD
            If Not GD.Init() Then
                GD = Nothing
                Return False
            End If
        ElseIf Not GD.ConnectDB Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The kiosk's company: GData's only one, else [Param] CompanyCode of LocalIni\GAutomat.ini,
    ''' as the kiosk's InitAutomat reads it.
    ''' </summary>
    Private Shared ReadOnly Property CompanyCode() As GBString
        Get
            ' GAutomat.ini is read only when there are several companies; every access reads it
            ' again, so edits to the file are picked up on the next use.
            Dim Code As String = GD.CompanyCode.Value
            If GD.NumberOfCompany > 1 Then
                Dim Config As New GBasic.GConfig
                Config.Init(GB.GLocalPath & "\LocalIni\GAutomat.ini")
                Config.ReadString("Param", "CompanyCode", "", Code, False)
            End If
            Return New GBString(Code)
        End Get
    End Property

    ''' <summary>
    ''' GGSDC follows the same create-once, reconnect-later pattern as InitGData. ACDTA is refreshed
    ''' on every call and must be the DTA type, otherwise the run stops.
    ''' </summary>
    Private Shared Function InitControl() As Boolean
        If GGSDC Is Nothing Then
            GGSDC = New GSDGlobal().GGSDC
            If Not GGSDC.Init() Then
                GGSDC = Nothing
                LogGError("InitControl failed")
                Return False
            End If
        ElseIf Not GGSDC.ConnectDBAll Then
            LogGError("InitControl ConnectDBAll failed")
            Return False
        End If
        ACDTA = TryCast(GAccessControl.CurrentAccessControl, GAccessControlDTA)
        If ACDTA Is Nothing Then
            LogError("Wrong Access Control Type : must be GAccessControlDTA")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Requires InitControl first, because GGSDC is Nothing until then; the result is that of
    ''' CommonConfig.Update.
    ''' </summary>
    Private Shared Function UpdateGSDControl(readSerialNumberOnly As Boolean) As Boolean
        With GGSDC.CommonConfig
            .ReadOnlyModeForCoder = readSerialNumberOnly
            If Not .Update Then
                Return False
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Disconnects device, then data, then control, and leaves the fields set so the next call
    ''' reconnects. The forced collection waits for pending finalizers before returning to the
    ''' caller.
    ''' </summary>
    Private Shared Sub DisconnectDatabases()
        If GDev IsNot Nothing Then
            GDev.DisconnectDB()
        End If
        If GD IsNot Nothing Then
            GD.DisconnectDB()
        End If
        If GGSDC IsNot Nothing Then
            GGSDC.DisconnectDBAll()
        End If

        ' Forcer le G.C.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Copies ModelDB\&lt;name&gt;.mdb under GB.G7Path over DB\&lt;name&gt;.mdb under GB.GPath; for
    ''' example, "GSafe" copies ModelDB\GSafe.mdb to DB\GSafe.mdb. Any exception, such as a file in
    ''' use, is logged and returns False.
    ''' </summary>
    Private Shared Function CopyModelDB(File As String) As Boolean
        Dim MD As String = Path.Combine(GB.G7Path, "ModelDB\" & File & ".mdb")
        Dim D = Path.Combine(GB.GPath, "DB\" & File & ".mdb")
        Try
            System.IO.File.Copy(MD, D, True)
        Catch ex As Exception
            LogError("CopyModelDB " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The target folder is created if missing; for example, season code S1 with "GDevice" gives
    ''' LocalIni\S1\GDevice.ini.
    ''' </summary>
    Private Shared Function CopyModelLocalIni(File As String) As Boolean
        Dim MD As String = Path.Combine(GB.G7Path, "ModelLocalIni\" & File & ".ini")
        Dim LocalIni = Path.Combine(GB.GLocalPath, "LocalIni\" & GB.ActiveSeasonCode)
        Dim D = Path.Combine(LocalIni, File & ".ini")

        Try
            IO.Directory.CreateDirectory(LocalIni)
            IO.File.Copy(MD, D, True)
        Catch ex As Exception
            LogError("CopyModelLocalIni " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Attached only while ImportContractors runs.
    ''' </summary>
    Private Shared Sub HandleDTAImport(ByVal message As String)
        RaiseEvent ImportEvent(message)
    End Sub

    ''' <summary>
    ''' Uses its own GDTGlobal instance and the same CheckContractors protocol as CheckImportNeeded.
    ''' razModel decides whether "up to date" counts as failure (True) or success (False).
    ''' </summary>
    Private Shared Function ImportCatalogs(razModel As Boolean) As Boolean
        Dim GDTAImp As New GDTAImport.GDTGlobal
        If Not GDTAImp.GDTAImp.Init(CompanyCode.Value) Then
            LogGError("Error Init GDTAImport")
            Return False
        End If
        If Not GDTAImp.GDTAImp.ConnectInventory() Then
            LogGError("Error ConnectInventory")
            Return False
        End If
        Dim upToDate = False
        If Not GDTAImp.GDTAImp.Importer.CheckContractors(True, upToDate) Then
            If upToDate Then
                If razModel Then
                    LogError("CheckContractors: nothing to import")
                    Return False
                End If
                Trace(SelraLia.TraceLevel.Info, "CheckContractors: nothing to do")
                Return True
            End If
            LogGError("Error CheckContractors")
            Return False
        End If
        AddHandler GDTAImp.GDTAImp.Importer.MessageEvent, AddressOf HandleDTAImport
        Dim ok As Boolean
        ok = GDTAImp.GDTAImp.Importer.ImportContractors(True)
        RemoveHandler GDTAImp.GDTAImp.Importer.MessageEvent, AddressOf HandleDTAImport
        If Not ok Then
            LogGError("Error ImportContractors")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Gives callers the error text from GGlobal after a failed call.
    ''' </summary>
    Public Shared Function GetLastError() As String
        Return GGlobal.GetLastError()
    End Function

End Class
