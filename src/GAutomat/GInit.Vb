Friend Class GInit

    ''************************************************************Initialisation Automat***************************
    Dim TskPrinting As Object
    Dim CalendarAut As GData.GCalendar
    Dim InitSaleDone As Boolean

    Public Function Init(ByVal ConfigAutomat As GConfigAutomat) As Boolean
        Dim bOK As Boolean

        MyTrace = New SelraLia.GTrace(SelraLia.TraceSourceEnum.GAutomat)

        Trace(SelraLia.TraceLevel.Info, "GAutomat is starting")

        GB.SetNoMsgBoxForError() 'Ne pas afficher cette msgbox

        bOK = GB.Init(True, "", "")
        If Not bOK Then
            GoTo InitError
        End If

        bOK = GU.Init()
        If Not bOK Then
            GoTo InitError
        End If

        bOK = GD.Init()
        If Not bOK Then
            GoTo InitError
        End If

        bOK = GDev.Init()
        If Not bOK Then
            GoTo InitError
        End If

        bOK = GSL.Init()
        If Not bOK Then
            GoTo InitError
        End If

        bOK = GT.Init()
        If Not bOK Then
            GoTo InitError
        End If

        bOK = GGSDC.Init()
        If Not bOK Then
            GoTo InitError
        End If

        bOK = GGC.Init(False, "Gautomat")
        If Not bOK Then
            GoTo InitError
        End If

        bOK = InitAutomat()
        If Not bOK Then
            Return False
        End If

        Cfg.GetConfigAutomat(ConfigAutomat)

        TraceRemoteDBConnectionStatus()

        'Verifier la connection
        If Not GGC.IsConnected Then
            Trace(SelraLia.TraceLevel.Warning, "CRM database (DallaBex) connection error (see gsale.log/gmdb.log)")
        Else
            'initialiser GGC.CConfig
            GGC.CConfig.Find(UI.CompanyCode)
        End If

        bOK = GDTA.Init()
        If Not bOK Then
            Return False
        End If

        bOK = ConnectGuiSale()
        If Not bOK Then
            Return False
        End If

        bOK = ConnectSale()
        If Not bOK Then
            Return False
        End If

        Call LoadCalendar()

        InitStateSuper()
        FindConfigTransmission()
        FindExternalSupport()

        SupportedChipTypes = GSDControl.GSupportedChipType.GetAll(GGlobal.UI.CompanyCode.Value)
        If SupportedChipTypes Is Nothing Then
            GoTo InitError
        End If


        Return True

InitError:

        LogGError("Error Init (GInit.Init)")
        Return False

    End Function

    Private Function InitAutomat() As Boolean
        Dim Config As GBasic.GConfig
        Dim GuiSaleLocal As GBasic.GBString
        Dim CashDeskCode As GBasic.GBString
        Dim SCompany As String

        SCompany = ""

        Config = New GBasic.GConfig

        GuiSaleLocal = New GBasic.GBString

        CashDeskCode = New GBasic.GBString

        Dim CompanyCode As String = String.Empty

        Config.Init(GB.GLocalPath & "\LocalIni\GAutomat.ini")
        Config.ReadString("Database", "Message", "Message\GMGAutomat.mdb", SCompany, False)
        Config.ReadBoolean("Config", "SimulateDynamicPricing", False, SimulateDynamicPricing)
        If SimulateDynamicPricing Then
            bDTAMode = True
        End If
        Config.ReadLong("Config", "ReloadNoCheckCompany", 0, ReloadNoCheckCompany)

        SCompany = GB.G7Path & "\" & SCompany

        If Not MMessage.Init(SCompany) Then
            GoTo InitError
        End If

        If GD.NumberOfCompany = 1 Then
            UI.CompanyCode.Value = GD.CompanyCode.Value
        Else
            'Dans le ini nous trouvons la company qui correspond à la config du lecteur
            If Not Config.ReadString("Param", "CompanyCode", "", CompanyCode, False) Then
                GoTo InitError
            End If
            UI.CompanyCode.Value = CompanyCode
        End If


        If ForcedCashDeskCode <> "" Then
            CashDeskCode.Value = ForcedCashDeskCode
            If Not GD.FindCashDesk(UI.CompanyCode, CashDeskCode, UI.CashDesk) Then
                GoTo InitError
            End If
        Else
            If Not GB.LockKey(GuiSaleLocal) Then
                GoTo InitError
            End If


            If Not GD.FindCashDeskWithLockKey(UI.CompanyCode, GuiSaleLocal, UI.CashDesk) Then
                GoTo InitError
            End If
        End If

        If Not Cfg.CheckCashDesk() Then
            GoTo InitError
        End If


        With UI.CashDesk

            Cfg.UserCode.Value = .AutomatUserCode.Value
            Cfg.CashDeskModelCode.Value = .AutomatCaskDeskModelCode.Value
            Cfg.PaymentType.Value = .AutomatPaymentType.Value


            ' Traite la cash payment depuis la cash desk puis la payment
            ' type du config
            If .AutomatCashPaymentType.Value <> "" Then
                Cfg.CashPaymentType.Value = .AutomatCashPaymentType.Value
            Else
                Cfg.CashPaymentType.Value = GD.GDConfig.CashPayment_Code.Value
            End If

        End With

        Trace(SelraLia.TraceLevel.Info, "InitAutomat=" & UI.CashDesk.Code.Value & "  (Forced=" & ForcedCashDeskCode & ")")

        Return True

