' Edits a remote printer record: the user picks a folder holding another installation's files,
' picks one of that installation's printers from a combo list, and optionally overrides its name.
' Load reads the printer identified by Code, fills the combo through charg_combo and preselects
' the matching entry. Editing handlers set Modify and call UpdateContext to enable OK. OK parses
' the selected combo text into a GPrinter, then either adds it or updates the existing one.
' Closing saves through the global device object only when changes were confirmed with OK.
Option Strict Off
Option Explicit On
Imports GDevice
Imports GDevice.GDeclaration
Partial Friend Class mdiPrinterDist
	Inherits System.Windows.Forms.Form
	
	'=========================================================================
	' Declaration of :  Printer Apply
	'=========================================================================
	'---------------------------Common Object ------------------------------
	

	'Number message in common ressources for the domain
	'------------------------------------------------------------
	Private Enum ELabel
		''' <summary>
		''' Each value is a message number looked up with MyDomain through MMessage.FindMessage.
		''' </summary>
		ETitle = 0
		ELFraId = 1
		ELlblNumero = 2
		ELlblDistant = 3
		ELLblDrive = 4
		ELlblNumDist = 5
		ELUndefine = 6
		ELNotSeason = 7
		ELNotSeasonTitle = 8
	End Enum
	
	''' <summary>
	''' Message domain used for every MMessage.FindMessage call in this form.
	''' </summary>
	Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDPrinterDist
	' constante definissant la position des colonnes du combo
	'------------------------------------------------------------
	Private Const NBSPACE As Short = 85
	
	' connection
	'------------------------------------------------------------
	Private Connect As String
	Public PrinterTypeCode As String
	
	'Device Code
	'------------------------------------------------------------
	Public Code As String
	''' <summary>
	''' Chooses the OK action: True adds a new printer with AddNew, False updates the printer whose
	''' number is Code.
	''' </summary>
	Public Create As Boolean
	
	' MDI Window identifier
	'------------------------------------------------------------
	Private MDIKey As String
	
	' Form allow a modification
	'------------------------------------------------------------
	Private Modify As Boolean
	
	' when the form is closing, the user click on cancel button
	'    => don't save the record
	'------------------------------------------------------------
	Private UserChooseCancel As Boolean
	
	' controls are initialized
	'------------------------------------------------------------
	Private bComponentsLoaded As Boolean
	
	Public Sub New()
		MyBase.New()
		
		' The current counter becomes this window's key and is then incremented, so each opened
		' form gets a distinct key; the Closed handler removes the window under the same key.
		MDIKey = Trim(MDIMainWindow.MDIKey.ToString)
		MDIMainWindow.MDIs.Add(Me, MDIKey, Nothing, Nothing)
        MDIMainWindow.MDIKey = MDIMainWindow.MDIKey + 1

        ' This call is required by the Windows Form Designer.
        Call InitializeComponent()
	End Sub
	
	' Combo list
	' Le plus a droite concerne la colonne visible
	'------------------------------------------------------------
	Private Sub CmbPrinter_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbPrinter.SelectedIndexChanged
		' Load sets bComponentsLoaded before filling the combo, so selections made while loading
		' still run this handler; Load then resets Modify at its end.
		If Not bComponentsLoaded Then
			Exit Sub
		End If
		Modify = True
		
		UpdateContext()
	End Sub
	
	' cancel button => do not save and close window
	'------------------------------------------------------------
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Marks the close as a cancel, so the Closing handler asks for confirmation instead of
		' saving.
		UserChooseCancel = True
		Me.Close()
	End Sub
	
	' Help button => display the online help
	'------------------------------------------------------------
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		MHelp.DisplayTopic((Handle.ToInt32), "GUIDevice_Printer.htm")
	End Sub
	
	
	' OK button => save data
	'------------------------------------------------------------
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
		' Combo entries have the form "code  label (type)", for example "12  Label (3)": the first
		' space is at 3, so the remote code is "12", and the type is "3", the text between the
		' parentheses. The parsing assumes this format.
		Dim IIndex As Short
		Dim IIndex2 As Short
		Dim CurrentDevice As New GPrinter
		
		' With nothing changed and no creation, the form just closes.
		If Modify Or Create Then
			CurrentDevice.Connection = Connect
			CurrentDevice.IsLocal = False
			
			IIndex = InStr(1, CmbPrinter.Text, " ")
			' numero distant
			CurrentDevice.DistantPrinterCode = CShort(Mid(CmbPrinter.Text, 1, IIndex - 1))
			' nom du modele
			
			IIndex2 = InStr(1, CmbPrinter.Text, "(")
			If GMaskLib.Text <> "" Then
				CurrentDevice.PrinterName = GMaskLib.Text
			Else
				' Without a typed name, the name is the padded label between the first space and
				' the opening parenthesis.
				CurrentDevice.PrinterName = Mid(CmbPrinter.Text, IIndex + 1, IIndex2 - IIndex - 1)
			End If
			
			' code modele
			IIndex = InStr(1, CmbPrinter.Text, "(")
			IIndex2 = InStr(1, CmbPrinter.Text, ")")
			CurrentDevice.PrinterType = GPrinterType.GetKnownPrinterType(CType(CByte(Mid(CmbPrinter.Text, IIndex + 1, IIndex2 - IIndex - 1)), EPrinterType))
			
			' pas de params
			CurrentDevice.Param = ""
			
			' Add to collection if creation, else the printer opened takes the new values (its
			' papers stay)
			If Create Then
				CurrentDevice.AddNew()
			Else
				' The edited printer keeps its existing papers; only the other values are
				' replaced.
				CurrentDevice.Papers = GPrinter.GetPrinter(CShort(Code)).Papers
				GPrinter.GetPrinter(CShort(Code)).Update(CurrentDevice)
			End If
		End If
		
		' Lets the Closing handler save instead of asking for confirmation.
		UserChooseCancel = False
		
		Me.Close()
	End Sub
	
	
	' Select the distant physique printer folder
	'------------------------------------------------------------
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
		
		' Setting txtLocal also raises txtLocal_TextChanged. The combo is rebuilt from the new
		' folder, and it stays empty if that folder fails the season check.
		txtLocal.Text = GUI.GGUI.ShowFolders("", Nothing)
		Connect = txtLocal.Text
		CmbPrinter.Items.Clear()
		charg_combo()
		
		Modify = True
		UpdateContext()
		
	End Sub
	
	' Form is loaded
	'------------------------------------------------------------
	Private Sub mdiPrinterDist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim item As Short
		Dim PrinterItem As String = ""
		
		' Set first so the selection made by charg_combo counts as a change; Modify is reset
		' further down.
		bComponentsLoaded = True
		
		MDIMainWindow.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' Show machine reference
		lblLocalValue.Text = Code
		
		' Load Printer Name & drive
		Dim DeviceCtx As GPrinter = GPrinter.GetPrinter(CShort(Code))
		If Not DeviceCtx Is Nothing Then
			GMaskLib.Text = DeviceCtx.PrinterName
			txtLocal.Text = DeviceCtx.Connection
			Connect = txtLocal.Text
			' Built exactly like the entries in charg_combo, with the same NBSPACE width, so that
			' it can be compared with the combo items.
			PrinterItem = CStr(DeviceCtx.DistantPrinterCode) & "  " & GBasicGBGlobal_definst.GB.Tabul(DeviceCtx.PrinterType.Label, NBSPACE) & " (" & CStr(DeviceCtx.PrinterTypeCode) & ")"
			
		End If
		
		' Load the type of printers
		CmbPrinter.Items.Clear()
		charg_combo()
		
		'Select Item in list box
		For item = 0 To CmbPrinter.Items.Count - 1
			' An empty PrinterItem, meaning no printer was found for Code, never matches. In that
			' case the first entry chosen by charg_combo stays selected.
			If PrinterItem = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbPrinter, item) And PrinterItem <> "" Then
				CmbPrinter.Text = Microsoft.VisualBasic.Compatibility.VB6.GetItemString(CmbPrinter, item)
				' Setting the counter to Count ends the loop after the first match.
				item = CmbPrinter.Items.Count
			End If
		Next item
		
		LoadMessage()
		
		UpdateContext()
		' Changes made while loading do not count as edits. A close without OK is treated as a
		' cancel.
		Modify = False
		UserChooseCancel = True
		
		' Read-only users cannot change anything. UpdateContext exits early for them, so OK stays
		' disabled.
		If ReadOnlyUser Then
			CmdOk.Enabled = False
			cmdSearch.Enabled = False
			GMaskLib.Enabled = False
			txtLocal.Enabled = False
			CmbPrinter.Enabled = False
		End If
		
		MDIMainWindow.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
	' load all the messages (label,...) used by the form
	' Design by choosen language (by Config file)
	'------------------------------------------------------------
	Private Sub LoadMessage()
		
		Text = MMessage.FindMessage(MyDomain, ELabel.ETitle) & " " & Code
		CmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		
		FraId.Text = MMessage.FindMessage(MyDomain, ELabel.ELFraId)
		lblNumero.Text = MMessage.FindMessage(MyDomain, ELabel.ELlblNumero)
		lblLocal.Text = MMessage.FindMessage(MyDomain, ELabel.ELlblDistant)
		
		lblName.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		LblDrive.Text = MMessage.FindMessage(MyDomain, ELabel.ELLblDrive)
		LblNumDist.Text = MMessage.FindMessage(MyDomain, ELabel.ELlblNumDist)
	End Sub
    ''' <summary>
    ''' Typing a name counts as an edit and rechecks whether OK can be enabled.
    ''' </summary>
    Private Sub GMaskLib_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GMaskLib.Change
        Modify = True
        UpdateContext()
    End Sub

    ' Closing the form
    '------------------------------------------------------------
    Private Sub mdiPrinterDist_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim DoClose As Boolean

        DoClose = True

        ' Nothing happens unless there are edits and the user may write.
        If Modify And Not ReadOnlyUser Then
            If UserChooseCancel Then
                ' Ask the user if wants to leave
                DoClose = (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No)
                If DoClose Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' Reached with DoClose still True only when OK was pressed.
            If DoClose Then
                ' save the new device
                DoClose = GDeviceGDevGlobal_definst.GDev.Save
                If Not DoClose Then
                    GUI.GErrorMessage.Display(GDeviceGDevGlobal_definst.GDev.Error, True, "")
                    ' If saving fails, the error is shown and the form stays open. A later close
                    ' is then treated as a cancel again.
                    UserChooseCancel = True
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
    Private Sub mdiPrinterDist_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        MDIMainWindow.MDIs.Remove(MDIKey)

        'If close from list => reopen list
        If UI.ReturnList Then
            ' The list form is reopened only when no other window of this form's type is still
            ' open.
            If MDIMainWindow.IsOpen(Me.GetType) = False Then
                Me.Hide()
                ShowForm(GetType(frmPhysicalPrinterList))
            End If
        End If
    End Sub

    '-- charger Collection --
    ' load all the device type to display in combo list
    '------------------------------------------------------------
    Private Sub charg_combo()
        Dim Printers As GPrinter()
        Dim Printer As GPrinter
        Dim PrinterText As String

        ' With no folder chosen there is nothing to read, and the combo stays empty.
        If Connect = "" Then
            Exit Sub
        End If

        Dim Config As New GBasic.GConfig
        Config.Init(IO.Path.Combine(Connect, "Ini\GSeason.ini"))
        Dim strCodeSeason As String = ""
        Config.ReadString("Season", "Code", "", strCodeSeason, False)
        ' The folder is rejected when its GSeason.ini has no season code or has the same code as
        ' the active season. The message is shown and no printers are listed.
        If strCodeSeason = "" Or strCodeSeason = GBasicGBGlobal_definst.GB.ActiveSeasonCode Then
            MsgBox(MMessage.FindMessage(MyDomain, ELabel.ELNotSeason), , MMessage.FindMessage(MyDomain, ELabel.ELNotSeasonTitle))
            Exit Sub
        End If

        Dim strConnect As String
        ' Remote printers are read from that folder's device file for the active season.
        strConnect = IO.Path.Combine(Connect, "LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GDevice.ini")
        Printers = GGDevice.FindAllDistantPrinters(strConnect)

        For Each Printer In Printers
            PrinterText = CStr(Printer.DistantPrinterCode) & "  " & GBasicGBGlobal_definst.GB.Tabul(Printer.PrinterType.Label, NBSPACE) & " (" & CStr(Printer.PrinterTypeCode) & ")"
            CmbPrinter.Items.Add((PrinterText))
        Next Printer

        ' Selects the first entry. During Load this runs after bComponentsLoaded is set, so it
        ' raises the selection handler.
        If CmbPrinter.Items.Count > 0 Then
            CmbPrinter.SelectedIndex = 0
        End If

    End Sub

    ' update the context of the data is not read only
    '------------------------------------------------------------
    Private Sub UpdateContext()
        Dim bValid As Boolean

        If ReadOnlyUser Then
            Exit Sub
        End If

        bValid = True

        'Check if CmbPrinter & txtLocal isn't empty
        '------------------------------------------------------------
        bValid = bValid And GUIGUIGlobal_definst.GU.IsFieldValid(CmbPrinter.Text <> "", LblNumDist)

        ' OK is enabled only when both a combo entry and a folder are present; each check is
        ' passed its own label control.
        bValid = bValid And GUIGUIGlobal_definst.GU.IsFieldValid(txtLocal.Text <> "", LblDrive)

        CmdOk.Enabled = bValid
    End Sub


    ' update the form
    '------------------------------------------------------------

    Private Sub txtLocal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLocal.TextChanged
        ' Ignores text changes until Load has started; after that, a folder change counts as an
        ' edit.
        If Not bComponentsLoaded Then
            Exit Sub
        End If
        Modify = True
        UpdateContext()
    End Sub
End Class
