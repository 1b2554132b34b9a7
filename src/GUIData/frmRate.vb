' Shows an editable grid of exchange rates: each currency of the configured companies against the
' main currency, or against the euro for "in" currencies. On load, LoadRate fills the Rates
' collection from the ExchangeRate table. LoadList then builds one row per currency in the array
' X, looks up each rate through FindRate, and binds X to the grid, so LoadRate must run first.
' Grid edits pass through BeforeColUpdate and AfterColUpdate, which keep X in step, set Modify and
' call UpdateContext to enable OK only when every rate is numeric. OK calls DeleteAllExchangeRate
' and writes every non-empty row back inside one transaction.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmRate
    Inherits System.Windows.Forms.Form
    Private MyForm As New GUI.GForm
    'Enumere
    Private Enum EExchangeRate
        ERTitle
        EREdit
        EPGRLabel = 3
        EPGRRate
        EPGRLabel2
    End Enum
    ''' <summary>
    ''' Values are message numbers within message group 66 used for column captions, so ELColdev1
    ''' reads message 3, ELColrate message 4 and ELColdev2 message 5.
    ''' </summary>
    Private Enum ELabel
        ETitle
        ELColdev1 = 3
        ELColrate
        ELColdev2
    End Enum
    ''' <summary>
    ''' Column indexes into X; indexes 0 to 4 are also the grid column indexes (AfterColUpdate reads
    ''' grid column CDEV2COMPANY), while columns 5 and 6 hold the raw currency codes used for rate
    ''' keys and saving.
    ''' </summary>
    Const CDEV1 As Short = 0
    Const CDEV1COMPANY As Short = 1
    Const CRATE As Short = 2
    Const CDEV2 As Short = 3
    Const CDEV2COMPANY As Short = 4
    Const CDEV1Code As Short = 5
    Const CDEV2Code As Short = 6
    ''' <summary>
    ''' Backing array of the grid, sized in LoadList to NbrRate rows by CDEV2Code + 1 columns.
    ''' </summary>
    Dim X As New GUI.GXArray
    ''' <summary>
    ''' Count of rows filled in X, including the leading euro row when present; cmdOk and
    ''' UpdateContext loop over exactly this many rows.
    ''' </summary>
    Dim NbrRate As Integer
    ''' <summary>
    ''' Set by any completed cell edit and cleared after a successful save or when closing, so it
    ''' drives both the save in cmdOk and the confirmation in Closing.
    ''' </summary>
    Dim Modify As Boolean
    ''' <summary>
    ''' GRate objects keyed by trimmed CompanyCode1 &amp; Code1 &amp; CompanyCode2 &amp; Code2, e.g.
    ''' companies "A" and "B" with codes "X" and "Y" give key "AXBY"; LoadList rebuilds the same key
    ''' to find a row's rate.
    ''' </summary>
    Dim Rates As New Collection
    ''' <summary>
    ''' Cleared when a row that needs a rate has none; keeps OK disabled until every rate is
    ''' numeric.
    ''' </summary>
    Dim AllOk As Boolean

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_ExchangeRate.htm")
    End Sub
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Ok As Boolean
        Dim I As Short
        Dim CurrencyCode1 As New GBasic.GBString
        Dim CurrencyCode2 As New GBasic.GBString
        Dim CurrencyCompanyCode As New GBasic.GBString
        Dim Currency1 As New GData.GCurrency
        Dim Currency2 As New GData.GCurrency
        Dim ExchangeRate As New GBasic.GBDouble

        ' Starting at True lets an unmodified form close straight away without touching the
        ' database.
        Ok = True
        If Modify Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Commits any pending cell edit so X holds the latest value before rows are read.
            List.Update()
            ' Existing rates are removed and then re-added from the grid, so both steps share one
            ' transaction and EndTransaction receives Ok to settle it according to whether every
            ' step succeeded.
            Ok = GDataGDGlobal_definst.GD.BeginTransaction()
            If Ok Then Ok = GDataGDGlobal_definst.GD.DeleteAllExchangeRate(False)
            If Ok Then
                For I = 0 To NbrRate - 1
                    ' Rows with a blank rate are skipped, so their pair is not written again after
                    ' the delete.
                    If Trim(X.Value(I, CRATE)) <> "" Then
                        ExchangeRate.Value = X.Value(I, CRATE)
                        ' A value that converts to a null double is also skipped, like a blank
                        ' one.
                        If Not ExchangeRate.DoubleIsNull() Then
                            CurrencyCode1.Value = X.Value(I, CDEV1Code)
                            CurrencyCompanyCode.Value = X.Value(I, CDEV1COMPANY)
                            Ok = GDataGDGlobal_definst.GD.FindCurrency(CurrencyCompanyCode, CurrencyCode1, Currency1)
                            ' The second currency is looked up again only when its code or company
                            ' differs from the previous row's, so runs of rows with the same target
                            ' reuse Currency2.
                            If Ok AndAlso (CurrencyCode2.Value <> X.Value(I, CDEV2Code) OrElse Trim(Currency2.CompanyCode.Value) <> Trim(X.Value(I, CDEV2COMPANY))) Then
                                CurrencyCode2.Value = X.Value(I, CDEV2Code)
                                CurrencyCompanyCode.Value = X.Value(I, CDEV2COMPANY)
                                Ok = GDataGDGlobal_definst.GD.FindCurrency(CurrencyCompanyCode, CurrencyCode2, Currency2)
                            End If
                            ' Stores the rate as Currency1 expressed in Currency2, matching the "1
                            ' <currency1> =" label shown in the grid.
                            If Ok Then Ok = Currency1.AddLinkExchangeRateIn(Currency2, ExchangeRate, False)
                        End If
                    End If
                    ' The first failed lookup or insert ends the loop, leaving Ok False for
                    ' EndTransaction and the error display.
                    If Not Ok Then Exit For
                Next I
            End If
            GDataGDGlobal_definst.GD.EndTransaction(Ok)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        If Ok Then
            Modify = False
            Me.Close()
        Else
            ' On failure the form stays open and the GD error is shown, so the user keeps the
            ' edited values.
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPrint.Click
        Dim ReportFileName As String = Nothing
        Dim ReportLine As String
        Dim Pos As Short
        Dim Rpt As New GUI.GReportDoc

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Rpt.WindowTitle = GGlobal.MMessage.FindMessage(133, 0)
        Rpt.ReportTitle = GGlobal.MMessage.FindMessage(133, 0)
        ReportLine = GGlobal.MMessage.FindMessage(133, 1)
        ' The formula text is wrapped in single quotes, so a prefix containing an apostrophe is
        ' split at the first one: "l'heure" becomes 'l' + {@Quote} + 'heure <now> - <season>',
        ' where the apostrophe found at Pos opens the second literal and {@Quote} supplies the
        ' character itself.
        Pos = InStr(1, ReportLine, "'")
        If Pos <> 0 Then
            Rpt.Formulas(0) = "FRHNow='" & Mid(ReportLine, 1, Pos - 1) & "' + {@Quote} + " & Mid(ReportLine, Pos, Len(ReportLine)) & " " & VB.Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        Else
            Rpt.Formulas(0) = "FRHNow='" & GGlobal.MMessage.FindMessage(133, 1) & " " & VB.Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        End If
        Rpt.Formulas(1) = "FHRLabel='" & GGlobal.MMessage.FindMessage(133, 3) & "'"
        Rpt.Formulas(2) = "FHRRate='" & GGlobal.MMessage.FindMessage(133, 4) & "'"
        Rpt.Formulas(3) = "FHRLabel2='" & GGlobal.MMessage.FindMessage(133, 5) & "'"
        Rpt.Formulas(4) = "FPFCopyRight='" & GGPLApplication_definst.GetCopyright() & "'"

        ' The report file name comes from the Report key of the ExchangeRateList configuration
        ' section and is resolved relative to G7Path.
        GGlobal.Config.ReadString("ExchangeRateList", "Report", "", ReportFileName, False)
        Rpt.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & ReportFileName
        'add special multi-company to report
        Rpt.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString & ";TRUE"

        Rpt.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Rpt.Destination = GUI.GReportViewer.DestinationEnum.DestinationWindow
        ' The report connects with the same DSN and user credentials as the application's database
        ' session.
        Rpt.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        Rpt.Action = 1
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub frmRate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        MyForm.CenterScreen()

        ' LoadRate has to precede LoadList, because LoadList resolves every row's rate from the
        ' Rates collection.
        LoadMessage()
        LoadRate()
        LoadList()

        With GGlobal.UI.Cashier
            ' Without the SGDRateUpd right, OK stays disabled, so changes can never be saved.
            If Not .Allow("SGDRateUpd") Then cmdOK.Enabled = False
        End With

        ' Columns 0 and 3 hold the currency labels; they are greyed and narrowed to set them apart
        ' from the editable rate column.
        List.Splits(0).DisplayColumns(0).Style.BackColor = GUIGUIGlobal_definst.GU.GGrey
        List.Splits(0).DisplayColumns(3).Style.BackColor = GUIGUIGlobal_definst.GU.GGrey

        List.Splits(0).DisplayColumns(0).Width = 250
        List.Splits(0).DisplayColumns(3).Width = 250

        ' Company code columns 1 and 4 are only shown when the multi-company option is on.
        If Not GGlobal.UI.Company.IsOtherConfigSuppliers() Then
            List.Splits(0).DisplayColumns(1).Visible = False
            List.Splits(0).DisplayColumns(4).Visible = False
        End If

        ' A currency without a stored rate disables OK from the start, and it stays disabled until
        ' UpdateContext finds every rate numeric.
        If Not AllOk Then cmdOK.Enabled = False
    End Sub
    Private Sub frmRate_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim Rep As Boolean
        Dim MyMessageBox As New GUI.GMessageBox
        ' Confirmation is asked only when there are unsaved edits and the user may update rates; a
        ' No answer cancels the close and keeps the edits.
        Rep = Modify And GGlobal.UI.Cashier.Allow("SGDRateUpd")
        If Rep Then
            'Message de sauvegarde
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' Cleared so that a second Closing event does not ask again.
        Modify = False

    End Sub
    Private Sub LoadMessage()
        Text = GGlobal.MMessage.FindMessage(66, 0)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdcancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        CmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)

        List.Columns(0).Caption = GGlobal.MMessage.FindMessage(66, ELabel.ELColdev1)
        List.Columns(2).Caption = GGlobal.MMessage.FindMessage(66, ELabel.ELColrate)
        List.Columns(3).Caption = GGlobal.MMessage.FindMessage(66, ELabel.ELColdev2)
        List.Columns(4).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        List.Columns(1).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)

    End Sub
    Private Sub LoadList()
        Dim SQL As String
        Dim DevRS As GBasic.GMDBResultSet = Nothing
        Dim ExchangeRateRS As GBasic.GMDBResultSet = Nothing
        Dim IndexRow As Integer
        Dim CDevise1 As String
        Dim LDevise1 As String
        Dim CompanyC As String
        Dim RateKey As String
        Dim CurrencyType As GData.GDeclaration.ECurrencyType
        Dim Rat As GRate
        Dim Collection As New GBasic.GCollectionGCodeAndCompany
        Dim codeandcompany As GBasic.GCodeAndCompany
        Dim RowDev As Short
        Dim I As Short

        AllOk = True
        codeandcompany = New GBasic.GCodeAndCompany
        ' The main and euro currencies are passed to MakeSQLLimitDiff on Code and CompanyCode,
        ' which extends the WHERE clause of the currency query; both currencies get their rows
        ' built separately below.
        codeandcompany.CompanyCode = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
        codeandcompany.Code = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
        Collection.Add(codeandcompany, Nothing, Nothing, Nothing)

        codeandcompany = New GBasic.GCodeAndCompany
        codeandcompany.CompanyCode = GDataGDGlobal_definst.GD.EuroCurrency.CompanyCode.Value
        codeandcompany.Code = GDataGDGlobal_definst.GD.EuroCurrency.Code.Value
        Collection.Add(codeandcompany, Nothing, Nothing, Nothing)

        SQL = "SELECT CompanyCode,Code,CodeAlpha,Label,CurrencyType"
        SQL = SQL & " FROM TCurrency"
        SQL = SQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        SQL = SQL & Collection.MakeSQLLimitDiff("Code", "CompanyCode", False)
        ' Row order in the grid follows CodeAlpha, then CurrencyType.
        SQL = SQL & " ORDER BY CodeAlpha,CurrencyType"

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, DevRS, IndexRow)

        ' When a euro currency is defined and differs from the main one, row 0 is the euro-to-main
        ' rate and every query row shifts down by one; with 5 currencies X gets rows 0 to 5 and
        ' the loop fills 1 to 5.
        If GDataGDGlobal_definst.GD.EuroCurrency.Code.Value <> "" And GDataGDGlobal_definst.GD.MainCurrency.Code.Value <> GDataGDGlobal_definst.GD.EuroCurrency.Code.Value Then
            X.Redim(0, IndexRow, 0, CDEV2Code)
            X.Value(0, CDEV1Code) = GDataGDGlobal_definst.GD.EuroCurrency.Code.Value
            X.Value(0, CDEV1COMPANY) = GDataGDGlobal_definst.GD.EuroCurrency.CompanyCode.Value
            X.Value(0, CDEV1) = "1" & " " & GDataGDGlobal_definst.GD.EuroCurrency.Label.Value & " ="
            X.Value(0, CDEV2Code) = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
            X.Value(0, CDEV2COMPANY) = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
            X.Value(0, CDEV2) = GDataGDGlobal_definst.GD.MainCurrency.Label.Value
            RateKey = Trim(GDataGDGlobal_definst.GD.EuroCurrency.CompanyCode.Value) & Trim(GDataGDGlobal_definst.GD.EuroCurrency.Code.Value) & Trim(GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value) & Trim(GDataGDGlobal_definst.GD.MainCurrency.Code.Value)
            Rat = FindRate(RateKey)
            If Rat Is Nothing Then
                X.Value(0, CRATE) = ""
                AllOk = False
            Else
                X.Value(0, CRATE) = Rat.Rate_Renamed.Value
            End If
            RowDev = 1
        Else
            ' Without the euro row, X has exactly IndexRow rows, 0 to IndexRow - 1.
            X.Redim(0, (IndexRow - 1), 0, CDEV2Code)
            RowDev = 0
        End If

        NbrRate = RowDev
        For I = RowDev To (IndexRow + RowDev - 1)
            CDevise1 = Trim(DevRS.rdoColumns("Code").Value)
            LDevise1 = Trim(DevRS.rdoColumns("Label").Value)
            CompanyC = Trim(DevRS.rdoColumns("CompanyCode").Value)
            CurrencyType = DevRS.rdoColumns("CurrencyType").Value
            ' When the main currency is an "in" currency, other "in" currencies are quoted as 1
            ' euro = x currency, and all remaining currencies as 1 currency = x main currency.
            If GDataGDGlobal_definst.GD.MainCurrency.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn Then
                If CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn Then
                    X.Value(I, CDEV1Code) = GDataGDGlobal_definst.GD.EuroCurrency.Code.Value
                    X.Value(I, CDEV1COMPANY) = GDataGDGlobal_definst.GD.EuroCurrency.CompanyCode.Value
                    X.Value(I, CDEV1) = "1" & " " & GDataGDGlobal_definst.GD.EuroCurrency.Label.Value & " ="
                    X.Value(I, CDEV2Code) = CDevise1
                    X.Value(I, CDEV2COMPANY) = CompanyC
                    X.Value(I, CDEV2) = LDevise1
                    RateKey = Trim(GDataGDGlobal_definst.GD.EuroCurrency.CompanyCode.Value) & Trim(GDataGDGlobal_definst.GD.EuroCurrency.Code.Value) & Trim(CompanyC) & Trim(CDevise1)
                    Rat = FindRate(RateKey)
                    If Rat Is Nothing Then
                        X.Value(I, CRATE) = ""
                        AllOk = False
                    Else
                        X.Value(I, CRATE) = Rat.Rate_Renamed.Value
                    End If
                Else
                    X.Value(I, CDEV1Code) = CDevise1
                    X.Value(I, CDEV1COMPANY) = CompanyC
                    X.Value(I, CDEV1) = "1" & " " & LDevise1 & " ="
                    X.Value(I, CDEV2Code) = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                    X.Value(I, CDEV2COMPANY) = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
                    X.Value(I, CDEV2) = GDataGDGlobal_definst.GD.MainCurrency.Label.Value
                    RateKey = Trim(CompanyC) & Trim(CDevise1) & Trim(GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value) & Trim(GDataGDGlobal_definst.GD.MainCurrency.Code.Value)
                    Rat = FindRate(RateKey)
                    If Rat Is Nothing Then
                        X.Value(I, CRATE) = ""
                        AllOk = False
                    Else
                        X.Value(I, CRATE) = Rat.Rate_Renamed.Value
                    End If
                End If
            Else
                X.Value(I, CDEV1Code) = CDevise1
                X.Value(I, CDEV1COMPANY) = CompanyC
                X.Value(I, CDEV1) = "1" & " " & LDevise1 & " ="
                X.Value(I, CDEV2Code) = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
                X.Value(I, CDEV2COMPANY) = GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value
                X.Value(I, CDEV2) = GDataGDGlobal_definst.GD.MainCurrency.Label.Value
                RateKey = Trim(CompanyC) & Trim(CDevise1) & Trim(GDataGDGlobal_definst.GD.MainCurrency.CompanyCode.Value) & Trim(GDataGDGlobal_definst.GD.MainCurrency.Code.Value)
                Rat = FindRate(RateKey)
                If Rat Is Nothing Then
                    X.Value(I, CRATE) = ""
                Else
                    X.Value(I, CRATE) = Rat.Rate_Renamed.Value
                End If
            End If
            ' Counts every row written, added to the euro row already counted in RowDev.
            NbrRate = NbrRate + 1
            DevRS.MoveNext()
        Next I

        If Not DevRS Is Nothing Then DevRS.Close()
        If Not ExchangeRateRS Is Nothing Then ExchangeRateRS.Close()

        ' Binding happens only after X is fully filled and sized, so the grid sees the final row
        ' count.
        X.BindToGrid(List)

    End Sub
    Private Sub LoadRate()
        Dim SQL As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim Rate As GRate
        Dim IndexRow As Integer
        Dim I As Short

        SQL = "SELECT TCurrency_CompanyCode1,TCurrency_Code1,TCurrency_CompanyCode2,TCurrency_Code2,Rate1In2"
        SQL = SQL & " FROM ExchangeRate"
        ' Pairs whose two codes are equal are left out, so they never appear in Rates.
        SQL = SQL & " WHERE TCurrency_Code1<>TCurrency_Code2"
        SQL = SQL & " ORDER BY TCurrency_Code2"

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, RS, IndexRow)

        For I = 0 To IndexRow - 1
            Rate = New GRate
            Rate.CurrencyCode1.Value = RS.rdoColumns("TCurrency_Code1").Value
            Rate.CurrencyCompanyCode1.Value = RS.rdoColumns("TCurrency_CompanyCode1").Value
            Rate.CurrencyCode2.Value = RS.rdoColumns("TCurrency_Code2").Value
            Rate.CurrencyCompanyCode2.Value = RS.rdoColumns("TCurrency_CompanyCode2").Value
            Rate.Rate_Renamed.Value = RS.rdoColumns("Rate1In2").Value
            ' The key format must stay identical to the RateKey strings built in LoadList, or
            ' every lookup there returns Nothing.
            Rates.Add(Rate, Trim(Rate.CurrencyCompanyCode1.Value) & Trim(Rate.CurrencyCode1.Value) & Trim(Rate.CurrencyCompanyCode2.Value) & Trim(Rate.CurrencyCode2.Value))
            RS.MoveNext()
        Next I
        RS.Close()

    End Sub
    ''' <summary>
    ''' Collection.Item raises an error for an unknown key; the handler turns that into Nothing,
    ''' which is what LoadList tests to detect a missing rate.
    ''' </summary>
    Private Function FindRate(ByRef k As String) As GRate
        On Error GoTo Erreur
        FindRate = Rates.Item(k)
        Exit Function
Erreur:
        FindRate = Nothing
    End Function
    Private Sub UpdateContext()
        Dim I As Short

        ' Recomputed over all rows after each edit, so a blank or non-numeric rate anywhere
        ' disables OK.
        AllOk = True
        For I = 0 To NbrRate - 1
            If Not IsNumeric(X.Value(I, CRATE)) Then AllOk = False
        Next I
        cmdOK.Enabled = AllOk
        List.Update()
    End Sub
    Private Sub List_FetchRowStyle(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles List.FetchRowStyle
        ' Blank or non-numeric rates are drawn in red, matching the rows that keep OK disabled.
        If Not IsNumeric(X.Value(e.Row, CRATE)) Then
            e.CellStyle.ForeColor = System.Drawing.Color.Red
        Else
            e.CellStyle.ForeColor = System.Drawing.Color.Black
        End If
    End Sub

    Private Sub List_FormatText(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles List.FormatText
        ' Numeric cells show five decimals with grouping, e.g. 1234.5 becomes "1,234.50000" with
        ' the current culture's separators.
        If IsNumeric(e.Value) Then e.Value = VB6.Format(e.Value, "##,##0.00000")
    End Sub
    Private Sub List_AfterColUpdate(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles List.AfterColUpdate
        Dim I As Integer
        ' Bookmark gives the edited row's index, which is also its row in X.
        I = List.Bookmark
        ' The value is copied back into X only for rows whose target currency belongs to the
        ' current company, and only for columns 0, 2 and 3; Modify and UpdateContext still run for
        ' every edit.
        If Trim(List.Columns(CDEV2COMPANY).Text) = Trim(GGlobal.UI.Company.Code.Value) Then
            If (e.ColIndex = 0 Or e.ColIndex = 2 Or e.ColIndex = 3) Then X.Value(I, e.ColIndex) = List.Columns(e.ColIndex).Value
        End If
        List.Refresh()
        Modify = True
        UpdateContext()
    End Sub
    Private Sub List_BeforeColUpdate(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles List.BeforeColUpdate
        Dim I As Integer
        ' Any non-numeric entry cancels the edit, so X only ever receives numeric rate text from
        ' the grid.
        e.Cancel = (Not IsNumeric(List.Columns(e.ColIndex).Value))
        ' A numeric edit on a row whose target company is not the current company is undone in
        ' both the grid and X, so those rates cannot be changed here.
        If Not e.Cancel And GGlobal.UI.Company.Code.Value <> Trim(List.Columns(CDEV2COMPANY).Text) Then
            I = List.Bookmark
            List.Columns(e.ColIndex).Value = e.OldValue
            X.Value(I, e.ColIndex) = e.OldValue
        End If
    End Sub
End Class