InitError:
        LogGError("InitAutomat")

    End Function

    Private Sub FindExternalSupport()
        Dim PrintSupport As GData.GPrintSupport
        Dim NumModel As Short
        Dim iniGEvoSB As GBasic.GConfig

        NumPortKd = 0
        PrintSupportForExternal = Nothing
        ViewSupportForExternal = Nothing
        bKDDuoStandAlone = False
        For Each PrintSupport In GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.Print)
            If PrintSupport.Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.EPTKeyDuo Then
                PrintSupportForExternal = PrintSupport
                NumPortKd = CShort(Mid(Left(PrintSupport.Printer.Param, InStr(PrintSupport.Printer.Param, ",") - 1), 4))
                bKDDuoStandAlone = True
                Exit Sub
            ElseIf PrintSupport.Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.TICKETREADER Then
                PrintSupportForExternal = PrintSupport
                ViewSupportForExternal = FindViewSupportForExternal()
                Exit Sub
            End If
        Next PrintSupport

        For Each PrintSupport In GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.Print)
            If PrintSupport.Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.EPTEvolisSB _
                AndAlso PrintSupport.PrinterSource.IsSwatchGloves Then
                PrintSupportForExternal = PrintSupport

                iniGEvoSB = New GBasic.GConfig()
                iniGEvoSB.Init(GB.GLocalPath + "\LocalIni\GEvoSB.ini")
                iniGEvoSB.ReadInteger("Param", "KDModel", 0S, NumModel)
                If NumModel <> 0 Then
                    Exit Sub
                End If

                iniGEvoSB.ReadInteger("Param", "Port", 0S, NumPortKd)
                Exit Sub
            End If
        Next PrintSupport

        For Each PrintSupport In GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.Print)
            If PrintSupport.PrinterSource.IsSwatchGloves Then
                PrintSupportForExternal = PrintSupport
                ViewSupportForExternal = FindViewSupportForExternal()
                Exit Sub
            End If
        Next PrintSupport

    End Sub

    Private Function FindViewSupportForExternal() As GData.GViewSupport
        If GData.GViewSupport.ViewPermissionSupports.Length > 0 Then
            Return GData.GViewSupport.ViewPermissionSupports(0)
        End If
        Return Nothing
    End Function

    Private Function ConnectGuiSale() As Boolean
        Dim DirLocalDB As String
        Dim GuiSaleLocal As String

        DirLocalDB = GB.GLocalPath & "\LocalDB\" & GB.ActiveSeasonCode

        GuiSaleLocal = DirLocalDB & "\GuiSale.mdb"

        If Not System.IO.Directory.Exists(DirLocalDB) Then
            MkDir(DirLocalDB)
        End If

        If Dir(GuiSaleLocal) = "" Then
            FileCopy(GB.GLocalPath & "\LocalDB\GuiSale.mdb", GuiSaleLocal)
        End If

        If Not MDB.Init(GuiSaleLocal) Then
            GoTo ConnectGuiSaleError
        End If

        ConnectGuiSale = True
        Exit Function

