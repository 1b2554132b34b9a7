''' <summary>
''' A settings and diagnostics dialog for a card or ticket printer and its key detector. On load it
''' checks the printer type, fills the serial port list, loads translated captions and the current
''' GGlobal values, then hides card-only controls for other printers. Port and model changes write
''' straight into GGlobal, drop the key detector connection and refresh the read buttons. OK copies
''' the remaining controls into GGlobal through GetData, pushes them to the printer and saves
''' ObjPr.Config. Test buttons drive the printer through QualaRix calls or open the key detector
''' through ObjPr, and each appends its result to txtDisplay.
''' </summary>
Friend Class frmConfigureAndTest
#Region "Création - Destruction"
	Public Sub New()
		
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		
	End Sub
#End Region
	
#Region "Enumération"
	''' <summary>
	''' Each value is passed as the message index to FindMessage in table 0, so changing a number
	''' changes which text a control shows; 9 and 10 are not used.
	''' </summary>
	Private Enum ELabel
		ETitleEvolisCard = 0
		ETabConfig = 1
		ETabTest = 2
		EfraAdjust = 3
		EfraConfigKD = 4
		EcmdEjectBack = 5
		EcmdEjectFront = 6
		EcmdMoveToAntenna = 7
		EcmdMoveToPrintHead = 8
		EcmdTestPrint = 11
		ElblConstrast = 12
		ElblLuminosity = 13
		ElblSerialPort = 14
		ETitleEvolisTicket = 15
		EchkPrintModeSublim = 16
		EchkTurnFormat = 17
		EApplicationIDCardOK = 18
		EApplicationIDCardNotOK = 19
		ECmdTestStacker = 20
		EChkCompatCO370 = 21
		ElblFeeder = 22
		EcmdVersion = 23
		cmdReadKeycardInternal = 24
		cmdReadKeycardExternal = 25
		lblKDModel = 26
	End Enum
	
#End Region
	
#Region "Attributs"
	''' <summary>
	''' Must be set by the caller before the form loads: Load reads ObjPr.Printer, and the handlers
	''' later call OpenPort, DisconnectKD and Config on it.
	''' </summary>
	Public ObjPr As GGEvoSB
	
	''' <summary>
	''' True only for the EPrinterEvolisDesignation printer type; it picks the title, decides
	''' whether SelectStack talks to the printer, adds the second stack report and keeps the
	''' card-only controls visible.
	''' </summary>
	Private bEvolisCard As Boolean
	Private Password As String
#End Region
	
