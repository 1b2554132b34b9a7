' A modal dialog that shows one label per language in a grid and lets the user edit them. Display
' creates the form and calls LoadGrid, which fills the in-memory GXArray X and binds it to
' TDBGrid1. The form is then shown, and if it closes through OK, GetData reads X back into the
' caller's array. When AllowChange is False, the Load handler disables OK and grid updates, so the
' caller's labels are never replaced.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmNamesManager
	Inherits System.Windows.Forms.Form
	
	Private X As GUI.GXArray
	
	Private title As String
	Private AllowChange As Boolean
	
	Private Enum ELabel
		ETitle = 0
	End Enum
	
	Private Enum Col
		
		CLANGCODE = 0
		CLANGNAME = 1
		CLABEL1 = 2
	End Enum
	
	''' <summary>
	''' Returns True only when the dialog closes with DialogResult.OK. The ByRef labels array is
	''' reassigned only in that case, and the form is disposed either way.
	''' </summary>
	Public Shared Function Display(ByVal title As String, ByVal defaultLabel As String, ByVal allowChange As Boolean, ByRef labels As GData.GLabelView()) As Boolean
		
		Dim f As New frmNamesManager
		f.title = title
		f.AllowChange = allowChange
		f.LoadGrid(defaultLabel, labels)
		If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
			labels = f.GetData()
			Display = True
		Else
			Display = False
		End If
		f.Dispose()
	End Function
	
	''' <summary>
	''' Emits one GLabelView for every row of X, in row order and including rows with an empty
	''' label. The UI-language rows come first, followed by the extra languages that LoadGrid
	''' appended.
	''' </summary>
	Private Function GetData() As GData.GLabelView()
		
		Dim result As New List(Of GData.GLabelView)
		Dim i As Integer, label As String, lang As GData.GDeclaration.EListLanguage
		With X
			For i = 0 To .NumberOfRows - 1
				label = CStr(.Value(i, Col.CLABEL1))
				lang = CType(.Value(i, Col.CLANGCODE), GData.GDeclaration.EListLanguage)
				result.Add(New GData.GLabelView(label, lang))
			Next
		End With
		
		Return result.ToArray
	End Function
	
	Private Sub frmNamesManager_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		TDBGrid1.Focus()
	End Sub
	
	Private Sub frmNamesManager_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		LoadMessage()
		
		' In read-only mode the user can only leave through Cancel or by closing the window, so
		' Display returns False.
		If Not AllowChange Then
			cmdOK.Enabled = False
			TDBGrid1.AllowUpdate = False
		End If
	End Sub
	
	Private Sub LoadMessage()
		Text = (GGlobal.MMessage.FindMessage(222, 0)) & " - " & title
		If Not AllowChange Then
			Text = Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
		End If
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		
		' Captions are cleared, and LoadGrid also hides column headers.
		TDBGrid1.Columns(1).Caption = ""
		TDBGrid1.Columns(0).Caption = ""
		TDBGrid1.Columns(2).Caption = ""
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' UpdateData pushes a cell still in edit into the bound X. Without it, the last typed
		' label would be missing from GetData.
		TDBGrid1.UpdateData()
		Me.DialogResult = Windows.forms.DialogResult.OK
		
		Me.Close()
	End Sub
	
	Private Sub LoadGrid(ByVal defaultLabel As String, ByVal labels As GData.GLabelView())
		Dim i As Integer
		Dim Lang As GData.GDeclaration.EListLanguage
		Dim s As String, roww As Integer
		' Registers a value item with empty display text for every language enum value other than
		' the eight listed cases.
		For Each Lang In [Enum].GetValues(GetType(GData.GDeclaration.EListLanguage))
			Select Case Lang
				Case GData.GDeclaration.EListLanguage.Localized
				Case GData.GDeclaration.EListLanguage.en
				Case GData.GDeclaration.EListLanguage.fr
				Case GData.GDeclaration.EListLanguage.de
				Case GData.GDeclaration.EListLanguage.it
				Case GData.GDeclaration.EListLanguage.es
				Case GData.GDeclaration.EListLanguage.el
				Case GData.GDeclaration.EListLanguage.sv
				Case Else
					TDBGrid1.Columns(Col.CLANGCODE).ValueItems.Values.Add(New C1.Win.C1TrueDBGrid.ValueItem(CInt(Lang).ToString, ""))
			End Select
		Next Lang
		
		
		TDBGrid1.RowHeight = 16
		TDBGrid1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
		TDBGrid1.Splits(0).DisplayColumns(Col.CLANGCODE).Width = 25
		TDBGrid1.Splits(0).DisplayColumns(Col.CLANGNAME).AllowFocus = False
		TDBGrid1.Splits(0).DisplayColumns(Col.CLANGCODE).AllowFocus = False
		TDBGrid1.Splits(0).AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
		TDBGrid1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
		TDBGrid1.AllowColSelect = False
		TDBGrid1.ColumnHeaders = False
		TDBGrid1.Splits(0).DisplayColumns(Col.CLANGCODE).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
		
		' X holds three columns matching Col: language code (Integer), language name and label. It
		' starts with zero rows and grows one row at a time.
		X = New GUI.GXArray
		X.AddColumn(GetType(Integer))
		X.AddColumn(GetType(String))
		X.AddColumn(GetType(String))
		X.NumberOfRows = 0
		roww = -1
		' Adds one row per UI language, and roww tracks the last filled index. If labels holds
		' several entries for the same language, the first match wins.
		For Each Lang In GGlobal.UI.Languages
			roww = roww + 1
			X.NumberOfRows = roww + 1
			X.Value(roww, Col.CLANGCODE) = Lang
			X.Value(roww, Col.CLANGNAME) = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, CInt(Lang))
			s = ""
			For Each item As GData.GLabelView In labels
				If item.Language = Lang Then
					s = item.Label
					Exit For
				End If
			Next
			' The default label is used only when no label was found and this row's language
			' string equals the current GB language. For example, with no fr entry and GB.Language
			' matching fr's string, the fr row gets defaultLabel.
			If s = "" And UpgradeSupport.GBasicGBGlobal_definst.GB.Language = UpgradeSupport.GDataGDGlobal_definst.GD.GetLanguageString(Lang) Then
				s = defaultLabel
			End If
			X.Value(roww, Col.CLABEL1) = s

		Next
		
		' Labels for languages outside GGlobal.UI.Languages get their own rows after the
		' UI-language rows, so GetData still returns them. Each duplicate of such a language adds
		' a separate row.
		For Each item As GData.GLabelView In labels
			If Array.IndexOf(GGlobal.UI.Languages, item.Language) < 0 Then
				roww = roww + 1
				X.NumberOfRows = roww + 1
				X.Value(roww, Col.CLANGCODE) = item.Language
				X.Value(roww, Col.CLANGNAME) = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindMessage(67, CInt(item.Language))
				X.Value(roww, Col.CLABEL1) = item.Label
			End If
		Next
		
		X.BindToGrid(TDBGrid1)
		
		TDBGrid1.Refresh()
	End Sub
	
	
	''' <summary>
	''' Enter commits the edit and moves down one row, but not from the last row. With 3 rows, Enter
	''' on bookmark 1 moves to 2, while on bookmark 2 this handler does nothing.
	''' </summary>
	Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
		
		If e.KeyCode = System.Windows.Forms.Keys.Enter And TDBGrid1.Bookmark < X.NumberOfRows - 1 Then
			TDBGrid1.UpdateData()
			TDBGrid1.EditActive = False
			TDBGrid1.Bookmark += 1
		End If
	End Sub
End Class