ConnectGuiSaleError:
        LogGError("ConnectGuiSale")
    End Function

    Private Function ConnectSale() As Boolean
        Dim Cashier As GData.GCashier
        Dim CashDesk As GData.GCashDesk


        Cashier = New GData.GCashier
        CashDesk = New GData.GCashDesk

        If Not GD.FindCompany(UI.CompanyCode, MyCompany) Then
            GoTo ConnectError
        End If

        UI.CompanyLabel.Value = MyCompany.Name.Value

        If Not GD.FindCashDeskModel(UI.CompanyCode, Cfg.CashDeskModelCode, UI.CashDeskModel) Then
            GoTo ConnectError
        End If

        If Not GD.FindCashier(UI.CompanyCode, Cfg.UserCode, Cashier) Then
            GoTo ConnectError
        End If

        If Not GD.Connect(UI.CompanyCode, Cfg.UserCode, Cashier.Password, True, UI.Cashier, CashDesk) Then
            GoTo ConnectError
        End If

        'BACKWARD : systéme de traduction D5101 
        '--------------------------------------------
        GSL.SCashState.CompanyCode.Value = UI.CompanyCode.Value
        GSL.SCashState.UserCode.Value = Cfg.UserCode.Value
        GSL.SCashState.CashDeskModelCode.Value = Cfg.CashDeskModelCode.Value
        GSL.SCashState.CashDeskCode.Value = UI.CashDesk.Code.Value
        '--------------------------------------------

        If Not bNoAccount Then

            If Not MSCashDesk.FindSCashDesk(UI.CompanyCode, UI.CashDesk.Code, SCashDesk) Then

                SCashDesk.CompanyCode.Value = UI.CompanyCode.Value
                SCashDesk.CashDeskCode.Value = UI.CashDesk.Code.Value

                If Not SCashDesk.AddNew(True) Then
                    GoTo ConnectError
                End If

            End If

            NumControlTicket = SCashDesk.NumTicket

        End If


        ConnectSale = True

        Exit Function

ConnectError:

        LogGError("ConnectSale")

    End Function

    Private Sub FindConfigTransmission()
        Dim bOK As Boolean
        Dim CashDesk As GData.GCashDesk

        CashDesk = New GData.GCashDesk
        TCAutomat = New GTransmission.GTransmissionConfig

        bOK = UI.CashDesk.FindMaster(CashDesk, GData.GDeclaration.ETransmissionDirection.ETDGeneralData)

        If bOK Then
            bOK = GT.FindTransmissionConfig(CashDesk.CompanyCode, CashDesk.Code, TCAutomat)
        End If

        If Not bOK Then
            TCAutomat = Nothing
            Trace(SelraLia.TraceLevel.Info, "Data Transfer Configuration: cash desk not found")
        Else
            Trace(SelraLia.TraceLevel.Info, "Data Transfer Configuration: NetWorkPath=" & TCAutomat.NetworkPath.Value)
        End If
    End Sub

    Private DataBaseDisconnected As Boolean

    Public Function InitSale() As Boolean
        If DataBaseDisconnected Then
            If Not ReconnectDatabases() Then
                GoTo InitSaleError
            End If
            If Not GD.FindCashDesk(UI.CompanyCode, UI.CashDesk.Code, UI.CashDesk) Then
                GoTo InitSaleError
            End If
            If Not Cfg.CheckCashDesk() Then
                GoTo InitSaleError
            End If
            Call LoadCalendar()
        End If

        If Not UI.CashDesk.Connect(UI.CashDeskModel, UI.Cashier.Code, 1) Then
            GoTo InitSaleError
        End If

        GB.MakeDirectory(GB.GLocalPath & "\Photo\QualaRix")
        GB.MakeDirectory(GD.GSharedPath & "\Photo\Control")

        If Not GD.FindPaymentType(Cfg.PaymentType, CBPaymentType) Then
            GoTo InitSaleError
        End If

        If Not GD.FindPaymentType(Cfg.CashPaymentType, CashPaymentType) Then
            GoTo InitSaleError
        End If

        If Not GD.FindPaymentType(GD.GDConfig.TermPayment_CompanyCode, GD.GDConfig.TermPayment_Code, CustomerPaymentType) Then
            GoTo InitSaleError
        End If

        If bUseTPE Then
            CBPriceCategories = MTicket.LoadCashDeskModelPriceCategories(GDeclaration.EContext.EContextCB)
            If CBPriceCategories Is Nothing Then
                GoTo InitSaleError
            End If
        End If

        Call CheckReloadExtension()

        If Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            If GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(GSDControl.GAccessControl.AccessControlFeaturesEnum.CheckOnlineServer) Then
                Dim CheckOnlineServerResultValue As GSDControl.ValidationView = Nothing
                For i As Integer = 1 To 2
                    CheckOnlineServerResultValue = GSDControl.GAccessControl.CurrentAccessControl.CheckOnlineServer(MyCompany.Code.Value)
                    If (CheckOnlineServerResultValue.Value = True) Then
                        Exit For
                    End If
                Next
                If (CheckOnlineServerResultValue.Value = False) Then
                    GB.Error.InitWithString("CheckOnlineServer: " & CheckOnlineServerResultValue.ErrorMessage, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name, "", "", 0, "")
                    GoTo InitSaleError
                End If
            End If
        End If

        If Not InitTskPrinting() Then
            Exit Function
        End If

        MTicket.LoadCautions()

        InitSaleDone = True
        InitSale = True
        Exit Function

