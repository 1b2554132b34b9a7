' Shows a window of installation and machine details in tabs: lock key, software, Windows and ODBC
' panels, installed files and diagnostics. frmInfo_Load runs Init, which starts the shared
' components and opens the message database. Every caption then comes from FindMessage with
' MyDomain, and LoadMessages and the tab loaders fill the controls from it. Changing tabs reloads
' the Key, Software and Files tabs each time they are shown, and Timer1 keeps the title clock and
' the dongle frame current. Settings changed here write to configuration, the registry or ini
' files, and bComponentsLoaded keeps their handlers idle while the form loads. The software list
' can be printed or saved as text, and the file list exported as semicolon separated rows.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GSDControl

Imports GSale
Imports DallaBex
Imports GStock
Imports GDta
Imports GAccount
Imports GInvoicing

Imports SelraLia

Imports GUI
Imports GPLApplication
Imports Microsoft.Win32
Imports Torvozo.Internationalization

Imports System.Linq
Imports System.Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Partial Class frmInfo
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Message domain passed with every EMessage id to FindMessage, so all lookups in this form
	''' read the same domain of the message database.
	''' </summary>
	Private Const MyDomain As Short = 1
	''' <summary>
	''' Target DTA version; getNextDTAVersion compares the value stored in Guidta.ini against it to
	''' decide whether the upgrade button is offered.
	''' </summary>
	Private Const NEXT_DTA_VERSION As String = "9"
	
	'TabStrip Property
	Private LastLevelWindows As Short
	Private LastLevelODBC As Short
	''' <summary>
	''' Zero-based index of the tree node whose files are in LVFiles; -1 means nothing is loaded
	''' yet, which forces TVFiles_ClickEvent to reload.
	''' </summary>
	Private LastLevelFiles As Short

	''' <summary>
	''' Base window caption built in LoadMessages; Timer1_Tick appends the current date and time to
	''' it on every tick.
	''' </summary>
	Private Title As String
	''' <summary>
	''' Indexes into SSTab1.TabPages, used both to set tab captions and to choose the loader in
	''' SSTab1_SelectedIndexChanged.
	''' </summary>
	Private Const CTABKey As Short = 0
	Private Const CTABSoftware As Short = 1
	Private Const CTABWindows As Short = 2
	Private Const CTABODBC As Short = 3
	Private Const CTABFiles As Short = 4
	Private Const CTABDiagnostics As Short = 5
	
	
	''' <summary>
	''' Message ids looked up under MyDomain; the numbers must match the rows of the message
	''' database, so gaps are intentional and values must not be renumbered.
	''' </summary>
	Private Enum EMessage
		EMNothing = 0
		EMCaption = 1
		EMtabKey = 3
		EMlblComment = 4
		
		EMtabWindows = 6
		EMCantReadSerialnumber = 7
		EMtabODBC = 8
		EMtabFiles = 9
		EMtabDiagnostics = 10
		EMlblSProperties = 11
		EMlblSValue = 12
		EMlblWProperties = 13
		EMlblWValue = 14
		
		EMlblSVersion = 15
		EMlblSPath = 16
		EMlblSGPATH = 17
		EMlblSG7PATH = 18
		EMlblSGCurrentPATH = 19
		EMlblSGSharedPATH = 20
		EMlblSTempPATH = 21
		
		EMlblSActiveLanguage = 22
		EMlblSActiveSeason = 23
		EMlblSFloppyDisk = 24
		EMcmdSystemPanel = 98
		EMcmdODBCPanel = 99
		EMmsgtitleFileExist = 104
		EMmsgFileExist = 105
		
		EMmsgTitleExportOK = 106
		EMmsgExportOK = 107
		
		EMlblFFile = 108
		EMlblFVersion = 109
		EMlblFAttr = 110
		EMlblFSize = 111
		EMlblFDate = 112
		
		EMlblFTools = 116
		EMlblFAdmin = 117
		EMlblFLocalDB = 118
		EMlblFLocalINI = 119
		EMlblFDB = 120
		EMlblFINI = 121
		EMlblFWordDB = 122
		EMlblFModels = 123
		EMlblFMessages = 124
		EMlblFData = 125
		
		
		EMlblSCashDesk = 132
		EMlblSInstallDate = 133
		
		
		EMcmdExport = 137
		EMchkAll = 138
		EMerrNotFound = 139
		EMlblSState = 140
		EMfrmLanguage = 141
		
		EfraDongle = 142
		ElblDongleID = 143
		ElblCompanyID = 144
		EoptDongleWithSale = 145
		EoptDongleWithoutSale = 146
		EIssuingCompany = 147
		ENewCashDesk = 148
		NetworkPath = 149
		Photo = 150
		SiteProfile = 151
		AutomaticUpdate = 152
        AddShorcutTraceCompilation = 153
        TraceCompilationShorcutDescription = 154
        ControlData = 155
        DTAVersion = 156
        msgPinTaskBar = 157
		
	End Enum
    ''' <summary>
    ''' Stays False until frmInfo_Load has set the initial checkbox values. The change handlers test
    ''' it so that those setup assignments don't delete shortcuts or write settings.
    ''' </summary>
    Private bComponentsLoaded As Boolean

	''' <summary>
	''' Brings up the components in a chain in which each step runs only if the previous ones
	''' succeeded, and returns False at the first failure. GD and GGSD are set to Nothing rather
	''' than failing Init, so the rest of the form checks them before use.
	''' </summary>
	Public Function Init() As Boolean
		
		Dim Access As GGBasic

        Dim DomainInitialized As Boolean
        Access = GBasicGBGlobal_definst.GB


		
		DomainInitialized = True
		' The first flag tells the basic layer to initialize its domain; the empty strings are
		' passed through as given.
		Init = Access.Init(DomainInitialized, "", "")
		
		If Init Then
			' A data layer that fails to start is dropped to Nothing, and Init stays True; later
			' code such as LoadCombolanguage and LoadSoftwareInfo then skips the data-dependent
			' parts.
			If Not GD.Init Then
				GD = Nothing
			End If
		Else
			GD = Nothing
		End If
		
		'Domain is failed if GD is failed
		If Init And GD Is Nothing = False Then
			If Not GGSD.Init Then
				GGSD = Nothing
			End If
		Else
			GGSD = Nothing
		End If
		
        'Initialize GStartUp
        If Init Then
            Init = GGPLApplication_definst.Init()
        End If

		'Initialize GUI
        If Init Then
            Init = GUIGUIGlobal_definst.GU.Init()

        End If

		If Init Then
			
            ' Configuration comes from Ini\GUIInfo.ini under GPath; it only names the message
            ' database used for every caption.
            GGlobal.Config = New GBasic.GConfig
            GGlobal.Config.Init(CStr(GBasicGBGlobal_definst.GB.ConcatDirectoryFile((GBasicGBGlobal_definst.GB.GPath), "Ini\GUIInfo.ini")))

            ' The database name defaults to Message\GMGUIInfo.mdb when the ini has no entry, and
            ' the value read is relative.
            GGlobal.Config.ReadString("Database", "Message", "Message\GMGUIInfo.mdb", GGlobal.MDataBaseName, False)
            ' The relative name is joined to G7Path, so with a default entry the database opened
            ' is G7Path\Message\GMGUIInfo.mdb.
            GGlobal.MDataBaseName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, GGlobal.MDataBaseName)

            GGlobal.MMessage = New GMMessage
            ' If the message database cannot be opened, Init returns False and the error is
            ' reported with this form's type and method name plus the database path.
            Init = GGlobal.MMessage.Init(GGlobal.MDataBaseName)
            If Not Init Then
                GBasicGBGlobal_definst.GB.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMMessageError) & " GUIInfo", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, GGlobal.MDataBaseName)
            End If


        End If

    End Function

    ''' <summary>
    ''' Sets every caption from the message database and the global translator. It runs at load and
    ''' again after a language change, so it must only set texts and must not reload data.
    ''' </summary>
    Private Sub LoadMessages()
		
		' The same title is rebuilt in GetAllDisplayString; Timer1_Tick adds the clock to it.
		Title = GGPLApplication_definst.GetProductName() & " - " & GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMCaption) & " " & SelraLia.GG7.GetAppInstallVersion()
		
		cmdQuit.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdExport.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMcmdExport)
		cmdSaveAs.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSaveAs)
		
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		
		' The lock frame and key label are cleared here; LoadCashDeskKey fills the key when the
		' Key tab is shown.
		Me.frmLock.Text = ""
		SSTab1.TabPages.Item(CTABKey).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMtabKey)
		Me.lblComment.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblComment)
		
		
		Me.lblKey.Text = ""
		
		Me.fraDongle.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EfraDongle)
		Me.lblDongleID.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.ElblDongleID)
		Me.lblCompanyID.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.ElblCompanyID)
		optDongleType.Item(0).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EoptDongleWithSale)
		optDongleType.Item(1).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EoptDongleWithoutSale)
		
		SSTab1.TabPages.Item(CTABSoftware).Text = GGPLApplication_definst.GetProductName()
		Me.lstViewSoftware.Columns(0).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSProperties)
		Me.lstViewSoftware.Columns(1).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSValue)
		
		SSTab1.TabPages.Item(CTABWindows).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMtabWindows)
		Me.cmdSysInfo.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMcmdSystemPanel)
		
		SSTab1.TabPages.Item(CTABODBC).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMtabODBC)
		Me.cmdODBCPanel.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMcmdODBCPanel)
		
		SSTab1.TabPages.Item(CTABFiles).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMtabFiles)
		Me.LVFiles.ColumnHeaders(1).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFFile)
		Me.LVFiles.ColumnHeaders(2).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFVersion)
		Me.LVFiles.ColumnHeaders(3).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSState)
		Me.LVFiles.ColumnHeaders(4).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFAttr)
		Me.LVFiles.ColumnHeaders(5).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFSize)
		Me.LVFiles.ColumnHeaders(6).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFDate)
		
		Me.chkAll.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMchkAll)
		
		SSTab1.TabPages.Item(CTABDiagnostics).Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMtabDiagnostics)
		frmLanguage.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMfrmLanguage)
		chkNewCashDesk.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.ENewCashDesk)
        cmdCreateQuickLaunchShorcut.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.AddShorcutTraceCompilation)
        chkAutomaticUpdate.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.AutomaticUpdate)

        ' DTAVer must already be set when this runs. frmInfo_Load calls getNextDTAVersion first,
        ' so the button reads for example the DTA caption followed by 9.
        cmdDTAVer.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.DTAVersion) & DTAVer
	End Sub
	
	''' <summary>
	''' Fills the language list with a fixed set of seven languages. It needs the data layer for
	''' their display strings and leaves the list empty when GD failed.
	''' </summary>
	Private Sub LoadCombolanguage()
        If GD Is Nothing Then
            Exit Sub
        End If

		lstLanguage.Items.Clear()
		
		lstLanguage.Items.Add(GD.GetLanguageString(GData.GDeclaration.EListLanguage.fr))
		lstLanguage.Items.Add(GD.GetLanguageString(GData.GDeclaration.EListLanguage.pt))
		lstLanguage.Items.Add(GD.GetLanguageString(GData.GDeclaration.EListLanguage.en))
		lstLanguage.Items.Add(GD.GetLanguageString(GData.GDeclaration.EListLanguage.es))
		lstLanguage.Items.Add(GD.GetLanguageString(GData.GDeclaration.EListLanguage.de))
		lstLanguage.Items.Add(GD.GetLanguageString(GData.GDeclaration.EListLanguage.tr))
		lstLanguage.Items.Add(GD.GetLanguageString(GData.GDeclaration.EListLanguage.it))

		' Setting Text selects the entry equal to the current language. This can raise
		' SelectedIndexChanged, which does nothing because bComponentsLoaded is still False.
		lstLanguage.Text = GBasicGBGlobal_definst.GB.Language
		
	End Sub
	
	''' <summary>
	''' Shows the lock key read by the basic layer, or a cannot-read message, and puts whichever
	''' text is shown on the clipboard.
	''' </summary>
	Private Sub LoadCashDeskKey()
		Dim Res01 As Boolean
		Dim theValue As GBasic.GBString
		Dim theDataObject As DataObject
		
		theValue = New GBasic.GBString
		
		
		' LockKey fills theValue and reports success; on failure the message text replaces the
		' key, and that message is what gets copied.
		Res01 = GBasicGBGlobal_definst.GB.LockKey(theValue)
		If Res01 Then
			lblKey.Text = theValue.Value
		Else
			lblKey.Text = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMCantReadSerialnumber)
		End If
		
        'Copy serial number to clipboard
		Try
			' Clipboard failures are swallowed, so the key still shows when the clipboard is busy.
			' The True argument keeps the data after the application exits.
			theDataObject = New DataObject
			theDataObject.SetData(DataFormats.Text, lblKey.Text)
			Clipboard.SetDataObject(theDataObject, True)
			
		Catch ex As Exception
			
		End Try
	End Sub
	
	''' <summary>
	''' Add a property and a value in the LstViewSoftware
	''' </summary>
	''' <param name="prop">Property to add</param>
	''' <param name="value">Value</param>
	Private Sub AddPropertyValue(ByVal prop As String, ByVal value As String)
		Dim item As System.Windows.Forms.ListViewItem
		item = Me.lstViewSoftware.Items.Add(prop)
		' An empty or Nothing value adds no subitem, so the row has one subitem instead of two;
		' GetAllDisplayString relies on that count to skip the " : value" part.
		If String.IsNullOrEmpty(value) = False Then
			item.SubItems.Add(value)
		End If
	End Sub
	
	
	''' <summary>
	''' Adds an empty row as a visual separator in the software list.
	''' </summary>
	Private Sub SkipLine()
		AddPropertyValue("", "")
	End Sub
	
    '' Load the Version and the Path in the tab Software
	Private Sub LoadSoftwareInfo()
        ' Rebuilds the Software tab list from scratch each time the tab is shown. Cashdesk stays
        ' Nothing when the data layer failed, and that skips the cash desk, site profile, network
        ' path and database rows.
        Dim Cashdesk As GCashDesk = Nothing
        Dim sDAZFullpath As String

        Dim theValue As GBasic.GBString
        
        sDAZFullpath = Nothing
		theValue = New GBasic.GBString
		
		' The return value is ignored; if the key cannot be read the row shows whatever LockKey
		' left in theValue.
		GBasicGBGlobal_definst.GB.LockKey(theValue)
		
        If GD IsNot Nothing Then
            Cashdesk = GCashDesk.GetCurrentCashDesk()
        End If

		lstViewSoftware.Items.Clear()
		
		AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSVersion), SelraLia.GG7.GetAppInstallVersion())
		AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSInstallDate), SelraLia.GG7.GetAppInstallDate())
        AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMtabKey), theValue.Value)

		' Reading FlexibleAutomaticUpdate queries the Windows Run key, so this row reflects the
		' registry at the moment the tab is shown, not the checkbox.
		AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.AutomaticUpdate), GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(IIf(FlexibleAutomaticUpdate, GUI.GDeclaration.EGGUIDglobalMessages.EGUYes, GUI.GDeclaration.EGGUIDglobalMessages.EGUNo)))

        AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSActiveLanguage), GBasicGBGlobal_definst.GB.Language)

		AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSActiveSeason), GBasicGBGlobal_definst.GB.ActiveSeasonCode & " - " & GBasicGBGlobal_definst.GB.ActiveSeasonLabel)

        ' The issuing company and control data rows appear only when the SD control layer
        ' initialized and reports bSDControl.
        If GGSD IsNot Nothing AndAlso GGSD.bSDControl Then
            Dim Emitdom() As Short

            ' Gets every issuing domain for the current company; an empty array adds no issuing
            ' company row.
            Emitdom = GACSkiPool.GetAllEmitDomain(GD.CompanyCode.Value)

            If Emitdom.Length > 0 Then

                ' Only the first domain found gets the issuing company caption. Later ones use a
                ' single space as label so they read as continuation lines; with domains A and B
                ' the rows are "Issuing company: A (id)" and " : B (id)".
                Dim first As Boolean = True

                For Each dom As Short In Emitdom

                    Dim Domain As GACSkiDomain = New GACSkiDomain

                    If (Domain.Find(dom)) Then
                        If (first) Then
                            AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EIssuingCompany), Domain.SDLabel & " (" & Domain.SDCompanyID & ")")
                            first = False
                        Else
                            AddPropertyValue(" ", Domain.SDLabel & " (" & Domain.SDCompanyID & ")")
                        End If
                    End If
               Next
            End If

            ' If the company record is found, sDAZFullpath becomes "server  (database)"; it is
            ' written near the end of the list, after the database rows.
            Dim CompanyRec As GACSkiCompany = New GACSkiCompany

                    If CompanyRec.Find(GD.CompanyCode) Then
                        sDAZFullpath = CompanyRec.DAZServer.Value + "  (" + CompanyRec.DAZDatabase.Value + ")"
                    End If

        End If

		' A cash desk adds its code and label, plus its site profile when one is found.
		If Cashdesk IsNot Nothing Then
			AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSCashDesk), Cashdesk.Code.Value & " - " & Cashdesk.Label.Value)
            Dim theSiteProfile = GSiteProfile.FindProfileOfCurrentCashDesk()
            If theSiteProfile IsNot Nothing Then
                AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.SiteProfile), theSiteProfile.Code & " - " & theSiteProfile.Label)
			End If
		End If
		
		SkipLine()
		
		AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSG7PATH), GBasicGBGlobal_definst.GB.G7Path)
		AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSGPATH), GBasicGBGlobal_definst.GB.GPath)
		AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSGCurrentPATH), GBasicGBGlobal_definst.GB.GCurrentPath)
		If GD IsNot Nothing Then
			AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblSGSharedPATH), GD.GSharedPath)
		End If
		
        ' The network path row is skipped when the cash desk has none.
        If Cashdesk IsNot Nothing Then
            If Cashdesk.NetworkPath.Value <> "" Then
                AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.NetworkPath), Cashdesk.NetworkPath.Value)
            End If

            'DB information of the current site
            Dim theInfoDB As New List(Of DBInfo)

            ' Each DBInfo pairs a database descriptor with its configurator, and the loop below
            ' writes one row per database, plus a photo row when it has a photo path.
            theInfoDB.Add(New DBInfo(GData.GDeclaration.EDatabaseDescriptor.GDTA, GGDta.GetDatabaseConfigurator))
            theInfoDB.Add(New DBInfo(GData.GDeclaration.EDatabaseDescriptor.GStock, GGStock.GetDatabaseConfigurator))
            theInfoDB.Add(New DBInfo(GData.GDeclaration.EDatabaseDescriptor.DallaBex, (New GGCGlobal()).GGC))
            theInfoDB.Add(New DBInfo(GData.GDeclaration.EDatabaseDescriptor.GSale, (New GSLGlobal).GSL))


            ' Two more databases are listed only for a central cash desk.
            If Cashdesk IsNot Nothing AndAlso Cashdesk.IsCentral Then
                theInfoDB.Add(New DBInfo(GData.GDeclaration.EDatabaseDescriptor.GAccount, (New GAGlobal).GA))
                theInfoDB.Add(New DBInfo(GData.GDeclaration.EDatabaseDescriptor.GInvoicing, (New GIGlobal).GI))
            End If

            ' A photo row reuses the database name plus the translated Photo word, for example
            ' "GSale (Photo)".
            For Each infodb In theInfoDB
                AddPropertyValue(infodb.Name, infodb.Db)
                If infodb.HasPhotoPath Then
                    Dim photoKey As String = infodb.Name + " (" + GGlobal.MMessage.FindMessage(MyDomain, EMessage.Photo) + ")"
                    AddPropertyValue(photoKey, infodb.PhotoPath)
                End If

            Next

        End If

        If String.IsNullOrEmpty(sDAZFullpath) = False Then
            AddPropertyValue(GGlobal.MMessage.FindMessage(MyDomain, EMessage.ControlData), sDAZFullpath)
        End If

		' The first column is sized to its content and the value column takes the remaining width
		' less a 25 pixel margin, which keeps the list from needing a horizontal scrollbar.
		lstViewSoftware.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
		lstViewSoftware.Columns.Item(1).Width = lstViewSoftware.Width - lstViewSoftware.Columns.Item(0).Width - 25

    End Sub


    ''' Load the Files in the tab Files
	Private Sub LoadFilesInfo()
		' Rebuilds the file tree with three roots, the message databases and the Data and Models
		' groups, each with child nodes. It then selects the first root and loads its files.
		Dim GDrive As GDrive
		GDrive = New GDrive
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' Resetting to -1 makes the forced click below reload the list even if the same node index
		' was shown before.
		LastLevelFiles = - 1
		Me.TVFiles.Nodes.Clear()
		
		
		
		' Node keys encode the folder. TVFiles_ClickEvent uses the first letter to pick the group
		' (S, T or M) and the full key to pick the folder.
		Me.TVFiles.Nodes.Add( , , "S", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFMessages)) ' G7
		
		Me.TVFiles.Nodes.Add( , , "T", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFData))
		
		' Children are added by parent key, so the parent node must already exist when its
		' children are added.
		Me.TVFiles.Nodes.Add("T", MSComctlLib.TreeRelationshipConstants.tvwChild, "TA", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFAdmin))
		Me.TVFiles.Nodes.Add("T", MSComctlLib.TreeRelationshipConstants.tvwChild, "TB", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFLocalDB))
		Me.TVFiles.Nodes.Add("T", MSComctlLib.TreeRelationshipConstants.tvwChild, "TN", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFLocalINI))
		Me.TVFiles.Nodes.Add("T", MSComctlLib.TreeRelationshipConstants.tvwChild, "TD", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFDB))
		Me.TVFiles.Nodes.Add("T", MSComctlLib.TreeRelationshipConstants.tvwChild, "TI", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFINI))
		Me.TVFiles.Nodes.Add("T", MSComctlLib.TreeRelationshipConstants.tvwChild, "TW", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFWordDB))
		
		Me.TVFiles.Nodes.Add( , , "M", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFModels))
		
		Me.TVFiles.Nodes.Add("M", MSComctlLib.TreeRelationshipConstants.tvwChild, "MA", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFAdmin))
		Me.TVFiles.Nodes.Add("M", MSComctlLib.TreeRelationshipConstants.tvwChild, "MB", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFLocalDB))


		Me.TVFiles.Nodes.Add("M", MSComctlLib.TreeRelationshipConstants.tvwChild, "MN", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFLocalINI))
		Me.TVFiles.Nodes.Add("M", MSComctlLib.TreeRelationshipConstants.tvwChild, "MD", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFDB))
		Me.TVFiles.Nodes.Add("M", MSComctlLib.TreeRelationshipConstants.tvwChild, "MI", GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMlblFINI))
		
		' Selecting a node in code raises no click, so the handler is called directly to fill
		' LVFiles.
		TVFiles.SelectedItem = TVFiles.Nodes("S")
		TVFiles_ClickEvent(TVFiles, New System.EventArgs())
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Exports LVFiles to a semicolon separated file chosen in a save dialog. When chkAll is
	''' checked, every tree node is selected in turn and its files are appended, so the file covers
	''' all folders.
	''' </summary>
	Private Sub cmdExport_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdExport.Click
		
		Dim FirstColumnHeader As MSComctlLib.ColumnHeader
		Dim theCompleteFileName As String
		Dim CPCounter As Integer
		Dim theLine As GBasic.GBString
		Dim theExportFile As GBasic.GBasicFile
		Dim theFileExist As Boolean
		Dim DoItProperly As Boolean
		Dim MainLabel As String
		Dim Counter As Integer
		Dim Listitem As MSComctlLib.ListItem
		Dim SubItem As String
		Dim theMessageBox As GMessageBox
        Dim theSaveFileDialog As SaveFileDialog
        Dim sSaveInitFileName As String

		DoItProperly = True
		theLine = New GBasic.GBString
		theExportFile = New GBasic.GBasicFile
		theMessageBox = New GMessageBox

        '' Find initial file name.
        sSaveInitFileName = "INFO_" + GBasicGBGlobal_definst.GB.FSystem.GetComputerName() + ".csv"

        ' The suggested file is INFO_<computer name>.csv in the temp folder.
        sSaveInitFileName = GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.FSystem.GetTempDir(), sSaveInitFileName)

        theSaveFileDialog = New SaveFileDialog()

        With theSaveFileDialog
            .FileName = sSaveInitFileName
            .CheckPathExists = True


            ' Cancelling the dialog ends the export without writing anything.
            If .ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
        End With


		If DoItProperly Then
            theExportFile.Path = theSaveFileDialog.FileName

			' IsAccessible(False) serves as the existence check; its result also decides below
			' whether a header line is written.
			theFileExist = theExportFile.IsAccessible(False)
			
			
			If theFileExist Then
				DoItProperly = theMessageBox.Question(GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMmsgFileExist), GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMmsgtitleFileExist), MsgBoxStyle.OkOnly) = MsgBoxResult.No
			Else
				DoItProperly = False
			End If
			
			If DoItProperly = False Then
                theCompleteFileName = theSaveFileDialog.FileName
				Dim theStreamWriter As IO.StreamWriter
				
				Try
                    ' The file opens in append mode as UTF-16 (Encoding.Unicode), so an existing
                    ' file gets the new rows after its old ones. An error while opening is shown
                    ' and ends the export.
                    theStreamWriter = New IO.StreamWriter(theCompleteFileName, True, System.Text.Encoding.Unicode)
				Catch ex As Exception
					MessageBox.Show(ex.Message)
					Exit Sub
				End Try
				
				DoItProperly = True
				If (DoItProperly) Then
					' The header of column captions is written only into a new file, so appending
					' to an existing export doesn't repeat it.
					If theFileExist = False Then
						For Each FirstColumnHeader In LVFiles.ColumnHeaders
							If (FirstColumnHeader Is Nothing) = False Then
								theLine.Value = theLine.Value & ";" & FirstColumnHeader.Text
							End If
						Next 
						
						' Each caption is prefixed with ";", and Mid(..., 2) drops the leading
						' separator: captions A, B, C build ";A;B;C" and are written as "A;B;C".
						theLine.Value = Mid(theLine.Value, 2)
						theStreamWriter.WriteLine(theLine.Value)
						
					End If
					
					' With chkAll unchecked the loop runs once over the current list and exits at
					' the bottom. With it checked, Counter walks nodes 1 to Count and the loop
					' exits when Counter passes Count.
					Counter = 0
					Do While True
						If chkAll.CheckState = System.Windows.Forms.CheckState.Checked Then
							Counter = Counter + 1
							If Counter > Me.TVFiles.Nodes.Count Then
								Exit Do
							End If
							' Nodes are 1-based. Selecting a node and calling the click handler
							' reloads LVFiles for that folder before its rows are written.
							TVFiles.Nodes.Item(Counter).Selected = True
							TVFiles_ClickEvent(TVFiles, New System.EventArgs())
						End If
						For Each Listitem In LVFiles.ListItems
							If (Listitem Is Nothing) Then
							Else
								theLine.Value = Listitem.Text
								
								
								' Subitems are 1-based and read up to ColumnHeaders.Count - 1, so
								' with 6 columns a row holds the name plus 5 fields, matching the
								' header.
								CPCounter = 1
								Do While True
									SubItem = ""
									Try
										SubItem = Listitem.SubItems(CPCounter)
									Catch ex As Exception
									End Try
									' A row ends after the last column; an empty subitem is written
									' as an empty field. A read that throws gives "".
									If CPCounter >= LVFiles.ColumnHeaders.Count Then
										Exit Do
									Else
										theLine.Value = theLine.Value & ";" & SubItem
										CPCounter = CPCounter + 1
									End If
								Loop 
								
								theStreamWriter.WriteLine(theLine.Value)
								
							End If
							
						Next 
						
						
						If chkAll.CheckState = System.Windows.Forms.CheckState.Unchecked Then
							Exit Do
						End If
					Loop 
				End If
				
				' The writer is closed before the success message, so the file is complete when
				' the user sees it.
				theStreamWriter.Flush()
				theStreamWriter.Close()
				theStreamWriter.Dispose()
				
				MainLabel = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMmsgExportOK)
				
				theMessageBox.Exclamation(MainLabel, GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMmsgTitleExportOK))
			End If
		End If
	End Sub
	
	''' <summary>
	''' Opens the Windows ODBC administrator applet through rundll32.
	''' </summary>
	Private Sub cmdODBCPanel_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdODBCPanel.Click
		Shell("rundll32.exe shell32.dll,Control_RunDLL odbccp32.cpl", AppWinStyle.NormalFocus)
	End Sub
	
	Private Sub cmdQuit_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdQuit.Click
		
        Me.Close()
		
	End Sub
	
	''' <summary>
	''' Opens the Windows system properties applet through rundll32.
	''' </summary>
	Private Sub cmdSysInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles cmdSysInfo.Click
		Shell("rundll32.exe shell32.dll,Control_RunDLL sysdm.cpl", AppWinStyle.NormalFocus)
	End Sub
	
    ''' 1ère methode executé à l'ouverture de la form
	Private Sub frmInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		' Runs first when the form opens. Init must succeed before any caption can be read,
		' because captions come from the message database it opens.
		Dim Res01 As Boolean
		
		Res01 = Init()
		' On failure a fixed French message is shown and End terminates the whole process, since
		' nothing on the form can be captioned.
		If Not Res01 Then
			MsgBox("Erreur lors de l'initialisation de GUIInfo")
            End
		End If

        ' DTAVer is set before LoadMessages because the DTA button caption includes it.
        DTAVer = getNextDTAVersion()
		
		
		Me.Icon = GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.GUIInfo)
        ' Captions and the language list come before the checkboxes are set, and bComponentsLoaded
        ' is still False, so these assignments fire no setting changes.
        LoadMessages()
		LoadCombolanguage()
        chkNewCashDesk.Checked = GBasic.GGBasic.IsNewCashDesk
        chkAutomaticUpdate.Checked = FlexibleAutomaticUpdate
        cmdDTAVer.Visible = Not String.IsNullOrEmpty(DTAVer)
        ' And binds tighter than Or: the button shows for Windows 6.1 or any major version below
        ' 6, and cmdCreateQuickLaunchShorcut_Click then picks the matching behaviour.
        cmdCreateQuickLaunchShorcut.Visible = Environment.OSVersion.Version.Major = 6 And Environment.OSVersion.Version.Minor = 1 Or Environment.OSVersion.Version.Major < 6
        ' Service repair is offered only in repair mode, and only when the data layer is
        ' available, since the click calls GD.RepairServices.
        cmdRepairServices.Visible = GGlobal.IsModeRepair And GD IsNot Nothing

        ' From here on the change handlers act on user input.
        bComponentsLoaded = True
        ' Users who are not administrators lose the language tab, so they cannot change the
        ' language here.
        If SelraLia.Tool.IsUserAdministrator() = False Then
            SSTab1.TabPages.Remove(_TabLanguage)
        End If

        ' The direct call loads the Software tab even when setting SelectedIndex raised no change
        ' event because the index was already CTABSoftware.
        SSTab1.SelectedIndex = CTABSoftware
		SSTab1_SelectedIndexChanged(SSTab1, New System.EventArgs())
		
		
		
	End Sub
	
	''' <summary>
	''' Writes a new random lock key value to the registry and shows the key as re-read through
	''' LockKey. Rnd() is in [0, 1), so the stored value runs from 1 to about 100000001.
	''' </summary>
	Private Sub Label1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Label1.DoubleClick
		Dim LockKey As Integer
		Dim LockKeyStr As String
		Dim theRegistry As RegistryKey
        Dim theValue As GBasic.GBString

		' Seeding with the timer gives a different sequence on each double click.
		Randomize(DateAndTime.Timer)
		LockKey = CInt(100000000 * Rnd() + 1)
		
		LockKeyStr = LockKey
		' The key is opened writable under HKEY_USERS\.Default; if it is missing nothing is
		' written and the user is told to reinstall.
		theRegistry = Registry.Users.OpenSubKey(".Default\Software\IXNOREL", True)
		If theRegistry Is Nothing Then
			MsgBox("Key not found in registry. Please reinstall G7")
			Exit Sub
		End If
		
		theRegistry.SetValue("LockKey", LockKeyStr)
		
		theValue = New GBasic.GBString
		
		' The label changes only if LockKey succeeds with the new value; otherwise the old key
		' stays on screen.
		If GBasicGBGlobal_definst.GB.LockKey(theValue) Then
			lblKey.Text = theValue.Value
		End If
	End Sub
	
	''' <summary>
	''' Deletes the stored lock key value and, if the delete succeeds, shows the key LockKey returns
	''' afterwards.
	''' </summary>
	Private Sub Label2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Label2.DoubleClick
		Dim theRes As Boolean
		Dim theRegistry As GRegistry
        Dim theValue As GBasic.GBString

		
		theRegistry = New GRegistry
		theValue = New GBasic.GBString
		
		' Points at the same registry location that Label1_DoubleClick writes to.
		theRegistry.Init(GBasic.GDeclaration.HKEY_REGISTRY.HKEY_USERS, ".Default\Software\IXNOREL\")
		
		
		theRes = theRegistry.Delete("LockKey")
		
		If theRes Then
			theRes = GBasicGBGlobal_definst.GB.LockKey(theValue)
			If theRes Then
				lblKey.Text = theValue.Value
			End If
		End If
		
		
	End Sub
	
    ''' Quand on clique sur une langue pour le changer
	Private Sub lstLanguage_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles lstLanguage.SelectedIndexChanged
        ' Applies a new language. Shortcuts are removed, the language is saved, cached localized
        ' texts are cleared, captions and system labels are reloaded, and the shortcuts are
        ' created again.
        If bComponentsLoaded = False Then Exit Sub

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Shortcuts are deleted before the language changes and recreated after it, so the new set
        ' is built under the new language.
        GShortcut.DeleteAllShortcuts()
        GBasicGBGlobal_definst.GB.Language = lstLanguage.Text
        GBasicGBGlobal_definst.GB.SaveLanguageInConfig()

        ' Clearing the cache forces localized texts to be read again in the new language; without
        ' it old strings would persist.
        Torvozo.Internationalization.LocalizedText.MyInstance.ResetCache()

        LoadMessages()
        If GD IsNot Nothing Then
            GD.UpdateSystemLabelsWhenLanguageHasChanged()
        End If

        ' If an earlier step throws, this line and the cursor reset don't run.
        GShortcut.CreateAllShortcuts()

        Cursor = System.Windows.Forms.Cursors.Default
	End Sub

    ''' <summary>
    ''' Switches the cash desk type to the checkbox state and rebuilds all shortcuts around the
    ''' change, like the language handler.
    ''' </summary>
    Private Sub chkNewCashDesk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNewCashDesk.CheckedChanged
        If bComponentsLoaded = False Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        GShortcut.DeleteAllShortcuts()
        GG7.SetCashDeskType(chkNewCashDesk.Checked)
        GShortcut.CreateAllShortcuts()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads the installation SetupType from the registry. A missing key or any value other than
    ''' exactly "Sale" counts as central.
    ''' </summary>
    Private Function IsCentral() As Boolean
        Dim theRegistry As RegistryKey = Registry.Users.OpenSubKey(".Default\Software\IXNOREL\Installation")
        If theRegistry Is Nothing Then
            Return True
        End If
        Dim setupType As String = CStr(theRegistry.GetValue("SetupType", ""))
        ' String.Compare here is case sensitive, so "sale" would be treated as central.
        Return Not (String.Compare(setupType, "Sale") = 0)
    End Function

    Private Sub LVFiles_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ListViewEvents_ColumnClickEvent) Handles LVFiles.ColumnClick
		' ColumnHeader.Index is 1-based while SortKey is 0-based, so clicking the second column
		' sorts on key 1.
		LVFiles.SortKey = eventArgs.columnHeader.Index - 1
        ' Each click flips the order, whichever column was clicked, so switching columns keeps the
        ' flipped direction.
        LVFiles.SortOrder = IIf(LVFiles.SortOrder = MSComctlLib.ListSortOrderConstants.lvwAscending, MSComctlLib.ListSortOrderConstants.lvwDescending, MSComctlLib.ListSortOrderConstants.lvwAscending)
	End Sub
	
    ''' Appelé quand on clique sur un onglet pour le changer
	Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles SSTab1.SelectedIndexChanged
        ' Tab changes before loading finishes are ignored; frmInfo_Load triggers the first load
        ' itself.
        If bComponentsLoaded = False Then Exit Sub

        ' The Key, Software and Files tabs are rebuilt every time they are selected. Windows, ODBC
        ' and Diagnostics hold only static controls, so they load nothing.
        Select Case SSTab1.SelectedIndex
            Case CTABKey
                LoadCashDeskKey()


            Case CTABSoftware
                LoadSoftwareInfo()
            Case CTABWindows, CTABODBC
                ''nothing
                Exit Select
            Case CTABFiles
                LoadFilesInfo()
            Case CTABDiagnostics

        End Select
	End Sub
	
	''' <summary>
	''' Runs on every timer interval: it refreshes the clock in the title and, while the Key tab is
	''' shown, polls the dongle.
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Timer1.Tick
		Dim NewTitle As String
		Dim Res01 As Boolean
		Dim DongleType As Boolean
		Dim intDongleCompanyID As Short
		Dim edtDongleID As Double
		
		' The caption is assigned only when the text differs, so ticks within the same second
		' don't repaint it.
		NewTitle = Title & " - " & Today & " - " & TimeOfDay
		If NewTitle <> MyBase.Text Then
			MyBase.Text = NewTitle
		End If
		
		' Index 0 is the Key tab (CTABKey); the dongle is only queried while that tab is visible.
		If Me.SSTab1.SelectedIndex = 0 Then
            ' No dongle id means no dongle is reported, and the frame is hidden.
            Res01 = GBasicGBGlobal_definst.GB.Dongle.GetDongleId(edtDongleID)
			If Res01 Then
				fraDongle.Visible = True
				txtDongleID.Text = edtDongleID
                ' DongleType True selects the first option and False the second, which are
                ' captioned as with and without sale in LoadMessages.
                Res01 = GBasicGBGlobal_definst.GB.Dongle.ReadDongle(intDongleCompanyID, DongleType)
				If Res01 Then
					txtCompanyID.Text = intDongleCompanyID
					If DongleType Then
						optDongleType(0).Checked = True
					Else
						optDongleType(1).Checked = True
					End If
				Else
					' When the dongle id reads but its data does not, the company shows "???" and
					' both options are cleared.
					txtCompanyID.Text = "???"
					optDongleType(0).Checked = False
					optDongleType(1).Checked = False
				End If
			Else
				fraDongle.Visible = False
			End If
		End If
	End Sub
	
	''' <summary>
	''' Loads LVFiles for the selected tree node, reloading only when the node index differs from
	''' LastLevelFiles, and resets sorting to the first column ascending.
	''' </summary>
	Private Sub TVFiles_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles TVFiles.ClickEvent
		Dim LeftOfFileKey As String
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
	
		
		If Me.TVFiles.Nodes.Count > 0 Then
			' Re-clicking the same node does nothing, which keeps the chkAll export loop and the
			' KeyUp handler from refreshing a list that is already current.
			If LastLevelFiles <> Me.TVFiles.SelectedItem.Index - 1 Then
				LVFiles.Sorted = True
				LVFiles.SortKey = 0
                LVFiles.SortOrder = MSComctlLib.ListSortOrderConstants.lvwAscending
				LastLevelFiles = Me.TVFiles.SelectedItem.Index - 1
				
				LVFiles.ListItems.Clear()
				
				' The first letter of the key picks the group and the whole key picks the folder,
				' for example TI lists *.ini in GPath\Ini and MN lists *.INI in
				' G7Path\ModelLocalINI.
				LeftOfFileKey = Strings.Left(Me.TVFiles.SelectedItem.Key, 1)
				
				If LeftOfFileKey = "S" Then '' G7
                    DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "Message"), "*.MDB")
                Else
                    If LeftOfFileKey = "T" Then
                        Select Case Me.TVFiles.SelectedItem.Key
                            Case "TA"
                                DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "Admin"), "*.*")

                            Case "TB"
                                DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalDB"), "*.*")

                            Case "TN"
                                DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GLocalPath, "LocalINI"), "*.INI")

                            Case "TD"
                                DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GPath, "DB"), "*.*")

                            Case "TI"
                                DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GPath, "Ini"), "*.ini")

                            Case "TW"
                                DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "WorkDB"), "*.*")

                        End Select
                    Else
                        If LeftOfFileKey = "M" Then
                            Select Case Me.TVFiles.SelectedItem.Key
                                Case "MA"
                                    DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "ModelAdmin"), "*.*")

                                Case "MB"
                                    DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "ModelLocalDB"), "*.*")

                                Case "MN"
                                    DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "ModelLocalINI"), "*.INI")

                                Case "MD"
                                    DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "ModelDB"), "*.*")

                                Case "MI"
                                    DisplayFilesInfo(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.G7Path, "ModelINI"), "*.INI")

                            End Select
                        End If
                    End If
                End If
            End If
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	''' <summary>
	''' Every key release reloads the list, so arrow-key navigation in the tree updates LVFiles like
	''' a click.
	''' </summary>
	Private Sub TVFiles_KeyUpEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_KeyUpEvent) Handles TVFiles.KeyUpEvent
		TVFiles_ClickEvent(TVFiles, New System.EventArgs())
	End Sub

    ' Load THe Files Info in the LvFiles tab
    ''' <summary>
    ''' loads the ListView (LVFiles) with the information about BasicFile
    ''' </summary>
    ''' <param name="BasicFile">a file object</param>
    ''' <param name="NecessaryVersion">optional</param>
	Private Function DisplayFileInfo(ByRef BasicFile As GBasicFile, Optional ByRef NecessaryVersion As String = "") As Object
		' Adds one LVFiles row for the file, with columns name, version, state, attributes, size
		' and date. When a NecessaryVersion is given and differs from the file's version, the name
		' is shown in upper case and the expected version goes in the state column.
		Dim FileAttributeStr As String
		Dim FileDateTime As GBasic.GBDate
		Dim LVItem As MSComctlLib.ListItem

        Dim CurrentVersion As String
        Dim NecessaryVersion2 As String


        FileDateTime = New GBasic.GBDate

        LVItem = LVFiles.ListItems.Add(, , BasicFile.GetName())

        ' No row was added, so the file is skipped.
        If LVItem Is Nothing Then
            Exit Function
        End If


		' The VB6 format character "<" forces lower case, so names display uniformly; ">" below
		' switches a mismatched name to upper case.
		LVItem.Text = VB6.Format(LVItem.Text, "<")
		
		
		
		' A file that cannot be accessed gets a not-found message in its version column instead of
		' attributes, size and date.
		If BasicFile.IsAccessible(False) Then
            CurrentVersion = BasicFile.GetVersionNumber()
            LVItem.SubItems(1) = Trim(CurrentVersion)
            NecessaryVersion2 = ""
            ' DisplayFilesInfo passes no version, so for listed folders the state column is always
            ' empty for files that are found.
            If NecessaryVersion <> "" Then
                If CurrentVersion <> NecessaryVersion Then
                    NecessaryVersion2 = NecessaryVersion
                    LVItem.Text = VB6.Format(LVItem.Text, ">")
                End If
            End If
            LVItem.SubItems(2) = Trim(NecessaryVersion2)
            FileAttributeStr = ""

            ' Attribute letters are appended in the fixed order R, H, A, S; a read-only archived
            ' file shows "RA".
            If BasicFile.IsReadOnly() Then
                FileAttributeStr = FileAttributeStr & "R"
            End If
            If BasicFile.IsHidden() Then
                FileAttributeStr = FileAttributeStr & "H"
            End If

            If BasicFile.IsArchive() Then
                FileAttributeStr = FileAttributeStr & "A"
            End If

            If BasicFile.IsSystem() Then
                FileAttributeStr = FileAttributeStr & "S"
            End If

            LVItem.SubItems(3) = FileAttributeStr

            ' The size is grouped by spaces and trimmed, so 1234567 bytes displays as "1 234 567".
            LVItem.SubItems(4) = Trim(VB6.Format(BasicFile.GetSize(), "### ### ### ### ##0"))

            FileDateTime = BasicFile.GetFileDateTime()

			LVItem.SubItems(5) = FileDateTime.DateTimeFormatString()

        Else
            ' An inaccessible file shows the not-found text for its version, and its state shows
            ' the expected version when one was given, else the same text.
            LVItem.SubItems(1) = GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMerrNotFound)
            LVItem.SubItems(2) = IIf(NecessaryVersion <> "", NecessaryVersion, GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMerrNotFound))

        End If
    End Function
	
    ''' <summary>
    ''' load the Listview with the information of all files (ex: filetype *.mdb) address in Path
    ''' </summary>
    ''' <param name="path">name of a directory</param>
    ''' <param name="Search">"the type of file"</param>
    Private Function DisplayFilesInfo(ByRef path As String, ByRef Search As String) As Object
        ' Adds a row for each file in path matching the Search pattern. FindFirstFile and
        ' FindNextFile return Nothing when no file is left, which ends the loop, so an empty
        ' folder adds no rows.
        Dim NewFile As GBasicFile

        Dim FileSearch As GDirectory
		FileSearch = New GDirectory
		
		FileSearch.Root = path
		
        NewFile = FileSearch.FindFirstFile(Search)
        While Not NewFile Is Nothing

            Me.DisplayFileInfo(NewFile)
            NewFile = FileSearch.FindNextFile()
        End While


    End Function

    ''' <summary>
    ''' Prints the software list as plain text in a fixed-width font, so the 60 character padding in
    ''' GetAllDisplayString lines up.
    ''' </summary>
    Private Sub cmdPrint_Click_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        GGUI.PrintText(GetAllDisplayString(), New System.Drawing.Font("Courier New", 10), "", True)

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves the same text as printing to a .txt file; IO.File.WriteAllText replaces any existing
    ''' file.
    ''' </summary>
    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click
        Dim sfd As SaveFileDialog

        sfd = New SaveFileDialog()

        With sfd
            .Filter = "(*.txt)|*.txt"
            .FilterIndex = 1
            .CheckPathExists = True

            If .ShowDialog() = DialogResult.OK Then
                IO.File.WriteAllText(.FileName, GetAllDisplayString())
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the text used by Print and Save As from lstViewSoftware. It holds the title
    ''' underlined with "=" of equal length, a blank line, then one line per row. Load the Software
    ''' tab first, or the list may be empty.
    ''' </summary>
    Private Function GetAllDisplayString() As String
        Dim sb As StringBuilder
        Dim theTitle As String
        Dim item As ListViewItem
        Dim value As String

        sb = New StringBuilder()

        theTitle = GGPLApplication_definst.GetProductName() & " - " & GGlobal.MMessage.FindMessage(MyDomain, EMessage.EMCaption) & " " & SelraLia.GG7.GetAppInstallVersion()
        sb.Append(theTitle + vbCrLf + New String("="c, theTitle.Length) + vbCrLf + vbCrLf)

        For Each item In Me.lstViewSoftware.Items
            ' Labels are padded to 60 characters so values start in the same column; a longer
            ' label pushes its value right.
            sb.Append(item.Text.PadRight(60))
            ' Only rows with a value subitem get " : value"; separator rows and empty values print
            ' as the padded label alone.
            If Not (item.SubItems Is Nothing) AndAlso item.SubItems.Count = 2 Then
                value = item.SubItems(1).Text

                If Not (value = "") Then
                    sb.Append(" : " + value)
                End If
            End If
            sb.AppendLine()
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' On Windows 6.1 and later it opens Explorer with the trace compilation program selected,
    ''' after a message about pinning it to the taskbar. On older versions it writes a Quick Launch
    ''' shortcut named after the translated description.
    ''' </summary>
    Private Sub cmdCreateQuickLaunchShorcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateQuickLaunchShorcut.Click
        Dim traceCompilationExePath As String = IO.Path.Combine(GBasic.GGBasic.GetExePath(), "GuiTraceCompilation.exe")

        ' This test is the complement of the visibility rule in frmInfo_Load: 6.1 takes the
        ' Explorer branch and versions below 6 take the shortcut branch.
        If Environment.OSVersion.Version.Major = 6 And Environment.OSVersion.Version.Minor >= 1 Or Environment.OSVersion.Version.Major > 6 Then
            Try
                MsgBox(GGlobal.MMessage.FindMessage(MyDomain, EMessage.msgPinTaskBar))
                ' The path is wrapped in quotes so paths with spaces reach /select whole.
                Process.Start("explorer.exe", "/select,""" + traceCompilationExePath + """")
            Catch ex As Exception
                MessageBox.Show(ex.ToString())
            End Try
        Else
            Dim shortcutDescription = GGlobal.MMessage.FindMessage(MyDomain, EMessage.TraceCompilationShorcutDescription)
            ' The Quick Launch folder lies under the user's roaming application data and is
            ' created when it is missing.
            Dim shortcutDirectory = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), "Microsoft\Internet Explorer\Quick Launch")
            Dim shortcutFullPath = IO.Path.Combine(shortcutDirectory, shortcutDescription) + ".lnk"

            Try
                If IO.Directory.Exists(shortcutDirectory) = False Then IO.Directory.CreateDirectory(shortcutDirectory)

                ' ShellLink is disposed by Using after the .lnk file is saved.
                Using shellLink As New vbAccelerator.Components.Shell.ShellLink
                    With shellLink
                        .Target = traceCompilationExePath
                        .Save(shortcutFullPath)
                    End With
                End Using

            Catch ex As Exception
                MessageBox.Show(ex.ToString())
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Windows run key.
    ''' </summary>
    Private ReadOnly Property GetWindowsRunKey(ByVal writable As Boolean) As Microsoft.Win32.RegistryKey
        Get
            ' Opens the machine-wide Run key under HKEY_LOCAL_MACHINE; writable access normally
            ' needs administrator rights.
            Return Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", writable)
        End Get
    End Property

    ''' <summary>
    ''' Name of the Run value that registers the update checker at logon.
    ''' </summary>
    Private Const RegValueFlexibleUpdate As String = "FlexibleUpdate"

    ''' <summary>
    ''' Automatic update is on exactly when the Run key holds the FlexibleUpdate value. Setting it
    ''' True writes the checker's quoted path followed by " batch", and setting it False removes the
    ''' value.
    ''' </summary>
    Private Property FlexibleAutomaticUpdate() As Boolean
        Get
            Using runKey As Microsoft.Win32.RegistryKey = GetWindowsRunKey(False)
                ' Only the presence of the value is tested, not its content.
                Return runKey.GetValue(RegValueFlexibleUpdate) IsNot Nothing
            End Using
        End Get
        Set(ByVal value As Boolean)
            ' The command line is built as quoted exe path plus the batch argument, for example
            ' "C:\App\GUICheckUpdate.exe" batch.
            If value Then
                Dim appPath As String = IO.Path.Combine(GGBasic.GetExePath(), "GUICheckUpdate.exe")

                GetWindowsRunKey(True).SetValue(RegValueFlexibleUpdate, """" + appPath + """ batch")
            Else
                GetWindowsRunKey(True).DeleteValue(RegValueFlexibleUpdate)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Writes the Run key entry whenever the user toggles the checkbox; the assignment made during
    ''' loading is skipped by the bComponentsLoaded test.
    ''' </summary>
    Private Sub chkAutomaticUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticUpdate.CheckedChanged
        If bComponentsLoaded = False Then Exit Sub
        FlexibleAutomaticUpdate = chkAutomaticUpdate.Checked
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, runs the data layer's service repair and reports the basic layer's
    ''' current error, or a success message.
    ''' </summary>
    Private Sub cmdRepairServices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRepairServices.Click
        Dim result As Boolean

        If Windows.Forms.MessageBox.Show("Confirm repair?", "Repair Services", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        Cursor = Windows.Forms.Cursors.WaitCursor

        ' GD is not Nothing here because the button is only visible when it is set.
        result = GD.RepairServices()

        Cursor = System.Windows.Forms.Cursors.Default

        ' On failure the error held by the basic layer is displayed, so it must describe this
        ' repair.
        If Not result Then
            GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True, "")
        Else
            MessageBox.Show("Repair done", "Repair Services")
        End If
    End Sub

    ''' <summary>
    ''' Version offered by the DTA upgrade button, or empty when none is pending, in which case the
    ''' button is hidden.
    ''' </summary>
    Private DTAVer As String = String.Empty ' New Version if upgrade is available (for instance version 8)

    ''' <summary>
    ''' Reads the current DTA version from Ini\Guidta.ini and returns NEXT_DTA_VERSION if it differs
    ''' or cannot be read, or an empty string if it is already that version. A stored "8" returns
    ''' "9", a stored "9" returns "".
    ''' </summary>
    Private Function getNextDTAVersion() As String
        Dim Res01 As Boolean
        Dim sDTAVersion As String = String.Empty ' New Version if upgrade is available (for instance version 8)
        Dim sDTAConfigFile As String
        Dim oGConfig As GBasic.GConfig

        ' The path is built by plain concatenation with a backslash, unlike the
        ' ConcatDirectoryFile calls used elsewhere.
        sDTAConfigFile = GBasicGBGlobal_definst.GB.GPath + "\Ini\Guidta.ini"
        oGConfig = New GBasic.GConfig
        oGConfig.Init(sDTAConfigFile)
        Res01 = oGConfig.ReadString("VersionDTA", "Version", "", sDTAVersion, False)

        ' A failed read counts as not upgraded, so the upgrade is offered.
        If Res01 Then
            If sDTAVersion = NEXT_DTA_VERSION Then
                sDTAVersion = String.Empty
            Else
                sDTAVersion = NEXT_DTA_VERSION
            End If
        Else
            sDTAVersion = NEXT_DTA_VERSION
        End If
        Return sDTAVersion
    End Function

    ''' <summary>
    ''' After confirmation, stores DTAVer as the DTA version in Guidta.ini, and getNextDTAVersion
    ''' will then return empty on later runs.
    ''' </summary>
    Private Sub cmdDTAVer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDTAVer.Click
        Dim Res01 As Boolean
        Dim sDTAConfigFile As String
        Dim oGConfig As GBasic.GConfig


        ' Any answer other than Yes leaves the ini file unchanged.
        If Windows.Forms.MessageBox.Show("Confimez le passage en DTA V" & DTAVer & " (irréversible)?", "Passage en DTA V" & DTAVer, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        Cursor = Windows.Forms.Cursors.WaitCursor

        sDTAConfigFile = GBasicGBGlobal_definst.GB.GPath + "\Ini\Guidta.ini"
        oGConfig = New GBasic.GConfig
        oGConfig.Init(sDTAConfigFile)
        ' Success is reported only when the write succeeds.
        Res01 = oGConfig.WriteString("VersionDTA", "Version", DTAVer)
        If Res01 Then
            Windows.Forms.MessageBox.Show("Passage en DTA V" & DTAVer & " terminé", "Passage en DTA V" & DTAVer)
        End If
        ' The button is hidden even when the write failed, so a retry needs the form to be
        ' reopened.
        cmdDTAVer.Visible = False
    End Sub


	
End Class
