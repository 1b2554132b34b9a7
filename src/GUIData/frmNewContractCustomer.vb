' A dialog that creates a contract customer, either from scratch or as a copy of an existing one.
' The caller sets Copy, ContractCustomerCode and ContractCustomerCompanyCode before the form
' loads. When Copy is set, the load handler reads the source record into CopyContractCustomer and
' puts its code in the title. Edits to the code and label fields rerun UpdateContext, which
' enables OK only while both fields hold non-blank text. OK writes the company, code and name into
' the record and saves it. On success it opens the contract customer window on the new record and
' closes; on failure it shows the data layer's error.
Imports GUI.GDeclaration
Imports GUI
Imports GBasic
Imports GData

Friend Class frmNewContractCustomer
	Inherits System.Windows.Forms.Form
	
	Dim MyForm As New GForm
	
	Public Copy As Boolean
	Dim CopyContractCustomer As New GContractCustomer
	Public ContractCustomerCode As New GBString
	Public ContractCustomerCompanyCode As New GBString
	Dim ContractCustomer As New GContractCustomer

	''' <summary>
	''' These values equal the message indexes LoadMessage passes to FindMessage(70, ...): 0 is the
	''' title, 1 the copy title, 4 the frame and 6 the label.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ETitleCopy
		ELFraId = 4
		ELlblLabel = 6
	End Enum

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Sets the shared ShowAction so that, after this dialog closes, the list is either shown
		' again or closed, depending on UI.ReturnList.
		If (UI.ReturnList) Then
			ShowAction = EShowAction.EShowList
		Else
			ShowAction = EShowAction.ECloseList
		End If
		Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Err As New GErrorMessage
		Dim LCode As New GBasic.GBString
		Dim Result As Boolean
		
		Result = True
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' In copy mode the loaded source record is reused. It keeps its other fields, and only
		' company, code and name are overwritten below.
		If (Copy) Then ContractCustomer = CopyContractCustomer
		
		ContractCustomer.CompanyCode.Value = UI.Company.Code.Value
		ContractCustomer.Code.Value = mskCode.Text
		ContractCustomer.Name.Value = mskLabel.Text
		
		' A copy is saved inside an explicit transaction, and EndTransaction receives the save's
		' outcome. A new record instead calls AddNew(True).
		If (Copy) Then
			GDataGDGlobal_definst.GD.BeginTransaction()
			Result = ContractCustomer.AddNew(False)
			GDataGDGlobal_definst.GD.EndTransaction(Result)
		Else
			Result = ContractCustomer.AddNew(True)
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		If (Result = True) Then
			Dim FrmB2BCustomer As New mdiContractCustomer
			
			LCode.Value = ContractCustomer.Code.Value
			
			' The new record is registered in the window's Contracts under its code.
			FrmB2BCustomer.Contracts.Add(ContractCustomer, LCode.Value, Nothing, Nothing)
			FrmB2BCustomer.Show()

			Me.Close()
		Else
			Call GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
		End If
	End Sub
	
	Private Sub frmNewContractCustomer_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Any error while setting focus is ignored.
		On Error Resume Next
		mskCode.Focus()
	End Sub
	
	Private Sub frmNewContractCustomer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		Call MyForm.CenterScreen()
		
		Call LoadIcon()
		Call LoadMessage()
		
		If Copy Then
			GDataGDGlobal_definst.GD.FindContractCustomer(ContractCustomerCompanyCode, ContractCustomerCode, CopyContractCustomer)
		End If
		
		picContractCustomer.BackColor = System.Drawing.SystemColors.Control
		
		Call UpdateContext()
	End Sub
	
	Private Sub LoadIcon()
		Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.B2BCustomer-New")
		Me.picContractCustomer.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.B2BCustomer-New", 32, 32)
	End Sub
	
	Private Sub LoadMessage()
		If (Copy = False) Then
			Me.Text = MMessage.FindMessage(70, 0)
		Else
			Me.Text = MMessage.FindMessage(70, 1) + " " + ContractCustomerCode.Value
		End If
		
		Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
		Me.cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
		Me.fraId.Text = MMessage.FindMessage(70, 4)
		Me.lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
		Me.lblLabel.Text = MMessage.FindMessage(70, 6)
	End Sub
	
	Private Sub UpdateContext()
		Dim Valid As Boolean = True
		
		' And does not short-circuit, so both checks always run. Each label therefore gets its own
		' validity call even when the first field is already blank.
		Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		
		cmdOK.Enabled = Valid
	End Sub
	
	''' <summary>
	''' Each edit revalidates the form so OK tracks the field contents.
	''' </summary>
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		Call UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Call UpdateContext()
	End Sub
End Class
