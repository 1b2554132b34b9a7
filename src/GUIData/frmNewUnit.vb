' Lets the user create a new unit from a code and a label, keeping OK enabled only while both
' fields are non-blank. On load it sets the code mask, the icon and the translated captions, then
' checks the fields once; each edit of either field re-runs that check. OK builds a GData.GUnit
' for the current company, saves it with AddNew and, on success, opens an mdiUnit window on the
' saved object. Cancel sets ShowAction from UI.ReturnList before closing.
Option Strict Off
Option Explicit On

Imports GData.GDeclaration
Imports GUI.GTranslate
Imports GUI.GDeclaration
Imports TorvoZo.Resources

Public Class frmNewUnit
	Inherits System.Windows.Forms.Form
	
	Private Enum EfrmNewUnit
		ETitle = 0
       End Enum
	
	Private Sub LoadIcon()				
		Me.Icon = ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.ValidityCategory-New")
           Me.picUnit.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.ValidityCategory-New", 32, 32)
	End Sub
	
	Private Sub LoadMessage()		
		Me.Text = GetMessage(EfrmNewUnit.ETitle)						
		With GUIGUIGlobal_definst.GU.Translator
			Me.cmdOK.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
               Me.cmdCancel.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
			'Field
               Me.lblCode.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
               Me.lblLabel.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGULabel)
               'Group box
               Me.fraId.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUIdentification)				
		End With
	End Sub
			
	Private Function GetMessage(ByVal code As EfrmNewUnit) As String						
		GetMessage = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDfrmNewUnit, code)
	End Function
	
	
	''' <summary>
	''' Context starts True and is ANDed with each field check, so a single blank field disables OK.
	''' Because VB's And does not short-circuit, IsFieldValid still runs for the label field even
	''' when the code field has already failed.
	''' </summary>
	Private Sub UpdateContext()
           Dim Context As Boolean = True
           With GUIGUIGlobal_definst.GU
               '-----------------------------------------
               'UnitCode
               '-----------------------------------------
               Context = Context And .IsFieldValid(Trim(Me.mskCode.Text) <> "", Me.lblCode)
               '-----------------------------------------
               'UnitLabel
               '-----------------------------------------
               Context = Context And .IsFieldValid(Trim(Me.mskLabel.Text) <> "", Me.lblLabel)
           End With
           Me.cmdOK.Enabled = Context
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click            
           ' The caller's next step depends on UI.ReturnList: either show the list again or close
           ' it.
           If (UI.ReturnList) Then
               ShowAction = EShowAction.EShowList
           Else
               ShowAction = EShowAction.ECloseList
           End If            
           DialogResult = Windows.Forms.DialogResult.Cancel
           Me.Close()
       End Sub

       Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
           Dim myUnit As New GData.GUnit
           With myUnit
               .CompanyCode.Value = UI.Company.Code.Value
               .Code.Value = Me.mskCode.Text
               .Label.Value = Me.mskLabel.Text
               ' A new unit starts with no reference unit and a zero reference count.
               .NumberOfRefUnit.Value = 0
               .RefUnit = GData.GDeclaration.ERefUnit.ERUNone
               ' On a failed save the dialog stays open and shows the error held in GD.Error, so
               ' the user can correct the input and retry.
               If .AddNew(True) Then

                   Dim mdiUnit As New mdiUnit
                   mdiUnit.Unit = myUnit
                   mdiUnit.Show()
                   ' Unlike Cancel, this path closes without setting DialogResult or ShowAction.
                   Me.Close()
               Else
                   GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
               End If

           End With
       End Sub
	
	Private Sub frmValidity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           ' Long product codes get a five-character code mask, otherwise the code is a single
           ' character.
           If GDataGDGlobal_definst.GD.IsLongProductCode Then
               Me.mskCode.Mask = "AAAAA"
           Else
               Me.mskCode.Mask = "?"
           End If
           LoadIcon()
           LoadMessage()
		' This check runs last, after the mask and captions are set, so OK starts disabled until
		' both fields hold text.
		UpdateContext()
	End Sub
	
	Private Sub mskCode_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskCode.Change
		UpdateContext()
	End Sub
	
	Private Sub mskLabel_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles mskLabel.Change
		UpdateContext()
	End Sub
	
End Class
