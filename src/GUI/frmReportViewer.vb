' Shows a Crystal Reports document in a viewer control, driven by a custom tool strip for zoom,
' paging, text search, export, printing and mail. Callers set reportDocument, and optionally
' parameters and MailParams, before the viewer loads. The Load handler then binds parameters by
' position and counts pages by jumping to the last page and back to the first. Navigate events
' keep CurrentPage and NbPages in step with the page box and the paging buttons. The constructor
' hooks an application-wide handler that ignores one kind of viewer exception and logs and
' rethrows the others.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.Shared

Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Friend Class frmReportViewer
    ''' <summary>
    ''' Message codes passed to GetMessage. Values start at 1 and rise by one in declaration order,
    ''' so inserting or reordering members changes which text each control receives.
    ''' </summary>
    Private Enum EfrmReportViewer
        EcmdPrint = 1
        EcmdExport
        EcmdSearch
        EcmdZoom
        EcmdFirstPage
        EcmdPreviouspage
        EcmdNextPage
        EcmdLastpage
        EZoomTitle
        EZoomCaption
        EPage
        EZoomPageWidth
        EZoomWholePage
        EZoomCustom
        EPreview
        EMail
    End Enum

    ''' <summary>
    ''' Report
    ''' </summary>
    ''' <remarks></remarks>
    Public reportDocument As ReportDocument
    ''' <summary>
    ''' Param to send the report
    ''' </summary>
    ''' <remarks></remarks>
    Public parameters As Dictionary(Of Short, String)
    ''' <summary>
    ''' Mail params (No mail if null)
    ''' </summary>
    ''' <remarks></remarks>
    Public MailParams As MSMailParam
