' Edits one card reader record in an MDI child window, either a new reader of a given reader type
' or an existing reader. ShowNew or ShowOpen prepares the form and hands it to the main window. On
' load the form fills its captions and combos, then InitForm copies either the reader's stored
' settings or the type's defaults into the controls. Control events keep the OK button and the
' visible connection frame in step through UpdateContext and set the Modify flag. OK copies the
' controls into a temporary GReader with GetData and adds or updates the record. The Closing
' handler then asks to confirm a cancel or saves the device data, and it can keep the window open.
Option Strict Off
Option Explicit On

Friend Class mdiReader
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' True when the form edits a reader that does not exist yet; set by ShowNew and ShowOpen
	''' before the form loads.
	''' </summary>
	Private Create As Boolean 'Pour la creation
	''' <summary>
	''' Reader being edited; it stays Nothing for a new reader until OK adds it.
	''' </summary>
	Private _reader As GDevice.GReader
	''' <summary>
	''' Reader type that drives defaults, available connections and the branch GetData takes; it is
	''' set in both modes.
	''' </summary>
	Private _readerType As GDevice.GReaderType
    ''' <summary>
    ''' Key under which this window is registered in the main window's MDIs collection; Closed
    ''' removes it by the same key.
    ''' </summary>
    Private MDIKey As String
    'Variable pour savoir s'il y a eu une modif
    Private Modify As Boolean


	''' <summary>
	''' Starts True after InitForm, so closing through the window box is handled like Cancel; only
	''' cmdOK clears it before Close.
	''' </summary>
	Private UserChooseCancel As Boolean
	

	''' <summary>
	''' Change handlers return early until Load sets this, which keeps events raised while the
	''' designer builds controls from running UpdateContext.
	''' </summary>
	Private bComponentsLoaded As Boolean
    Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDReader

	Const MAXSERIAL As Short = 10
	Const MAXLPT As Short = 3
    ''' <summary>
    ''' Message identifiers within MyDomain, passed to FindMessage to get localized captions and
    ''' texts.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
		EOptKeyboard = 1
		EOptDisk = 2
		EOptPrinter = 3
		ELFraId = 4
		ELlblLocal = 6
		ELlblType = 7
		EOptserial = 8
		EOptParallel = 9
		ElblConnect = 10
		ELblSpeed = 11
		ELlblParity = 12
		ECMBParityN = 13
		ECMBParityE = 14
		ECMBParityO = 15
		ESSTabCommunication = 16
		ESSTabGeneal = 17
        ELUndefine = 19
		EcmdConfigureAndTest = 20
		ELblLongWord = 21
		ELblStopBit = 22
		EChkSwalling = 23
		ElblMagCardSupport = 24
		ElblSmartCardSupport = 25
		ElblTimeOut = 26
		ElblUnit = 27
		EReaderTypeUnknown = 28
		EErrorInitializingReader = 29
        ElblParallelPort = 30
        ElblSerialPort = 31
    End Enum
	
	''' <summary>
	''' Indexes into SSTab1.TabPages; the read-only path in InitForm removes page 0.
	''' </summary>
	Const TAB_COMMUNICATION As Short = 0
    Const TAB_PARAMETER As Short = 1
	
    ''' <summary>
    ''' Indexes into the optConnect control array; ShowConnectTypes and UpdateContext rely on this
    ''' same order.
    ''' </summary>
    Const OPT_Serial As Short = 0
    Const OPT_Parallel As Short = 1
    Const OPT_Keyboard As Short = 2
    Const OPT_Disk As Short = 3
    Const OPT_Printer As Short = 4
	
    Public Sub New()
        MyBase.New()

        ' Str puts a leading space before positive numbers, which Trim removes, so counter 5 gives
        ' the key "5"; incrementing the counter afterwards gives every window a distinct key.
        MDIKey = Trim(Str(GGlobal.MDIMainWindow.MDIKey))
        GGlobal.MDIMainWindow.MDIs.Add(Me, MDIKey)
        GGlobal.MDIMainWindow.MDIKey = GGlobal.MDIMainWindow.MDIKey + 1
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Prepares an edit form without showing it; the main window reads FormToShow and ShowAction to
    ''' display it.
    ''' </summary>
    Public Shared Sub ShowOpen(ByVal reader As GDevice.GReader)
        Dim TmpForm As New mdiReader
        TmpForm.Create = False
        TmpForm._reader = reader
        TmpForm._readerType = reader.ReaderType
        GGlobal.FormToShow = TmpForm
        GGlobal.ShowAction = GGlobal.EShowAction.EShowMdi
    End Sub

    ''' <summary>
    ''' Prepares a form for a new reader of the given type; _reader is left Nothing, which cmdOK
    ''' uses to call AddNew once.
    ''' </summary>
    Public Shared Sub ShowNew(ByVal readerType As GDevice.GReaderType)
        Dim TmpForm As New mdiReader
        TmpForm.Create = True
        TmpForm._readerType = readerType
        GGlobal.ShowAction = GGlobal.EShowAction.EShowMdi
        GGlobal.FormToShow = TmpForm
    End Sub

	'------------------------------------------------------
	' Code (read-only)
	'------------------------------------------------------
    Public ReadOnly Property Code() As String
        Get
            ' A new reader has no code until OK has added it, so an empty string is returned until
            ' then.
            If Not _reader Is Nothing Then
                Return _reader.ReaderCode
            End If
            Return ""
        End Get
    End Property

    Private Sub chkSwalling_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSwalling.CheckStateChanged
        ' Only the Modify flag changes here; the check box does not affect whether OK is enabled.
        If Not bComponentsLoaded Then Exit Sub
        Modify = True
    End Sub

    Private Sub CmbParity_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbParity.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        UpdateContext()
        Modify = True
    End Sub

    Private Sub CmbPortS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbPortS.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        UpdateContext()
        Modify = True
    End Sub

    Private Sub CmbPortP_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbPortP.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        UpdateContext()
        Modify = True
    End Sub

    Private Sub cmbPrinters_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPrinters.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        UpdateContext()
        Modify = True
    End Sub

    Private Sub CmbSpeed_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbSpeed.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        UpdateContext()
        Modify = True
    End Sub

    Private Sub CmbStopbit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbStopbit.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        UpdateContext()
        Modify = True
    End Sub

    Private Sub CmbWordLenght_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbWordLenght.SelectedIndexChanged
        If Not bComponentsLoaded Then Exit Sub
        UpdateContext()
        Modify = True
    End Sub

    ''' <summary>
    ''' Builds a throwaway reader from the current controls and runs its driver's configure-and-test
    ''' routine, without touching _reader.
    ''' </summary>
    Private Sub cmdConfigureAndTest_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfigureAndTest.Click
        Dim TmpReader As New GDevice.GReader
        Me.Cursor = Cursors.WaitCursor
        GetData(TmpReader)
        ' If the driver cannot be initialised, the reader name is shown with the error and the
        ' cursor is restored before returning, so no driver is left to dispose.
        If Not GDriverFactory.GReaderFactory.InitReaderDriver(TmpReader) Then
            MsgBox(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EErrorInitializingReader) & " " & TmpReader.ReaderName)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The argument is True only for users who are not read-only.
        TmpReader.ReaderDriver.ConfigureAndTest((Not GGlobal.ReadOnlyUser))
        TmpReader.DisposeDriver()
        ' Marks the form changed, so closing goes through the save path in mdiReader_Closing even
        ' when no control was edited.
        Modify = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIDevice_CardReader.htm")
    End Sub

    ''' <summary>
    ''' Unlike the combo handlers this one has no bComponentsLoaded check, so it also refreshes the
    ''' OK button and sets Modify during loading; InitForm clears Modify at its end.
    ''' </summary>
    Private Sub GNumTimeOut_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumTimeOut.Change
        UpdateContext()
        Modify = True
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Close raises mdiReader_Closing, which may ask for confirmation and keep the form open.
        UserChooseCancel = True
        Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim TmpReader As New GDevice.GReader
        ' With no change on an existing reader nothing is written, but Close still runs the
        ' Closing handler.
        If (Modify Or Create) Then
            ' Initialisation des donnees
            GetData(TmpReader)
            ' After the first OK on a new reader, _reader is no longer Nothing, so a second OK
            ' (for example after a failed save kept the form open) updates that reader instead of
            ' adding it twice.
            If Create AndAlso _reader Is Nothing Then
                TmpReader.AddNew()
                _reader = TmpReader
            Else
                _reader.Update(TmpReader)
            End If
        End If
        ' Tells mdiReader_Closing that this close is a confirmation, so it saves instead of
        ' prompting.
        UserChooseCancel = False
        Close()
    End Sub

    ''' <summary>
    ''' Copies the controls into TmpReader; the connection is chosen from the reader type's Code,
    ''' not from the checked option button, and codes outside the three cases leave it unset.
    ''' </summary>
    Private Sub GetData(ByRef TmpReader As GDevice.GReader)
        Dim Name As New GBasic.GBString
        Dim Code As New GBasic.GBString
        Dim Parameters As New GBasic.GBString

        Select Case _readerType.Code
            Case GDevice.GDeclaration.EReaderType.ERDBarCode
                TmpReader.SetReaderBarCode()
            Case GDevice.GDeclaration.EReaderType.ERDTC42
                TmpReader.SetReaderTC42(GetParamTC42)
            Case GDevice.GDeclaration.EReaderType.ERDPrinter
                TmpReader.SetReaderPrinter(CType(cmbPrinters.SelectedItem, GDevice.GPrinter))
        End Select

        ' An empty timeout leaves TmpReader's own TimeOut value; UpdateContext keeps OK disabled
        ' while the field is empty.
        If GNumTimeOut.Text <> "" Then TmpReader.TimeOut = CShort(GNumTimeOut.Text)
        ' CheckState Unchecked converts to False, while Checked and Indeterminate both convert to
        ' True.
        TmpReader.Swalling = CBool(chkSwalling.CheckState)
    End Sub

    ''' <summary>
    ''' Builds "port,speed,parity,wordlength,stopbit", for example "COM1,9600,N,8,1"; SetParamTC42
    ''' parses the same layout.
    ''' </summary>
    Private Function GetParamTC42() As String
        Dim CharParity As Char
        Dim TmpStr As String
        TmpStr = Mid(CmbPortS.Text, 1, Len(CmbPortS.Text)) & ","
        TmpStr = TmpStr & CmbSpeed.Text & ","
		
        ' Parity is shown as localized text, so it is mapped back by comparing with the same
        ' messages Load_Combos used; any other text, empty included, gives "O".
        Select Case CmbParity.Text
            Case GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
                CharParity = "N"c
            Case GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
                CharParity = "E"c
            Case Else
                CharParity = "O"c
        End Select
		
        TmpStr = TmpStr & CharParity & ","
        TmpStr = TmpStr & CmbWordLenght.Text & ","
        TmpStr = TmpStr & CmbStopbit.Text
        GetParamTC42 = TmpStr
    End Function


    ''' <summary>
    ''' Fills the controls from the stored reader (edit) or from the type's defaults (new), then
    ''' applies the read-only restrictions; it runs once from Load after the combos are filled.
    ''' </summary>
    Private Sub InitForm()
        Dim i As Integer
        Me.Cursor = Cursors.WaitCursor

        ' Clears every option first so only the one chosen below is checked.
        For i = optConnect.LBound To optConnect.UBound
            optConnect(i).Checked = False
        Next i

        If Not Create Then
            GNumTimeOut.Text = CStr(_reader.TimeOut)
            chkSwalling.Checked = _reader.Swalling
            DisplayCardSupport(_reader.ReaderType.CardSupport)
            Select Case _reader.ReaderType.Code
                Case GDevice.GDeclaration.EReaderType.ERDBarCode
                    optConnect.Item(OPT_Keyboard).Checked = True
                Case GDevice.GDeclaration.EReaderType.ERDTC42
                    optConnect.Item(OPT_Serial).Checked = True
                    ' The serial combos are filled from the stored parameter string rather than
                    ' the type's defaults.
                    SetParamTC42(_reader.ParamTC42)
                Case GDevice.GDeclaration.EReaderType.ERDPrinter
                    optConnect.Item(OPT_Printer).Checked = True
                    ' Selection relies on the GPrinter objects in the list matching the stored
                    ' printer; if none matches, SelectedIndex stays -1 and UpdateContext disables
                    ' OK.
                    cmbPrinters.SelectedItem = _reader.Printer
            End Select
        Else
            DisplayCardSupport(_readerType.CardSupport)
            Select Case _readerType.ConnectType
                Case GDevice.GDeclaration.EConnectType.ECSerial
                    optConnect.Item(OPT_Serial).Checked = True
                    ' These defaults apply only when the type connects by serial line; other
                    ' connect types leave the serial combos empty.
                    CmbSpeed.Text = CStr(_readerType.Speed)
                    Select Case _readerType.Parity
                        Case "N"c
                            CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
                        Case "E"c
                            CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
                        Case "O"c
                            CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO)
                        Case Else
                            CmbParity.Text = ""
                    End Select
                    CmbWordLenght.Text = CStr(_readerType.LongWord)
                    CmbStopbit.Text = CStr(_readerType.StopBit)
					
                Case GDevice.GDeclaration.EConnectType.ECParallel
                    optConnect.Item(OPT_Parallel).Checked = True
                Case GDevice.GDeclaration.EConnectType.ECKeyboard
                    optConnect.Item(OPT_Keyboard).Checked = True
                Case GDevice.GDeclaration.EConnectType.ECDisk
                    optConnect.Item(OPT_Disk).Checked = True
                Case GDevice.GDeclaration.EConnectType.ECWinPrinter
                    optConnect.Item(OPT_Printer).Checked = True
            End Select
            chkSwalling.Checked = False
            GNumTimeOut.Text = CStr(_readerType.TimeOut)
        End If

        ' 3 - Propriete
        chkSwalling.Enabled = _readerType.Swalling

        ' 1 - Identification
        lblTypeValue.Text = _readerType.Label
        ' Enables only the options the type allows, after the option state above is set.
        ShowConnectTypes()

        UpdateContext()
        ' Control changes made while filling the form have set Modify; clearing it here means only
        ' the user's later edits count.
        Modify = False
        UserChooseCancel = True
        If GGlobal.ReadOnlyUser Then
            cmdOK.Enabled = False
            ' Removes the communication tab, which is page 0 per TAB_COMMUNICATION.
            SSTab1.TabPages.RemoveAt(0)
            chkSwalling.Enabled = False
            GNumTimeOut.Enabled = False
        End If

        Me.Cursor = Cursors.Default
    End Sub

	''' <summary>
	''' Parses "port,speed,parity,wordlength,stopbit" by walking the comma positions. For
	''' "COM1,9600,N,8,1": i=5 gives "COM1", j=10 gives "9600", j=12 gives "N", j=14 gives "8", and
	''' the rest after position 14 gives "1".
	''' </summary>
	Private Sub SetParamTC42(ByVal paramTC As String)
		Dim i As Integer
		Dim j As Integer
        Dim TmpStr As String
        i = InStr(1, paramTC, ",")
        ' A string with no comma changes nothing, and the combos keep what they had.
        If i = 0 Then Exit Sub
        ' Par Serial
        TmpStr = Mid(paramTC, 1, i - 1)
        ' If setting the port text raises an error, the port selection is cleared and the other
        ' fields are still parsed.
        On Error Resume Next
        CmbPortS.Text = TmpStr
        If Err.Number <> 0 Then
            CmbPortS.SelectedIndex = -1
        End If
        On Error GoTo 0
        ' par speed
        j = InStr(i + 1, paramTC, ",")
        TmpStr = Mid(paramTC, i + 1, j - 1 - i)
        CmbSpeed.Text = TmpStr
        ' par Parity
        i = j
        j = InStr(i + 1, paramTC, ",")
        TmpStr = Mid(paramTC, i + 1, j - 1 - i)
        ' The stored letter is turned back into the localized parity text that the combo lists.
        Select Case TmpStr
            Case "N"
                CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
            Case "E"
                CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
            Case "O"
                CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO)
            Case Else
                CmbParity.Text = ""
        End Select
        ' par WordLenght
        i = j
        j = InStr(i + 1, paramTC, ",")
        TmpStr = Mid(paramTC, i + 1, j - 1 - i)
        CmbWordLenght.Text = TmpStr
        ' par stopbit
        i = j
        ' The stop bit is everything after the last comma found, so this step needs no further
        ' InStr.
        TmpStr = Mid(paramTC, i + 1, Len(paramTC) - i)
        CmbStopbit.Text = TmpStr
    End Sub

    Private Sub ShowConnectTypes()
        ' AvailConnectTypes is a bit set; each option is enabled when its flag is present, and the
        ' item indexes follow the OPT_ constants.
        optConnect.Item(0).Enabled = (_readerType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECSerial) <> 0
        optConnect.Item(1).Enabled = (_readerType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECParallel) <> 0
        optConnect.Item(2).Enabled = (_readerType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECKeyboard) <> 0
        optConnect.Item(3).Enabled = (_readerType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECDisk) <> 0
        optConnect.Item(4).Enabled = (_readerType.AvailConnectTypes And GDevice.GDeclaration.EConnectType.ECWinPrinter) <> 0
    End Sub

    ''' <summary>
    ''' Shows a localized magnetic or smart card label, or blank for any other support type.
    ''' </summary>
    Private Sub DisplayCardSupport(ByRef CardSupport As GDevice.GDeclaration.ECardSupportType)
        Select Case CardSupport
            Case GDevice.GDeclaration.ECardSupportType.ECSTrack2
                lblCardSupport.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblMagCardSupport)
            Case GDevice.GDeclaration.ECardSupportType.ECardSupportSmart
                lblCardSupport.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblSmartCardSupport)
            Case Else
                lblCardSupport.Text = ""
        End Select
    End Sub

    Private Sub mdiReader_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        GGlobal.MDIMainWindow.Cursor = Cursors.WaitCursor
        ' Set before the combos are filled, so change events raised from here on run their
        ' handlers; InitForm resets Modify afterwards.
        bComponentsLoaded = True
        LoadMessage()
        Load_Combos()
        InitForm()
        GGlobal.MDIMainWindow.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets captions from this domain's message table; the OK, Cancel and Help captions come from
    ''' the shared global translator instead.
    ''' </summary>
    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETitle)
        ' Application des MDI
        'Les boutons d'actions
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        'Le cadre des identifications
        FraId.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELFraId)
        lblType.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblType)
        fraConnect.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblConnect)
        'Le cadre Transmission    
        lblSpeed.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELblSpeed)
        lblParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELlblParity)
        lblLongWord.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELblLongWord)
        lblStopBit.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ELblStopBit)
        ' OptionFactice
        optConnect.Item(OPT_Serial).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptserial)
        optConnect.Item(OPT_Parallel).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptParallel)
        optConnect.Item(OPT_Keyboard).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptKeyboard)
        optConnect.Item(OPT_Disk).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptDisk)
        optConnect.Item(OPT_Printer).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EOptPrinter)
        'Le bouton Sensor
        cmdConfigureAndTest.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EcmdConfigureAndTest)
        lblParallelPort.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblParallelPort)
        lblSerialPort.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblSerialPort)
        'Le cadre des Parametres
        SSTab1.TabPages(TAB_COMMUNICATION).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ESSTabCommunication)
        SSTab1.TabPages(TAB_PARAMETER).Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ESSTabGeneal)

        'Les options liees aux parametres
        lblTimeOut.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblTimeOut)
        lblUnit.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ElblUnit)
        chkSwalling.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EChkSwalling)
    End Sub

    ''' <summary>
    ''' Shows the frame for the connection in use and enables OK only when its required fields and
    ''' the timeout are filled. Index -1 means "use the checked option"; if none of options 0 to 3
    ''' is checked, 4 (printer) is assumed.
    ''' </summary>
    Private Sub UpdateContext(Optional ByRef Index As Short = -1)
        Dim UpdateStatus As Boolean
        Dim CurrentIndex As Short
        ' Read-only users keep OK disabled as InitForm left it, and the frames stay as they are.
        If GGlobal.ReadOnlyUser Then Exit Sub
        CurrentIndex = Index
        If CurrentIndex = -1 Then
            If optConnect.Item(0).Checked = True Then
                CurrentIndex = 0
            ElseIf optConnect.Item(1).Checked = True Then
                CurrentIndex = 1
            ElseIf optConnect.Item(2).Checked = True Then
                CurrentIndex = 2
            ElseIf optConnect.Item(3).Checked = True Then
                CurrentIndex = 3
            Else
                CurrentIndex = 4
            End If
        End If

        UpdateStatus = True

        Select Case CurrentIndex
            Case 0
                fraSerial.Visible = True
                fraParallel.Visible = False
                fraPrinter.Visible = False
                ' Serial needs all five settings; for example an empty stop bit leaves OK
                ' disabled.
                UpdateStatus = UpdateStatus And Not (CmbPortS.Text = "")
                UpdateStatus = UpdateStatus And Not (CmbSpeed.Text = "")
                UpdateStatus = UpdateStatus And Not (CmbParity.Text = "")
                UpdateStatus = UpdateStatus And Not (CmbWordLenght.Text = "")
                UpdateStatus = UpdateStatus And Not (CmbStopbit.Text = "")
            Case 1
                fraSerial.Visible = False
                fraParallel.Visible = True
                fraPrinter.Visible = False
                UpdateStatus = UpdateStatus And Not (CmbPortP.Text = "")
            Case 4
                fraSerial.Visible = False
                fraParallel.Visible = False
                fraPrinter.Visible = True
                ' The printer is checked by selection, not by text, because the list holds
                ' GPrinter objects.
                UpdateStatus = UpdateStatus And (cmbPrinters.SelectedIndex >= 0)
            ' Keyboard and disk show no frame and need only the timeout.
            Case Else
                fraSerial.Visible = False
                fraParallel.Visible = False
                fraPrinter.Visible = False
        End Select

        UpdateStatus = UpdateStatus And Not (GNumTimeOut.Text = "")

        cmdOK.Enabled = UpdateStatus

    End Sub

    ''' <summary>
    ''' Parity entries are added in the order N, E, O, which the first-item defaults in
    ''' optConnect_CheckedChanged depend on.
    ''' </summary>
    Private Sub Load_Combos()
        CmbParity.Items.Add(GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN))
        CmbParity.Items.Add(GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE))
        CmbParity.Items.Add(GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO))

        CmbSpeed.Items.Add("1200")
        CmbSpeed.Items.Add("2400")
        CmbSpeed.Items.Add("4800")
        CmbSpeed.Items.Add("9600")
        CmbSpeed.Items.Add("19200")
        CmbSpeed.Items.Add("38400")

        CmbWordLenght.Items.Add("7")
        CmbWordLenght.Items.Add("8")

        CmbStopbit.Items.Add("1")
        CmbStopbit.Items.Add("2")

        GGlobal.LoadSerialCom(CmbPortS)
        Dim i As Integer
        ' Adds LPT1 through LPT3, as set by MAXLPT.
        For i = 1 To MAXLPT
            CmbPortP.Items.Add("LPT" & i)
        Next i

        For Each Printer As GDevice.GPrinter In GDevice.GPrinter.GetAllPrinters
            ' Only printers whose type allows reading are offered.
            If Printer.PrinterType.CanReadPermission Then cmbPrinters.Items.Add(Printer)
        Next
    End Sub

    ''' <summary>
    ''' Runs for OK, Cancel and the window box alike; it acts only when something changed or the
    ''' reader is new and the user is not read-only.
    ''' </summary>
    Private Sub mdiReader_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ReturnStatus As Boolean
        Dim Result As MsgBoxResult

        ReturnStatus = True
        If (Modify Or Create) And Not (GGlobal.ReadOnlyUser) Then
            If UserChooseCancel Then
                ' A No answer keeps the form open; any other answer lets it close without saving.
                Result = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)
                ReturnStatus = (Result = MsgBoxResult.No)
                If ReturnStatus Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            If ReturnStatus Then
                ' Reached on the OK path, since a confirmed cancel has made ReturnStatus False;
                ' saves the device data that cmdOK just added or updated.
                ReturnStatus = GDeviceGDevGlobal_definst.GDev.Save
                If Not ReturnStatus Then
                    GUI.GErrorMessage.Display(GDeviceGDevGlobal_definst.GDev.Error, True, "")
                    ' On a failed save the form stays open, and because UserChooseCancel is set
                    ' again, a later close without OK asks for confirmation.
                    UserChooseCancel = True
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private Sub mdiReader_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' The IsOpen check below runs after this removal, so it looks only at other open reader
        ' windows.
        GGlobal.MDIMainWindow.MDIs.Remove(MDIKey)
        ' Returns to the reader list only when that option is set and no other reader window
        ' remains open.
        If GGlobal.UI.ReturnList AndAlso GGlobal.MDIMainWindow.IsOpen(Me.GetType) = False Then
            Me.Hide()
            GGlobal.ShowForm(GetType(frmReaderList))
        End If
    End Sub

    ''' <summary>
    ''' Fires for both the option losing and the option gaining the check; only the newly checked
    ''' one is acted on, and only after loading.
    ''' </summary>
    Private Sub optConnect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optConnect.CheckedChanged
        If bComponentsLoaded Then
            If eventSender.Checked Then
                Dim Index As Short = optConnect.GetIndex(eventSender)
                Select Case Index
                    Case OPT_Serial
                        ' Empty serial fields get the type's defaults when the type connects by
                        ' serial, otherwise the first list item; values already there are kept.
                        If CmbPortS.Text = "" Then
                            If CmbPortS.Items.Count > 0 Then
                                CmbPortS.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbPortS, 0)
                            End If
                        End If
                        If CmbSpeed.Text = "" Then
                            If _readerType.ConnectType = GDevice.GDeclaration.EConnectType.ECSerial Then
                                CmbSpeed.Text = CStr(_readerType.Speed)
                            ElseIf CmbSpeed.Items.Count > 0 Then
                                CmbSpeed.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbSpeed, 0)
                            End If
                        End If
                        If CmbParity.Text = "" Then
                            If _readerType.ConnectType = GDevice.GDeclaration.EConnectType.ECSerial Then
                                Select Case _readerType.Parity
                                    Case "O"
                                        CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityO)
                                    Case "E"
                                        CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityE)
                                    Case "N"
                                        CmbParity.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ECMBParityN)
                                End Select
                            ElseIf CmbParity.Items.Count > 0 Then
                                CmbParity.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbParity, 0)
                            End If
                        End If
                        If CmbWordLenght.Text = "" Then
                            If _readerType.ConnectType = GDevice.GDeclaration.EConnectType.ECSerial Then
                                CmbWordLenght.Text = CStr(_readerType.LongWord)
                            ElseIf CmbWordLenght.Items.Count > 0 Then
                                CmbWordLenght.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbWordLenght, 0)
                            End If
                        End If
                        If CmbStopbit.Text = "" Then
                            If _readerType.ConnectType = GDevice.GDeclaration.EConnectType.ECSerial Then
                                CmbStopbit.Text = CStr(_readerType.StopBit)
                            ElseIf CmbStopbit.Items.Count > 0 Then
                                CmbStopbit.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbStopbit, 0)
                            End If
                        End If
                    Case OPT_Parallel
                        ' Unlike the serial case, the parallel port is always reset to the first
                        ' entry, LPT1.
                        If CmbPortP.Items.Count > 0 Then
                            CmbPortP.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbPortP, 0)
                        End If
                    Case OPT_Printer
                        If cmbPrinters.Items.Count > 0 Then
                            cmbPrinters.SelectedIndex = 0
                        End If
                End Select
                ' The index is passed explicitly so UpdateContext uses the option just checked.
                UpdateContext(Index)
                Modify = True
                ' Errors from Focus are ignored; disk gets no focus change.
                On Error Resume Next
                Select Case Index
                    Case OPT_Serial 'Serial
                        CmbPortS.Focus()
                    Case OPT_Parallel ' Parallel
                        CmbPortP.Focus()
                    Case OPT_Keyboard ' Keyboard
                        cmdOK.Focus()
                    Case OPT_Printer
                        cmbPrinters.Focus()
                End Select
            End If
        End If
    End Sub
End Class
