' A dialog for choosing the Windows printer that GDev stores as its IWinPrinter. On load it shows
' the Windows default printer, lists the installed printers and selects the one already stored. OK
' stores the selection and saves. Closing with a pending change and a cancel request asks for
' confirmation first. Read-only users see the values but cannot change them.
Imports GUI
Imports GUI.GForm
Imports GUI.GDeclaration
Imports GDevice
Imports TorvoZo.Windows.Forms
Imports System.Windows.Forms.GBasicForm
Imports System.Drawing.Printing

Friend Class frmWinPrinters
    Inherits System.Windows.Forms.Form

#Region "Constants"

    ''' <summary>
    ''' Message numbers within the EUIDWinPrinters domain, used by LoadMessage for the title and
    ''' labels.
    ''' </summary>
    Private Enum EfrmWinPrinters
        ETitle = 0
        ElblDefaultPrinter = 1
        ElblIWinPrinter = 2
    End Enum

#End Region 'Constants

#Region "Variables"
    Private Const MyDomain As EUIDeviceDomain = EUIDeviceDomain.EUIDWinPrinters

    Private IWinPrinterName As String
    Private Modify As Boolean
    Private UserChooseCancel As Boolean
    ''' <summary>
    ''' Set at the start of Load so selection changes made while the list is filled are not ignored.
    ''' </summary>
    Private bComponentsLoaded As Boolean
#End Region 'Variables

    ''' <summary>
    ''' Any selection change after Load starts marks the form as modified.
    ''' </summary>
    Private Sub cmbIWinPrinter_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbIWinPrinter.SelectedIndexChanged
        If Not bComponentsLoaded Then
            Exit Sub
        End If
        Modify = True
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        UserChooseCancel = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click( _
        ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) _
        Handles cmdOK.Click

        If (cmbIWinPrinter.SelectedIndex >= 0) Then
            ' Stores the chosen name through GDev and saves at once; with no selection the dialog
            ' just closes.
            GDeviceGDevGlobal_definst.GDev.AddNewIWinPrinter(CStr(cmbIWinPrinter.Items.Item(cmbIWinPrinter.SelectedIndex())))
            GDeviceGDevGlobal_definst.GDev.Save()
        End If

        ' Cleared so the Closing handler neither asks for confirmation nor saves a second time.
        Modify = False
        UserChooseCancel = False
        Me.Close()
    End Sub

    Private Sub loadCmbPrinters()
        Dim key As Short
        Dim keycur As Short
        Dim appdefaultprinter As String
        Dim strEachPrinter As String
        Dim PrintSettings As New PrinterSettings
        'Find out Windows default printer
        appdefaultprinter = PrintSettings.PrinterName
        lblDefaultPrinterName.Text = "-"
        lblDefaultPrinterName.Text = appdefaultprinter
        IWinPrinterName = GDeviceGDevGlobal_definst.GDev.FindIWinPrinter()

        For Each strEachPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            Me.cmbIWinPrinter.Items.Add(strEachPrinter)
            If (strEachPrinter = IWinPrinterName) Then
                ' The item is added before its index is selected, so the index is valid. Selecting
                ' it fires the change handler, which is why Load resets Modify afterwards.
                cmbIWinPrinter.SelectedIndex = key
            End If
            If strEachPrinter = appdefaultprinter Then
                keycur = key
            End If
            key = key + 1
        Next
    End Sub

    ''' <summary>
    ''' Acts only when something changed and the user may edit. On a cancel request the user is
    ''' asked to confirm; answering No cancels the close and keeps the form open. Without a cancel
    ''' request, a pending change is saved.
    ''' </summary>
    Private Sub frmSupportList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim [Continue] As Boolean = True

        If Modify And Not ReadOnlyUser Then
            If UserChooseCancel Then
                [Continue] = (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No)
                If [Continue] Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            If [Continue] Then
                [Continue] = GDeviceGDevGlobal_definst.GDev.Save()
            End If
        End If
    End Sub

    Private Sub frmWinPrinters_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        bComponentsLoaded = True
        LoadMessage()
        loadCmbPrinters()

        ' Undoes the Modify flag set when the stored printer was selected during loading.
        Modify = False
        ' Closing by any means other than OK is treated like Cancel.
        UserChooseCancel = True

        If GUIDevice.ReadOnlyUser Then
            cmdOK.Enabled = False
            cmbIWinPrinter.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The title and labels come from the message database opened in GGUIDevice.Init; the button
    ''' captions come from the GUI's global translator.
    ''' </summary>
    Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(EUIDeviceDomain.EUIDWinPrinters, EfrmWinPrinters.ETitle)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        Me.lblDefaultPrinter.Text = MMessage.FindMessage(EUIDeviceDomain.EUIDWinPrinters, EfrmWinPrinters.ElblDefaultPrinter)
        Me.lblIWinPrinter.Text = MMessage.FindMessage(EUIDeviceDomain.EUIDWinPrinters, EfrmWinPrinters.ElblIWinPrinter)
    End Sub

End Class