#Region "Message"
    ''' <summary>
    ''' Fills every tooltip and caption from the message table. The custom zoom item gets a trailing
    ''' ellipsis because it opens an input dialog.
    ''' </summary>
    Private Sub LoadMessage()
        ToolStripSplitButtonZoom.ToolTipText = GetMessage(EfrmReportViewer.EcmdZoom)
        ToolStripButtonPrint.ToolTipText = GetMessage(EfrmReportViewer.EcmdPrint)
        ToolStripButtonExport.ToolTipText = GetMessage(EfrmReportViewer.EcmdExport)
        ToolStripButtonSearchText.ToolTipText = GetMessage(EfrmReportViewer.EcmdSearch)
        ToolStripButtonFirstPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdFirstPage)
        ToolStripButtonPreviousPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdPreviouspage)
        ToolStripButtonNextPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdNextPage)
        ToolStripButtonLastPage.ToolTipText = GetMessage(EfrmReportViewer.EcmdLastpage)
        ToolStripMenuItemPrint.Text = GetMessage(EfrmReportViewer.EcmdPrint)
        ToolStripMenuItemPrintSettings.Text = GetMessage(EfrmReportViewer.EPreview)
        ToolStripButtonMail.ToolTipText = GetMessage(EfrmReportViewer.EMail)

        ToolStripLabelCurrentPageNumber.Text = GetMessage(EfrmReportViewer.EPage)

        PageWidthToolStripMenuItem.Text = GetMessage(EfrmReportViewer.EZoomPageWidth)
        WholePageToolStripMenuItem.Text = GetMessage(EfrmReportViewer.EZoomWholePage)
        CustomizeToolStripMenuItem.Text = GetMessage(EfrmReportViewer.EZoomCustom) & "..."
    End Sub
    ''' <summary>
    ''' Looks up text by this form's GUI domain and the numeric value of the code.
    ''' </summary>
    Private Function GetMessage(ByVal code As EfrmReportViewer) As String
        Return GGlobal.GlobMMessage.FindMessage(GDeclaration.EGUIDomain.EGUIDfrmReportViewer, code)
    End Function
#End Region

    ''' <summary>
    ''' Order matters here: the source is bound, then parameters, zoom and selection formula are
    ''' set, and only then are pages counted and the viewer shown.
    ''' </summary>
    Private Sub CrystalReportViewer1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles CrystalViewer.Load
        ' The mail handler reads MailParams directly, so mail is disabled when none was supplied.
        If MailParams Is Nothing Then
            ToolStripButtonMail.Enabled = False
        End If
        LoadMessage()


        ' The viewer stays hidden until the page count below has been taken.
        CrystalViewer.Visible = False
        CrystalViewer.ReportSource = reportDocument
        Dim prmF As ParameterField
        Dim prmV As ParameterDiscreteValue

        If parameters IsNot Nothing Then
            ' Parameters are bound by position. parameters.Item(indexI) looks up the key indexI,
            ' so keys must run 0 to Count-1, and a missing key throws. Entries beyond the report's
            ' parameter field count are skipped.
            For indexI As Short = 0 To parameters.Count - 1
                If CrystalViewer.ParameterFieldInfo.Count > indexI Then
                    prmF = CrystalViewer.ParameterFieldInfo(indexI)
                    prmV = New ParameterDiscreteValue()
                    prmV.Value = parameters.Item(indexI)
                    prmF.CurrentValues.Add(prmV)
                End If
            Next
        End If
        ' This uses the same page-width value as the page-width menu item.
        CrystalViewer.Zoom(1)
        CrystalViewer.SelectionFormula = reportDocument.RecordSelectionFormula

        ' NbPages is still 0 here, so Navigate accepts the last page number into CurrentPage. With
        ' a 12-page report, Navigate stores 12 and NbPages becomes 12. The count relies on that
        ' event having run before the next line.
        CrystalViewer.ShowLastPage()
        NbPages = CurrentPage
        ' This second navigation runs with NbPages set, so the page box shows 1, the total reads "
        ' / 12" and the back buttons are disabled.
        CrystalViewer.ShowFirstPage()
        CrystalViewer.Show()
        CrystalViewer.Visible = True
        CrystalViewer.EnableDrillDown = False
    End Sub

    ''' <summary>
    ''' Allow to close report
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' In the viewer's Zoom, 1 means page width and 2 means whole page. Larger values are
    ''' percentages.
    ''' </summary>
    Private Sub Zoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageWidthToolStripMenuItem.Click
        CrystalViewer.Zoom(1)
    End Sub


    Private Sub WholePageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WholePageToolStripMenuItem.Click
        CrystalViewer.Zoom(2)
    End Sub

    ''' <summary>
    ''' Fixed percentage zoom levels, from 400 down to 25.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        CrystalViewer.Zoom(400)
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        CrystalViewer.Zoom(300)
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        CrystalViewer.Zoom(200)
    End Sub
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        CrystalViewer.Zoom(150)
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        CrystalViewer.Zoom(100)
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        CrystalViewer.Zoom(75)
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        CrystalViewer.Zoom(50)
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        CrystalViewer.Zoom(25)
    End Sub

    Private Sub CustomizeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomizeToolStripMenuItem.Click
        Dim zoomRatio As Integer
        ' The value is limited to 0 through 400. An entry of 1 or 2 selects the page-width or
        ' whole-page mode rather than a percentage. Cancelling leaves the zoom unchanged.
        If (GGlobal.GUII.AskInteger(0, 400, zoomRatio, GetMessage(EfrmReportViewer.EZoomCaption), GetMessage(EfrmReportViewer.EcmdZoom), Nothing) = Windows.Forms.DialogResult.OK) Then
            CrystalViewer.Zoom(zoomRatio)
        End If
    End Sub

    Private Sub ToolStripButtonSearchText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSearchText.Click
        Dim input As New GInputBox()
        Dim val As String = ""

        ' The search runs only when the input box reports confirmation.
        If (input.InputValue(GetMessage(EfrmReportViewer.EcmdSearch), "", val, "")) Then
            CrystalViewer.SearchForText(val)
        End If
    End Sub

    ''' <summary>
    ''' Labels and button states are not set here; the Navigate event this raises updates them.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFirstPage.Click
        CrystalViewer.ShowFirstPage()
    End Sub
#Region "Page"
    Private Sub ToolStripButtonLastPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLastPage.Click
        CrystalViewer.ShowLastPage()
    End Sub

    Private Sub ToolStripButtonNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonNextPage.Click
        CrystalViewer.ShowNextPage()
    End Sub

    Private Sub ToolStripButtonPreviousPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPreviousPage.Click
        CrystalViewer.ShowPreviousPage()
    End Sub
#End Region
#Region "Refresh current page number"
    ''' <summary>
    ''' Total page count. It is 0 until the Load handler measures it.
    ''' </summary>
    Private NbPages As Integer
    Private Sub CrystalViewer_Navigate(ByVal source As Object, ByVal e As CrystalDecisions.Windows.Forms.NavigateEventArgs) Handles CrystalViewer.Navigate
        ' Accepts pages from 1 to NbPages, or any positive page while NbPages is still 0 during
        ' Load. Other numbers leave the display unchanged.
        If ((e.NewPageNumber >= 1) And ((e.NewPageNumber <= NbPages) Or NbPages = 0)) Then
            CurrentPage = e.NewPageNumber
            RefreshCurrentPageNumber()
        End If
    End Sub
    ''' <summary>
    ''' At page 3 of 12 all four buttons are enabled. At page 1 the first and previous buttons are
    ''' disabled. In a one-page report all four are disabled.
    ''' </summary>
    Private Sub RefreshCurrentPageNumber()
        ToolStripTxtNumPage.Text = CurrentPage.ToString()
        ToolStripLblTotPage.Text = String.Format(" / {0}", NbPages)
        ToolStripButtonPreviousPage.Enabled = (CurrentPage > 1)
        ToolStripButtonFirstPage.Enabled = (CurrentPage > 1)
        ToolStripButtonLastPage.Enabled = (CurrentPage < NbPages)
        ToolStripButtonNextPage.Enabled = (CurrentPage < NbPages)
    End Sub
