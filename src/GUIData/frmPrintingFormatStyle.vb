' Lets the user edit a formatting-style bitmask held in one cell of a GXArray. The caller sets Z,
' row, col and FieldType before the form loads, because the Load handler reads Z.Value(row, col)
' at once. Load decodes the bits into check boxes and shows only those that apply to the field
' type. OK re-encodes the boxes and writes the sum back to the same cell, while Cancel closes
' without writing.
Option Strict Off
Option Explicit On

Imports GUI
Imports GDevice

Friend Class frmPrintingFormatStyle
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Grid whose cell at (row, col) holds the style value that is read on load and replaced on OK.
	''' </summary>
	Public Z As GXArray
	Public row As Short
	Public col As Short
	''' <summary>
	''' Decides which bits matter: lblEtiquette uses five bits and lblField uses two, and bit 2
	''' means a different style in each.
	''' </summary>
	Public FieldType As GDevice.GDeclaration.EFieldType
	Dim MyForm As New GForm
	
	Private Enum ELabel
		ETitle = 0
		ELchkSmallFont = 1
		ELchkItalic = 2
		ELchkUnderline = 3
		ELchkBold = 4
		ELchkReverse = 5
		ELchkSideBar = 8
	End Enum
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdcancel.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Adds the bit weight of each checked box; for lblEtiquette with bold and italic checked the
	''' value is 2 + 8 = 10. For a FieldType that is neither case the value stays 0, and 0 is
	''' written to the cell.
	''' </summary>
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim val_Renamed As Short
		val_Renamed = 0
		If FieldType = GDevice.GDeclaration.EFieldType.lblEtiquette Then
			If chkBold.CheckState = System.Windows.Forms.CheckState.Checked Then val_Renamed = val_Renamed + 2
			If chkReverse.CheckState = System.Windows.Forms.CheckState.Checked Then val_Renamed = val_Renamed + 1
			If chkItalic.CheckState = System.Windows.Forms.CheckState.Checked Then val_Renamed = val_Renamed + 8
			If chkSmallFont.CheckState = System.Windows.Forms.CheckState.Checked Then val_Renamed = val_Renamed + 16
			If chkUnderline.CheckState = System.Windows.Forms.CheckState.Checked Then val_Renamed = val_Renamed + 4
		ElseIf FieldType = GDevice.GDeclaration.EFieldType.lblField Then 
			If chkReverse.CheckState = System.Windows.Forms.CheckState.Checked Then val_Renamed = val_Renamed + 1
			If chkSideBar.CheckState = System.Windows.Forms.CheckState.Checked Then val_Renamed = val_Renamed + 2
		End If
		Z.Value(row, col) = val_Renamed
		Me.Close()
	End Sub
	
	Private Sub frmPrintingFormatStyle_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		MyForm.Frm = Me
		
		MyForm.CenterScreen()
		LoadMessage()
		
		Dim val_Renamed As Short
		val_Renamed = Z.Value(row, col)
		If FieldType = GDevice.GDeclaration.EFieldType.lblEtiquette Then
			chkBold.Visible = True
			chkUnderline.Visible = True
			chkItalic.Visible = True
			chkSmallFont.Visible = True
			chkSideBar.Visible = False
			' Each test only sets a box to Checked, so a box whose bit is clear keeps the state it
			' had before.
			If (val_Renamed And 2) = 2 Then chkBold.CheckState = System.Windows.Forms.CheckState.Checked
			If (val_Renamed And 1) = 1 Then chkReverse.CheckState = System.Windows.Forms.CheckState.Checked
			If (val_Renamed And 4) = 4 Then chkUnderline.CheckState = System.Windows.Forms.CheckState.Checked
			If (val_Renamed And 8) = 8 Then chkItalic.CheckState = System.Windows.Forms.CheckState.Checked
			If (val_Renamed And 16) = 16 Then chkSmallFont.CheckState = System.Windows.Forms.CheckState.Checked
		ElseIf FieldType = GDevice.GDeclaration.EFieldType.lblField Then 
			chkBold.Visible = False
			chkUnderline.Visible = False
			chkItalic.Visible = False
			chkSmallFont.Visible = False
			chkSideBar.Visible = True
			' Moves the two visible boxes into the places of the hidden bold and underline boxes,
			' so no gap is left.
			chkReverse.Top = chkBold.Top
			chkReverse.Left = chkBold.Left
			chkSideBar.Top = chkUnderline.Top
			chkSideBar.Left = chkUnderline.Left
			If (val_Renamed And 1) = 1 Then chkReverse.CheckState = System.Windows.Forms.CheckState.Checked
			If (val_Renamed And 2) = 2 Then chkSideBar.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub
	
	''' <summary>
	''' Captions come from message group 40, indexed by the ELabel values.
	''' </summary>
	Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(40, ELabel.ETitle)
        chkSmallFont.Text = MMessage.FindMessage(40, ELabel.ELchkSmallFont)
        chkItalic.Text = MMessage.FindMessage(40, ELabel.ELchkItalic)
        chkUnderline.Text = MMessage.FindMessage(40, ELabel.ELchkUnderline)
        chkBold.Text = MMessage.FindMessage(40, ELabel.ELchkBold)
        chkReverse.Text = MMessage.FindMessage(40, ELabel.ELchkReverse)
        chkSideBar.Text = MMessage.FindMessage(40, ELabel.ELchkSideBar)
        ' Cancel gets the global "No" caption and OK gets the global "Yes" caption.
        cmdcancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNo)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUYes)
	End Sub
End Class
