Imports GBasic
Imports GBasic.GGBasic
Imports GBasic.GFunDate
Imports GBasic.GFWindowsHandle
Imports GPLApplication.GPLApplication
Imports GBasic.GFString
Imports GUI.GReportViewer
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Net 'to send by mail
Imports System.Net.Mail 'to send by mail
Imports System.IO 'to send by mail
Imports CrystalDecisions.CrystalReports.Engine 'to save to pdf
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports System.Reflection

Public Class GGUI
  Public MMessage As GBasic.GMMessage
  Public Translator As New GTranslator

  Public ExclusiveCheckList As New GExclusiveCheckList

#Region "Color"
  Public ReadOnly Property GGrey() As Color
    Get
      Return System.Drawing.Color.FromArgb(238, 238, 238)
    End Get
  End Property
#End Region

#Region "init"
  Public Function Init() As Boolean
    Dim Path As String
    Dim BoolRes As Boolean
    Dim sBase As String = Nothing
    BoolRes = True
    If Not InitOK Then
      BoolRes = GB.Init
      If BoolRes Then
        Config.Init(GB.GPath + "\INI\GUI.ini")
        Config.ReadString("Database", "Message", "Message\GMGUI.mdb", sBase)
        Path = GB.G7Path + "\" + sBase
        BoolRes = GlobMMessage.Init(Path)
        MMessage = GlobMMessage
        If Not BoolRes Then
          GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMMessageError) + " GUI", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Path)
        End If
      End If
      ' Set whether or not the steps above succeeded. A later call skips them and does not retry
      ' GB.Init or the message database, so only this first call returns their failure.
      InitOK = True
    End If
    ' Rebuilt on every call, even after the first init, so NODATE follows the culture in force at
    ' the latest call. IsDateFieldValid reads NODATE.Length, so Init must run before any date
    ' check.
    _NODATE = InitNodate()
    ' Runs on every call that gets this far, not only the first.
    If BoolRes Then BoolRes = GPLApp.Init
    Return BoolRes

  End Function

  '----------------------------------------------------------------------------
  ' Method.................: InitNodate
  '----------------------------------------------------------------------------
  ' Description............: get Nodate
  '----------------------------------------------------------------------------
  ' History
  '----------------------------------------------------------------------------
  ' Date.........:  09/11/2002                                Version: 1.00.00
  '
  '----------------------------------------------------------------------------
  Private Function InitNodate() As String
    ' Builds the blank mask for a date field from the current culture's short date pattern. True
    ' lets the user's own regional settings override the culture defaults.
    Dim dtfi As DateTimeFormatInfo = New CultureInfo(CultureInfo.CurrentCulture.Name, True).DateTimeFormat
    Dim pattern As String = dtfi.ShortDatePattern
    ' The pattern must split into at least three parts on the date separator, or the indexing
    ' below throws.
    Dim dateParts() As String = pattern.Split(New String() {dtfi.DateSeparator}, StringSplitOptions.None)
    ' Each part keeps its own width, but a one-letter part is widened to two so the mask holds
    ' two-digit values. Example: pattern d/M/yyyy with separator / gives parts d, M and yyyy,
    ' widths 2, 2 and 4, and a 10-character mask "  /  /    ".
    Dim nbDay As Integer = CInt(IIf(dateParts(0).Length = 1, 2, dateParts(0).Length))
    Dim nbMonth As Integer = CInt(IIf(dateParts(1).Length = 1, 2, dateParts(1).Length))
    Dim nbYear As Integer = CInt(IIf(dateParts(2).Length = 1, 2, dateParts(2).Length))
    Return New String(" "c, nbDay) + dtfi.DateSeparator + New String(" "c, nbMonth) + dtfi.DateSeparator + New String(" "c, nbYear)
  End Function

#End Region

