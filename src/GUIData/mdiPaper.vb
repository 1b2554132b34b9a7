' Edits one paper record and its list of stock batches in an MDI child form. In edit mode, Load
' fetches the paper with GD.FindPaper and LoadStock copies its stock rows into the in-memory array
' Y, which is the data source of the grid TDBStock. The grid events, the new and delete buttons
' and every field change update Y, NbrP and the Modify flag. cmdOk reads only Y and NbrP, and
' writes the paper and its stock links inside one GD transaction. The caller must set Create, and
' PaperCode and PaperCompanyCode when editing, before the form loads, because Load reads them.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class mdiPaper
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses between inserting a new paper and updating an existing one. Load, Activated, cmdOk,
    ''' Closing and UpdateContext all branch on it.
    ''' </summary>
    Public Create As Boolean
    ''' <summary>
    ''' Key that Load passes to GD.FindPaper when Create is False. It is ignored when creating.
    ''' </summary>
    Public PaperCode As New GBasic.GBString
    Public PaperCompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Working copy of the paper. In edit mode FindPaper fills it, and cmdOk overwrites it from the
    ''' controls before saving.
    ''' </summary>
    Dim Paper As New GData.GPaper
    ''' <summary>
    ''' Key under which this form is registered in mdiMainForm.MDIs. Closing uses it to unregister
    ''' the form.
    ''' </summary>
    Private MDIKey As String

    ''' <summary>
    ''' Set by every change handler. cmdOk writes only when it is True, and Closing asks for
    ''' confirmation on it.
    ''' </summary>
    Private Modify As Boolean


    ''' <summary>
    ''' Column indices shared by Y and TDBStock: paper code, stock date, start number, end number
    ''' and quantity.
    ''' </summary>
    Private Const CPAP As Short = 0
    Private Const CSTDA As Short = 1
    Private Const CSTNUM As Short = 2
    Private Const CENNUM As Short = 3
    Private Const CQTY As Short = 4

    ''' <summary>
    ''' Number of rows held in Y. LoadStock sets it from the query count, and the new and delete
    ''' buttons add or subtract one. cmdOk loops over rows 0 to NbrP - 1.
    ''' </summary>
    Private NbrP As Integer
    Dim Y As New GUI.GXArray

    ''' <summary>
    ''' Message indices within message group 153, used for the captions and error texts.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETitleNew = 1

        ELFraId = 5

        ElblPrice = 8
        Echkstock = 9
        Echksequential = 10


        ELFrmStock = 13
        ELTDStdate = 14
        ELTDStNum = 15
        ELTDEndNum = 16
        ELTDQty = 17
        ELE1 = 18
        ELE2 = 19
        ELE3 = 20
        ELE4 = 21
    End Enum

    ''' <summary>
    ''' Error and confirmation texts that LoadMessage fills. e1 reports bad stock numbers, e2
    ''' overlapping ranges, e3 a failed cash desk model test, and e4 is the delete confirmation.
    ''' </summary>
    Private e1 As String
    Private e2 As String
    Private e3 As String
    Private e4 As String

    ''' <summary>
    ''' The form becomes a child of the main MDI form and registers itself in its MDIs collection
    ''' before Load runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = mdiMainForm
        mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Reads this paper's stock rows, ordered by date, into Y and binds Y to the grid. Each row
    ''' becomes paper code, date, start number, end number and quantity.
    ''' </summary>
    Private Sub LoadStock()

        Dim CS As GBasic.GMDBResultSet
        Dim Sql As String
        Dim indice As Integer
        Dim DateTmp As New GBasic.GBDate
        Dim TmpValCapt As New GBasic.GBString



        Sql = "SELECT InternalRef,StockDate,StartNum,EndNum,Quantity "
        Sql = Sql & " FROM Stock "
        Sql = Sql & " WHERE CompanyCode " & Paper.CompanyCode.VBtoSQLEgal
        Sql = Sql & " AND Paper_Code " & Paper.Code.VBtoSQLEgal
        Sql = Sql & " ORDER BY StockDate "

        Call GD.ExecuteQueryWithResult(Sql, CS, NbrP)

        ' One row per record returned, with columns 0 to 4 matching CPAP to CQTY.
        Y.Redim(0, NbrP - 1, 0, 4)

        With Y
            For indice = .LowerBound(1) To .UpperBound(1)
                ' Column 0 always receives the current paper code. cmdOk skips rows whose column 0
                ' is empty, so this marks the row as real.
                Y.Value(indice, 0) = Paper.Code.Value

                DateTmp.SQLToVB(CS.rdoColumns("StockDate").Value)

                ' A null stock date leaves the cell empty, and cmdOk then substitutes the current
                ' time.
                If Not DateTmp.DateIsNull Then
                    Y.Value(indice, 1) = DateTmp.Value
                End If

                ' Numbers are stored as strings because cmdOk tests cells against "" before
                ' converting them with CInt.
                Y.Value(indice, 2) = CStr(CS.rdoColumns("StartNum").Value)

                Y.Value(indice, 3) = CStr(CS.rdoColumns("EndNum").Value)

                Y.Value(indice, 4) = CStr(CS.rdoColumns("Quantity").Value)

                CS.MoveNext()
            Next
        End With

        If CS IsNot Nothing Then
            CS.Close()
        End If

        Y.BindToGrid(TDBStock)

        TDBStock.Refresh()

    End Sub

    Private Sub ChkCashDeskStock_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkCashDeskStock.CheckStateChanged
        Modify = True
    End Sub

    Private Sub chkStock_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStock.CheckStateChanged
        Modify = True
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes the selected stock row from Y only. The database rows are rebuilt when OK is
    ''' pressed. If the paper already has a non-null summed quantity in CashDeskModelPaper, the
    ''' stronger e4 question is asked; otherwise a generic confirmation is shown. Answering No jumps
    ''' to L2, which leaves everything unchanged.
    ''' </summary>
    Private Sub CmdDelStk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelStk.Click

        Dim RecAff, Bkm As Integer
        Dim MB As New GUI.GMessageBox
        Dim Sql As String
        Dim RS As GBasic.GMDBResultSet
        On Error GoTo L2
        Sql = "SELECT sum(Quantity) as Qty"
        Sql = Sql & " FROM CashDeskModelPaper"
        Sql = Sql & " WHERE Paper_Code " & Paper.Code.VBtoSQLEgal
        Sql = Sql & " AND CompanyCode " & Paper.CompanyCode.VBtoSQLEgal
        ' If the query fails, nothing is removed.
        If GD.ExecuteQueryWithResult(Sql, RS, RecAff) Then
            If Not IsDBNull(RS.rdoColumns("Qty").Value) Then
                If MsgBox(e4, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.No Then
                    GoTo L2
                End If
            Else
                If GUI.GMessageBox.Display(Nothing) = MsgBoxResult.No Then
                    GoTo L2
                End If
            End If

            Bkm = TDBStock.Bookmark

            ' When the last remaining row is being removed (NbrP drops to 0), the pending grid
            ' edit is not committed before the delete.
            NbrP = NbrP - 1
            If NbrP <> 0 Then
                TDBStock.Update()
            End If
            Y.Delete(1, Bkm)

            ' Selection moves to the preceding row, so deleting row 3 selects row 2, while
            ' deleting row 0 keeps row 0.
            If NbrP > 0 Then
                If Bkm > 0 Then
                    TDBStock.Bookmark = Bkm - 1
                Else
                    TDBStock.Bookmark = 0
                End If
            End If

            TDBStock.Refresh()
            Modify = True

            If NbrP = 0 Then
                cmdDelStk.Enabled = False
            End If
            ' RS is cleared here so that L2 does not close it a second time.
            RS.Close()
            RS = Nothing
        End If

L2:
        If RS IsNot Nothing Then
            RS.Close()
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Call MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_Paper.htm")
    End Sub

    ''' <summary>
    ''' Appends a blank stock row dated today and selects it. Start, end and quantity are left empty
    ''' for the user or for cmdOk to derive.
    ''' </summary>
    Private Sub CmdNewStk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewStk.Click

        NbrP = NbrP + 1

        If NbrP <> 1 Then
            ' The pending grid edit is committed first, then Y gains the slot at index NbrP - 1
            ' that the lines below fill.
            TDBStock.Update()
            Y.Insert(1, NbrP - 1)
        Else
            ' For the first row of a new paper, the controls are copied into Paper so that
            ' Paper.Code is set for column 0. A non-numeric price becomes 0.
            If Create Then
                Paper.CompanyCode.Value = UI.Company.Code.Value
                Paper.Code.Value = CStr(mskCode.Text)
                Paper.Label.Value = CStr(mskLabel.Text)
                Paper.SequentialPaper.Value = chkStock.CheckState = System.Windows.Forms.CheckState.Checked
                Paper.CashDeskStock.Value = (ChkCashDeskStock.CheckState = System.Windows.Forms.CheckState.Checked)
                If IsNumeric(MskPrice.Text) Then
                    Paper.Price.Value = CDbl(MskPrice.Text)
                Else
                    Paper.Price.Value = 0
                End If

                Paper.CurrencyCode.Value = GD.MainCurrency.Code.Value
                Paper.Currency_CompanyCode.Value = GD.MainCurrency.CompanyCode.Value
            End If

            ' With no earlier rows, Y is sized to a single row and bound to the grid. In create
            ' mode LoadStock never ran, so this is the first binding.
            Y.Redim(0, NbrP - 1, 0, 4)
            Y.BindToGrid(TDBStock)
        End If

        Y.Value(NbrP - 1, 0) = Paper.Code.Value
        ' The date is stored as dd/mm/yyyy text. cmdOk parses it with IsDate and CDate, which
        ' follow the current culture.
        Y.Value(NbrP - 1, 1) = VB6.Format(Now, "dd/mm/yyyy")
        Y.Value(NbrP - 1, 2) = ""
        Y.Value(NbrP - 1, 3) = ""
        Y.Value(NbrP - 1, 4) = ""

        TDBStock.Bookmark = NbrP - 1
        Modify = True
        TDBStock.Refresh()
        cmdDelStk.Enabled = True

    End Sub


    ''' <summary>
    ''' Copies the controls into Paper, saves the paper, deletes all of its stock links and relinks
    ''' every grid row, all in one transaction. Each row is validated in turn, and missing end or
    ''' quantity values are derived. The loop stops at the first failure, and GD.EndTransaction
    ''' receives Success And Valid, so any failure ends the transaction with False.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim Success As Boolean
        Dim Counter As Short
        Dim DateTmp As New GBasic.GBDate
        Dim Valid As Boolean
        Dim Ind As Short
        Dim Derror As New GUI.GErrorMessage

        Success = True
        Valid = True

        If Modify Then

            mdiMainForm.Cursor = Cursors.WaitCursor

            Paper.CompanyCode.Value = UI.Company.Code.Value
            Paper.Code.Value = mskCode.Text
            Paper.Label.Value = mskLabel.Text
            Paper.SequentialPaper.Value = chkStock.CheckState = System.Windows.Forms.CheckState.Checked
            Paper.CashDeskStock.Value = ChkCashDeskStock.CheckState = System.Windows.Forms.CheckState.Checked


            ' A non-numeric price makes the assignment fail silently, so Paper.Price keeps its
            ' previous value.
            On Error Resume Next
            Paper.Price.Value = CDbl(MskPrice.Text)
            Paper.CurrencyCode.Value = GD.MainCurrency.Code.Value
            Paper.Currency_CompanyCode.Value = GD.MainCurrency.CompanyCode.Value
            On Error GoTo 0

            Call GD.BeginTransaction()

            If Create Then
                Success = Paper.AddNew(False)
            Else
                Success = Paper.Update(False)
            End If

            ' Existing links are removed so that the grid rows become the complete stock set.
            ' AndAlso skips the removal when the save itself failed.
            Success = Success AndAlso Paper.DeleteLinkStock(False)

            If Success Then

                For Counter = 0 To NbrP - 1
                    If Not (Y.Value(Counter, 0) = "") Then

                        If IsDate(Y.Value(Counter, 1)) Then
                            DateTmp.Value = CDate(Y.Value(Counter, 1))
                        Else
                            DateTmp.Value = Now
                        End If

                        If Success Then
                            ' For sequential paper, quantity = end - start + 1. With start, end
                            ' and quantity all present, they must agree. With start and quantity,
                            ' the end is derived. With start and end, the quantity is derived. A
                            ' missing start, or missing both end and quantity, is invalid.
                            If Paper.SequentialPaper.Value Then ' stock sequentiel
                                If Not (Y.Value(Counter, 4) = "") Then
                                    If Not (Y.Value(Counter, 2) = "") Then
                                        If Not (Y.Value(Counter, 3) = "") Then
                                            If (CInt(Y.Value(Counter, 3)) - CInt(Y.Value(Counter, 2))) + 1 = CInt(Y.Value(Counter, 4)) Then
                                                Valid = True
                                            Else
                                                Valid = False
                                            End If
                                        Else
                                            ' Example: start 101 and quantity 50 give end 101 - 1
                                            ' + 50 = 150.
                                            Y.Value(Counter, 3) = CStr(CInt(Y.Value(Counter, 2)) - 1 + CInt(Y.Value(Counter, 4)))
                                            Valid = True
                                        End If
                                    Else
                                        Valid = False
                                    End If
                                Else
                                    If Not (Y.Value(Counter, 2) = "") Then
                                        If Not (Y.Value(Counter, 3) = "") Then
                                            ' Example: start 101 and end 150 give quantity 150 -
                                            ' 101 + 1 = 50.
                                            Y.Value(Counter, 4) = CStr(CInt(Y.Value(Counter, 3)) - CInt(Y.Value(Counter, 2)) + 1)
                                            Valid = True
                                        Else
                                            Valid = False
                                        End If
                                    Else
                                        Valid = False
                                    End If
                                End If
                            Else
                                ' For non-sequential paper only the quantity matters, and start
                                ' and end are forced to "0".
                                If Not (Y.Value(Counter, 4) = "") Then
                                    Y.Value(Counter, 3) = "0"
                                    Y.Value(Counter, 2) = "0"
                                    Valid = True
                                Else
                                    Valid = False
                                End If
                            End If

                            If Valid Then

                                ' Compares this range with every earlier row. Two ranges overlap
                                ' when the other end is greater than this start and the other
                                ' start is less than this end. For example, 101-150 against
                                ' 140-160 overlaps, but 101-150 against 150-200 passes because 150
                                ' > 150 is false.
                                If Paper.SequentialPaper.Value Then
                                    For Ind = 0 To Counter
                                        If Not (Counter = Ind) Then
                                            If CInt(Y.Value(Ind, 3)) > CInt(Y.Value(Counter, 2)) And CInt(Y.Value(Ind, 2)) < CInt(Y.Value(Counter, 3)) Then
                                                Valid = False
                                            End If
                                        End If
                                    Next
                                End If

                                If Valid Then
                                    Success = Paper.LinkStock(DateTmp, CInt(Y.Value(Counter, 2)), CInt(Y.Value(Counter, 3)), CInt(Y.Value(Counter, 4)), False)
                                Else
                                    GUI.GErrorMessage.DisplaySingleMessage(e2)
                                End If
                            Else
                                GUI.GErrorMessage.DisplaySingleMessage(e1)
                            End If

                        End If
                        ' When editing a paper that is not cash desk stock,
                        ' GD.TestCashDeskModelPaper is rerun after each row and must pass,
                        ' otherwise e3 is shown.
                        If Not (Create Or Paper.CashDeskStock.Value) Then
                            If Success And Valid Then
                                Valid = GD.TestCashDeskModelPaper(UI.Company.Code, Paper, Nothing, True)
                                If Not Valid Then
                                    GUI.GErrorMessage.DisplaySingleMessage(e3)
                                End If
                            End If
                        End If
                        If Not (Success And Valid) Then
                            Exit For
                        End If

                    End If
                Next
            End If

            mdiMainForm.Cursor = Cursors.Default

        End If

        GD.EndTransaction(Success And Valid)
        ' On success Modify is cleared so that Closing does not prompt. When Valid is False its
        ' message was already shown, so GD.Error is displayed only for save failures.
        If (Success And Valid) Then
            Modify = False
            Me.Close()
        ElseIf Valid Then
            GUI.GErrorMessage.Display(GD.Error)
        End If

    End Sub

    ''' <summary>
    ''' Focuses the code field when creating and the label field when editing, since the code field
    ''' is hidden in edit mode. Focus errors are ignored.
    ''' </summary>
    Private Sub mdiPaper_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next
        If Create Then
            mskCode.Focus()
        Else
            mskLabel.Focus()
        End If
    End Sub

    Private Sub Form_Initialize_Renamed()
        ' Str puts a leading space before positive numbers, which Trim removes. The shared counter
        ' is then incremented so each open form gets a distinct key.
        MDIKey = Trim(Str(mdiMainForm.MDIKey))
        mdiMainForm.MDIs.Add(Me, MDIKey)
        mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1
    End Sub

    ''' <summary>
    ''' Sets up the form for create or edit mode. In edit mode the code is shown read-only, the
    ''' sequential flag is locked and the paper and its stock are loaded. A paper owned by another
    ''' company is shown entirely read-only, with its company code. Without the SGDStock right all
    ''' stock controls are disabled.
    ''' </summary>
    Private Sub mdiPaper_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim SGDModPap As Boolean

        mdiMainForm.Cursor = Cursors.WaitCursor

        mdiMainForm.CenterMDI(Me)

        If Not Create Then
            lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            lblCodeValue.Visible = True
            mskCode.Visible = False
            chkStock.Enabled = False

            ' If the paper is not found, the fields stay blank and no stock is loaded.
            SGDModPap = GD.FindPaper(PaperCompanyCode, PaperCode, Paper)
            If SGDModPap Then
                lblCodeValue.Text = Paper.Code.Value
                mskCode.Text = Paper.Code.Value
                mskLabel.Text = Paper.Label.Value
                If Paper.SequentialPaper.Value Then
                    chkStock.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    chkStock.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                If Paper.CashDeskStock.Value Then
                    ChkCashDeskStock.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    ChkCashDeskStock.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If

                MskPrice.ViewFormat = GD.MainCurrency.GetFormatCurr
                ' Str always formats with a period as the decimal separator.
                MskPrice.Text = Str(Paper.Price.Value)

                LoadStock()
            End If

            If SGDModPap And UI.Company.Code.Value <> Paper.CompanyCode.Value Then

                mskLabel.GEnabled = False
                chkStock.Enabled = False
                ChkCashDeskStock.Enabled = False
                MskPrice.GEnabled = False
                TDBStock.AllowUpdate = False
                cmdNewStk.Enabled = False
                cmdDelStk.Enabled = False

                lblCompanyCode.Visible = True
                lblCompanyCodeValue.Visible = True
                lblCompanyCodeValue.Text = Paper.CompanyCode.Value
            Else
                lblCompanyCode.Visible = False
                lblCompanyCodeValue.Visible = False
            End If

        Else

            lblCodeValue.Visible = False
            mskCode.Visible = True

            MskPrice.ViewFormat = GD.MainCurrency.GetFormatCurr
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False
        End If

        If Not UI.Cashier.Allow("SGDStock") Then
            chkStock.Enabled = False
            MskPrice.Enabled = False
            TDBStock.Enabled = False
            cmdNewStk.Enabled = False
            cmdDelStk.Enabled = False
            ChkCashDeskStock.Enabled = False
        End If

        Call LoadMessage()
        Call UpdateContext()

        picPaper.BackColor = Global.System.Drawing.SystemColors.Control

        ' Hides the paper code column, which always holds the current paper.
        TDBStock.Splits(0).DisplayColumns(0).Visible = False

        ' Filling the controls above fired change handlers that set Modify, so it is reset here.
        Modify = False
        mdiMainForm.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Asks for confirmation only when an existing paper was changed and the user holds
    ''' SGDPaperUpd. Answering No cancels the close. Otherwise the form unregisters itself and, when
    ''' UI.ReturnList is set and no other form of this type is open, shows the paper list.
    ''' </summary>
    Private Sub mdiPaper_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim MB As New GUI.GMessageBox
        Dim ModifyOK As Boolean

        ModifyOK = (Modify And Not Create) And UI.Cashier.Allow("SGDPaperUpd")

        If ModifyOK Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        If mdiMainForm.MDIs.Contains(MDIKey) Then
            mdiMainForm.MDIs.Remove(MDIKey)
        End If

        If UI.ReturnList Then
            If Not mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                ShowFormList(GetType(frmPaperList))
            End If
        End If

    End Sub


    ''' <summary>
    ''' Fills the captions and error texts. The edit-mode title includes Paper.Code, so this must
    ''' run after FindPaper, as Load does.
    ''' </summary>
    Private Sub LoadMessage()

        If Create Then
            Me.Text = MMessage.FindMessage(153, ELabel.ETitleNew)
        Else
            Me.Text = MMessage.FindMessage(153, ELabel.ETitle) & " " & Paper.Code.Value
        End If
        cmdHelp.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        fraId.Text = MMessage.FindMessage(153, ELabel.ELFraId)
        lblCode.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lblCompanyCode.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        lblLabel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        lblQte.Text = MMessage.FindMessage(153, ELabel.ElblPrice)
        chkStock.Text = MMessage.FindMessage(153, ELabel.Echksequential)
        ChkCashDeskStock.Text = MMessage.FindMessage(153, ELabel.Echkstock)
        cmdDelStk.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdNewStk.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        FrmStock.Text = MMessage.FindMessage(153, ELabel.ELFrmStock)
        TDBStock.Columns(1).Caption = MMessage.FindMessage(153, ELabel.ELTDStdate)
        TDBStock.Columns(2).Caption = MMessage.FindMessage(153, ELabel.ELTDStNum)
        TDBStock.Columns(3).Caption = MMessage.FindMessage(153, ELabel.ELTDEndNum)
        TDBStock.Columns(4).Caption = MMessage.FindMessage(153, ELabel.ELTDQty)

        e1 = MMessage.FindMessage(153, ELabel.ELE1)
        e2 = MMessage.FindMessage(153, ELabel.ELE2)
        e3 = MMessage.FindMessage(153, ELabel.ELE3)
        e4 = MMessage.FindMessage(153, ELabel.ELE4)

    End Sub

    ''' <summary>
    ''' OK is enabled only with the SGDPaperUpd right, a non-blank code and a non-blank label, and,
    ''' when editing, only if the paper belongs to the current company.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Ok As Boolean


        Ok = UI.Cashier.Allow("SGDPaperUpd") And GU.IsFieldValid((Trim(mskCode.Text) <> ""), lblCode) And GU.IsFieldValid((Trim(mskLabel.Text) <> ""), lblLabel)

        If Not Create And (UI.Company.Code.Value <> Paper.CompanyCode.Value) Then
            Ok = False
        End If


        If Ok Then
            cmdOK.Enabled = True
        Else
            cmdOK.Enabled = False
        End If


    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub mskPrice_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles MskPrice.Change
        Modify = True
    End Sub

    ''' <summary>
    ''' Copies the committed grid cell into Y at the current row, because cmdOk reads Y and not the
    ''' grid.
    ''' </summary>
    Private Sub TDBStock_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBStock.AfterColUpdate

        Dim Lig As Integer


        Lig = TDBStock.Bookmark

        Y.Value(Lig, e.ColIndex) = TDBStock.Columns(e.ColIndex).Value

        Modify = True

    End Sub

    ''' <summary>
    ''' Validates a grid cell before it is committed. A failing check, or a CDate or CInt error on
    ''' bad text, jumps to L1, which restores the old value in both the grid and Y. The local Paper
    ''' and PaperCode shadow the form fields.
    ''' </summary>
    Private Sub TDBStock_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles TDBStock.BeforeColUpdate

        Dim Bkm, IntTmp As Integer
        Dim StrTmp As String
        Dim DateTmp As Date
        Dim Paper As New GData.GPaper
        Dim PaperCode As New GBasic.GBString

        On Error GoTo L1

        Bkm = TDBStock.Bookmark

        ' An empty paper code is accepted, but any other value must name a paper of the current
        ' company.
        If e.ColIndex = CPAP Then
            StrTmp = CStr(TDBStock.Columns(e.ColIndex).Value)
            If StrTmp = "" Then
                Exit Sub
            Else
                PaperCode.Value = StrTmp
                If Not GD.FindPaper(UI.Company.Code, PaperCode, Paper) Then
                    GoTo L1
                End If
            End If
        End If

        If e.ColIndex = CSTDA Then
            DateTmp = CDate(TDBStock.Columns(e.ColIndex).Value)
        End If
        If e.ColIndex = CSTNUM Then
            IntTmp = CInt(TDBStock.Columns(e.ColIndex).Value)
        End If
        ' The end number may not be below the start number already stored in Y for this row.
        If e.ColIndex = CENNUM Then
            IntTmp = CInt(TDBStock.Columns(e.ColIndex).Value)
            If (Y.Value(Bkm, CSTNUM) <> "") Then
                If IntTmp < CInt(Y.Value(Bkm, CSTNUM)) Then
                    GUI.GErrorMessage.DisplaySingleMessage(e1)
                    GoTo L1
                End If
            End If
        End If
        ' When start and end are both known, the quantity must equal end - start + 1. For example,
        ' start 101 and end 150 require 50.
        If e.ColIndex = CQTY Then
            IntTmp = CInt(TDBStock.Columns(e.ColIndex).Value)
            If (Y.Value(Bkm, CSTNUM) <> "") AndAlso (Y.Value(Bkm, CENNUM) <> "") Then
                If IntTmp <> ((CInt(Y.Value(Bkm, CENNUM))) - (CInt(Y.Value(Bkm, CSTNUM))) + 1) Then
                    GUI.GErrorMessage.DisplaySingleMessage(e1)
                    GoTo L1
                End If
            End If
        End If
        Exit Sub

L1:
        Bkm = TDBStock.Bookmark
        TDBStock.Columns(e.ColIndex).Value = e.OldValue
        Y.Value(Bkm, e.ColIndex) = e.OldValue
    End Sub
End Class
