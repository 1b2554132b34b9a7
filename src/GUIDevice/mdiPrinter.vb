' Edits one printer definition in an MDI child window: its label, one connection type with its
' settings, X and Y offsets, cut mode and, where the paper tab is kept, a paper for each paper
' source. The caller sets Create and either Printer (editing) or PrinterType (creating) before the
' form loads. The Load handler builds the radio-button array, fills the lists and calls InitForm,
' which parses Printer.Param back into the controls. Control change handlers set Modify, and many
' call UpdateContext, which shows the matching frame and enables OK and Configure and Test only
' while the fields are valid. GetData encodes the controls into a new GPrinter with a
' comma-separated Param; OK adds or updates it, and the Closing handler then saves through GDev or
' asks before discarding changes.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class mdiPrinter
	Inherits System.Windows.Forms.Form

#Region "Variables Declaration"
	''' <summary>
	''' Domain passed with every ELabel value to FindMessage to fetch this form's captions and
	''' messages.
	''' </summary>
	Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDPrinter
	''' <summary>
	''' Column indices shared by the X table and TDBGrid1: the paper-source code, its display text,
	''' and the paper code chosen for that source.
	''' </summary>
	Private Const CPAPERSOURCECODE As Short = 0
	Private Const CPAPERSOURCE As Short = 1
	Private Const CPAPER As Short = 2
	''' <summary>
	''' Members are message numbers passed to FindMessage, so their numeric values matter; inserting
	''' a member shifts every later one up to EPrinterTypeUnknown.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		EcmdConfigureAndTest = 1
		ELblLongWord
		ELblStopBit
		ELFraId
		ELlblNumero
		ELlblLocal
		ELlblType
		ELCommunication
		ELReglage
		EfraConnect
		ELblSpeed
		ELlblParity
		ECMBParityN
		ECMBParityE
		ECMBParityO
		ELlblDecalX
		ELlblDecalY
		ELlblCut
		ELUndefine
        EErrorInitializingPrinter
        ElblParallelPort
		ElblSerialPort
		EOptWithoutCut
		EOptGroupCut
		EOptAllCut
		EOptserial
		EOptParallel
		ELPaper
		ETDBGPaperSource
		ETDBGPaper
		''' <summary>
		''' Pinned at 34, so it and the members after it, numbered from 35 on, keep fixed message
		''' numbers whatever is inserted above.
		''' </summary>
		EPrinterTypeUnknown = 34
		EOptWinPrinter
		EOptDisc
		EOptKeyboard
		EOptUSB
        chkAutoSelectUSBDevice
        fraUSBManualSelection
		EOptURL
	End Enum

	''' <summary>
	''' True when the form creates a printer: the caller must then set PrinterType, and Printer
	''' stays Nothing until OK adds it. When false, Printer must be set and its PrinterType is used.
	''' </summary>
	Public Create As Boolean

	Public Printer As GDevice.GPrinter
	Public PrinterType As GDevice.GPrinterType

	''' <summary>
	''' Key under which the constructor registers this window in the main window's MDI collection;
	''' Closed removes it with the same key.
	''' </summary>
	Private MDIKey As String
	''' <summary>
	''' Set by the control change handlers; together with Create it decides whether OK writes data
	''' and whether Closing saves or asks.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Starts true, so closing the window any way other than OK counts as a cancel; only OK clears
	''' it.
	''' </summary>
	Private UserChooseCancel As Boolean
	''' <summary>
	''' Backing table for the paper grid, one row per paper source of the printer type; GetData
	''' reads papers from it, not from the grid, so AfterColUpdate must copy edits back.
	''' </summary>
	Private X As GUI.GXArray
	''' <summary>
	''' Stays false until Load has built toptConnect; the change handlers that test it do nothing
	''' before then. It is set before InitForm, so those handlers do run while InitForm fills the
	''' controls.
	''' </summary>
	Private bComponentsLoaded As Boolean

	''' <summary>
	''' Indices into toptConnect; they match the order _optConnect_0 to _optConnect_6 in the Load
	''' handler, and optConnect_CheckedChanged relies on that when it maps the sender back to a
	''' constant.
	''' </summary>
	Private Const OPT_Serial As Short = 0
	Private Const OPT_Parallel As Short = 1
	Private Const OPT_USB As Short = 2
	Private Const OPT_WinPrinter As Short = 3
	Private Const OPT_Disc As Short = 4
	Private Const OPT_Keyboard As Short = 5
	Private Const OPT_URL As Short = 6

	''' <summary>
	''' Tab indices of SSTab1 before any tab is removed; Load removes TAB_PAPER by index.
	''' </summary>
	Private Const TAB_COMMUNICATION As Short = 0
	Private Const TAB_SETTINGS As Short = 1
	Private Const TAB_PAPER As Short = 2

	''' <summary>
	''' Connection radio buttons indexed by the OPT_ constants; Nothing until Load runs, so nothing
	''' that indexes it may run earlier.
	''' </summary>
	Private toptConnect() As System.Windows.Forms.RadioButton
	''' <summary>
	''' Reference written between braces into a URL Param; 0 means none yet, and the URL radio
	''' handler then asks InternalRef for one.
	''' </summary>
	Private PrinterRef As Double
#End Region
	Public Sub New()
		MyBase.New()
		' Takes the main window's running key as this form's key and increments the counter so the
		' next MDI child gets a different key.
		MDIKey = Trim(GGlobal.MDIMainWindow.MDIKey.ToString)
		GGlobal.MDIMainWindow.MDIs.Add(Me, MDIKey, Nothing, Nothing)
		GGlobal.MDIMainWindow.MDIKey = GGlobal.MDIMainWindow.MDIKey + 1
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

#Region "Form Procedures"
	''' <summary>
	''' Builds a new, unsaved GPrinter from the controls and never changes Printer, so Configure and
	''' Test can use it on unsaved edits and OK can pass it to AddNew or Update. For example serial
	''' COM1 at 9600, no parity, 8 bits, 1 stop bit gives Param "COM1,9600,N,8,1", which InitForm
	''' parses back.
	''' </summary>
	Private Function GetData() As GDevice.GPrinter
		Dim NewPrinter As GDevice.GPrinter
		Dim DevPaper As GDevice.GDevPaper
		Dim lIndex As Integer

		NewPrinter = New GDevice.GPrinter

		'Update the grid
		TDBGrid1.Update()

		'Load Local Path
		NewPrinter.Connection = GBasicGBGlobal_definst.GB.GLocalPath

		'Load Local Host
		NewPrinter.IsLocal = True

		NewPrinter.PrinterType = Me.PrinterType

		'Load Label
		NewPrinter.PrinterName = mskName.Text

		'Load Connection Type
		If toptConnect(OPT_Serial).Checked Then
			NewPrinter.Param = Mid(CmbPortS.Text, 1, Len(CmbPortS.Text)) & ","
			NewPrinter.Param = NewPrinter.Param & CmbSpeed.Text & ","
			' The parity list holds localized labels, so they are compared with the same messages;
			' any text other than the N or E label, including an empty one, is written as "O".
			Select Case CmbParity.Text
				Case GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
					NewPrinter.Param = NewPrinter.Param & "N" & ","
				Case GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
					NewPrinter.Param = NewPrinter.Param & "E" & ","
				Case Else
					NewPrinter.Param = NewPrinter.Param & "O" & ","
			End Select
			NewPrinter.Param = NewPrinter.Param & CmbWordLenght.Text & ","
			NewPrinter.Param = NewPrinter.Param & CmbStopbit.Text
		ElseIf toptConnect(OPT_Parallel).Checked Then
			' InitForm reads the port back as the text before the first comma.
			NewPrinter.Param = CmbPortP.Text & ","
		ElseIf toptConnect(OPT_WinPrinter).Checked Then
			' The leading underscore is how InitForm recognises a Windows printer; the trailing
			' comma is stripped again there.
			NewPrinter.Param = "_" & cmbWinPrinter.Text & ","
		ElseIf toptConnect(OPT_Disc).Checked Then
			NewPrinter.Param = "DISC" & "," & txtDiscPath.Text
		ElseIf toptConnect(OPT_Keyboard).Checked Then
			' Stores the localized keyboard caption after "KB,", with any '&' removed from the
			' stored text.
			NewPrinter.Param = "KB" & "," & GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptKeyboard)
			NewPrinter.Param = NewPrinter.Param.Replace("&", "")
		ElseIf toptConnect(OPT_USB).Checked Then
			' An empty device after "USB," means automatic device selection; InitForm checks
			' chkAutoSelectUSBDevice when it reads that back.
			NewPrinter.Param = "USB" & ","
			If Not chkAutoSelectUSBDevice.Checked Then
                NewPrinter.Param = NewPrinter.Param & CStr(cboUSBDevices.SelectedItem)
			End If
		ElseIf toptConnect(OPT_URL).Checked Then
			NewPrinter.Param = "URL" & "," & GGlobal.UI.CompanyCode.Value & "," & "{" & PrinterRef.ToString() & "}" & "," & txtURL.Text
		End If

		'Load shift X
		NewPrinter.dx = CShort(GNumDecalX.Text)
		NewPrinter.dy = CShort(GNumDecalY.Text)

		'Load Cut Type
		If optWithoutCut.Checked Then
			' Cut codes: -1 without cut, 0 group cut, 1 all cut; InitForm maps any value other
			' than -1 and 0 back to all cut.
			NewPrinter.cut = -1
		ElseIf optGroupCut.Checked Then
			NewPrinter.cut = 0
		Else
			NewPrinter.cut = 1
		End If

		' Only rows whose paper column (index 2) is non-blank become papers, so choosing the empty
		' value item removes a source's paper. Each is keyed by company code followed by the
		' source value from column 0, the same key Load_Papers looks up.
		For lIndex = 0 To X.NumberOfRows - 1
			If Trim(CStr(X.Value(lIndex, 2))) <> "" Then
				DevPaper = New GDevice.GDevPaper
				DevPaper.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
				DevPaper.PaperCode.Value = CStr(X.Value(lIndex, 2))
				DevPaper.PaperSourceCode = CType(X.Value(lIndex, 0), GDevice.GDeclaration.EPaperSource)
				NewPrinter.Papers.Add(DevPaper, DevPaper.CompanyCode.Value & Trim(CStr(DevPaper.PaperSourceCode)), Nothing, Nothing)
			End If
		Next
		GetData = NewPrinter
	End Function

	''' <summary>
	''' Refills the USB device list for USB printer types only; other types and a Nothing
	''' PrinterType leave the list untouched. A failed device search shows its message and leaves
	''' the list empty; otherwise the first device is selected, and validity is recomputed from the
	''' checked radio.
	''' </summary>
	Public Sub LoadComboUSBDevices()
		Dim oDevInfo As SelraLia.USBDevInfo
		Dim aUSBDevInfo() As SelraLia.USBDevInfo = Nothing

		If Not Me.PrinterType Is Nothing Then
			If Me.PrinterType.ConnectType <> GDevice.GDeclaration.EConnectType.ECUSB Then
				Exit Sub
			End If
			Me.cboUSBDevices.Items.Clear()
			Try
				aUSBDevInfo = SelraLia.USBDevInfo.FindUSBDevices(Me.PrinterType.DriverGuid, Me.PrinterType.VendorId, Me.PrinterType.ProductId)
			Catch ex As Exception
				MsgBox(ex.Message)
			End Try
			If Not aUSBDevInfo Is Nothing Then
				For Each oDevInfo In aUSBDevInfo
					cboUSBDevices.Items.Add(oDevInfo.DeviceId)
				Next
			End If

			If cboUSBDevices.Items.Count > 0 Then
				cboUSBDevices.SelectedIndex = 0
			End If
			UpdateContext(-1)
		End If
	End Sub

	''' <summary>
	''' Gives the grid's paper column one value item per company paper, storing the code and showing
	''' the label because Translate is on. The final empty item lets a source be cleared, and
	''' GetData skips blank rows.
	''' </summary>
	Public Sub InitComboPaper()
		Dim bSucces As Boolean
		Dim ValItem As C1.Win.C1TrueDBGrid.ValueItem
		Dim Data As GData.GPaper

		Data = New GData.GPaper
		bSucces = GDataGDGlobal_definst.GD.FindFirstPaper(GGlobal.UI.CompanyCode, True, Data)
		Do While bSucces
			ValItem = New C1.Win.C1TrueDBGrid.ValueItem
			ValItem.Value = Data.Code.Value
			ValItem.DisplayValue = Data.Label.Value
			TDBGrid1.Columns(CPAPER).ValueItems.Values.Add(ValItem)
			bSucces = GDataGDGlobal_definst.GD.FindNextPaper(Data)
		Loop
		ValItem = New C1.Win.C1TrueDBGrid.ValueItem("", "")
		TDBGrid1.Columns(CPAPER).ValueItems.Values.Add(ValItem)
		TDBGrid1.Columns(CPAPER).ValueItems.Translate = True
	End Sub

	''' <summary>
	''' Parity entries are the localized labels that GetData and InitForm compare against when
	''' converting to and from N, E and O.
	''' </summary>
	Private Sub Load_Combos()
		'Load parity items
		CmbParity.Items.Add(GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN))
		CmbParity.Items.Add(GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE))
		CmbParity.Items.Add(GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO))

		'Load Speed
		CmbSpeed.Items.Add("1200")
		CmbSpeed.Items.Add("2400")
		CmbSpeed.Items.Add("4800")
		CmbSpeed.Items.Add("9600")
		CmbSpeed.Items.Add("19200")
		CmbSpeed.Items.Add("38400")
		CmbSpeed.Items.Add("115200")

		'Load word length
		CmbWordLenght.Items.Add("7")
		CmbWordLenght.Items.Add("8")

		'Load Stop bit
		CmbStopbit.Items.Add("1")
		CmbStopbit.Items.Add("2")
	End Sub

	''' <summary>
	''' Lists the Windows printers installed on this machine by name; the chosen name is stored
	''' after the underscore in Param.
	''' </summary>
	Private Sub LoadComboWinPrinter()
		Dim s As String
		For Each s In Drawing.Printing.PrinterSettings.InstalledPrinters
			cmbWinPrinter.Items.Add(s)
		Next
	End Sub

	''' <summary>
	''' Creates a fresh X with three object columns and one row per PrinterSources entry, paper left
	''' blank, and binds it to the grid, replacing earlier contents.
	''' </summary>
	Private Sub Load_PaperSource(ByVal PrinterType As GDevice.GPrinterType)
		Dim lIndex As Integer
		Dim DevPaper As GDevice.GDevPaper
		Dim PSource As GDevice.PrinterSource
		X = New GUI.GXArray
		X.AddColumn(GetType(Object), 3)
		X.NumberOfRows = PrinterType.PrinterSources.Length
		lIndex = 0
		For Each PSource In PrinterType.PrinterSources
			DevPaper = Nothing
			X.Value(lIndex, CPAPERSOURCECODE) = PSource.Value
			X.Value(lIndex, CPAPERSOURCE) = PSource.ToString
			X.Value(lIndex, CPAPER) = ""
			lIndex = lIndex + 1
		Next
		X.BindToGrid(TDBGrid1)
	End Sub

	''' <summary>
	''' Fills the paper column of X from the printer's stored papers, so it must run after
	''' Load_PaperSource has built X. Sources without a stored paper keep their blank cell.
	''' </summary>
	Private Sub Load_Papers(ByVal Printer As GDevice.GPrinter)

		Dim DevPaper As GDevice.GDevPaper
		Dim PaperSource As GDevice.GDeclaration.EPaperSource
		Dim lIndex As Integer

		For lIndex = 0 To X.NumberOfRows - 1
			DevPaper = Nothing
			PaperSource = CType(X.Value(lIndex, CPAPERSOURCECODE), GDevice.GDeclaration.EPaperSource)
			If GDeviceGDevGlobal_definst.GDev.FindPapers(GGlobal.UI.CompanyCode.Value & PaperSource, Printer.Papers, DevPaper) Then
				X.Value(lIndex, CPAPER) = DevPaper.PaperCode.Value
			End If
		Next lIndex

	End Sub

	''' <summary>
	''' Sets every caption from the printer message domain or the global translator; it indexes
	''' toptConnect, so Load builds that array first.
	''' </summary>
	Private Sub LoadMessage()

		Me.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETitle)
		CmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(5)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(4)
		cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		FraId.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELFraId)
		lblLocal.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblLocal)
		lblType.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblType)
		SSTab1.TabPages.Item(0).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELCommunication)
		SSTab1.TabPages.Item(1).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELReglage)
		SSTab1.TabPages.Item(2).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELPaper)
		fraConnect.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EfraConnect)
		lblSerialPort.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblSerialPort)
		lblSpeed.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELblSpeed)
		lblParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblParity)
		lblLongWord.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELblLongWord)
		lblStopBit.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELblStopBit)
		lblParallelPort.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblParallelPort)
		lblDecalX.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblDecalX)
		lblDecalY.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblDecalY)
		FrmCut.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblCut)
		lblName.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		optWithoutCut.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptWithoutCut)
		optGroupCut.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptGroupCut)
		optAllCut.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptAllCut)
		toptConnect(OPT_Serial).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptserial)
		toptConnect(OPT_Parallel).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptParallel)
		toptConnect(OPT_USB).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptUSB)
		toptConnect(OPT_WinPrinter).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptWinPrinter)
		toptConnect(OPT_Disc).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptDisc)
		toptConnect(OPT_Keyboard).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptKeyboard)
		toptConnect(OPT_URL).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptURL)
		TDBGrid1.Columns(CPAPERSOURCE).Caption = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETDBGPaperSource)
		TDBGrid1.Columns(CPAPER).Caption = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETDBGPaper)
		cmdConfigureAndTest.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EcmdConfigureAndTest)
        chkAutoSelectUSBDevice.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.chkAutoSelectUSBDevice)
        fraUSBManualSelection.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.fraUSBManualSelection)
		cmdRefreshUSBDeviceList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGURefresh)
	End Sub

	''' <summary>
	''' Shows the frame for one connection type and enables OK and Configure and Test only when the
	''' name, that type's own fields and both offsets are filled. Index -1 means read the type from
	''' the checked radio; with none checked no frame is shown. For read-only users nothing is
	''' shown, hidden or enabled here.
	''' </summary>
	Private Sub UpdateContext(Optional ByVal Index As Short = -1)
		Dim lConnectType As Short
		Dim bValid As Boolean
		Dim dir As GBasic.GDirectory

		If GGlobal.ReadOnlyUser Then
			Exit Sub
		End If

		dir = New GBasic.GDirectory


		lConnectType = (Index)
		If lConnectType = -1 Then
			If toptConnect(OPT_Serial).Checked Then
				lConnectType = OPT_Serial
			ElseIf toptConnect(OPT_Parallel).Checked Then
				lConnectType = OPT_Parallel
			ElseIf toptConnect(OPT_WinPrinter).Checked Then
				lConnectType = OPT_WinPrinter
			ElseIf toptConnect(OPT_USB).Checked Then
				lConnectType = OPT_USB
			ElseIf toptConnect(OPT_Disc).Checked Then
				lConnectType = OPT_Disc
			ElseIf toptConnect(OPT_Keyboard).Checked Then
				lConnectType = OPT_Keyboard
			ElseIf toptConnect(OPT_URL).Checked Then
				lConnectType = OPT_URL
			End If
		End If

		bValid = True
		' Each check is combined with And, so one failing field keeps the result false whatever
		' follows.
		bValid = bValid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskName.Text) <> "", lblName)

		' All connection frames are hidden first so only the selected type's frame stays visible;
		' keyboard has no frame of its own.
		fraConnectUSB.Visible = False
		fraConnectParallel.Visible = False
		fraConnectWinPrinter.Visible = False
		fraConnectSerial.Visible = False
		fraConnectDisc.Visible = False
		fraConnectURL.Visible = False

		Select Case lConnectType
			Case OPT_Serial
				fraConnectSerial.Visible = True
				bValid = bValid And CmbPortS.Text <> ""
				bValid = bValid And CmbSpeed.Text <> ""
				bValid = bValid And CmbParity.Text <> ""
				bValid = bValid And CmbWordLenght.Text <> ""
				bValid = bValid And CmbStopbit.Text <> ""

			Case OPT_Parallel
				fraConnectParallel.Visible = True
				bValid = bValid And GUIGUIGlobal_definst.GU.IsFieldValid(CmbPortP.Text <> "", lblParallelPort)

			Case OPT_USB
				fraConnectUSB.Visible = True
				' With automatic selection on, the manual list is disabled and no device needs to
				' be selected.
				fraUSBManualSelection.Enabled = Not chkAutoSelectUSBDevice.Checked
				If Not chkAutoSelectUSBDevice.Checked Then
                    bValid = bValid And cboUSBDevices.SelectedIndex >= 0
				End If

			Case OPT_WinPrinter
				fraConnectWinPrinter.Visible = True
				bValid = bValid And cmbWinPrinter.Text <> ""

			Case OPT_Disc
				fraConnectDisc.Visible = True
				If Not txtDiscPath.Visible Then txtDiscPath.Visible = True
				If Not cmdDiscPath.Visible Then cmdDiscPath.Visible = True
				' The disc connection needs a non-empty, accessible folder; a relative one is under
				' the local path, where the printer driver writes it.
				If txtDiscPath.Text <> "" Then
					dir.Root = IO.Path.Combine(GBasicGBGlobal_definst.GB.GLocalPath, txtDiscPath.Text)
					bValid = bValid And dir.IsAccessible(False)
				Else
					bValid = False
				End If
			Case OPT_Keyboard
			Case OPT_URL
				fraConnectURL.Visible = True
				' The URL text must be a well-formed absolute or relative URI string.
				bValid = bValid And Uri.IsWellFormedUriString(txtURL.Text, UriKind.RelativeOrAbsolute)
		End Select

		' Offsets apply to every connection type, so they are checked after the Select.
		bValid = bValid And GUIGUIGlobal_definst.GU.IsFieldValid(GNumDecalX.Text <> "", lblDecalX)
		bValid = bValid And GUIGUIGlobal_definst.GU.IsFieldValid(GNumDecalY.Text <> "", lblDecalY)

		CmdOk.Enabled = bValid
		cmdConfigureAndTest.Enabled = bValid

	End Sub

	''' <summary>
	''' Like the other list handlers below, ignores events before Load has built the form, then
	''' revalidates and marks the form modified.
	''' </summary>
	Private Sub CmbParity_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbParity.SelectedIndexChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	Private Sub CmbPortP_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbPortP.SelectedIndexChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	Private Sub CmbPortS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbPortS.SelectedIndexChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	Private Sub CmbSpeed_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbSpeed.SelectedIndexChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	Private Sub CmbStopbit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbStopbit.SelectedIndexChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	Private Sub cmbWinPrinter_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbWinPrinter.SelectedIndexChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	Private Sub CmbWordLenght_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbWordLenght.SelectedIndexChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	''' <summary>
	''' Leaves UserChooseCancel true so Closing asks before discarding changes.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		UserChooseCancel = True
		Me.Close()
	End Sub

	''' <summary>
	''' Assigns the picked folder only when it differs, so txtDiscPath_TextChanged revalidates and
	''' marks modified only on a real change.
	''' </summary>
	Private Sub cmdDiscPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDiscPath.Click
		Dim LPath As String
		LPath = GUI.GGUI.ShowFolders(Me.Text & " - " & mskName.Text, Nothing)
		If LPath <> txtDiscPath.Text Then
			txtDiscPath.Text = LPath
		End If

	End Sub

	''' <summary>
	''' Tests the settings as entered, without saving: GetData builds a throwaway printer, the
	''' factory picks a driver for it, and the driver is disposed whether Init succeeded or not. A
	''' Nothing driver means the factory does not know the printer's type. Configuration changes are
	''' allowed only for users who are not read-only.
	''' </summary>
	Private Sub cmdConfigureAndTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfigureAndTest.Click
		Dim LPrinterDriver As GDevice.GPrinterDriver
		Dim LPrinter As GDevice.GPrinter
		Dim sErrorMessage As String

		Me.Cursor = Cursors.WaitCursor

		LPrinter = GetData()
		LPrinterDriver = GPrinterFactory.GGPrinterFactory.CreatePrinterDriver(LPrinter)
		If LPrinterDriver Is Nothing Then
			MsgBox(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EPrinterTypeUnknown) & LPrinter.PrinterName)
			Me.Cursor = Cursors.Default
			Exit Sub
		Else
			sErrorMessage = Nothing
			If LPrinterDriver.Init(False, sErrorMessage) Then
				LPrinterDriver.ConfigureAndTest(Not GGlobal.ReadOnlyUser)
			Else
                MsgBox(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EErrorInitializingPrinter) & sErrorMessage)
			End If
			LPrinterDriver.Dispose()
		End If

		Me.Cursor = Cursors.Default

	End Sub

	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIDevice_Printer.htm")
	End Sub

	''' <summary>
	''' Writes nothing when the form is unchanged and not creating. A created printer is added once;
	''' if a failed save kept the form open and OK is pressed again, Printer is already set, so it
	''' is updated rather than added twice. Storing happens in Closing.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
		Dim TmpPrinter As GDevice.GPrinter

		If Me.Modify Or Me.Create Then
			TmpPrinter = GetData()
			If Me.Create AndAlso Me.Printer Is Nothing Then
				TmpPrinter.AddNew()
				Me.Printer = TmpPrinter
			Else
				Me.Printer.Update(TmpPrinter)
			End If
		End If
		UserChooseCancel = False
		Me.Close()

	End Sub

	''' <summary>
	''' Selects the first item equal to value, ignoring case; with no match or an empty list the
	''' selection is cleared and False returned. Items must be strings.
	''' </summary>
	Private Function SelectValueInCombo(ByVal cbo As System.Windows.Forms.ComboBox, ByVal value As String) As Boolean
		If cbo.Items.Count = 0 Then Return False
		For Each Item As String In cbo.Items
			If Item.Equals(value, StringComparison.OrdinalIgnoreCase) Then
				cbo.SelectedItem = Item
				Return True
			End If
		Next
		cbo.SelectedIndex = -1
		Return False
	End Function

	''' <summary>
	''' Puts either the stored printer (editing) or the printer type's defaults (creating) into the
	''' controls, then validates and clears Modify. Because bComponentsLoaded is already true,
	''' checking a radio here runs optConnect_CheckedChanged, which may pre-fill fields; checking
	''' the parallel radio selects the first port, and the stored port then replaces it.
	''' </summary>
	Private Sub InitForm()
		Dim Start1 As Integer
		Dim Start2 As Integer
		Dim First As Boolean = True
		Dim Value As String
		Dim oRadio As System.Windows.Forms.RadioButton
		Dim OtherValue As String

        ' All radios are cleared first so the assignments below start with none checked.
        For Each oRadio In toptConnect
            oRadio.Checked = False
        Next

		SSTab1.SelectedIndex = TAB_COMMUNICATION

		If Not Me.Create Then
			lblTypeValue.Text = Me.PrinterType.Label
			ShowConnectTypes()
			Load_PaperSource(Me.PrinterType)

			Load_Papers(Me.Printer)

			mskName.Text = Me.Printer.PrinterName

			GNumDecalX.Text = CStr(Me.Printer.dx)
			GNumDecalY.Text = CStr(Me.Printer.dy)
			Select Case Me.Printer.cut
				Case -1 : optWithoutCut.Checked = True
				Case 0 : optGroupCut.Checked = True
				Case Else : optAllCut.Checked = True
			End Select
			' Serial params start with COM, compared case-insensitively. Trace of
			' "COM1,9600,N,8,1": the first comma is at 5, giving port COM1; the next at 10 gives
			' 9600; then N and 8, and the text after the last comma, 1, is the stop bit. Positions
			' are 1-based, as Mid and InStr use.
			If StrComp(Mid(Printer.Param, 1, 3), "COM", CompareMethod.Text) = 0 Then
				toptConnect(OPT_Serial).Checked = True
				Start1 = InStr(1, Printer.Param, ",")
				' A non-zero position counts as true; with no comma the port selection is cleared
				' and the other serial fields are left as they are.
				If Start1 Then
					Value = Mid(Printer.Param, 1, Start1 - 1)
					SelectValueInCombo(CmbPortS, Value)

					Start2 = InStr(Start1 + 1, Printer.Param, ",")
					Value = Mid(Printer.Param, Start1 + 1, Start2 - 1 - Start1)
					CmbSpeed.Text = Value

					Start1 = Start2
					Start2 = InStr(Start1 + 1, Printer.Param, ",")
					Value = Mid(Printer.Param, Start1 + 1, Start2 - 1 - Start1)
					Select Case Value
						Case "N" : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
						Case "E" : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
						Case "O" : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO)
						Case Else : CmbParity.Text = ""
					End Select

					Start1 = Start2
					Start2 = InStr(Start1 + 1, Printer.Param, ",")
					Value = Mid(Printer.Param, Start1 + 1, Start2 - 1 - Start1)
					CmbWordLenght.Text = Value

					Start1 = Start2
					Value = Mid(Printer.Param, Start1 + 1, Len(Printer.Param) - Start1)
					CmbStopbit.Text = Value

				Else
					CmbPortS.SelectedIndex = -1
				End If
			ElseIf StrComp(Mid(Printer.Param, 1, 3), "LPT", CompareMethod.Text) = 0 Then
				toptConnect(OPT_Parallel).Checked = True
				Start1 = InStr(1, Printer.Param, ",")
				If Start1 Then
					Value = Mid(Printer.Param, 1, Start1 - 1)
					SelectValueInCombo(CmbPortP, Value)
				Else
					CmbPortP.SelectedIndex = -1
				End If
			ElseIf Strings.Left(Me.Printer.Param, 1) = "_" Then
				toptConnect(OPT_WinPrinter).Checked = True
				Value = Trim(Mid(Printer.Param, 2))
				If Strings.Right(Value, 1) = "," Then
					Value = Strings.Left(Value, Len(Value) - 1)
				End If
				' Errors while setting the printer name are ignored.
				On Error Resume Next
				cmbWinPrinter.Text = Value
				On Error GoTo 0

			ElseIf Strings.Left(Me.Printer.Param, 4) = "DISC" Then
				toptConnect(OPT_Disc).Checked = True
				Value = Trim(Mid(Printer.Param, 5))
				If Strings.Left(Value, 1) = "," Then
					Value = Strings.Right(Value, Len(Value) - 1)
				End If
				txtDiscPath.Text = Value
			ElseIf Strings.Left(Me.Printer.Param, 2) = "KB" Then
				toptConnect(OPT_Keyboard).Checked = True
			ElseIf Strings.Left(Me.Printer.Param, 3) = "USB" Then
				' Skips "USB,"; an empty rest means automatic selection, otherwise the stored
				' device id is selected in the refreshed list.
				Value = Trim(Mid(Printer.Param, 5))
				toptConnect(OPT_USB).Checked = True
				LoadComboUSBDevices()
				If String.IsNullOrEmpty(Value) Then
					chkAutoSelectUSBDevice.Checked = True
				Else
					chkAutoSelectUSBDevice.Checked = False
					cboUSBDevices.SelectedItem = Value
				End If
			ElseIf Strings.Left(Me.Printer.Param, 3) = "URL" Then
				toptConnect(OPT_URL).Checked = True
				Value = Trim(Mid(Printer.Param, 5))

				Value = Trim(Mid(Value, Value.IndexOf(","c) + 2))

				If Value.IndexOf("{"c) >= 0 Then
					Value = Trim(Mid(Value, Value.IndexOf("{"c) + 2))

					OtherValue = Trim(Mid(Value, 1, Value.IndexOf("}"c)))
					PrinterRef = CDbl(OtherValue)
					Value = Trim(Mid(Value, Value.IndexOf(","c) + 2))
				Else
					PrinterRef = GBasicGBGlobal_definst.GB.InternalRef()
				End If

				If Strings.Right(Value, 1) = "," Then
					Value = Strings.Left(Value, Len(Value) - 1)
				End If
				txtURL.Text = Value

				On Error GoTo 0
			End If
		Else
			' Creating: defaults come from the printer type, the label starts as its name, offsets
			' start at 0 and without-cut is chosen.
			lblTypeValue.Text = Me.PrinterType.Label
			ShowConnectTypes()
			Load_PaperSource(Me.PrinterType)
			mskName.Text = Me.PrinterType.Label

			Select Case Me.PrinterType.ConnectType
				Case GDevice.GDeclaration.EConnectType.ECSerial
					toptConnect(OPT_Serial).Checked = True
					CmbSpeed.Text = CStr(Me.PrinterType.Speed)
					Select Case Me.PrinterType.Parity
						Case "N"c : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
						Case "E"c : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
						Case "O"c : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO)
						Case Else : CmbParity.Text = ""
					End Select
					CmbWordLenght.Text = CStr(Me.PrinterType.LongWord)
					CmbStopbit.Text = CStr(Me.PrinterType.StopBit)
				Case GDevice.GDeclaration.EConnectType.ECParallel
					toptConnect(OPT_Parallel).Checked = True
				Case GDevice.GDeclaration.EConnectType.ECUSB
					toptConnect(OPT_USB).Checked = True
					LoadComboUSBDevices()
                    chkAutoSelectUSBDevice.Checked = True
				Case GDevice.GDeclaration.EConnectType.ECWinPrinter
					toptConnect(OPT_WinPrinter).Checked = True
				Case GDevice.GDeclaration.EConnectType.ECDisk
					toptConnect(OPT_Disc).Checked = True
					txtDiscPath.Text = ""
				Case GDevice.GDeclaration.EConnectType.ECKeyboard
					toptConnect(OPT_Keyboard).Checked = True
				Case GDevice.GDeclaration.EConnectType.ECURL
					toptConnect(OPT_URL).Checked = True
					' Each newly created URL printer gets a new reference.
					PrinterRef = GBasicGBGlobal_definst.GB.InternalRef()
			End Select
			GNumDecalX.Text = CStr(0)
			GNumDecalY.Text = CStr(0)
			optWithoutCut.Checked = True
		End If

		' Validation runs after all fields are set; Modify is then cleared because the fills above
		' raised change events.
		UpdateContext()

		Me.Modify = False

		' Read-only users cannot confirm: the communication tab is removed, and the paper tab too
		' unless Load already removed it for the new cash desk.
		If GGlobal.ReadOnlyUser Then
			CmdOk.Enabled = False
			SSTab1.TabPages.Remove(Me._SSTab1_TabPage0)
			If Not GBasic.GGBasic.IsNewCashDesk Then
				SSTab1.TabPages.Remove(Me._SSTab1_TabPage2)
			End If
			FrmCut.Enabled = False
			GNumDecalX.Enabled = False
			GNumDecalY.Enabled = False
		End If

		'Init Cancel option
		Me.UserChooseCancel = True

	End Sub

	Private Sub ShowConnectTypes()
		toptConnect(OPT_Serial).Enabled = (Me.PrinterType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECSerial) <> 0
		toptConnect(OPT_Parallel).Enabled = (Me.PrinterType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECParallel) <> 0
		toptConnect(OPT_USB).Enabled = (Me.PrinterType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECUSB) <> 0
		toptConnect(OPT_WinPrinter).Enabled = (Me.PrinterType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECWinPrinter) <> 0
		toptConnect(OPT_Disc).Enabled = (Me.PrinterType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECDisk) <> 0
		toptConnect(OPT_Keyboard).Enabled = (Me.PrinterType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECKeyboard) <> 0
		toptConnect(OPT_URL).Enabled = (Me.PrinterType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECURL) <> 0
	End Sub

	''' <summary>
	''' Order matters: toptConnect is built before anything indexes it, bComponentsLoaded is set so
	''' change handlers run during InitForm, and the lists are filled before InitForm selects values
	''' in them.
	''' </summary>
	Private Sub mdiPrinter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim bOk As Boolean

		toptConnect = New System.Windows.Forms.RadioButton() {_optConnect_0, _optConnect_1, _optConnect_2, _optConnect_3, _optConnect_4, _optConnect_5, _optConnect_6}

		bComponentsLoaded = True

		bOk = True
		GGlobal.MDIMainWindow.Cursor = Cursors.WaitCursor

		If Not Me.Create Then
			' When editing, the type always comes from the printer, overriding anything the caller
			' set.
			PrinterType = Me.Printer.PrinterType
		End If

		LoadMessage()

		' These two types get only LPT1; every other type lists the machine's parallel ports.
		If Me.PrinterType.Code = GDevice.GDeclaration.EPrinterType.ECPRStar300 Or Me.PrinterType.Code = GDevice.GDeclaration.EPrinterType.ECPRNoName Then
			CmbPortP.Items.Add("LPT1")
		Else
			CmbPortP.Items.AddRange(SelraLia.Tool.GetParallelPortNames())
		End If

		Load_Combos()

		GGlobal.LoadSerialCom(CmbPortS)

		LoadComboWinPrinter()

		' For the new cash desk the paper tab is removed and its paper list is not loaded;
		' InitForm still builds the paper-source table.
		If GBasic.GGBasic.IsNewCashDesk Then
			SSTab1.TabPages.RemoveAt(TAB_PAPER)
		Else
			InitComboPaper()
		End If

		InitForm()
		Me.Modify = False
		UserChooseCancel = True
		GGlobal.MDIMainWindow.Cursor = Cursors.Default

	End Sub

	''' <summary>
	''' Only a modified or new printer, for a user who is not read-only, needs handling. After
	''' Cancel or the close box the user is asked: answering No keeps the form open, any other
	''' answer closes without saving. After OK, GDev.Save runs; on failure the error is shown, the
	''' close is cancelled and UserChooseCancel is set so a later close asks first.
	''' </summary>
	Private Sub mdiPrinter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim bOk As Boolean
        Dim eButton As GUI.GDeclaration.ETypeMessageBox

		bOk = True
		If (Me.Modify Or Me.Create) And Not GGlobal.ReadOnlyUser Then
			If UserChooseCancel Then
                eButton = GUI.GDeclaration.ETypeMessageBox.ETMBCancel
                bOk = GUI.GMessageBox.Display(eButton) = MsgBoxResult.No
                If bOk Then
                    e.Cancel = True
                    Exit Sub
                End If
			End If
			If bOk Then
				bOk = GDeviceGDevGlobal_definst.GDev.Save()
				If Not bOk Then
					GUI.GErrorMessage.Display(GDeviceGDevGlobal_definst.GDev.Error, True, "")
					UserChooseCancel = True
					e.Cancel = True
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Unregisters the window, then shows the printer list when the UI wants to return to a list
	''' and no other window of this type is open.
	''' </summary>
	Private Sub mdiPrinter_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

		GGlobal.MDIMainWindow.MDIs.Remove(MDIKey)

		If (GGlobal.UI.ReturnList AndAlso Not GGlobal.MDIMainWindow.IsOpen(Me.GetType())) Then

			Me.Hide()
			GGlobal.ShowForm(GetType(frmPhysicalPrinterList))

		End If

	End Sub

	''' <summary>
	''' Offset edits only mark the form modified; validity is rechecked by the next handler that
	''' calls UpdateContext.
	''' </summary>
	Private Sub GNumDecalX_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumDecalX.Change
		Me.Modify = True
	End Sub

	Private Sub GNumDecalY_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumDecalY.Change
		Me.Modify = True
	End Sub

	Private Sub mskName_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskName.Change
		Modify = True
		UpdateContext()
	End Sub

	''' <summary>
	''' Raised for the radio being unchecked as well as the one being checked; only the checked one
	''' acts, and its position in toptConnect is its OPT_ constant. Empty serial fields get the
	''' printer type's defaults and the first port, parallel gets the first port, USB turns on
	''' automatic selection, and URL gets a reference if it has none. Focus failures are ignored.
	''' </summary>
	Private Sub optConnect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optConnect_4.CheckedChanged, _optConnect_3.CheckedChanged, _optConnect_2.CheckedChanged, _optConnect_1.CheckedChanged, _optConnect_0.CheckedChanged, _optConnect_5.CheckedChanged, _optConnect_6.CheckedChanged

		If Not Me.bComponentsLoaded Then Exit Sub

		Dim tmpConnect As Short
		If eventSender.Checked Then
			tmpConnect = CShort(Array.IndexOf(toptConnect, eventSender))
			Select Case tmpConnect
				Case OPT_Serial
					If CmbPortS.Text = "" Then
						If CmbPortS.Items.Count > 0 Then
							CmbPortS.Text = VB6.GetItemString(CmbPortS, 0)
						End If
					End If
					If CmbSpeed.Text = "" Then
						CmbSpeed.Text = CStr(Me.PrinterType.Speed)
					End If
					If CmbParity.Text = "" Then
						Select Case Me.PrinterType.Parity
							Case "O"c : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO)
							Case "E"c : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
							Case "N"c : CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
						End Select
					End If
					If CmbWordLenght.Text = "" Then
						CmbWordLenght.Text = CStr(Me.PrinterType.LongWord)
					End If
					If CmbStopbit.Text = "" Then
						CmbStopbit.Text = CStr(Me.PrinterType.StopBit)
					End If
				Case OPT_Parallel
					If CmbPortP.Items.Count > 0 Then
						CmbPortP.Text = VB6.GetItemString(CmbPortP, 0)
					End If
				Case OPT_USB
					chkAutoSelectUSBDevice.Checked = True
				Case OPT_WinPrinter
				Case OPT_Disc
				Case OPT_Keyboard
				Case OPT_URL
					If PrinterRef = 0 Then PrinterRef = GBasicGBGlobal_definst.GB.InternalRef()
			End Select
			UpdateContext(tmpConnect)
			Me.Modify = True
			On Error Resume Next
			Select Case tmpConnect
				Case OPT_Serial : CmbPortS.Focus()
				Case OPT_Parallel : CmbPortP.Focus()
				Case OPT_USB : chkAutoSelectUSBDevice.Focus()
				Case OPT_WinPrinter : cmbWinPrinter.Focus()
				Case OPT_Disc : cmdDiscPath.Focus()
				Case OPT_Keyboard : CmdOk.Focus()
				Case OPT_URL
			End Select
		End If
	End Sub

	''' <summary>
	''' Cut options mark the form modified only when they become checked, so one switch counts once.
	''' </summary>
	Private Sub OptGroupCut_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optGroupCut.CheckedChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		If eventSender.Checked Then
			Modify = True
		End If
	End Sub

	Private Sub OptWithoutCut_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWithoutCut.CheckedChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		If eventSender.Checked Then
			Modify = True
		End If
	End Sub

	Private Sub OptAllCut_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAllCut.CheckedChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		If eventSender.Checked Then
			Modify = True
		End If
	End Sub


	Private Sub TDBGrid1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.Change
		Modify = True
	End Sub

	''' <summary>
	''' Clicking the grid marks the form modified even when no value changes.
	''' </summary>
	Private Sub TDBGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.Click
		Modify = True
	End Sub

	''' <summary>
	''' Copies an edited paper cell into X at the row given by the grid's Bookmark, because GetData
	''' reads papers from X.
	''' </summary>
	Private Sub TDBGrid1_AfterColUpdate(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.AfterColUpdate
		Dim lIndex As Integer
		lIndex = TDBGrid1.Bookmark
		If eventArgs.ColIndex = CPAPER Then
			X.Value(lIndex, eventArgs.ColIndex) = TDBGrid1.Columns(eventArgs.ColIndex).Value
		End If
		TDBGrid1.Refresh()
	End Sub

	Private Sub txtDiscPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDiscPath.TextChanged
		If Not Me.bComponentsLoaded Then Exit Sub
		UpdateContext()
		Modify = True
	End Sub

	Private Sub cmdRefreshUSBDeviceList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefreshUSBDeviceList.Click
		LoadComboUSBDevices()
	End Sub

	''' <summary>
	''' This handler and the ones below have no bComponentsLoaded check, so they run whenever the
	''' control changes, including while InitForm fills the USB and URL controls.
	''' </summary>
	Private Sub cboUSBDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUSBDevices.SelectedIndexChanged
		Modify = True
		UpdateContext()
	End Sub

	''' <summary>
	''' Turning automatic selection on refreshes the device list, which revalidates; turning it off
	''' only revalidates, so a device must then be chosen.
	''' </summary>
	Private Sub chkAutoSelectUSBDevice_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSelectUSBDevice.CheckedChanged
		Modify = True
		If chkAutoSelectUSBDevice.Checked Then
			LoadComboUSBDevices()
		Else
			UpdateContext()
		End If
	End Sub


	Private Sub txtURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtURL.TextChanged
		Modify = True
		UpdateContext()
	End Sub


#End Region

End Class