#Region "show forms"

  Public Sub ShowSplash(ByVal Application As GPLApplication.ApplicationEnum)
    frmSplash.DefInstance.Application = Application
    frmSplash.DefInstance.Show()
    frmSplash.DefInstance.Refresh()
  End Sub

  Public Sub UnloadSplash()
    frmSplash.DefInstance.Close()
  End Sub

  Public Sub ShowDay(ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByRef DayDate As GBDate, ByRef canceled As GBBoolean)
    Dim frm = New frmDay
    With frm
      .DayDate = DayDate
      .Canceled = canceled
      .StartDate = StartDate
      .EndDate = EndDate
      .ShowDialog()
      .Dispose()
    End With
  End Sub

  ''' <summary>
  ''' display a dialog with a list of item
  ''' </summary>
  ''' <param name="list">the list of item to display</param>
  ''' <param name="defaultSelectedItems">items selected by default in the listbox</param>
  ''' <param name="formTitle">Title of the window</param>
  ''' <param name="listTitle">Title of the listbox</param>
  ''' <param name="selectionMode">selection mode of the listbox (see enum SelectionMode)</param>
  ''' <param name="showFilter">set true to show a filter, set false to hide the filter</param>
  ''' <param name="SortList"></param>
  ''' <param name="icon"></param>
  ''' <returns>selected item</returns>
  Public Function AskItems(ByVal list As IList, ByVal defaultSelectedItems As IList, ByVal formTitle As String, ByVal listTitle As String, ByVal selectionMode As SelectionMode, ByVal showFilter As Boolean, ByVal SortList As Boolean, ByVal icon As Icon) As Object()
    Return AskItems(New AskItemsParams With {
                    .List = list,
                    .DefaultSelectedItems = defaultSelectedItems,
                    .FormTitle = formTitle,
                    .ListTitle = listTitle,
                    .SelectionMode = selectionMode,
                    .ShowFilter = showFilter,
                    .SortList = SortList,
                    .Icon = icon})
  End Function
  Public Function AskItems(ByVal params As AskItemsParams) As Object()
    Dim frm = New frmItemList
    frm.Init(params)

    frm.ShowDialog()
    Return frm.selectedItems

  End Function

  Public Sub AskDate(ByRef d As GBasic.GBDate, ByRef minDate As GBasic.GBDate, ByRef maxDate As GBasic.GBDate, ByRef canceled As GBasic.GBBoolean, Optional ByRef DateLabel As String = "", Optional ByRef Title As String = "")
    Dim frm = New frmDate
    frm.Init(d, minDate, maxDate, canceled, DateLabel, Title)
    frm.ShowDialog()
  End Sub

  Public Function AskAmount(ByRef Amount As GBDouble, ByVal ViewFormat As String, ByVal Title As String, ByVal AmountLabel As String, ByVal Icon As Icon) As DialogResult
    Dim frm = New frmAmount
    frm.Init(Amount, ViewFormat, Title, AmountLabel, Icon)
    Return frm.ShowDialog
  End Function

  Public Sub AskPeriod(ByRef d1 As GBasic.GBDate, ByRef d2 As GBDate, ByRef minDate As GBasic.GBDate, ByRef maxDate As GBasic.GBDate, ByRef canceled As GBasic.GBBoolean, ByRef Title As String)
    Dim frm = New frmPeriod
    frm.Init(d1, d2, minDate, maxDate, canceled, Title)
    frm.ShowDialog()
  End Sub

  Public Function AskChoice(possibleChoices As List(Of String), Title As String, Icon As Icon, defaultChoice As Integer, ByRef choice As Integer) As DialogResult
    Dim frm = New frmRadioList
    frm.Init(possibleChoices, Title, Icon, defaultChoice)
    Dim dialogResult = frm.ShowDialog()
    ' choice is read from the form whatever the dialog result.
    choice = frm.choice
    Return dialogResult
  End Function

  Public Function AskLinkEditionMode(possibleModes As GDeclaration.ELinkEditionMode, Title As String, Icon As Icon, defaultMode As GDeclaration.ELinkEditionMode, ByRef selectedMode As GDeclaration.ELinkEditionMode) As DialogResult
    Dim defaultChoice As Integer
    Dim choices As New List(Of String)
    Dim linkEditionMode As New Dictionary(Of Integer, GDeclaration.ELinkEditionMode)
    For Each mode As GDeclaration.ELinkEditionMode In [Enum].GetValues(GetType(GDeclaration.ELinkEditionMode))
      ' A mode is offered when all of its bits are in possibleModes. A member with value 0 always
      ' passes this test.
      If (possibleModes And mode) = mode Then
        choices.Add(MMessage.FindMessage(EGUIDomain.EGUIDLinkEditionMode, CInt(mode)))
        ' Maps the list position shown in the dialog back to its mode.
        linkEditionMode.Add(choices.Count - 1, mode)
        ' If defaultMode is not among the offered modes, the first choice stays the default.
        If mode = defaultMode Then defaultChoice = choices.Count - 1
      End If
    Next
    Dim choice As Integer
    Dim Result = AskChoice(choices, Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUEditionMode) + " - " + Title, Icon, defaultChoice, choice)
    ' selectedMode is left unchanged unless the user confirms with OK.
    If Result = DialogResult.OK Then selectedMode = linkEditionMode(choice)
    Return Result
  End Function

  Public Function AskInteger(minValue As Integer, maxValue As Integer, ByRef value As Integer, Optional Label As String = "", Optional title As String = "",
                             Optional icon As Icon = Nothing) As DialogResult
    Dim frm = New frmInteger(minValue, maxValue, Label, title, icon, value)
    ' Any result other than OK is reported as Cancel, and value is left unchanged.
    If frm.ShowDialog() = DialogResult.OK Then
      value = frm.value
      Return DialogResult.OK
    Else
      Return DialogResult.Cancel
    End If
  End Function

  Public Function ShowDeleteList(ByRef delList As GDeleteList, ByRef Links As Collection) As DialogResult
    Dim frm = New frmDeleteList
    frm.DeleteList = delList
    Dim i As Short
    ' Collection indexes start at 1.
    For i = 1 To Links.Count
      frm.lst.Items.Add(Links(i))
    Next i
    Return frm.ShowDialog()
  End Function

