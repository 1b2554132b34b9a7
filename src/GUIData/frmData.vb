Imports System.ComponentModel

''' <summary>
''' MDI container of the master-data editors. The menu opens the lists through
''' GGlobal.ShowFormList; each editor registers itself in MDIs under the key taken from MDIKey and
''' removes itself when it closes. Closing the window asks for confirmation and then disconnects
''' the cashier.
''' </summary>
Friend Class frmData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A Visual Basic Collection of the open editors, keyed by the MDIKey text they took.
    ''' </summary>
    Public MDIs As New Collection
    Public MDIKey As Integer

    Public MyStatusBar As GStatusBar
    Public MyForm As New GForm

    ''' <summary>
    ''' Set by main before the window is shown: True for a super admin in the central company,
    ''' who alone may open the company list.
    ''' </summary>
    Public Create As Boolean

    Private Sub frmData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Icon = UpgradeSupport.GGPLApplication_definst.GetApplicationIcon(GPLApplication.ApplicationEnum.GUIData)
        MyForm.Title(GPLApplication.ApplicationEnum.GUIData, GGlobal.UI.Company.Name.Value, "", GGlobal.UI.Cashier.Surname.Value & " " & GGlobal.UI.Cashier.Name.Value)
        MDIKey = 0
        MyStatusBar = New GStatusBar(StatusBar1)
        ' The lists keep their current row here from one opening to the next, under the key of
        ' their message domain (or contract type); an empty row opens a list on its first row.
        GGlobal.CurRows = New Collection
        For Each Key As Integer In [Enum].GetValues(GetType(EUIDataDomain))
            GGlobal.ChangeCurRows(CStr(Key), "")
        Next
        For Each Key As Integer In [Enum].GetValues(GetType(GData.GDeclaration.EContractCUType))
            GGlobal.ChangeCurRows(frmContractList.GetFrmKey(Key), "")
        Next

        mnuCompanyList.Enabled = Create
        mnuTicketingTax.Enabled = GGlobal.UI.Company.UseTax.Value

        ' Non-administrators get the background picture named in the settings, if it can be read.
        If Not GGlobal.UI.Cashier.IsAdmin Then
            On Error Resume Next
            If Trim(GGlobal.UI.PictureName) <> "" Then
                Me.BackgroundImage = System.Drawing.Image.FromFile(GGlobal.UI.PictureName)
            End If
            On Error GoTo 0
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub frmData_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not (GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBExit) = MsgBoxResult.Yes) Then
            eventArgs.Cancel = True
        End If
    End Sub

    Private Sub frmData_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GGlobal.UI.Cashier.Disconnect()
    End Sub

    ''' <summary>
    ''' Matches the exact runtime type of the open editors.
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

    ''' <summary>
    ''' Centres an editor in the client area of this window (the area below the menu and above
    ''' the status bar); an editor larger than that area is put at its top left corner.
    ''' </summary>
    Public Sub CenterMDI(ByVal frm As System.Windows.Forms.Form)
        Dim Area As System.Drawing.Rectangle = Me.ClientRectangle

        Area.Height -= MenuStrip1.Height + StatusBar1.Height
        frm.Left = Math.Max(0, (Area.Width - frm.Width) \ 2)
        frm.Top = Math.Max(0, (Area.Height - frm.Height) \ 2)
    End Sub

    Private Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuWindow_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWindow.DropDownOpening
        mnuWindowCascade.Enabled = MDIs.Count > 0
        mnuWindowCloseAll.Enabled = MDIs.Count > 0
    End Sub

    Private Sub mnuWindowCascade_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWindowCascade.Click
        LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
    End Sub

    ''' <summary>
    ''' ReturnList is switched off while the editors close, so none of them reopens its list.
    ''' Each editor leaves MDIs as it closes, so item 1 is always the next one.
    ''' </summary>
    Private Sub mnuWindowCloseAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWindowCloseAll.Click
        Dim j As Integer
        Dim b As Boolean

        If GGlobal.UI.ReturnList Then
            GGlobal.UI.ReturnList = False
            b = True
        End If
        For j = 1 To MDIs.Count
            MDIs.Item(1).Close()
        Next
        If b Then
            GGlobal.UI.ReturnList = True
        End If
    End Sub

    Private Sub mnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        UpgradeSupport.GUIGUIGlobal_definst.GU.ShowAbout(GPLApplication.ApplicationEnum.GUIData)
    End Sub

    Private Sub mnuConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuConfig.Click
        Dim MyDialog As New frmConfig()

        MyDialog.ShowDialog()
        MyDialog.Dispose()
    End Sub

    Private Sub mnuCompanyList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCompanyList.Click
        GGlobal.ShowFormList(GetType(frmCompanyList))
    End Sub

    Private Sub mnuUserList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUserList.Click
        GGlobal.ShowFormList(GetType(frmUserList))
    End Sub

    Private Sub mnuCashDeskList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCashDeskList.Click
        GGlobal.ShowFormList(GetType(frmCashDeskList))
    End Sub

    Private Sub mnuCashDeskModelList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCashDeskModelList.Click
        GGlobal.ShowFormList(GetType(frmCashDeskModelList))
    End Sub

    Private Sub mnuSiteProfileList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSiteProfileList.Click
        GGlobal.ShowFormList(GetType(frmSiteProfileList))
    End Sub

    Private Sub mnuTicketList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTicketList.Click
        GGlobal.ShowFormList(GetType(frmParamTicketList))
    End Sub

    Private Sub mnuCustomerTypeList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCustomerTypeList.Click
        GGlobal.ShowFormList(GetType(frmCustomerTypeList))
    End Sub

    Private Sub mnuUnitList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUnitList.Click
        GGlobal.ShowFormList(GetType(frmUnitList))
    End Sub

    Private Sub mnuMoreInfoList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMoreInfoList.Click
        GGlobal.ShowFormList(GetType(frmMoreInfoList))
    End Sub

    Private Sub mnuSupportList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSupportList.Click
        GGlobal.ShowFormList(GetType(frmSupportList))
    End Sub

    Private Sub mnuSupportTypeList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSupportTypeList.Click
        GGlobal.ShowFormList(GetType(frmSupportTypeList))
    End Sub

    Private Sub mnuPaperList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPaperList.Click
        GGlobal.ShowFormList(GetType(frmPaperList))
    End Sub

    Private Sub mnuTicketingTax_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTicketingTax.Click
        GGlobal.ShowFormList(GetType(frmTaxList))
    End Sub

    Private Sub mnuCurrencyList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCurrencyList.Click
        GGlobal.ShowFormList(GetType(frmCurrencyList))
    End Sub

    Private Sub mnuRate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRate.Click
        Dim MyDialog As New frmRate()

        MyDialog.ShowDialog()
        MyDialog.Dispose()
    End Sub

    Private Sub mnuPaymentTypeList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPaymentTypeList.Click
        GGlobal.ShowFormList(GetType(frmPaymentTypeList))
    End Sub

    Private Sub mnuAccountList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAccountList.Click
        GGlobal.ShowFormList(GetType(frmAccountList))
    End Sub

    Private Sub mnuContractCustomerList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuContractCustomerList.Click
        GGlobal.ShowFormList(GetType(frmContractCustomerList))
    End Sub

    Private Sub mnuStandardContractList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuStandardContractList.Click
        GGlobal.ShowFormList(GetType(frmStandardContractList))
    End Sub

    Private Sub mnuPaylaterLinearContractList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPaylaterLinearContractList.Click
        GGlobal.ShowFormList(GetType(frmPaylaterLinearContractList))
    End Sub

    Private Sub mnuPaylaterNoLinearContractList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPaylaterNoLinearContractList.Click
        GGlobal.ShowFormList(GetType(frmPaylaterNoLinearContractList))
    End Sub

    Private Sub mnuAdvertList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAdvertList.Click
        GGlobal.ShowFormList(GetType(frmAdvertList))
    End Sub

    Private Sub mnuBackgroundList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBackgroundList.Click
        GGlobal.ShowFormList(GetType(frmBackgroundList))
    End Sub
    Private Sub mnuProfileList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProfileList.Click
        GGlobal.ShowFormList(GetType(frmProfileList))
    End Sub

    Private Sub mnuProductList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProductList.Click
        GGlobal.ShowFormList(GetType(frmTicketList))
    End Sub

    Private Sub mnuProductTypeList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProductTypeList.Click
        GGlobal.ShowFormList(GetType(frmProductTypeList))
    End Sub

    Private Sub mnuPriceGroupList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPriceGroupList.Click
        GGlobal.ShowFormList(GetType(frmPriceGroupList))
    End Sub

    Private Sub mnuPrice_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrice.Click
        GGlobal.ShowFormList(GetType(frmPrice))
    End Sub

    Private Sub mnuGroupList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGroupList.Click
        GGlobal.ShowFormList(GetType(frmGroupList))
    End Sub

    Private Sub mnuInfoListList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInfoListList.Click
        GGlobal.ShowFormList(GetType(frmInfoListList))
    End Sub

    Private Sub mnuPrintingFormatList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintingFormatList.Click
        GGlobal.ShowFormList(GetType(frmPrintingFormatList))
    End Sub

    ''' <summary>
    ''' The receipt window: the receipt printing formats of the company, one a printer type.
    ''' </summary>
    Private Sub mnuReceipt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReceipt.Click
        Dim Window As New mdiReceipt
        Window.Receipt = True
        Window.Show()
    End Sub

    Private Sub mnuPictureLoadedList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPictureLoadedList.Click
        GGlobal.ShowFormList(GetType(frmPictureLoadedList))
    End Sub

    ''' <summary>
    ''' Each calendar item lists the calendars of its type.
    ''' </summary>
    Private Sub mnuCalendar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCalendarDayCode.Click, mnuCalendarActivity.Click, mnuCalendarPrice.Click, mnuCalendarSale.Click, mnuCalendarWeather.Click, mnuCalendarShow.Click, mnuCalendarDefault.Click, mnuCalendarList.Click, mnuCalendarEventAllocation.Click
        Select Case True
            Case eventSender Is mnuCalendarDayCode : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.ECATDayCode
            Case eventSender Is mnuCalendarActivity : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.ECATActivity
            Case eventSender Is mnuCalendarPrice : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.ECATPrice
            Case eventSender Is mnuCalendarSale : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.ECATSale
            Case eventSender Is mnuCalendarWeather : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.ECATWeather
            Case eventSender Is mnuCalendarShow : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.ECATShow
            Case eventSender Is mnuCalendarDefault : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.CalendarDefault
            Case eventSender Is mnuCalendarList : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.CalendarList
            Case eventSender Is mnuCalendarEventAllocation : frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.CalendarEventAllocation
        End Select
        GGlobal.ShowFormList(GetType(frmCalendarList))
    End Sub

End Class
