' Creates a cash desk model for the current company, either from scratch or as a copy of an
' existing model whose code the caller puts in CashDeskModelCode. The caller sets Copy and
' CashDeskModelCode before the form loads. Load then reads the source model and sets captions.
' Each edit of code or label re-runs UpdateContext, which enables OK only when both are non-blank.
' OK writes the record inside a transaction, then on success opens mdiCashDeskModel on the new
' code and closes.
Imports VB = Microsoft.VisualBasic
Partial Friend Class frmNewCashDeskModel
	Inherits System.Windows.Forms.Form

	Private Enum ELabel
		ETitle = 0
		ETitleCopy = 1
		ELFraId = 4
	End Enum

	''' <summary>
	''' Must be set before Load, because Load and LoadMessage read it to pick the source lookup and
	''' the title.
	''' </summary>
	Public Copy As Boolean
	Public CashDeskModelCode As New GBasic.GBString

	''' <summary>
	''' Filled by Load only in copy mode; the OK handler takes its account, password, validity and
	''' calendar fields and its links from here.
	''' </summary>
	Private CopyCashDeskModel As New GData.GCashDeskModel
	Private MyForm As New GUI.GForm
    Private CashDeskModel As New GData.GCashDeskModel

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' The ShowAction value chosen here tells the caller whether to show the list again or
        ' close it.
        If GGlobal.UI.ReturnList Then
            GGlobal.ShowAction = GGlobal.EShowAction.EShowList
        Else
            GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
        End If
        Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Cancel As Boolean
        Dim Company As New GData.GCompany
        Dim Flag As New GBasic.GBBoolean

        ' Despite its name, True here means success: each step runs only while the previous one
        ' returned True, and the final value both commits or rolls back through EndTransaction and
        ' chooses between opening the new model and showing the data-layer error.
        Cancel = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.CashDeskModel.CompanyCode.Value = GGlobal.UI.Company.Code.Value
        Me.CashDeskModel.Code.Value = Me.mskCode.Text
        Me.CashDeskModel.Label.Value = Me.mskLabel.Text

        If Me.Copy Then
            Dim NewIniPath As String

            ' AddNew and CopyLink share one transaction, so a failed link copy also drops the
            ' newly added model.
            GData.GDGlobal.GD.BeginTransaction()

            Me.CashDeskModel.Account_CompanyCode.Value = Me.CopyCashDeskModel.Account_CompanyCode.Value
            Me.CashDeskModel.Account_Code.Value = Me.CopyCashDeskModel.Account_Code.Value
            Me.CashDeskModel.Password.Value = Me.CopyCashDeskModel.Password.Value
            Me.CashDeskModel.Valid.Value = Me.CopyCashDeskModel.Valid.Value

            Me.CashDeskModel.Calendar_CompanyCode.Value = Me.CopyCashDeskModel.Calendar_CompanyCode.Value
            Me.CashDeskModel.Calendar_Code.Value = Me.CopyCashDeskModel.Calendar_Code.Value
            Me.CashDeskModel.Calendar_Type.Value = Me.CopyCashDeskModel.Calendar_Type.Value

            Cancel = Me.CashDeskModel.AddNew(False)

            If Cancel Then
                Cancel = Me.CashDeskModel.CopyLink(Me.CopyCashDeskModel, False)
            End If

            GData.GDGlobal.GD.EndTransaction(Cancel)

            ' Runs only after a successful commit; the source model's INI file in the season and
            ' company folder is copied under the new code's name, and nothing is copied when
            ' ExistFile returns an empty string.
            If Cancel Then
                ' Recopy initialization file

                NewIniPath = GBasic.GBGlobal.GB.GLocalPath + "\LocalIni\" + GBasic.GBGlobal.GB.ActiveSeasonCode + "\GUISale\" + GGlobal.UI.Company.Code.Value + "\CashDeskModel\"

                If GBasic.GBGlobal.GB.ExistFile(NewIniPath + VB.Trim(Me.CashDeskModelCode.Value) + ".INI") <> "" Then
                    GBasic.GBGlobal.GB.CopyFile(NewIniPath + VB.Trim(Me.CashDeskModelCode.Value) + ".INI", NewIniPath + VB.Trim(Me.CashDeskModel.Code.Value) + ".INI")
                End If
            End If


        Else

            GData.GDGlobal.GD.BeginTransaction()

            Cancel = Me.CashDeskModel.AddNew(False)

            ' In the non-copy path, the new model is linked to the current company record, with
            ' Flag set to True, inside the same transaction as AddNew.
            If Cancel Then Cancel = GData.GDGlobal.GD.FindCompany(GGlobal.UI.Company.Code, Company)
            If Cancel Then
                Flag.Value = True

                Cancel = Me.CashDeskModel.LinkCompany(Company, Flag, False)
            End If

            GData.GDGlobal.GD.EndTransaction(Cancel)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Cancel Then
            Dim NewCashDeskModel As New mdiCashDeskModel
            NewCashDeskModel.CashDeskModelCode.Value = Me.CashDeskModel.Code.Value
            NewCashDeskModel.Show()
            Me.Close()
        Else
            GUI.GErrorMessage.Display(GData.GDGlobal.GD.Error)
        End If
    End Sub

    Private Sub frmNewCashDeskModel_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Focus errors are ignored so activation never raises.
        On Error Resume Next

        mskCode.Focus()
    End Sub

    Private Sub frmNewCashDeskModel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.MyForm.Frm = Me
        Me.MyForm.CenterScreen()
        Call LoadMessage()

        If Me.Copy Then
            ' Looked up by the current company and the code the caller supplied.
            GData.GDGlobal.GD.FindCashDeskModel(GGlobal.UI.Company.Code, Me.CashDeskModelCode, Me.CopyCashDeskModel)
        End If

        Me.picCashdeskModel.BackColor = System.Drawing.SystemColors.Control

        Call UpdateContext()
    End Sub

    ''' <summary>
    ''' Titles and the frame caption come from message group 82 by ELabel index; the copy title
    ''' appends the source code.
    ''' </summary>
    Private Sub LoadMessage()
        If Not Me.Copy Then
            Me.Text = GGlobal.MMessage.FindMessage(82, ELabel.ETitle)
        Else
            Me.Text = GGlobal.MMessage.FindMessage(82, ELabel.ETitleCopy) & " " & Me.CashDeskModelCode.Value
        End If

        Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        Me.cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)

        Me.fraId.Text = GGlobal.MMessage.FindMessage(82, ELabel.ELFraId)
        Me.lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        Me.lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)

    End Sub
    Private Sub UpdateContext()
        Dim Valid As Boolean

        Valid = True

        ' VB's And does not short-circuit, so IsFieldValid is called for both fields every time,
        ' letting each label show its own state even when the first field is already invalid.
        Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(VB.Trim(Me.mskCode.Text) <> "", Me.lblCode)

        Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(VB.Trim(Me.mskLabel.Text) <> "", Me.lblLabel)

        Me.cmdOK.Enabled = Valid

    End Sub

    ''' <summary>
    ''' Both text fields re-run validation on each change so the OK button tracks their current
    ''' contents.
    ''' </summary>
    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        UpdateContext()
    End Sub
End Class
