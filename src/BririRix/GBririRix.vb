' Sets up the export component. The constructor creates the shared managers, database handles and
' files in GGlobal and makes this instance GGlobal.GGEXPI. Init must then run so the libraries,
' configuration, message file and both databases are ready. Init is a chain in which each step
' runs only when all earlier ones returned True, so the first failure stops the rest and becomes
' the result. ConnectDBUnderCompany opens the company-bound accounting and invoicing layers once
' Cashier.CompanyCode is set, and the Show methods open modal list forms.
Imports GBasic
Imports GBasic.GDeclaration

Public Class GBririRix
    Public [Error] As GError

    Public Cashier As New GData.GCashier
    Public Company As New GData.GCompany
    Friend DSN As String
    Friend WDSN As String

    Public MMessage As GMMessage

    ''' <summary>
    ''' Automatic is copied to GGlobal.Automatic before any library is started, so it is set even
    ''' when Init fails early. Returns False at the first failing step, and only the
    ''' ErrorInitMessage calls or the shared error object tell which step it was.
    ''' </summary>
    Function Init(ByRef Automatic As Boolean) As Boolean
        'Fichier de paramétrage
        Dim AppPath As String = ""
        Dim FGDS As New GDsn

        GGlobal.Automatic = Automatic
        Init = UpgradeSupport.GGPLApplication_definst.Init()
        'Initialize objects
        If Init Then
            Init = UpgradeSupport.GUIGUIGlobal_definst.GU.Init()
        End If
        If Init Then
            Init = UpgradeSupport.GDataGDGlobal_definst.GD.Init()
        End If
        If Init Then
            Init = UpgradeSupport.GCardGCGlobal_definst.GC.Init()
        End If
        If Init Then
            Init = UpgradeSupport.GSDControlGSDGlobal_definst.GGSDC.Init()
        End If
        If Init Then
            Init = UpgradeSupport.GUIGeskiGUIGlobal_definst.GUG.Init()
        End If
        If Init Then
            ' The ini path is built from GB.GPath, so the configuration is loaded only after every
            ' library init above has succeeded.
            GGlobal.Config.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.GPath + "\Ini\BririRix.ini")
        End If
        ' Replaces the GError made in the constructor with the basic library's error object,
        ' whether or not the steps above succeeded.
        [Error] = UpgradeSupport.GBasicGBGlobal_definst.GB.Error
        'Read the Message file name
        If Init Then
            Init = GGlobal.Config.ReadString("Database", "Message", "", AppPath, False)
            ' The message file name read from the ini is relative to GB.G7Path: an entry X becomes
            ' G7Path & "\" & X.
            AppPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path + "\" + AppPath
            'Initialize message file
            If Init Then
                Init = MMessage.Init(AppPath)
            End If
            ' Reached both when the ini entry could not be read and when the message file failed
            ' to load.
            If Init = False Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMMessageError) & " GExport", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            End If
        End If
        'Read the data source (Dans le fichier BririRix.ini)
        If Init Then
            ' The main data source name comes from section Database, key BririRix, and is kept in
            ' DSN for this instance.
            Init = GGlobal.Config.ReadString("Database", "BririRix", "", DSN, False)
            If Init Then
                Init = GGlobal.MDB.Init(DSN)
                If Init = False Then
                    UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMDataBase) & " GExport.mdb", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
                End If
            End If
        End If
        If Init Then
            'Read the work data source
            Init = GGlobal.Config.ReadString("WorkDatabase", "GReportExport", "", WDSN, False)
            If Init Then
                Init = GGlobal.WMDB.Init(WDSN)
            End If
            ' Covers a failed ini read as well as a failed open of the work database.
            If Init = False Then
                UpgradeSupport.GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMDataBase) & " " & WDSN, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            End If
        End If
        'InitRefInfoList
        If Init Then
            ' Reference info and criteria lists are loaded last, only once every earlier step has
            ' succeeded.
            GGlobal.MRefInfo.InitRefInfo()
            GGlobal.MRefCriteria.InitRefCriteria()
        End If
    End Function

    ''' <summary>
    ''' Cashier.CompanyCode must be set first. Accounting is initialized before invoicing, and
    ''' invoicing is skipped if accounting fails.
    ''' </summary>
    Function ConnectDBUnderCompany() As Boolean
        ConnectDBUnderCompany = True
        If ConnectDBUnderCompany Then
            ConnectDBUnderCompany = UpgradeSupport.GAccountGAGlobal_definst.GA.Init(Cashier.CompanyCode)
        End If
        If ConnectDBUnderCompany Then
            ConnectDBUnderCompany = UpgradeSupport.GInvoicingGIGlobal_definst.GI.Init(Cashier.CompanyCode)
        End If
    End Function

    Sub ShowWizard()
    End Sub

    Sub ShowBatchList()
        Dim frm As New frmBatchList
        frm.ShowDialog()
    End Sub

    Sub ShowExportList()
        Dim frm As New frmExportList
        frm.ShowDialog()
    End Sub

    Sub ShowTableExpList()
        Dim frm As New frmTableExpList
        frm.ShowDialog()
    End Sub

    Sub ShowTranslationList()
        Dim frm As New frmTranslationList
        frm.ShowDialog()
    End Sub

    Sub ShowLimitList()
        Dim frm As New frmLimitList
        frm.ShowDialog()
    End Sub

    Sub ShowNumCounterList()
        Dim frm As New frmNumCounterList
        frm.ShowDialog()
    End Sub

    Sub ShowLineList()
        Dim frm As New frmLineList
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' MBatch gets fresh GBDate objects before it fills them for Batch, so no dates from an earlier
    ''' call are reused. The filled values are then replaced by their StartOfDay and EndOfDay
    ''' results.
    ''' </summary>
    Sub SetDefaultRunningDates(ByRef Batch As GBatch)
        GGlobal.MBatch.StartDate = New GBDate
        GGlobal.MBatch.EndDate = New GBDate
        GGlobal.MBatch.SetDefaultRunningDates(Batch)
        GGlobal.MBatch.StartDate.Value = GGlobal.MBatch.StartDate.StartOfDay()
        GGlobal.MBatch.EndDate.Value = GGlobal.MBatch.EndDate.EndOfDay()
    End Sub

    ''' <summary>
    ''' Creates every shared manager in GGlobal and points GGlobal.GGEXPI at this instance, so each
    ''' new GBririRix replaces the previous shared state. MMessage and GGlobal.MMessage are the same
    ''' object, so loading it in Init serves both.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'Error objects
        [Error] = New GError

        'Config Object
        GGlobal.Config = New GConfig

        'Objet Message
        GGlobal.MMessage = New GMMessage
        MMessage = GGlobal.MMessage

        'Database Object
        GGlobal.MDB = New GMDB
        GGlobal.WMDB = New GMDB

        'Initialize global object
        GGlobal.GGEXPI = Me

        GGlobal.MBatch = New GMBatch
        GGlobal.MExport = New GMExport
        GGlobal.MTableExp = New GMTableExp
        GGlobal.MRefInfo = New GMRefInfo
        GGlobal.MRefCriteria = New GMRefCriteria
        GGlobal.MLine = New GMLine
        GGlobal.MColExp = New GMColExp
        GGlobal.MTranslation = New GMTranslation
        GGlobal.MTranslationItem = New GMTranslationItem
        GGlobal.MLimit = New GMLimit
        GGlobal.MLimitCriteria = New GMLimitCriteria
        GGlobal.MNumCounter = New GMNumCounter

        GGlobal.BatchFile = New GFileExp
        GGlobal.TraceFile = New GFileExp
        GGlobal.SummaryFile = New GFileExp
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Returns the main database's driver type, or the enum's default value when GGlobal.MDB has
    ''' not been created.
    ''' </summary>
    Public ReadOnly Property BaseType() As EDBDriverType
        Get
            If GGlobal.MDB Is Nothing = False Then
                BaseType = GGlobal.MDB.BaseType
            End If
        End Get
    End Property
End Class