#Region "Functions"
	
	Private Shared Function FindMsg(ByVal label As ELabel) As String
		
		FindMsg = GGlobal.MMessage.FindMessage(0, label)
		
	End Function
	
	''' <summary>
	''' Reads bEvolisCard for the title, so Load sets that flag before calling this.
	''' </summary>
	Private Sub LoadMessage()
		Dim Stack As Short
		
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		
		Me.Text = FindMsg(IIf(bEvolisCard, ELabel.ETitleEvolisCard, ELabel.ETitleEvolisTicket))
		
		SSTab1.TabPages(0).Text = FindMsg(ELabel.ETabConfig)
		SSTab1.TabPages(1).Text = FindMsg(ELabel.ETabTest)
		
		fraAdjust.Text = FindMsg(ELabel.EfraAdjust)
		fraConfigKD.Text = FindMsg(ELabel.EfraConfigKD)
		
		cmdEjectBack.Text = FindMsg(ELabel.EcmdEjectBack)
		cmdEjectFront.Text = FindMsg(ELabel.EcmdEjectFront)
		cmdMoveToAntenna.Text = FindMsg(ELabel.EcmdMoveToAntenna)
		cmdMoveToPrintHead.Text = FindMsg(ELabel.EcmdMoveToPrintHead)
		cmdReadKeycardInternal.Text = FindMsg(ELabel.cmdReadKeycardInternal)
        cmdReadKeycardExternal.Text = FindMsg(ELabel.cmdReadKeycardExternal)
        cmdTestPrint.Text = FindMsg(ELabel.EcmdTestPrint)
        cmdTestStacker.Text = FindMsg(ELabel.ECmdTestStacker)
        CmdVersion.Text = FindMsg(ELabel.EcmdVersion)

        lblContrast.Text = FindMsg(ELabel.ElblConstrast)
        lblLuminosity.Text = FindMsg(ELabel.ElblLuminosity)
        lblSerialPort.Text = FindMsg(ELabel.ElblSerialPort)
		
		chkPrintModeSublim.Text = FindMsg(ELabel.EchkPrintModeSublim)
		chkTurnFormat.Text = FindMsg(ELabel.EchkTurnFormat)
		chkCompatCO370.Text = FindMsg(ELabel.EChkCompatCO370)

        lblKDModel.Text = FindMsg(ELabel.lblKDModel)
        ' These two captions come from the printer type labels, not from the message table.
        optKDDuo.Text = GDevice.GPrinterType.GetKnownPrinterType(GDevice.GDeclaration.EPrinterType.EPrinterEvolisDuo).Label
        optKDGate.Text = GDevice.GPrinterType.GetKnownPrinterType(GDevice.GDeclaration.EPrinterType.EPTKeyDetectorGate).Label
		
		lblFeeder.Text = FindMsg(ELabel.ElblFeeder)
		
		cboStack.Items.Clear()
		
		' Stack names come from message table 1, indexes 0 to 2; SelectStack sends the chosen
		' position to the printer as the stack number.
		For Stack = 0 To 2
			cboStack.Items.Add(GGlobal.MMessage.FindMessage(1, Stack))
		Next Stack
		
		' Preselecting the first stack keeps SelectedIndex from being -1 when SelectStack reads
		' it.
		cboStack.SelectedIndex = 0
		
	End Sub
	
	
	Private Sub LoadData()
        chkPrintModeSublim.CheckState = IIf(GGlobal.bPrintModeThermo, CheckState.Unchecked, CheckState.Checked)
        chkTurnFormat.CheckState = IIf(GGlobal.bRotatePrint, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        chkCompatCO370.CheckState = IIf(GGlobal.bCompatCO370, CheckState.Checked, CheckState.Unchecked)

        ' Only the contrast of the current print mode is shown; GetData writes the number back
        ' into the slot of whatever mode is checked at OK time.
        gnumContrast.Text = IIf(GGlobal.bPrintModeThermo, GGlobal.AdjContrastThermo, GGlobal.AdjConstrastSublim)
        gnumLuminosity.Text = GGlobal.AdjLuminosity

        ' Port 0 means none and selects the empty first item added in Load. Changing the selection
        ' raises cboSerialPort_SelectedIndexChanged, which rewrites NumPortKD and calls
        ' DisconnectKD.
        If GGlobal.NumPortKD = 0 Then
            cboSerialPort.SelectedIndex = 0
        Else
            With cboSerialPort
                ' Setting Text selects a matching "COMn" item if one exists; if the port is no
                ' longer listed, for example NumPortKD = 3 with no COM3, the index stays -1, the
                ' empty item is chosen and the handler resets NumPortKD to 0.
                .Text = "COM" & GGlobal.NumPortKD
                If .SelectedIndex < 0 Then cboSerialPort.SelectedIndex = 0
            End With
        End If

        ' Checking an option raises optKD_CheckedChanged, so a stored model other than Gate is
        ' rewritten to KDModelCollector, and UpdateContext sets the read buttons.
        If GGlobal.KDModel = GDevice.GDeclaration.EEvoKDModel.KDModelGate Then
            optKDGate.Checked = True
        Else
            optKDDuo.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' An unchecked sublimation box means thermal mode.
    ''' </summary>
    Public Sub GetData()

        GGlobal.bPrintModeThermo = (chkPrintModeSublim.CheckState <> CheckState.Checked)
        GGlobal.bRotatePrint = (chkTurnFormat.CheckState = CheckState.Checked)
        GGlobal.bCompatCO370 = (chkCompatCO370.CheckState = CheckState.Checked)

        Dim nVal As Integer = 0
        ' Val takes the leading number and gives 0 for text without one. A result too large for
        ' Integer, such as "1e20", raises an error that is skipped, leaving nVal at 0. The range
        ' is then clamped to -10..10, so "15" becomes 10 and "-3.7" becomes -4.
        On Error Resume Next
        nVal = Val(gnumContrast.Text)
        On Error GoTo 0
        If nVal < -10 Then nVal = -10
        If nVal > 10 Then nVal = 10
        If GGlobal.bPrintModeThermo Then
            GGlobal.AdjContrastThermo = nVal
        Else
            GGlobal.AdjConstrastSublim = nVal
        End If

        nVal = 0
        On Error Resume Next
        nVal = Val(gnumLuminosity.Text)
        On Error GoTo 0
        If nVal < -10 Then nVal = -10
        If nVal > 10 Then nVal = 10
        GGlobal.AdjLuminosity = nVal
    End Sub

    ''' <summary>
    ''' Both options share this handler, so it runs for the one being cleared and the one being
    ''' checked. The second run sets the same model. The connection is dropped so the next open uses
    ''' the new model.
    ''' </summary>
    Private Sub optKD_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optKDGate.CheckedChanged, optKDDuo.CheckedChanged
        If optKDGate.Checked Then
            GGlobal.KDModel = GDevice.GDeclaration.EEvoKDModel.KDModelGate
        Else
            GGlobal.KDModel = GDevice.GDeclaration.EEvoKDModel.KDModelCollector
        End If
        DisconnectKD()
        UpdateContext()
    End Sub

    Private Sub cboSerialPort_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSerialPort.SelectedIndexChanged
        ' "COM12" becomes 12 after the first three characters are cut; the empty item, a name not
        ' starting with COM, or an unparsable rest all give 0.
        Dim sText As String = cboSerialPort.SelectedItem
        If String.IsNullOrEmpty(sText) OrElse (Not sText.StartsWith("COM", StringComparison.OrdinalIgnoreCase)) Then
            GGlobal.NumPortKD = 0
        Else
            sText = sText.Substring(3)
            If Not Integer.TryParse(sText, GGlobal.NumPortKD) Then
                GGlobal.NumPortKD = 0
            End If
        End If
        DisconnectKD()
        UpdateContext()
    End Sub

    ''' <summary>
    ''' An internal read needs only a port; an external read also needs the Collector model.
    ''' </summary>
    Private Sub UpdateContext()
        cmdReadKeycardExternal.Enabled = GGlobal.NumPortKD > 0 And GGlobal.KDModel = GDevice.GDeclaration.EEvoKDModel.KDModelCollector
        cmdReadKeycardInternal.Enabled = GGlobal.NumPortKD > 0
    End Sub

    ''' <summary>
    ''' Only closes; port and model changes already written by their handlers stay in GGlobal.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' GetData runs first so the printer receives the values just edited, and they are saved
        ' afterwards.
        GetData()
        GGlobal.ApplyParamToPrinter()
        GGlobal.SaveConfig(ObjPr.Config)
        Me.Close()
    End Sub

	Private Sub cmdTestPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTestPrint.Click
		
		Dim ErrNumber As QualaRix.ErrorEvolis
		
		' Applies the edited settings to the printer for the test without saving them.
		GetData()
		
		GGlobal.ApplyParamToPrinter()
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		ErrNumber = SelectStack
		
		If ErrNumber = QualaRix.ErrorEvolis.EEvoOK Then
			ErrNumber = QualaRix.sbEvCarteSousTete()
		End If
			
		' A failure while selecting the stack or moving the card is reported under the
		' move-to-head caption, and nothing is printed.
		If ErrNumber <> QualaRix.ErrorEvolis.EEvoOK Then
			Display(RemoveAmp(cmdMoveToPrintHead.Text) & " : " & GGlobal.GetErrorTextEvolis(ErrNumber) & " (" & ErrNumber & ")")
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
			
			
		QualaRix.sbEvPageSetBkColor(1, 0)
        QualaRix.sbEvPageSetFontName("Arial")
		QualaRix.sbEvPageSetFontOrientation(0)
		QualaRix.sbEvPageSetFontHeight(50)
		QualaRix.sbEvPageSetFontBold(1)
		QualaRix.sbEvPageSetFontItalic(0)
		QualaRix.sbEvPageSetFontUnderlined(0)
		QualaRix.sbEvPageSetTextColor((System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)))
		QualaRix.sbEvPageTextDraw(ObjPr.Printer.PrinterName, 100, 100)
			
		' The three coloured words are drawn only in sublimation mode.
		If Not GGlobal.bPrintModeThermo Then
			QualaRix.sbEvPageSetTextColor((System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red)))
            QualaRix.sbEvPageTextDraw("ROUGE", 200, 100)
			QualaRix.sbEvPageSetTextColor((System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Lime)))
            QualaRix.sbEvPageTextDraw("VERT ", 300, 100)
			QualaRix.sbEvPageSetTextColor((System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Blue)))
            QualaRix.sbEvPageTextDraw("BLEU", 400, 100)
		End If
			
		ErrNumber = QualaRix.sbEvPrintPage(0)
			
		' The print result is shown as its raw number, without the error text.
		Display(RemoveAmp(cmdTestPrint.Text) & " : " & CStr(ErrNumber))
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub frmConfigureAndTest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        bEvolisCard = ObjPr.Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.EPrinterEvolisDesignation
		
        ' The empty entry at index 0 stands for "no port", which the SelectedIndexChanged handler
        ' turns into NumPortKD = 0.
        cboSerialPort.Items.Add("")
        cboSerialPort.Items.AddRange(SelraLia.Tool.GetSerialPortNames())

        LoadMessage()
		LoadData()
		
		If Not bEvolisCard Then
			fraConfigKD.Visible = False
			lblFeeder.Visible = False
			cboStack.Visible = False
            chkPrintModeSublim.Visible = False
            cmdReadKeycardInternal.Visible = False
            cmdReadKeycardExternal.Visible = False
            CmdVersion.Visible = False
		End If
		
	End Sub
	
	
	Private Sub cmdTestStacker_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTestStacker.Click
		
		Dim StackEmpty As Integer
		Dim StackAlert As Integer
        Dim StackFull As Integer

		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		

		' The three outputs are bit masks, with bit 1 for stack 1 and bit 2 for stack 2.
		Dim ErrNumber As QualaRix.ErrorEvolis = QualaRix.sbEvGetCardState(StackEmpty, StackAlert, StackFull)

		If ErrNumber <> QualaRix.ErrorEvolis.EEvoOK Then
			Display(RemoveAmp(cmdTestStacker.Text) & " : " & GGlobal.GetErrorTextEvolis(ErrNumber) & " (" & CStr(ErrNumber) & ")")
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If

        ' Empty wins over Alert. For example, StackEmpty = 2 and StackAlert = 1 gives "Stack 1 :
        ' Alert" and "Stack 2 : Empty"; StackFull is not reported.
        Display("Stack 1 : " & IIf((StackEmpty And 1) <> 0, "Empty", IIf((StackAlert And 1) <> 0, "Alert", "OK")))

        If bEvolisCard Then
            Display("Stack 2 : " & IIf((StackEmpty And 2) <> 0, "Empty", IIf((StackAlert And 2) <> 0, "Alert", "OK")))
        End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub cmdEjectBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEjectBack.Click
		
		Dim ErrNumber As Integer
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		ErrNumber = QualaRix.sbEvRejecteCarte()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		' The message is shown for every code, including success, as translated text followed by
		' the number.
		Display(RemoveAmp(cmdEjectBack.Text) & " : " & GGlobal.GetErrorTextEvolis(ErrNumber) & " (" & CStr(ErrNumber) & ")")
		
	End Sub
	
	
	Private Sub cmdEjectFront_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEjectFront.Click
		
		Dim ErrNumber As Integer
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		ErrNumber = QualaRix.sbEvEjecteCarte()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		Display(RemoveAmp(cmdEjectFront.Text) & " : " & GGlobal.GetErrorTextEvolis(ErrNumber) & " (" & CStr(ErrNumber) & ")")
		
	End Sub
	
	
	Private Sub cmdMoveToAntenna_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveToAntenna.Click
		
		Dim ErrNumber As Integer
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' If stack selection fails, the move is not attempted and the stack error is shown under
		' the antenna caption.
		ErrNumber = SelectStack
		
		If ErrNumber = QualaRix.ErrorEvolis.EEvoOK Then
			ErrNumber = QualaRix.sbEvCarteSousAntenne()
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		Display(RemoveAmp(cmdMoveToAntenna.Text) & " : " & GGlobal.GetErrorTextEvolis(ErrNumber) & " (" & CStr(ErrNumber) & ")")
		
	End Sub
	
	
	Private Sub cmdMoveToPrintHead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveToPrintHead.Click
		
		Dim ErrNumber As Integer
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		ErrNumber = SelectStack
		
		If ErrNumber = QualaRix.ErrorEvolis.EEvoOK Then
			ErrNumber = QualaRix.sbEvCarteSousTete()
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		Display(RemoveAmp(cmdMoveToPrintHead.Text) & " : " & GGlobal.GetErrorTextEvolis(ErrNumber) & " (" & CStr(ErrNumber) & ")")
		
	End Sub
	
	
	''' <summary>
	''' Ticket printers have no stack choice, so OK is returned without calling the printer. Card
	''' printers get the combo position 0 to 2.
	''' </summary>
	Private Function SelectStack() As QualaRix.ErrorEvolis
		
		If Not bEvolisCard Then
			SelectStack = QualaRix.ErrorEvolis.EEvoOK
			Exit Function
		End If
		
		SelectStack = QualaRix.sbEvSetBacSelection(cboStack.SelectedIndex)
		
	End Function
	
    ''' <summary>
    ''' Returns Nothing after showing a message box when the port cannot be opened; otherwise the
    ''' caller owns the device and disposes it.
    ''' </summary>
    Private Function OpenPortKD() As GKDLibCS.BLLDevice
        Dim bll As GKDLibCS.BLLDevice = Nothing
        Dim rp As GDevice.DevStatusAndInfo
        rp = ObjPr.OpenPort(bll)
        If rp.Code <> GDevice.GDeclaration.ERequestStatus.InfoOK Then
            MsgBox("Error OpenPort KeyDetector" & vbCrLf & rp.Info)
            Return Nothing
        End If
        Return bll
    End Function

    Private Sub DisconnectKD()
        ObjPr.DisconnectKD()
    End Sub

    Private Sub cmdReadKeycardInternal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReadKeycardInternal.Click
        ReadKCTest(False)
    End Sub

    Private Sub cmdReadKeycardExternal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReadKeycardExternal.Click
        ReadKCTest(True)
    End Sub

    ''' <summary>
    ''' The device is disposed in Finally on both success and failure, and dir is read only after
    ''' that. A read exception is shown through DevStatusAndInfo and ends the test.
    ''' </summary>
    Private Sub ReadKCTest(ByVal bExternal As Boolean)
        Dim bll As GKDLibCS.BLLDevice = OpenPortKD()
        If bll Is Nothing Then Exit Sub

        Dim dir As GKDLibCS.Directory
        Try
            dir = bll.ReadDirectory(GKDLibCS.BLLDevice.MakeReadingUnit(bExternal), GSDControl.GAccessControl.GetBllReadFlags())
        Catch ex As Exception
            Dim rp As New GDevice.DevStatusAndInfo(ex)
            Me.Display(rp.ToString)
            Exit Sub
        Finally
            If Not bll Is Nothing Then
                bll.Dispose()
            End If
        End Try

        Me.Display(dir.Descriptor.ToStringWithLuhnNumber())
        ' Names are padded to 25 characters so the values line up in the log.
        For Each o As GSDKeyD.DisplayProperty In GSDKeyD.GKDEncode.GetSerialNumberInfo(dir)
            Me.Display((vbTab _
                        & (o.Name.PadRight(25) & (": " & o.Value))))
        Next

        ' Each directory entry is written as one line with its layer, application and company
        ' numbers.
        For Each de As GKDLibCS.DirectoryEntry In dir.Entries
            Me.Display("  Level {0}: {1} - {2}", de.LayerNumber, de.ApplicationNumber, de.CompanyNumber)
        Next
    End Sub

    Private Sub Display(ByVal msg As String)
        txtDisplay.AppendText(msg & vbCrLf)
    End Sub
    ''' <summary>
    ''' Formats with String.Format rules, so literal braces in the format must be doubled.
    ''' </summary>
    Private Sub Display(ByVal format As String, ByVal ParamArray params() As Object)
        Display(String.Format(format, params))
    End Sub
    Private Sub ClearDisplay()
        txtDisplay.ResetText()
    End Sub

    ''' <summary>
    ''' Strips the first "&amp;" so a caption's shortcut marker does not show in the log:
    ''' "&amp;Eject" gives "Eject" and "A&amp;&amp;B" gives "A&amp;B".
    ''' </summary>
    Private Function RemoveAmp(ByVal str_Renamed As String) As String

        Dim indexAmp As Integer

        indexAmp = InStr(str_Renamed, "&")
        If indexAmp > 0 Then
            RemoveAmp = Strings.Left(str_Renamed, indexAmp - 1) & Mid(str_Renamed, indexAmp + 1)
        Else
            RemoveAmp = str_Renamed
        End If
    End Function

    Private Sub CmdVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdVersion.Click
        Dim bll As GKDLibCS.BLLDevice = OpenPortKD()
        If bll Is Nothing Then Exit Sub

        Try
            ' DoEvents lets the cleared box repaint before the slower device calls.
            ClearDisplay()
            System.Windows.Forms.Application.DoEvents()

            Dim id As UInt32
            ' A failed ID read is ignored so the version lines still appear.
            Try
                id = bll.GetKeyDetectorID
                Me.Display(String.Format("#{0}", id))
            Catch ex As Exception
            End Try

            ' Positions 0 and 1 are cast to KDVersionEnum, giving two version lines.
            For i As Integer = 0 To 1
                Dim sVersion As String
                sVersion = bll.GetKDVersion(CType(i, GKDLibCS.KDVersionEnum)) & " "
                Me.Display(sVersion)
            Next
        Finally
            If Not bll Is Nothing Then
                bll.Dispose()
            End If
        End Try
    End Sub
#End Region

End Class