#End Region

#Region "about"
  Public Sub ShowAbout(ByVal Application As GPLApplication.ApplicationEnum)
    Dim wnd = New frmAbout
    wnd.Application = Application
    wnd.ShowDialog()
  End Sub
#End Region

#Region "print list"
  'items     : string to display
  'item      : string returned, user choice
  'withButtons : indicate print list has buttons print , save as, open
  'Title : title of print list
  'destination : destination report
  Public Sub ShowPrintList(ByRef listItems As String(), ByRef destination As DestinationEnum, ByRef item As String, Optional ByRef withButtons As Boolean = True, Optional ByRef Title As String = "")
    Dim collItems As New GCollectionGMessage
    Dim i As Integer = 0
    For Each s As String In listItems
      ' Items are numbered from 0 in array order.
      collItems.Add(New GMessage(0, i, s))
      i += 1
    Next
    ShowPrintList(collItems, destination, item, withButtons, Title)
  End Sub
  Public Sub ShowPrintList(ByRef listItems As GCollectionGMessage, ByRef destination As DestinationEnum, ByRef item As String, Optional ByRef withButtons As Boolean = True, Optional ByRef Title As String = "")
    Dim wnd = New frmPrintList
    wnd.Title = Title
    wnd.withButtons = withButtons
    wnd.listItems = listItems
    wnd.ShowDialog()
    destination = wnd.destination
    item = wnd.item
  End Sub
#End Region

#Region "confirm"
  Public Sub ShowConfirm(ByVal WindowCall As Form, ByVal Question As String, ByRef Answer As EButtonOutput)
    Dim wnd = New frmConfirm
    With wnd
      .Question = Question
      .ShowDialog()
      Answer = .Answer
      .Dispose()
    End With
  End Sub
#End Region