InitSaleError:

        LogGError("InitSale")

    End Function

    Private Sub CheckReloadExtension()
        Dim CashDesk As GData.GCashDesk
        Dim bUsableExtensionPriceGroup As Boolean
        Dim sContextList As List(Of GPriceCategory)

        FindExternalSupport()

        CashDesk = UI.CashDesk

        bUseReload = False

        If CashDesk.AReloadEnabled.Value And Not PrintSupportForExternal Is Nothing Then

            If UI.CashDesk.AutomatReloadPriceGroupCode.Value <> "" Then
                Dim rpg As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(UI.CashDesk.AReloadPGroup_CompanyCode, CashDesk.AutomatReloadPriceGroupCode)
                If rpg IsNot Nothing Then
                    bUseReload = True
                    ReloadPriceCategories = New GPriceCategory() {New GPriceCategory(GDeclaration.EContext.EContextReload, CType(Nothing, ReadKCView), rpg)}
                End If
            Else
                sContextList = MTicket.LoadCashDeskModelPriceCategories(GDeclaration.EContext.EContextReload)
                If (Not sContextList Is Nothing) Then
                    ReloadPriceCategories = sContextList.ToArray()
                    bUseReload = True
                End If
            End If

        End If

        bUsableExtensionPriceGroup = (Not PrintSupportForExternal Is Nothing) _
            AndAlso CashDesk.AExtensionEnabled.Value _
            AndAlso CashDesk.AutomatExtensionPriceGroupCode.Value <> "" _
            AndAlso GD.FindPriceGroup(CashDesk.AExtensionPGroup_CompanyCode, CashDesk.AutomatExtensionPriceGroupCode, ExtensionPriceGroup)

        bUseExtension = bUsableExtensionPriceGroup

        bUsePayLater = ((Not PrintSupportForExternal Is Nothing) AndAlso CashDesk.APayLaterEnabled.Value)

        If bUsePayLater And CashDesk.APayLaterFilter_Code.Value <> "" Then
            PayLaterFilter = New GData.GGroup
            If Not GD.FindGroup(CashDesk.APayLaterFilter_CompanyCode, CashDesk.APayLaterFilter_GroupType, CashDesk.APayLaterFilter_Code, PayLaterFilter) Then
                PayLaterFilter = Nothing
            End If
        End If

    End Sub

    Public Sub EndSale()
        If Not InitSaleDone Then Exit Sub

        InitSaleDone = False

        UI.CashDesk.Disconnect(1)

        DisconnectDatabases()
        EndTskPrinting()
    End Sub

    Private Function InitTskPrinting() As Boolean

        If bNoPrint Then
            InitTskPrinting = True
            Exit Function
        End If

        Call GB.DeleteFilesInDirectory(GB.GLocalPath & "\PRINT\INPROCESS", "*.*", Nothing)
        Call GB.DeleteFilesInDirectory(GB.GLocalPath & "\PRINT\WAIT", "*.*", Nothing)
        If Not GDevice.GTskPrinting.StartTskPrinting(GDevice.GTskPrinting.StartModeEnum.Normal) Then
            GoTo InitError
        End If

        InitTskPrinting = True

        Exit Function

