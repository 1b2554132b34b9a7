' Lets the user assign a printer and paper source to each support for printing and for cancelling,
' and a reader and source to each view support. Load fetches three lists for the current company
' and binds each to its own grid. The FormatText handlers draw each cell from the bound list item.
' The ButtonClick handlers open a picker, replace that row's item with a new object and set
' Modify. OK saves all three lists and then the device configuration, while closing with Modify
' set asks for confirmation first.
Option Strict Off
Option Explicit On

Imports GSafe.GSafeException
Imports System.ComponentModel

Friend Class frmSupportList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' These values are used both as grid column indexes in LoadMessage and as the values compared
	''' with e.ColIndex and tdbg.Col, so they must follow the column order of the print and cancel
	''' grids.
	''' </summary>
	Private Enum PrintCol
		Support = 0
		Printer
		Source
	End Enum

	''' <summary>
	''' Column indexes for the view grid, used the same way as PrintCol.
	''' </summary>
	Private Enum ViewCol
		Support = 0
		Reader
		Source
	End Enum

	''' <summary>
	''' Message numbers passed to FindMsg; after ColSupport = 2 the values count up, so ColPrinter
	''' is 3, tabPrint is 6 and SelectReader is 11.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		' Message
		ColSupport = 2
		ColPrinter
		ColSource
		ColReader
		' Labels
		tabPrint
		tabView
		SelectPrinter
        SelectPaper
        tabCancel
        SelectReader
	End Enum
	
	
    ''' <summary>
    ''' These lists are the grids' data sources, and the click handlers replace items in them
    ''' directly, so cmdOK_Click saves the edited rows.
    ''' </summary>
    Private _printList As List(Of GSPrintSupport)
    Private _cancelList As List(Of GSPrintSupport)
    Private _viewList As List(Of GSViewSupport)

	''' <summary>
	''' Set by every accepted pick, cleared by Load and OK, and read by the Closing handler to
	''' decide whether to ask before closing.
	''' </summary>
	Private Modify As Boolean
	
	Private bComponentsLoaded As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
	
	''' <summary>
	''' Looks up a label of this form in message group 4 by its ELabel number.
	''' </summary>
	Private Shared Function FindMsg(ByVal num As ELabel) As String
		Return GGlobal.MMessage.FindMessage(4, num)
	End Function

    ''' <summary>
    ''' Shared by the print and cancel grids, since both are bound to a List(Of GSPrintSupport); the
    ''' row index maps straight into the bound list.
    ''' </summary>
    Private Sub tdbgPrintSupport_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbgPrintSupport.FormatText, tdbgCancel.FormatText
        Dim tdbg As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        If e.Row < 0 Then
            Exit Sub
        End If
        Dim list As List(Of GSPrintSupport) = CType(tdbg.DataSource, List(Of GSPrintSupport))
        Dim printSupport As GSPrintSupport = list.Item(e.Row)
        Select Case e.ColIndex
            Case PrintCol.Support
                ' The support code goes through GB.Tabul with 5, then a space and the label are
                ' appended.
                e.Value = GBasicGBGlobal_definst.GB.Tabul(printSupport.Support.Code.Value, 5) + " " + printSupport.Support.Label.Value
            Case PrintCol.Printer
                If printSupport.Printer Is Nothing Then
                    e.Value = ""
                Else
                    e.Value = printSupport.Printer.ToString
                End If
            Case PrintCol.Source
                If printSupport.PrinterSource Is Nothing Then
                    e.Value = ""
                Else
                    e.Value = printSupport.PrinterSource.ToString
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Acts on the grid's current cell, not on the column in the event arguments, and covers both
    ''' print grids.
    ''' </summary>
    Private Sub tdbgPrintSupport_ButtonClick( _
                                              ByVal eventSender As Object, _
                                              ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs _
                                             ) Handles tdbgPrintSupport.ButtonClick, tdbgCancel.ButtonClick
        Dim tdbg As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(eventSender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Dim row As Integer = tdbg.Row
        If row < 0 Then
            Exit Sub
        End If
        Dim list As List(Of GSPrintSupport) = CType(tdbg.DataSource, List(Of GSPrintSupport))
        Dim printSupport As GSPrintSupport = list.Item(row)
        Select Case tdbg.Col
            Case PrintCol.Printer
                Dim [lib] As String = FindMsg(ELabel.SelectPrinter)
                ' A Nothing result means the picker was dismissed, and the row is left as it was.
                Dim prt As Object = frmDBList.ShowList(tdbg, [lib], printSupport.GetPrinterList, printSupport.Printer, True)
                Me.Refresh()
                If prt Is Nothing Then
                    Exit Sub
                End If
                ' An empty-string result is turned into Nothing, so the new item is built with no
                ' printer.
                If prt Is String.Empty Then
                    prt = Nothing
                End If
                ' The new item is built from the support and the chosen printer only, so the
                ' previous source is not passed on; RefetchRow then redraws the row through
                ' FormatText.
                list.Item(row) = New GSPrintSupport(printSupport.Support, CType(prt, GDevice.GPrinter))
                tdbg.RefetchRow()
                Modify = True
            Case PrintCol.Source
                ' When there is no source array, the picker is never opened.
                Dim wsList As GDevice.PrinterSource() = printSupport.GetPrinterSources
                If wsList Is Nothing Then
                    Exit Sub
                End If
                Dim [lib] As String = FindMsg(ELabel.SelectPaper)
                Dim src As Object = frmDBList.ShowList(tdbg, [lib], wsList, printSupport.PrinterSource, False)
                Me.Refresh()
                If src Is Nothing Then
                    Exit Sub
                End If
                ' Keeps the support and printer and swaps in the chosen source.
                list.Item(row) = New GSPrintSupport(printSupport.Support, printSupport.Printer, CType(src, GDevice.PrinterSource))
                tdbg.RefetchRow()
                Modify = True
        End Select
    End Sub
    Private Sub tdbgViewSupport_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbgViewSupport.FormatText
        Dim tdbg As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        If e.Row < 0 Then
            Exit Sub
        End If
        Dim list As List(Of GSViewSupport) = CType(tdbg.DataSource, List(Of GSViewSupport))
        Dim viewSupport As GSViewSupport = list.Item(e.Row)
        Select Case e.ColIndex
            Case ViewCol.Support
                e.Value = GBasicGBGlobal_definst.GB.Tabul(viewSupport.Support.Code.Value, 5) + " " + viewSupport.Support.Label.Value
            Case ViewCol.Reader
                If viewSupport.Reader Is Nothing Then
                    e.Value = ""
                Else
                    e.Value = viewSupport.Reader.ToString
                End If
            ' A source equal to ENone is shown blank, just like a missing one.
            Case ViewCol.Source
                If viewSupport.ReaderSource Is Nothing OrElse _
                viewSupport.ReaderSource.Value = GDevice.GDeclaration.EPaperSource.ENone Then
                    e.Value = ""
                Else
                    e.Value = viewSupport.ReaderSource.ToString
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Works like the print handler but on reader items; changing the reader likewise builds an
    ''' item without the previous source.
    ''' </summary>
    Private Sub tdbgViewSupport_ButtonClick( _
                                             ByVal eventSender As Object, _
                                             ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs _
                                            ) Handles tdbgViewSupport.ButtonClick
        Dim tdbg As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(eventSender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Dim row As Integer = tdbg.Row
        If row < 0 Then
            Exit Sub
        End If
        Dim list As List(Of GSViewSupport) = CType(tdbg.DataSource, List(Of GSViewSupport))
        Dim viewSupport As GSViewSupport = list.Item(row)
        Select Case tdbg.Col
            Case ViewCol.Reader
                Dim [lib] As String = FindMsg(ELabel.SelectReader)
                Dim rdr As Object = frmDBList.ShowList(tdbg, [lib], viewSupport.GetReaderList, viewSupport.Reader, True)
                Me.Refresh()
                If rdr Is Nothing Then
                    Exit Sub
                End If
                If rdr Is String.Empty Then
                    rdr = Nothing
                End If
                list.Item(row) = New GSViewSupport(viewSupport.Support, CType(rdr, GDevice.GReader))
                tdbg.RefetchRow()
                Modify = True
            Case ViewCol.Source
                ' Reader sources use the same PrinterSource type and the same paper-selection
                ' title as printer sources.
                Dim wsList As GDevice.PrinterSource() = viewSupport.GetReaderSources
                If wsList Is Nothing Then
                    Exit Sub
                End If
                Dim [lib] As String = FindMsg(ELabel.SelectPaper)
                Dim src As Object = frmDBList.ShowList(tdbg, [lib], wsList, viewSupport.ReaderSource, False)
                Me.Refresh()
                If src Is Nothing Then
                    Exit Sub
                End If
                list.Item(row) = New GSViewSupport(viewSupport.Support, viewSupport.Reader, CType(src, GDevice.PrinterSource))
                tdbg.RefetchRow()
                Modify = True
        End Select
    End Sub


	''' <summary>
	''' Button captions come from the global GUI messages, while the tabs and column captions come
	''' from group 4; both print grids share the same three captions.
	''' </summary>
	Private Sub LoadMessage()
		Text = FindMsg(ELabel.ETitle)
		cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		_tabPrint.Text = FindMsg(ELabel.tabPrint)
        _tabCancel.Text = FindMsg(ELabel.tabCancel)
        _tabView.Text = FindMsg(ELabel.tabView)
		tdbgPrintSupport.Columns(PrintCol.Support).Caption = FindMsg(ELabel.ColSupport)
		tdbgPrintSupport.Columns(PrintCol.Printer).Caption = FindMsg(ELabel.ColPrinter)
		tdbgPrintSupport.Columns(PrintCol.Source).Caption = FindMsg(ELabel.ColSource)
		tdbgCancel.Columns(PrintCol.Support).Caption = FindMsg(ELabel.ColSupport)
		tdbgCancel.Columns(PrintCol.Printer).Caption = FindMsg(ELabel.ColPrinter)
		tdbgCancel.Columns(PrintCol.Source).Caption = FindMsg(ELabel.ColSource)
        tdbgViewSupport.Columns(ViewCol.Support).Caption = FindMsg(ELabel.ColSupport)
        tdbgViewSupport.Columns(ViewCol.Reader).Caption = FindMsg(ELabel.ColReader)
        tdbgViewSupport.Columns(ViewCol.Source).Caption = FindMsg(ELabel.ColSource)
    End Sub
    ''' <summary>
    ''' Closing this way still runs frmSupportList_Closing, so unsaved picks trigger the prompt.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
	End Sub
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' Passes the window handle as a 32-bit integer along with the topic file name.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32(), "GUIDevice_Support.htm")
    End Sub

    ''' <summary>
    ''' Saves print, then cancel, then view supports, and finally calls GDev.Save; Modify is cleared
    ''' before Close so the closing prompt is skipped.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        GSPrintSupport.SaveSupports(_printList, GDevice.GDeclaration.SupportTypeEnum.Print)
        GSPrintSupport.SaveSupports(_cancelList, GDevice.GDeclaration.SupportTypeEnum.Cancel)
        GSViewSupport.SaveSupports(_viewList)
        GDeviceGDevGlobal_definst.GDev.Save()
        Modify = False
        Me.Close()
    End Sub

    Private Sub frmSupportList_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        ' Puts focus on OK once the form is visible.
        Me.cmdOk.Focus()
    End Sub


    Private Sub frmSupportList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        bComponentsLoaded = True
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.tabSupports.SelectedTab = _tabPrint

        ' Captions are set before the grids are bound.
        Me.LoadMessage()

        ' Each list is loaded for GGlobal.UI.Company, and the print and cancel lists come from the
        ' same GetSupports call with a different support type.
        _printList = GSPrintSupport.GetSupports(GGlobal.UI.Company, GDevice.GDeclaration.SupportTypeEnum.Print)
        tdbgPrintSupport.SetDataBinding(_printList, "", True)
        tdbgPrintSupport.RowHeight = 0
        _cancelList = GSPrintSupport.GetSupports(GGlobal.UI.Company, GDevice.GDeclaration.SupportTypeEnum.Cancel)
        tdbgCancel.SetDataBinding(_cancelList, "", True)
        tdbgCancel.RowHeight = 0
        _viewList = GSViewSupport.GetViewSupports(GGlobal.UI.Company)
        tdbgViewSupport.SetDataBinding(_viewList, "", True)
        tdbgViewSupport.RowHeight = 0
        ' Reset after binding, so the form opens as unmodified.
        Modify = False

        ' A read-only user can view the grids but cannot edit them, and OK is disabled, so nothing
        ' can be saved.
        If GGlobal.ReadOnlyUser Then
            cmdOk.Enabled = False
            tdbgCancel.Enabled = False
            tdbgPrintSupport.Enabled = False
            tdbgViewSupport.Enabled = False
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub frmSupportList_Closing(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' When the message box answers No, the close is cancelled and the form stays open with its
        ' edits. Any other answer lets it close, and the lists are not saved.
        If Modify Then
            Dim res As MsgBoxResult
            res = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)
            If res = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub
End Class