#Region "util control"


  Public Function SetFocus(ByRef c As Control) As Boolean
    ' A control that cannot take focus is not asked to, and False is returned.
    If c.CanFocus Then Return c.Focus()
    Return False
  End Function

  ''' <summary>
  ''' If boolean field is invalid if the label is changed in red .
  ''' If boolean field is valid if the label is changed the default color.
  ''' </summary>
  ''' <param name="validity">A boolean represents the field validity</param>
  ''' <param name="lbl">the label of the field in the form</param>
  ''' <returns>return the boolean field</returns>
  Public Function IsFieldValid(ByVal validity As Boolean, ByVal lbl As Control) As Boolean
    If validity Then
      ' Color.Empty lets the group box fall back to its parent's colour. Other controls are set to
      ' ControlText explicitly.
      If TypeOf (lbl) Is GroupBox Then
        lbl.ForeColor = Color.Empty
      Else
        lbl.ForeColor = SystemColors.ControlText
      End If
    Else
      lbl.ForeColor = Color.Red
    End If
    Return validity
  End Function

  Public Function IsDateFieldValid(ByVal DateField As String) As Boolean
    Dim BoolRes As Boolean
    ' Both rules apply: the text must parse as a date, and its trimmed length must equal the mask
    ' length. With a 10-character mask, 01/02/2020 passes and 1/2/2020 is rejected. An untouched
    ' mask trims to an empty string and fails.
    If IsDate(Trim(DateField)) = False OrElse Len(Trim(DateField)) <> NODATE.Length Then
      BoolRes = False
    Else
      BoolRes = True
    End If
    Return BoolRes
  End Function

  Public Function IsLongFieldValid(ByVal Field As String) As Boolean
    ' Integer.TryParse with no styles accepts only an optional sign and digits, in the range
    ' -2147483648 to 2147483647. Text that IsNumeric allows, such as 1.5 or 1,000, is still
    ' rejected.
    Return IsNumeric(Field) AndAlso Integer.TryParse(Field, Nothing)
  End Function

  Public Function IsIntegerFieldValid(ByVal Field As String) As Boolean
    ' Same rule with Short, whose range is -32768 to 32767.
    Return IsNumeric(Field) AndAlso Short.TryParse(Field, Nothing)
  End Function

  Public Function IsDoubleFieldValid(ByVal Field As String) As Boolean
    ' Double.TryParse follows the current culture for the decimal and thousands separators.
    Return IsNumeric(Field) AndAlso Double.TryParse(Field, Nothing)
  End Function

  Public Function IsTimeFieldValid(ByVal TimeField As String, Optional ByVal TFormat As String = "00:00") As Boolean
    ' And is not short-circuit, so both tests always run. The trimmed text must be exactly as long
    ' as the format: with 00:00, 09:30 passes and 9:30 fails.
    Return IsDate(VB6.Format(Trim(TimeField), TFormat)) And Len(Trim(TimeField)) = Len(TFormat)
  End Function
  Public Function IsYearFieldValid(ByVal Field As String) As Boolean
    If Field = "" Then
      ' Nothing as a Boolean is False, so an empty field is invalid.
      Return Nothing
    Else
      ' Bounds are inclusive, so 1900 and 2030 both pass. Text that is no Short is invalid.
      Return CBool(IIf(IsIntegerFieldValid(Field) AndAlso (CShort(Field) >= 1900 And CShort(Field) <= 2030), True, False))
    End If
  End Function

  Public Function IsMonthFieldValid(ByVal Field As String) As Boolean
    If Field = "" Then
      Return Nothing
    Else
      Return CBool(IIf(IsIntegerFieldValid(Field) AndAlso (CShort(Field) >= 1 And CShort(Field) <= 12), True, False))
    End If
  End Function

  Public Function IsDayFieldValid(ByVal Field As String) As Boolean
    If Field = "" Then
      Return Nothing
    Else
      Return CBool(IIf(IsIntegerFieldValid(Field) AndAlso (CShort(Field) >= 1 And CShort(Field) <= 31), True, False))
    End If
  End Function

  Public Function IsPeriodFieldValid(ByVal StartField As String, ByVal EndField As String, ByVal lblStart As Control, ByVal lblEnd As Control) As Boolean
    Dim BoolRes As Boolean
    Dim d1 As New GBDate
    Dim d2 As New GBDate

    BoolRes = True
    ' And rather than AndAlso, so both labels are checked and coloured even when the start field
    ' has already failed.
    BoolRes = BoolRes And IsFieldValid(IsDateFieldValid(StartField), lblStart)
    BoolRes = BoolRes And IsFieldValid(IsDateFieldValid(EndField), lblEnd)
    If BoolRes Then
      d1.Value = CDate(StartField)
      d2.Value = CDate(EndField)
      ' Equal dates are accepted. When the order check fails, both labels turn red together; both
      ' are reset when it passes.
      BoolRes = d1.IsInfOrEgalTo(d2)
      IsFieldValid(BoolRes, lblStart)
      IsFieldValid(BoolRes, lblEnd)
    End If
    Return BoolRes
  End Function

  Public Function IsTimePeriodFieldValid(ByVal StartField As String, ByVal EndField As String, ByVal lblStart As Control, ByVal lblEnd As Control, Optional ByVal TFormat As String = "00:00") As Boolean
    Dim BoolRes As Boolean
    Dim d1 As New GBDate
    Dim d2 As New GBDate
    BoolRes = True
    BoolRes = BoolRes And IsFieldValid(IsTimeFieldValid(StartField, TFormat), lblStart)
    BoolRes = BoolRes And IsFieldValid(IsTimeFieldValid(EndField, TFormat), lblEnd)
    If BoolRes Then
      ' CDate on a time-only string gives the same date part to both values, so the comparison
      ' below is on time of day only.
      d1.Value = CDate(StartField)
      d2.Value = CDate(EndField)
      BoolRes = d1.IsInfOrEgalTo(d2)
      IsFieldValid(BoolRes, lblStart)
      IsFieldValid(BoolRes, lblEnd)
    End If
    Return BoolRes
  End Function

  Public Sub SetEnabled(ByVal component As Control, ByVal enabled As Boolean)
    Try
      ' Exceptions from either assignment are swallowed, so this never throws. The colour may then
      ' have changed while Enabled has not.
      component.BackColor = CType(IIf(enabled, SystemColors.Window, SystemColors.Control), System.Drawing.Color)
      component.Enabled = enabled
    Catch e As System.Exception

    End Try
  End Sub


  '----------------------------------------------------------------------------
  ' Method.................: get NODATE
  '----------------------------------------------------------------------------
  ' Description............:
  '----------------------------------------------------------------------------
  ' History
  '----------------------------------------------------------------------------
  ' Date.........:  09/11/2002                                Version: 1.00.00
  '
  '----------------------------------------------------------------------------
  Private _NODATE As String
  Public ReadOnly Property NODATE() As String
    Get
      Return _NODATE
    End Get
  End Property

  '----------------------------------------------------------------------------
  ' Method.................: get NOHOURMINSEC
  '----------------------------------------------------------------------------
  ' Description............:
  '----------------------------------------------------------------------------
  ' History
  '----------------------------------------------------------------------------
  ' Date.........:  09/11/2002                                Version: 1.00.00
  '
  '----------------------------------------------------------------------------
  Public ReadOnly Property NOHOURMINSEC() As String
    Get
      Return "  :  :  "
    End Get
  End Property
  '----------------------------------------------------------------------------
  ' Method.................: get NOHOURMIN
  '----------------------------------------------------------------------------
  ' Description............:
  '----------------------------------------------------------------------------
  ' History
  '----------------------------------------------------------------------------
  ' Date.........:  09/11/2002                                Version: 1.00.00
  '
  '----------------------------------------------------------------------------
  Public ReadOnly Property NOHOURMIN() As String
    Get
      ' This is the same length as the default 00:00 format, so an untouched time field trims to
      ' empty and fails IsTimeFieldValid.
      Return "  :  "
    End Get
  End Property

  ''' <summary>
  ''' Convert Image to Icon
  ''' </summary>
  ''' <param name="img">image to convert</param>
  ''' <returns>icon</returns>
  Public Shared Function ConvertImageToIcon(img As Image) As Icon
    ' The cast throws for an image that is not a Bitmap. The icon does not own the handle from
    ' GetHicon, so disposing the icon does not release it.
    Return Icon.FromHandle(CType(img, Bitmap).GetHicon)
  End Function

  Public Function GetItemString(ByVal Control As ListBox, ByVal Index As Integer) As String
    ' Throws for an index outside the list.
    Return CStr(Control.Items.Item(Index))
  End Function

  Public Function GetItemString(ByVal Control As ComboBox, ByVal Index As Integer) As String
    Return CStr(Control.Items.Item(Index))
  End Function

  Private Shared WithEvents PrintDocText As PrintDocument

  Private Shared TextToPrint As String 'text to print
  Private Shared FontToPrint As Font 'font of TextToPrint

  'text: the text to print
  'PrinterName: if PrinterName='' the text is printed to the defaultprinter
  'font the font to print the text. if font=nothing the default font is the courrier size 9
  'bLandscape: if true the printing page is landscape else portrait. only used if PrinterName<>''
  Public Shared Function PrintText(text As String, font As Font, Optional ByVal PrinterName As String = Nothing, Optional ByVal bLandscape As Boolean = False) As Boolean
    Dim Printer As System.Drawing.Printing.PrinterSettings = New System.Drawing.Printing.PrinterSettings
    With Printer
      If Not String.IsNullOrEmpty(PrinterName) Then
        .PrinterName = PrinterName
      End If
      ' Orientation is set whichever printer is used, including the default one.
      .DefaultPageSettings.Landscape = bLandscape
    End With
    PrintText(text, font, Printer)
    ' Failures are reported by the message box in the overload and not returned, so the result is
    ' always True.
    Return True
  End Function

  ''' <summary>
  ''' Print a text
  ''' </summary>
  ''' <param name="text">the text to print</param>
  ''' <param name="font">the font to print the text. if font=nothing the default font is the courrier size 9</param>
  ''' <param name="Printer">printer settings used to print</param>
  ''' <param name="bShowStatus">Print controller with or without billboard information window, true print window else no printwindow.</param>
  Public Shared Sub PrintText(ByVal text As String, ByVal font As Font, Printer As PrinterSettings, Optional bShowStatus As Boolean = False)
    ' In Visual Basic, Nothing also equals "", so both return before any document is created.
    If text = "" Then Return
    PrintDocText = New PrintDocument
    ' Kept in shared fields because the PrintPage handler is shared. A second PrintText call
    ' before the first finishes would overwrite the text still being printed.
    TextToPrint = text
    FontToPrint = font

    With PrintDocText
      .PrinterSettings = Printer

      If Not bShowStatus Then
        ' Replaces the default controller, which shows a progress window while printing.
        .PrintController = New StandardPrintController
      End If
      Try
        .Print()
      Catch ex As Exception
        'StandardPrintController.OnEndPrint sub can throw an exception
        MsgBox(GUII.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUPrintingFailed) + vbCrLf + vbCrLf + ex.Message, MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical)
      End Try
    End With
  End Sub

  Private Shared Sub PrintDocText_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocText.PrintPage
    Dim charactersOnPage As Integer = 0
    Dim linesPerPage As Integer = 0
    'top and bottom margins of 1 cm (in hundredths of an inch)
    Dim PrintArea As RectangleF = New RectangleF(0, 39.37008F, e.PageBounds.Width, e.PageBounds.Height - 78.74016F)

    ' Measures with the same format and area as DrawString, so charactersOnPage is the count
    ' actually drawn on this page.
    e.Graphics.MeasureString(TextToPrint, FontToPrint, PrintArea.Size, StringFormat.GenericTypographic, charactersOnPage, linesPerPage)
    e.Graphics.DrawString(TextToPrint, FontToPrint, Brushes.Black, PrintArea, StringFormat.GenericTypographic)

    'Remove the portion of the string that has been printed.
    TextToPrint = TextToPrint.Substring(charactersOnPage)


    ' While text remains, PrintPage is raised again, and the next page prints the remaining text.
    e.HasMorePages = TextToPrint.Length > 0
  End Sub

  ''' <summary>
  ''' Load an icon embedded as a resource in an assembly
  ''' </summary>
  ''' <param name="IconName"></param>
  ''' <param name="assembly_"></param>
  ''' <returns></returns>
  Public Shared Function LoadIconFromAssembly(ByVal IconName As String, ByVal assembly_ As System.Reflection.Assembly) As System.Drawing.Icon

    ' The resource name is the assembly name, a dot, then IconName. For assembly Lib and IconName
    ' app.ico, the name read is Lib.app.ico. GetManifestResourceStream returns Nothing when no
    ' resource has that name.
    Dim imgStream As Stream = assembly_.GetManifestResourceStream(assembly_.GetName().Name + "." + IconName)
    Return New Icon(imgStream)
  End Function

  Public Shared Function ShowFolders(Optional ByVal title As String = Nothing, Optional ByVal InitialPath As String = Nothing) As String
    Dim FolderBrowserDialog As FolderBrowserDialog = New FolderBrowserDialog
    With FolderBrowserDialog
      .ShowNewFolderButton = False
      .Description = title
      .SelectedPath = InitialPath
      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        Return .SelectedPath
      End If
    End With
    ' Cancel returns an empty string, not Nothing.
    Return ""
  End Function
  ''' <summary>
  ''' Pic file browser dialog
  ''' </summary>
  ''' <param name="PicFileName">first param must give a path</param>
  ''' <returns></returns>
  ''' <remarks>.bmp and .jpg/.jpeg formats are only managed by browse dialogbox</remarks>
  Public Shared Function PicBrowser(ByRef PicFileName As String) As Boolean
    Dim openFileDialog As OpenFileDialog = New OpenFileDialog
    With openFileDialog
      .Title = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDglobalMessages, 50)
      .Filter = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDglobalMessages, 51) & " (*.bmp;*.jpg;*.jpeg)|*.bmp;*.jpg;*.jpeg"
      .FilterIndex = 1
      .CheckPathExists = True
      .CheckFileExists = True

      Try
        'pass the file path and the file name to the FileInfo object
        Dim file As New IO.FileInfo(Trim(PicFileName))

        'sets the initial directory of the open file dialog to the FileInfo object directory
        .InitialDirectory = file.Directory.FullName

        'if PicFileName is not a directory, then we'll set it as the default filename for our file dialog
        If file.Attributes <> FileAttributes.Directory Then
          .FileName = file.FullName
        End If
      Catch
        'since we really don't care if something happened, we'll just catch the error and
        'basically ignore it since the file dialog will handle the rest.
      End Try

      ' On cancel, PicFileName keeps its incoming value.
      If .ShowDialog <> Windows.Forms.DialogResult.OK Then Return False
      PicFileName = .FileName
    End With
    Return True
  End Function

  ''' <summary>
  ''' Send MSMail
  ''' </summary>
  ''' <param name="mailParam">MSMail parameters</param>
  Public Shared Sub SendToEMail(mailParam As MSMailParam)
    ' Returns silently when there are no parameters, no attachment or no recipient.
    If mailParam Is Nothing Then Return

    If String.IsNullOrEmpty(mailParam.MSMail_AttachmentName) Then Return

    If String.IsNullOrEmpty(mailParam.MSMail_ToList) Then Return

    ' Decide if Multiple or single recipient
    Dim Multiple As Boolean = False
    'contains address of all recipients if multiple address
    Dim sList() As String = Nothing

    Dim FirstAdd As String = String.Empty

    ' Addresses are split on ; with no trimming. The first goes to the MailMessage constructor and
    ' the rest are added from index 1. For a@x;b@y, a@x is passed in and b@y is added.
    If mailParam.MSMail_ToList.Contains(";") Then
      sList = mailParam.MSMail_ToList.Split(";"c)
      FirstAdd = sList(0)
      Multiple = True
    Else
      FirstAdd = mailParam.MSMail_ToList
    End If

    Dim EMailMess As New MailMessage(
            mailParam.MSMail_From, FirstAdd,
            mailParam.MSMail_Subject, mailParam.MSMail_Message
        )
    If Multiple Then
      For i As Integer = 1 To sList.Length - 1
        EMailMess.To.Add(sList(i))
      Next
    End If

    ' CC and BCC addresses..
    If Not String.IsNullOrEmpty(mailParam.MSMail_ccList) Then
      If mailParam.MSMail_ccList.Contains(";") Then
        sList = mailParam.MSMail_ccList.Split(";"c)
        For Each item As String In sList
          EMailMess.CC.Add(item)
        Next
      Else
        EMailMess.CC.Add(mailParam.MSMail_ccList)
      End If
    End If
    If Not String.IsNullOrEmpty(mailParam.MSMail_bccList) Then
      If mailParam.MSMail_bccList.Contains(";") Then
        sList = mailParam.MSMail_bccList.Split(";"c)
        For Each item As String In sList
          EMailMess.Bcc.Add(item)
        Next
      Else
        EMailMess.Bcc.Add(mailParam.MSMail_bccList)
      End If
    End If

    If mailParam.MSMail_DeliveryNotification Then
      EMailMess.DeliveryNotificationOptions = DeliveryNotificationOptions.OnSuccess Or
                                              DeliveryNotificationOptions.OnFailure
    Else
      EMailMess.DeliveryNotificationOptions = DeliveryNotificationOptions.None
    End If

    ' First attachement
    Dim data As New Attachment(mailParam.MSMail_AttachmentName)

    Dim SmtpMail As SmtpClient
    ' Port 0 leaves the port to the SmtpClient default.
    If mailParam.MSMail_Port = 0 Then SmtpMail = New SmtpClient(mailParam.MSMail_Server) Else SmtpMail = New SmtpClient(mailParam.MSMail_Server, mailParam.MSMail_Port)

    ' Get Dispositions to a File
    Dim disposition As System.Net.Mime.ContentDisposition = data.ContentDisposition
    ' Copies the file's own times into the attachment's Content-Disposition header.
    disposition.CreationDate = File.GetCreationTime(mailParam.MSMail_AttachmentName)
    disposition.ModificationDate = File.GetLastWriteTime(mailParam.MSMail_AttachmentName)
    disposition.ReadDate = File.GetLastAccessTime(mailParam.MSMail_AttachmentName)

    EMailMess.Attachments.Add(data)

    If mailParam.MSMail_SSL Then
      SmtpMail.EnableSsl = True
    End If

    If String.IsNullOrEmpty(mailParam.MSMail_User) Then
      ' With no user name, the credentials of the current Windows account are sent.
      SmtpMail.Credentials = CredentialCache.DefaultNetworkCredentials
    Else
      SmtpMail.Credentials = New NetworkCredential(mailParam.MSMail_User, mailParam.MSMail_Password)
    End If

    ' Send Message
    Try
      ' Send errors are shown in a message box and not rethrown, so the caller cannot tell whether
      ' the mail was sent.
      SmtpMail.Send(EMailMess)
    Catch ex As Exception
      MsgBox(ex.ToString, MsgBoxStyle.Critical)
    End Try

    ' Also reached after a failed send, since the send exception is caught above.
    data.Dispose()
    EMailMess.Dispose()
  End Sub

  ''' <summary>
  ''' Save crystal report to a file in PDF format
  ''' </summary>
  ''' <param name="reportdoc">crystal report doc (you can set the formula of the report</param>
  ''' <param name="filename">file name where you want create a pdf file</param>
  ''' <remarks>Crystal report doc is used to create a file in a directory</remarks>
  Public Shared Sub SaveReportToPdf(ByVal reportdoc As ReportDocument, ByRef filename As String)
    ' Ici , reportdoc est de type ReportDocument, et exportOptions de type 
    ' CrystalDecisions.Shared.ExportOptions (pas l'objetExportOptions de System.Drawing.Printing !)
    Dim CrPdfRtfWordFormatOpts As CrystalDecisions.Shared.PdfRtfWordFormatOptions = CrystalDecisions.Shared.ExportOptions.CreatePdfRtfWordFormatOptions()
    Dim CrDiskFileDestinationOptions As CrystalDecisions.Shared.DiskFileDestinationOptions = CrystalDecisions.Shared.ExportOptions.CreateDiskFileDestinationOptions()
    Dim crExportOptions As CrystalDecisions.Shared.ExportOptions = New CrystalDecisions.Shared.ExportOptions()

    ' Définir les options d'exportation de format
    CrPdfRtfWordFormatOpts.UsePageRange = False

    crExportOptions.ExportFormatOptions = CrPdfRtfWordFormatOpts

    ' Définir les options de destination du disque
    If String.IsNullOrEmpty(filename) Then filename = "C:\file1.pdf"
    CrDiskFileDestinationOptions.DiskFileName = filename

    ' Définir les options d'exportation
    crExportOptions.ExportDestinationOptions = CrDiskFileDestinationOptions
    crExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
    crExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat

    ' Exporter dans le fichier pdf
    reportdoc.Export(crExportOptions)
  End Sub
  ''' <summary>
  ''' Return a windows.forms.FolderBrowserDialog button pointing on network place
  ''' </summary>
  ''' <returns>a windows.forms.FolderBrowserDialog button pointing on network place</returns>
  ''' <remarks>
  ''' Use like below:
  ''' Dim d = GUII.FolderBrowserDialogMyNetworkPlaces
  '''  d.ShowDialog()
  ''' </remarks>
  Public Shared ReadOnly Property FolderBrowserDialogMyNetworkPlaces As FolderBrowserDialog
    Get
      Dim d As New FolderBrowserDialog()
      'Faire pointer d sur my network place (CSIDL_NETWORK = 18)
      d.GetType().GetField("rootFolder", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(d, CType(18, Environment.SpecialFolder))

      Return d

    End Get
  End Property

#End Region

End Class
Public Class GInputBox


  Public Function InputValue(ByRef Caption As String, ByRef Text As String, ByRef Value As String, Optional ByRef DefaultValue As String = "") As Boolean
    Dim frm As New frmInputComment
    InputValue = frm.InputValue(Caption, Text, Value, DefaultValue)
    ' Closed only after InputValue has returned its result.
    frm.Close()
  End Function

End Class

''' <summary>
''' this class permit to launch a callback with a timer at 1ms.
''' use this class when RunFromCommandLine is called in call back function event
''' </summary>
''' <remarks></remarks>
Public Class GLaunch

  ''' <summary>
  ''' The callback called when the timer elapses
  ''' </summary>
  Private Launch As LaunchEventHandler

  ''' <summary>
  ''' This timer allows to execute the launch function in event mode,after a short time
  ''' whereas the prior event(call back function) is still running
  ''' </summary>
  Private WithEvents tmr As Timer

  ''' <summary>
  ''' Initiliaze the timer 
  ''' </summary>
  ''' <param name="EventHandler"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal EventHandler As LaunchEventHandler)
    ' Tick is raised through the message loop on the UI thread, so Launch runs only after the
    ' current event handler has returned.
    Launch = EventHandler
    tmr = New Timer
    tmr.Interval = 1
    tmr.Enabled = True
  End Sub

  ''' <summary>
  ''' call the launch callback
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub tmr_tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
    ' Stopped and disposed before the callback, so Launch runs once even if it pumps messages or
    ' takes longer than the interval.
    tmr.Enabled = False
    tmr.Dispose()
    Launch.Invoke()
  End Sub

  Public Delegate Sub LaunchEventHandler()

End Class
