Imports TorvoZo.ElectronicPaymentInterface
Imports GPrinterFactory
Imports GDriverFactory
Imports GDriverFactory.GPrinterDriverFactory
Imports GDriverFactory.GPaperterminalDriverFactory
Imports GDriverFactory.GPaperterminalDriverFactory.EEpaperterminalParamType
Imports GDriverFactory.GPaperterminalDriver
Imports GDriverFactory.GMifareDriver
Imports TorvoZo.FiscalDeviceInterface
Imports GDriverFactory.GMifareDriverFactory.EMifareParamType

Friend Class frmPhysicalPrinterList
	Inherits System.Windows.Forms.Form
	
	'Type:          Form
	'Description:   Printer List Browser
	'--------------------------------------------------------------------------------------------------------
	'                                       DECLARATIONS
	'--------------------------------------------------------------------------------------------------------
	'--------------------------------------------------------------------------------------------------------
	'                                      CONSTANTS DECLARATION
	'--------------------------------------------------------------------------------------------------------
    Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDPrinterList

	'Colones of Grid
	Private Const ColInt As Short = 0
	Private Const ColType As Short = 1
	Private Const ColLab As Short = 2
    Private Const ColLocal As Short = 3

    ''' <summary>
    ''' These values are passed through CInt as message numbers for MyDomain. Reordering or
    ''' inserting values changes which caption is loaded.
    ''' </summary>
    Private Enum ELabel
        ETitle
        ETDBGNumber
        ETDBGType
        ETDBGLabel
        ETDBGLocal
        ETDBGUndefine
        EDeleteNotPossible
        EDeleteNotPossibleTitle
    End Enum


    '--------------------------------------------------------------------------------------------------------
    '                                      VARIABLES DECLARATION
    '--------------------------------------------------------------------------------------------------------
    Private Suppr As Boolean
	Private PrinterBox As mdiPrinter
	Private PrinterDistBox As mdiPrinterDist
    Private X As GUI.GXArray = New GUI.GXArray

    Private bComponentsLoaded As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
	
	'--------------------------------------------------------------------------------------------------------
	'                                      PRIVATE / PROTECTED METHODS
	'--------------------------------------------------------------------------------------------------------
    'Method:        cmdClose_Click
    'Description:   Process Click Event on Close Button
	'Parameters:    Sender - Button
	'Modified Date: 12/06/01     Go Notes Update
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Read-only users only get the Open button refreshed, so Delete and New keep the state set in Load.
    ''' </summary>
    Private Sub UpdateContext()
        If GGlobal.ReadOnlyUser Then
            cmdOpen.Enabled = (TDBGridPrinter.VisibleRows > 0)
            Exit Sub
        End If

        If (TDBGridPrinter.VisibleRows > 0) Then
            cmdOpen.Enabled = True
            ' A printer whose mdiPrinter window is open cannot be deleted from here.
            If (IsOpen() Is Nothing) Then
                cmdDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
            End If
        Else
            cmdDelete.Enabled = False
            cmdOpen.Enabled = False
        End If
    End Sub

    'Method:        CmdDelete_Click
    'Description:   Process Click Event on Delete Button
    'Parameters:    Sender - Button
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        ' Column 0 holds the 1-based position written by Load_Array, and that text is what is
        ' passed to GetPrinter. An empty grid leaves no row text to convert.
        Dim GMyPrinter As GDevice.GPrinter = GDevice.GPrinter.GetPrinter(CShort(TDBGridPrinter.Columns(ColInt).Text))
        Dim PrintDriver As GDevice.GPrinterDriver
        Dim ErrorMessage As String
        Dim Choice As GUI.GDeclaration.ETypeMessageBox

        Choice = GUI.GDeclaration.ETypeMessageBox.ETMBDelete
        If (GUI.GMessageBox.Display(Choice) = MsgBoxResult.Yes) Then
            ' The printer record is deleted first, but GMyPrinter is still read afterwards for its
            ' type and to build the driver.
            GMyPrinter.Delete() 'Delete Printer Information (Name, Type, etc..)
            ' Suppr is true only for the duration of this reload, so Load_Array resets the
            ' bookmark.
            Suppr = True
            Load_Array()
            Suppr = False
            If GMyPrinter.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.EPTPapterminal Then
                PrintDriver = GGPrinterFactory.CreatePrinterDriver(GMyPrinter)
                If PrintDriver IsNot Nothing Then
                    ErrorMessage = ""
                    ' DeleteConfig runs only when Init succeeds. Dispose is reached either way.
                    If PrintDriver.Init(False, ErrorMessage) Then
                        PrintDriver.DeleteConfig()
                    End If
                    PrintDriver.Dispose()
                End If
            End If

            ' Save runs only after the user has confirmed the deletion.
            UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Save()
        End If

        UpdateContext()
    End Sub

    'Method:        CmdNew_Click
    'Description:   Process Click Event on New Button to create a new printer
    'Parameters:    Sender - Button
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        ' This form never shows the next form itself. It records the form and the action in
        ' GGlobal and then closes.
        GGlobal.FormToShow = New frmNewPrinter
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew

        Me.Close()
    End Sub
	
	'Method:        frmPhysicalPrinterList_Activated
	'Description:   Refreshes the grid and the buttons state
	'Parameters:    Sender - form
    'Modify Date:   12/12/2002
    Private Sub frmPhysicalPrinterList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Any error in this handler is ignored, so the cursor is always reset to the default.
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        TDBGridPrinter.Refresh()
        Me.UpdateContext()

        cmdOpen.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    'Method:        frmPhysicalPrinterList_Load
    'Description:   Process Load Event of the form
    'Parameters:    Sender - Form
    'Modified Date: 10/08/98 Locks Options
    Private Sub frmPhysicalPrinterList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        bComponentsLoaded = True
        Suppr = False

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Load the Message on the screen
        LoadMessage()
        Load_Array()

        ' UpdateContext skips read-only users, so these buttons stay disabled for the life of the
        ' form.
        If GGlobal.ReadOnlyUser Then
            cmdDelete.Enabled = False
            cmdNew.Enabled = False
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    'Method:        LoadMessage
    'Description:   It Loads Message of the Screen into the Current language
    'Modified Date: 12/06/01     Go Notes Update
    Private Sub LoadMessage()
        Dim MyTranslator As GUI.GTranslator

        MyTranslator = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator
        Text = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETitle))

        cmdOpen.Text = MyTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)

        cmdNew.Text = MyTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = MyTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = MyTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = MyTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)

        'TDBGridPrinter Caption
        TDBGridPrinter.Columns(ColInt).Caption = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETDBGNumber))
        'Caption With number
        TDBGridPrinter.Columns(ColType).Caption = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETDBGType))
        'Caption of the Type of the Printer
        TDBGridPrinter.Columns(ColLab).Caption = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETDBGLabel))
        TDBGridPrinter.Columns(ColLocal).Caption = GGlobal.MMessage.FindMessage(MyDomain, CInt(ELabel.ETDBGLocal))
        'Caption of the Physical Name of the Printer
    End Sub

    'Method:        TDBGridPrinter_DblClick
    'Description:   Opens the selected printer
    'Parameters:    Sender
    Private Sub TDBGridPrinter_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGridPrinter.DoubleClick
        ' PerformClick does nothing while cmdOpen is disabled, so double-clicking an empty grid
        ' opens nothing.
        cmdOpen.PerformClick()
    End Sub

    'Method:        cmdOpen_Click
    'Description:   Process Click Event on Open Button to modify Printer information
    'Parameters:    Sender - Button
    'Modified Date: 12/06/01     Go Notes Update
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim Printer As mdiPrinter = IsOpen()
        If Printer IsNot Nothing Then
            'if not display the Focus on the already opened form
            GGlobal.FormToShow = Printer
            GGlobal.ShowAction = GGlobal.EShowAction.EFocusMdi
        Else
            GGlobal.ShowAction = GGlobal.EShowAction.EShowMdi
            'It is not open, then create new one...
            'we access to the information linked with the title in order to open mdiPrinter
            'The current printer
            Dim MyPrinter As GDevice.GPrinter = GDevice.GPrinter.GetPrinter(CShort(TDBGridPrinter.Columns(ColInt).Text))
            ' Local printers open in mdiPrinter. Other printers open in mdiPrinterDist, which
            ' receives the column text as its code.
            If MyPrinter.IsLocal Then
                PrinterBox = New mdiPrinter
                PrinterBox.Printer = GDevice.GPrinter.GetPrinter(CInt(TDBGridPrinter.Columns(ColInt).Text))
                PrinterBox.Create = False

                GGlobal.FormToShow = PrinterBox
            Else
                PrinterDistBox = New mdiPrinterDist
                PrinterDistBox.Code = TDBGridPrinter.Columns(ColInt).Text
                PrinterDistBox.Create = False

                GGlobal.FormToShow = PrinterDistBox
            End If
        End If

        Me.Close()
    End Sub

    'Method:        IsOpen
    'Description:   Check if the Printer is in the Collection
    'Return Value:  mdiPrinter (the already opened form or Nothing)
    'Created Date:  05/01/00
    'Modified Date: 12/06/01     Go Notes Update
    '               08/02/01
    Private Function IsOpen() As mdiPrinter
        Dim I As Object
        Dim printerCode As String = TDBGridPrinter.Columns(ColInt).Text
        ' Only exact mdiPrinter windows are matched, so an open mdiPrinterDist is never found
        ' here. The match is a string comparison of LocalPrinterCode against the column text.
        For Each I In GGlobal.MDIMainWindow.MDIs
            If I.GetType Is GetType(mdiPrinter) Then
                Dim tmp As mdiPrinter = CType(I, mdiPrinter)
                If tmp.Printer IsNot Nothing AndAlso tmp.Printer.LocalPrinterCode = printerCode Then
                    Return tmp
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Sub Load_Array()
        Dim Param, Param2 As String
        Dim pos As Integer
        ' Each row holds, in order, its 1-based position, type label, printer name and port or
        ' connection. The Col constants must match these indexes, and the printer order is assumed
        ' to be the same in both GetAllPrinters calls.
        X.Redim(0, GDevice.GPrinter.GetAllPrinters.Length - 1, 0, 6)
        Dim i As Integer = 0
        For Each G As GDevice.GPrinter In GDevice.GPrinter.GetAllPrinters
            X.Value(i, 0) = i + 1
            X.Value(i, 1) = G.PrinterType.Label
            X.Value(i, 2) = G.PrinterName
            If G.IsLocal Then
                Param2 = ""
                Param = G.Param
                ' Only the first comma splits the text. For example, "COM1,9600,8" gives Param
                ' "COM1" and Param2 "9600,8".
                pos = InStr(1, Param, ",")
                If pos > 0 Then
                    Param2 = Mid(Param, pos + 1)
                    Param = Strings.Left(Param, pos - 1)
                End If

                ' A leading underscore is stripped from the part before the comma, so "_LPT1,X"
                ' shows "LPT1". "DISC,C:\out" and "KB,C:\out" both show "C:\out". "USB,2" shows
                ' "USB:2" and a bare "USB" shows "USB". A bare "DISC" or "KB" shows an empty
                ' string.
                If Strings.Left(Param, 1) = "_" Then
                    Param = Mid(Param, 2)
                ElseIf Param = "DISC" Then
                    Param = Param2
                ElseIf Param = "KB" Then
                    Param = Param2
                ElseIf Param = "USB" Then
                    If Param2 <> "" Then
                        Param = Param & ":" & Param2
                    End If
                End If
                X.Value(i, 3) = Param
            Else
                X.Value(i, 3) = G.Connection
            End If
            i += 1
        Next G

        X.BindToGrid(TDBGridPrinter)
        ' After a delete, the row positions shift, so the selection is moved back to the first
        ' row.
        If Suppr Then TDBGridPrinter.Bookmark = 0

        TDBGridPrinter.Refresh()
    End Sub
End Class
