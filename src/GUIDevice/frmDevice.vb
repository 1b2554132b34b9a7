' The form is the MDI main window for device configuration. On load it titles itself with the
' company and cashier, translates its menu and toolbar texts, shows a background image for
' non-admin cashiers and reflects the touch-screen setting. Menu items and toolbar buttons either
' open a configuration dialog modally or open a list window by type through GGlobal.ShowForm, and
' several pairs share a target such as ConfigCamera. MDIs is read as the collection of open child
' windows by the Window menu, Close All and IsOpen. Closing asks for confirmation and clears
' ReturnList, and only a completed close disconnects the cashier.
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility
Imports GBasic
Imports GUI
Imports GSafe

Friend Class frmDevice
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every FindMessage call in LoadMessages pairs this domain with an ELabel number, so all texts
    ''' come from the device domain.
    ''' </summary>
    Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDDevice

    ''' <summary>
    ''' Each value is the message number looked up in MyDomain, not a menu position.
    ''' </summary>
    Private Enum ELabel
        EmnuConfiguration = 1
        EmnuOption = 2
        EmnuExport = 3
        EmnuDeviceExit = 4
        EmnuPrinters = 5
        EmnuReaders = 6
        EmnuSupports = 7
        EmnuWindow = 8
        EmnuWindowCascade = 9
        EmnuWindowCloseAll = 10
        EmnuHelp = 11
        EmnuAbout = 12
        EmnuOther = 13
        EmnuPhotoDevice = 14
        EmnuPTDevice = 15
        EmnuDisplay = 16
        EmnuHelpSummary = 17
        EmnuWinPrinters = 18
        EmnuTouchScreen = 19
        EmnuCashDrawer = 20
        EmnuFiscalDevice = 21
    End Enum


    ''' <summary>
    ''' Close All closes Item(1) once for each entry counted when its loop starts, so each child
    ''' window is expected to leave this collection as it closes.
    ''' </summary>
    Public MDIs As New Collection
    ''' <summary>
    ''' Set to 0 on load to select the main MDI.
    ''' </summary>
    Public MDIKey As Integer

    ''' <summary>
    ''' Wraps StatusBar1 and is created during load.
    ''' </summary>
    Public MyStatusBar As GStatusBar
    Public MyForm As New GForm

    Private Sub frmDevice_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim MyLocale As Globalization.CultureInfo
        Dim MyPicture As System.Drawing.Image

        ' MyForm is bound to this form before its Title call further down.
        MyForm.Frm = Me
        ' Stays a wait cursor for the whole load and goes back to the default at the end of the
        ' handler.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        '--- Récupération de l'Icon depuis le ressource
        Me.Icon = GPLApplication.GetApplicationIcon(GPLApplication.ApplicationEnum.gmGUIDevice)
        '--- Chargement des messages pour le menu.
        LoadMessages()
        'Language
        MyLocale = GGlobal.UI.Cashier.GetMyLanguage()
        'Formes
        MyForm.Title(GPLApplication.ApplicationEnum.gmGUIDevice, GGlobal.UI.Company.Name.Value, GGlobal.UI.Cashier.Surname.Value & " " & GGlobal.UI.Cashier.Name.Value, "")
        '-- La variable indiquand si la Form Mère a été chargé : Pour Prog WinBarCode.
        GGlobal.IsMDILoad = True
        'Sélection du MDI principal
        MDIKey = 0
        'Sélection de la StatusBar du MDI principal
        MyStatusBar = New GStatusBar(StatusBar1)
        'Chargement du Fond d'écran
        If Not GGlobal.UI.Cashier.IsAdmin Then
            'Chargement d'une image
            On Error Resume Next
            ' Only non-admin cashiers get a background image. A blank or spaces-only name skips
            ' it, and under Resume Next an unreadable or missing file leaves the default
            ' background while the load carries on.
            If Trim(GGlobal.UI.PictureName) <> "" Then
                MyPicture = System.Drawing.Image.FromFile(GGlobal.UI.PictureName)
                Me.BackgroundImage = MyPicture
            End If
            ' Restores normal error handling so later steps of the load are not silently skipped.
            On Error GoTo 0
        End If

        'Vérification s'il faut utiliser le TouchScreen
        mnuTouchScreen.Checked = GDeviceGDevGlobal_definst.GDev.TouchScreenIsUsed()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub frmDevice_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancel holds the Boolean as a Short: True becomes -1 and converts back to True when
        ' written to eventArgs.
        Dim Cancel As Short = eventArgs.Cancel
        Dim Rep As GUI.GDeclaration.ETypeMessageBox

        Rep = GUI.GDeclaration.ETypeMessageBox.ETMBExit

        ' Any answer other than Yes keeps the program open; ReturnList is touched only when
        ' nothing has cancelled the close.
        If Not (GMessageBox.Display(Rep) = MsgBoxResult.Yes) Then
            Cancel = True
        ElseIf Not Cancel Then
            ' The windows close with the program, as Close All closes them: none returns to its list.
            GGlobal.UI.ReturnList = False
        End If
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmDevice_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Closed runs only after the confirmation in Closing let the close go through, so the
        ' cashier is disconnected only on a real exit.
        GGlobal.UI.Cashier.Disconnect()
    End Sub


    ''' <summary>
    ''' The application enum selects which program the About box describes.
    ''' </summary>
    Public Sub mnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        GUIGUIGlobal_definst.GU.ShowAbout(GPLApplication.ApplicationEnum.gmGUIDevice)

    End Sub

    ''' <summary>
    ''' Each click builds a new dialog and blocks the main window until it is closed.
    ''' </summary>
    Public Sub mnuDisplay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDisplay.Click
        Dim MyDialog As New frmDisplay()

        MyDialog.ShowDialog()
    End Sub

    Public Sub mnuHelpSummary_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpSummary.Click
        With GGlobal.MHelp
            ' The help viewer receives this window's handle narrowed to a 32-bit integer.
            .Display(Me.Handle.ToInt32)
        End With

    End Sub

    Public Sub mnuOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOption.Click
        '--- Configuration---
        Dim MyDialog As New frmConfig()

        MyDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' List windows are opened by type through GGlobal.ShowForm instead of as modal dialogs.
    ''' </summary>
    Public Sub mnuPrinters_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrinters.Click
        '--- Printers list ---
        GGlobal.ShowForm(GetType(frmPhysicalPrinterList))
    End Sub

    Public Sub mnuReaders_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReaders.Click
        '--- Readers list ---
        GGlobal.ShowForm(GetType(frmReaderList))
    End Sub

    Public Sub mnuSupports_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSupports.Click
        '--- Supports list ---
        Dim MyDialog As New frmSupportList
        MyDialog.ShowDialog()
    End Sub

    Public Sub mnuWinPrinters_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWinPrinters.Click
        '--- WinDriver Printers list ---
        Dim MyDialog As New frmWinPrinters()

        MyDialog.ShowDialog()
    End Sub

    Public Sub mnuPhotoDevice_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPhotoDevice.Click
        '--- Photo device list ---
        ConfigCamera()
    End Sub

    ''' <summary>
    ''' The camera chosen is GDevice's ([Camera] of GDevice.ini, which GMPhoto reads); Cancel
    ''' keeps the one there was.
    ''' </summary>
    Private Sub ConfigCamera()
        Dim Camera As New GDevice.GCamera
        Dim Index As Integer = -1
        ' Index stays -1 when no camera is found, otherwise it takes that camera's driver number.
        ' After ShowConfig returns True, Index is stored together with the found camera's
        ' DirectShow flag, or a fresh GCamera's when none was found, and only then saved.
        If GDeviceGDevGlobal_definst.GDev.FindCamera(Camera) Then Index = Camera.NumDriver
        If frmConfigCamera.ShowConfig(Index) Then
            GDeviceGDevGlobal_definst.GDev.AddNewCamera(Index, Camera.DirectShow)
            GDeviceGDevGlobal_definst.GDev.Save()
        End If
    End Sub

    Public Sub mnuPTDevice_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPTDevice.Click
        '--- Payment Terminal device list ---
        Dim MyDialog As New frmPTDevice()

        MyDialog.ShowDialog()
    End Sub


    ''' <summary>
    ''' Exit goes through Close, so the confirmation in the Closing handler still applies.
    ''' </summary>
    Public Sub mnuDeviceExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceExit.Click
        Me.Close()

    End Sub

    Public Sub mnuWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWindow.Click
        '--- MAIN MENU Window ---
        If MDIs.Count <= 0 Then
            ' The state is recomputed on each click of the Window menu: with MDIs empty, Cascade
            ' and Close All are greyed out.
            mnuWindowCascade.Enabled = False
            mnuWindowCloseAll.Enabled = False
        Else
            mnuWindowCascade.Enabled = True
            mnuWindowCloseAll.Enabled = True
        End If
    End Sub

    Public Sub mnuWindowCascade_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWindowCascade.Click
        '--- MAIN MENU Window Cascade ---
        LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
    End Sub

    Public Sub mnuWindowCloseAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWindowCloseAll.Click
        '--- MAIN MENU Window Close all windows ---
        Dim j As Integer
        Dim b As Boolean

        ' ReturnList is lowered while the windows close, and b records that it has to be raised
        ' again afterwards.
        If GGlobal.UI.ReturnList Then
            GGlobal.UI.ReturnList = False
            b = True
        End If
        ' Count is read once. With three windows the loop runs three times, each time closing
        ' whatever is first, so indexes never run past the shrinking collection.
        For j = 1 To MDIs.Count
            MDIs.Item(1).Close()
        Next
        If b Then
            GGlobal.UI.ReturnList = True
        End If
    End Sub


    ''' <summary>
    ''' Each menu text is fetched by its ELabel number within MyDomain, so renumbering the enum
    ''' changes which message appears.
    ''' </summary>
    Private Sub LoadMessages()

        '--- MAIN MENU Configuration ---
        Me.mnuConfiguration.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuConfiguration)
        '--- MAIN MENU Option ---
        Me.mnuOption.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuOption)
        '--- MAIN MENU Exit ---
        Me.mnuDeviceExit.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuDeviceExit)
        '--- MAIN MENU Printers ---
        Me.mnuPrinters.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuPrinters)
        '--- MAIN MENU Readers ---
        Me.mnuReaders.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuReaders)
        '--- MAIN MENU Supports ---
        Me.mnuSupports.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuSupports)
        '--- MAIN MENU Other ---
        Me.mnuOther.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuOther)
        '--- MAIN MENU PhotoDevice ---
        Me.mnuPhotoDevice.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuPhotoDevice)
        '--- MAIN MENU PTDevice ---
        Me.mnuPTDevice.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuPTDevice)
        '--- MAIN MENU Display ---
        Me.mnuDisplay.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuDisplay)
        '--- MAIN MENU WinPrinters ---
        Me.mnuWinPrinters.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuWinPrinters)
        '--- MAIN MENU TouchScreen ---
        Me.mnuTouchScreen.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuTouchScreen)
        '--- MAIN MENU CashDrawer ---
        Me.mnuCashDrawer.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuCashDrawer)
        '--- MAIN MENU Window ---
        Me.mnuWindow.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuWindow)
        '--- MAIN MENU Window Cascade ---
        Me.mnuWindowCascade.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuWindowCascade)
        '--- MAIN MENU Window Close all windows ---
        Me.mnuWindowCloseAll.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuWindowCloseAll)

        Me.mnuHelpSummary.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuHelpSummary)

        Me.mnuAbout.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuAbout)

        '--- MAIN MENU FiscalDevice ---
        Me.mnuFiscalDevice.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuFiscalDevice)

        ' The tooltips reuse the matching menu messages but pass them through the translator's
        ' GetCleanMessage, unlike the menu texts, which are used as returned.
        With GUIGUIGlobal_definst.GU.Translator
            Me.ToolStripButtonConfig.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuOption))
            Me.ToolStripButtonPrinter.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuPrinters))
            Me.ToolStripButtonReader.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuReaders))
            Me.ToolStripButtonSupport.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuSupports))
            Me.ToolStripButtonPaymentReader.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuPTDevice))
            Me.ToolStripButtonCamera.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuPhotoDevice))
            Me.ToolStripButtonWindowPrinter.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuWinPrinters))
            Me.ToolStripButtonDisplay.ToolTipText = .GetCleanMessage(GGlobal.MMessage.FindMessage(MyDomain, ELabel.EmnuDisplay))
        End With
    End Sub


    ''' <summary>
    ''' The match uses the exact runtime type with Is, so an instance of a derived form does not
    ''' count, and an empty MDIs gives False.
    ''' </summary>
    Public Function IsOpen(ByVal mdiType As System.Type) As Boolean
        Dim o As Object

        For Each o In MDIs
            If o.GetType() Is mdiType Then
                Return True
            End If
        Next o
        IsOpen = False
    End Function

    Private Sub ToolStripButtonConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonConfig.Click
        ' The toolbar buttons mirror their menu items and open the same dialogs or lists.
        Dim MyDialog As System.Windows.Forms.Form = New frmConfig()

        MyDialog.ShowDialog()
    End Sub

    Private Sub ToolStripButtonPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrinter.Click
        GGlobal.ShowForm(GetType(frmPhysicalPrinterList))
    End Sub

    Private Sub ToolStripButtonReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonReader.Click
        GGlobal.ShowForm(GetType(frmReaderList))
    End Sub

    Private Sub ToolStripButtonSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSupport.Click
        Dim MyDialog As System.Windows.Forms.Form = New frmSupportList
        MyDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shares ConfigCamera with the menu item, so both paths keep the existing camera on Cancel.
    ''' </summary>
    Private Sub ToolStripButtonCamera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCamera.Click
        ConfigCamera()
    End Sub

    Private Sub ToolStripButtonPaymentReader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPaymentReader.Click
        Dim MyDialog As System.Windows.Forms.Form = New frmPTDevice()

        MyDialog.ShowDialog()
    End Sub

    Private Sub ToolStripButtonDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonDisplay.Click
        Dim MyDialog As System.Windows.Forms.Form = New frmDisplay()

        MyDialog.ShowDialog()
    End Sub

    Private Sub ToolStripButtonWindowPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonWindowPrinter.Click
        Dim MyDialog As System.Windows.Forms.Form = New frmWinPrinters()

        MyDialog.ShowDialog()
    End Sub

    Private Sub mnuTouchScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTouchScreen.Click
        ' A read-only user leaves the check mark and the setting unchanged. Otherwise the mark is
        ' flipped first and its new state is what AddNewTouchScreen records.
        If GGlobal.ReadOnlyUser Then Exit Sub
        mnuTouchScreen.Checked = Not mnuTouchScreen.Checked
        GDeviceGDevGlobal_definst.GDev.AddNewTouchScreen(mnuTouchScreen.Checked)
    End Sub

    Private Sub mnuCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCashDrawer.Click
        Dim MyDialog As New frmCashDrawer()

        MyDialog.ShowDialog()
    End Sub

    Private Sub ToolStripButtonCashDrawer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCashDrawer.Click
        Dim MyDialog As New frmCashDrawer()

        MyDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' The fiscal device dialog is reached only from this menu item; no toolbar button in this form
    ''' opens it.
    ''' </summary>
    Private Sub mnuFiscalDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFiscalDevice.Click
        Dim frmFiscalDevice As New frmFiscalDevice

        frmFiscalDevice.ShowDialog()
    End Sub

End Class