#End Region

    Private Sub ToolStripButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonExport.Click
        CrystalViewer.ExportReport()
    End Sub
    ''' <summary>
    ''' Chooses which action the print split button's main part repeats: True for direct printing,
    ''' False for the viewer's PrintReport.
    ''' </summary>
    Private _print As Boolean = True
    ''' <summary>
    ''' Goes through PerformClick so the icon, tooltip and flag updates in the menu handlers run in
    ''' the same way.
    ''' </summary>
    Private Sub ToolStripButtonPrint_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrint.ButtonClick
        If (_print) Then
            ToolStripMenuItemPrint.PerformClick()
        Else
            ToolStripMenuItemPrintSettings.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Copies this item's image and tooltip to the split button so its main part shows the last
    ''' choice.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPrint.Click
        ToolStripButtonPrint.Image = ToolStripMenuItemPrint.Image
        ToolStripButtonPrint.ToolTipText = ToolStripMenuItemPrint.ToolTipText
        _print = True
        If (reportDocument IsNot Nothing) Then
            Try
                ' One copy, uncollated; a start and end page of 0 prints all pages. A failure is
                ' shown in a critical, system-modal message with the translated print-failed text
                ' and the exception message.
                reportDocument.PrintToPrinter(1, False, 0, 0)
            Catch ex As Exception
                MsgBox(GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUPrintingFailed) + vbNewLine + vbNewLine + ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike direct printing, this goes through the viewer control and does not test
    ''' reportDocument first.
    ''' </summary>
    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPrintSettings.Click
        ToolStripButtonPrint.Image = ToolStripMenuItemPrintSettings.Image
        ToolStripButtonPrint.ToolTipText = ToolStripMenuItemPrintSettings.ToolTipText
        _print = False
        Try
            CrystalViewer.PrintReport()
        Catch ex As Exception
            MsgBox(GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUPrintingFailed) + vbNewLine + vbNewLine + ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)

        End Try
    End Sub

    ''' <summary>
    ''' The dialog receives the same MailParams object, so edits made there are the ones sent.
    ''' </summary>
    Private Sub ToolStripButtonMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMail.Click
        Dim form As frmMailMessage = New frmMailMessage()

        form.MailParam = MailParams
        form.mode = frmMailMessage.EmsgMode.ESingle
        ' After OK, the report is written as a PDF to the attachment path, mailed, and the file is
        ' then deleted.
        If (form.ShowDialog = DialogResult.OK) Then
            GGUI.SaveReportToPdf(reportDocument, MailParams.MSMail_AttachmentName)
            GGUI.SendToEMail(MailParams)
            System.IO.File.Delete(MailParams.MSMail_AttachmentName)
        End If
    End Sub

    ''' <summary>
    ''' A typed page is applied only if it parses and lies from 1 to NbPages. With 12 pages, "5"
    ''' shows page 5, while "0", "13" or text leave the viewer where it was.
    ''' </summary>
    Private Sub ToolStripTxtNumPage_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTxtNumPage.Validated
        Dim pageNum As Integer
        If (Integer.TryParse(ToolStripTxtNumPage.Text, pageNum) AndAlso pageNum > 0 AndAlso pageNum <= NbPages) Then
            CrystalViewer.ShowNthPage(pageNum)
            CurrentPage = pageNum
            RefreshCurrentPageNumber()
        End If
    End Sub

    ''' <summary>
    ''' Last page number reported by Navigate or entered in the page box.
    ''' </summary>
    Private CurrentPage As Integer
    ''' <summary>
    ''' A NullReferenceException whose source is the viewer assembly (stack trace below) is ignored.
    ''' Any other exception is written to the crash trace, prefixed with the process name, and then
    ''' rethrown. A failure of the trace itself is swallowed so the rethrow still happens.
    ''' </summary>
    Private Sub CrystalReport_UIThreadException(ByVal sender As System.Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        If (t IsNot Nothing) Then
            'System.NullReferenceException: Object reference not set to an instance of an object
            'at CrystalDecisions.Windows.Forms.BaseLayoutHelper.GetImportedText(StreamReader textExtractStream)
            'at CrystalDecisions.Windows.Forms.BaseLayoutHelper.IsImportedVisible(StreamReader textExtractStream)
            'at CrystalDecisions.Windows.Forms.PageLayoutHelper.CalculatePageInfo(ViewableObject aViewableObject)
            'at CrystalDecisions.Windows.Forms.BaseLayoutHelper.RecalculatePageInfo()
            'at CrystalDecisions.Windows.Forms.ReportLayoutHelper.RecalculatePageInfo()
            'at CrystalDecisions.Windows.Forms.SinglePageLayout.StaticPageCommand.RunTask()
            'at CrystalDecisions.Windows.Forms.SinglePageLayout.DoRenderTask.Dispatch(TaskManager renderTaskManager)
            'at CrystalDecisions.Windows.Forms.WorkerTaskManager.WorkerFuncDelegate(Object i_state)

            If (TypeOf t.Exception Is System.NullReferenceException AndAlso t.Exception.Source = "CrystalDecisions.Windows.Forms") Then
                'Do nothing
            ElseIf (t Is Nothing OrElse t.Exception Is Nothing) Then
            Else
                Try
                    Dim msg As String = t.Exception.ToString()
                    Dim currentProcess As Process
                    ' A trace source of the crash category receives the error-level message.
                    Dim ed As New SelraLia.GTrace(SelraLia.TraceSourceEnum.Crash)
                    currentProcess = Process.GetCurrentProcess()
                    If (currentProcess IsNot Nothing) Then
                        msg = currentProcess.ProcessName + ": " + msg
                    End If
                    ed.Print(SelraLia.TraceLevel.Error, msg)
                Catch
                    'Trace failed
                End Try
                Throw t.Exception
            End If
        End If
    End Sub

    ''' <summary>
    ''' Application.ThreadException is a shared, application-wide event, so this handler receives
    ''' UI-thread exceptions from the whole application, not only from this form.
    ''' </summary>
    Public Sub New()

        ' Cet appel de méthode est requis par le concepteur
        InitializeComponent()

        ' Ajoutez du code d'initialisation après l'appel InitializeComponent().
        AddHandler Application.ThreadException, AddressOf CrystalReport_UIThreadException
    End Sub
End Class