InitError:
        LogGError("InitTskPrinting")

    End Function

    Private Sub EndTskPrinting()
        GDevice.GTskPrinting.StopTskPrinting(True)
    End Sub

    Private Sub LoadCalendar()
        Dim CashDeskModel As GData.GCashDeskModel

        CalendarAut = Nothing

        CashDeskModel = UI.CashDeskModel

        If CashDeskModel.Calendar_Code.Value = "" Then Exit Sub

        CalendarAut = New GData.GCalendar

        If Not GD.FindCalendar(CashDeskModel.Calendar_CompanyCode, CashDeskModel.Calendar_Code, CType(CInt(CashDeskModel.Calendar_Type.Value), GData.GDeclaration.ECalendarType), CalendarAut) Then
            CalendarAut = Nothing
        End If

    End Sub

    Public Function CheckCalendar() As Boolean
        Dim DateKD As GBasic.GBDate
        Dim PeriodType As GData.GPeriodType

        DateKD = New GBasic.GBDate
        PeriodType = New GData.GPeriodType

        If CalendarAut Is Nothing Then Return True

        DateKD.Value = Now

        Return CalendarAut.FindPeriodType(DateKD, PeriodType)

    End Function


    Private Sub InitStateSuper()
        Dim Config As GBasic.GConfig
        Dim File As String
        Dim SupDir As String
        Dim PosPoint As Integer

        Config = New GBasic.GConfig
        On Error GoTo Error_Backup

        Config.bUseOpenFile = True

        SupDir = GB.GPath & "\SupervisionAutomat"
        GB.MakeDirectory(SupDir)

        Config.Init(SupDir & "\" & UI.CashDesk.Code.Value & ".txt")
        Config.WriteInteger("Feeder", "State1", -1)
        Config.WriteInteger("Feeder", "State2", -1)

        File = Dir(SupDir & "\*.*")
        Do While File <> ""
            PosPoint = InStr(File, ".")
            If PosPoint = 0 Then
                PosPoint = Len(File) + 1
            End If
            If Left(File, PosPoint - 1) <> UI.CashDesk.Code.Value Then
                Call Kill(SupDir & "\" & File)
            End If
            File = Dir()
        Loop

        Exit Sub

Error_Backup:
    End Sub


    Private Sub DisconnectDatabases()
        DataBaseDisconnected = True
        GD.DisconnectDB()
        GGSDC.DisconnectDB()
        If Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            GSDControl.GAccessControl.CurrentAccessControl.DisconnectDB()
        End If

        If bUseMonetic Then
            GC.DisconnectDB()
            GGCS.DisconnectDB()
            GC.DisconnectAllCardComponents()
        End If
    End Sub

    Private Function ReconnectDatabases() As Boolean
        If Not GD.ConnectDB() Then
            Exit Function
        End If
        If Not GGSDC.ConnectDB() Then
            Exit Function
        End If
        If Not GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            If Not GSDControl.GAccessControl.CurrentAccessControl.ConnectDB() Then
                Return False
            End If
        End If
        If bUseMonetic Then
            If Not GC.ConnectDB() Then
                Exit Function
            End If
            If Not GGCS.ConnectDB() Then
                Exit Function
            End If
            If Not GC.ConnectAllCardComponents Then
                Exit Function
            End If
        End If

        ReconnectDatabases = True
        DataBaseDisconnected = False
    End Function

End Class
