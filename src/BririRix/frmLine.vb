' Edits one export line and its ordered list of edit columns in a form built around a grid that
' shows each column as a row. frmLine_Load picks one of three modes from LineExp (new, new with a
' preset export type, or edit of an existing line) and fills the XTab array, which is bound to the
' grid. Row i of XTab always mirrors item i+1 of LineExp.ColExpList, and nbList holds the row
' count; every add, delete and move updates both sides together. Changes stay in memory and set
' Modify until cmdOK saves the line and recreates all its columns inside one database transaction.
Option Strict Off
Option Explicit On

Friend Class frmLine
	Inherits System.Windows.Forms.Form
	
	Public LineExp As GLine
	
	' Liste des messages de frmLine
	Private Enum EfrmLine
		ETitle
		ECRefInfo
		ECTranslation
		ECOperation
		ECValue = 4
		ECSizeMin = 8
		ECSizeMax
		ECFormatCol
		ENew
		EcmdOK
		EcmdAdd
		EcmdDelete
		EcmdCancel
		EcmdAddSep
		EcmdEdit
		EfraIdentification
		ElblCode
		ElblLabel
		ElblMove
		EcmdAddSepttt
		ElblTypeExp
		ECSort
		ELineNotValidTitle
		EOperationsNotValid
		EcmdPrint
		ECComment
	End Enum
	
	''' <summary>
	''' Row count of the grid, kept equal to LineExp.ColExpList.Count by LoadGrid, AddRow and
	''' CmdDelete; UpdateContext and the NumOrder of new columns rely on it.
	''' </summary>
	Private nbList As Short
	''' <summary>
	''' Backing array of the grid, sized rows 0 to nbList - 1 by columns 0 to NBCOL - 1.
	''' </summary>
	Private XTab As New GUI.GXArray
	
	''' <summary>
	''' Grid column indexes; their order differs from the EfrmLine message order, so each caption is
	''' mapped by name in LoadMessage.
	''' </summary>
	Private Const CNUMORDER As Short = 0
	Private Const CLATEFUNCTION As Short = 1
	Private Const COPERATION As Short = 2
	Private Const CEARLYFUNCTION As Short = 3
	Private Const CREFINFO As Short = 4
	Private Const CTRANSLATION As Short = 5
	Private Const CSORT As Short = 6
	Private Const CVALUE As Short = 7
	Private Const CFORMATCOL As Short = 8
	Private Const CSIZEMIN As Short = 9
	Private Const CSIZEMAX As Short = 10
	Private Const CCOMMENT As Short = 11
	Private Const NBCOL As Short = 12
	''' <summary>
	''' True when the line had no code at load, meaning a new line is being created.
	''' </summary>
	Private GCreate As Boolean
	''' <summary>
	''' True when creating a line whose export type was already set on LineExp before load; the type
	''' combo then stays locked.
	''' </summary>
	Private GCreateFrom As Boolean
	''' <summary>
	''' Unsaved-change flag read by cmdOK_Click to decide whether to save and by frmLine_Closing to
	''' decide whether to ask before closing.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Read once at load from Cashier.Allow("SEUpdate"); every editing button and the label box are
	''' disabled without it.
	''' </summary>
	Private AllowUpd As Boolean
	
	' Worker
	Private worker As GWTInterface
	''' <summary>
	''' Stays EETNone until the type combo raises Change, and is passed to each column's Show
	''' dialog.
	''' </summary>
	Private TypeExp As GDeclaration.EExportType = GDeclaration.EExportType.EETNone
	
	Private Sub LoadMessage()
		
		' The title ends with the line code, or with a message from another group while the code
		' is still empty for a new line.
		Me.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.ETitle) & " - " & IIf(LineExp.Code.Value = "", GGlobal.MMessage.FindMessage(21, EfrmLine.ENew), LineExp.Code.Value)
		Me.fraIdentification.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EfraIdentification)
		Me.lblCode.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.ElblCode)
		Me.lblLabel.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.ElblLabel)
		Me.lblMove.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.ElblMove)
		Me.lblTypeExp.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.ElblTypeExp)
		Me.cmdEdit.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdEdit)
		Me.cmdOK.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdOK)
		Me.cmdPrint.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdPrint)
		Me.cmdAdd.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdAdd)
		Me.cmdDelete.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdDelete)
		Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdCancel)
		Me.cmdAddSep.Text = GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdAddSep)
		Me.ToolTip1.SetToolTip(Me.cmdAddSep, GGlobal.MMessage.FindMessage(10, EfrmLine.EcmdAddSepttt))
		
		' Titre des colonnes du maillage
		Me.List.Columns.Item(CNUMORDER).Caption = ""
		Me.List.Columns.Item(CLATEFUNCTION).Caption = ""
		Me.List.Columns.Item(CEARLYFUNCTION).Caption = ""
		Me.List.Columns.Item(CREFINFO).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECRefInfo)
		Me.List.Columns.Item(CTRANSLATION).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECTranslation)
		Me.List.Columns.Item(COPERATION).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECOperation)
		Me.List.Columns.Item(CVALUE).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECValue)
		Me.List.Columns.Item(CSIZEMIN).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECSizeMin)
		Me.List.Columns.Item(CSIZEMAX).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECSizeMax)
		Me.List.Columns.Item(CFORMATCOL).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECFormatCol)
		Me.List.Columns.Item(CSORT).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECSort)
		Me.List.Columns.Item(CCOMMENT).Caption = GGlobal.MMessage.FindMessage(10, EfrmLine.ECComment)
		
	End Sub
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		' The new column is only kept if the Show dialog leaves a CompanyCode on it; otherwise
		' nothing is added and Modify is left as it was.
		Dim ColExp As New GColExp
		Dim I As Short
		
		' Cherche si l'opération globale est déjà présente pour qu'elle soit
		' proposée automatiquement dans la fenêtre de saisie
		For I = 1 To LineExp.ColExpList.Count
			If LineExp.ColExpList.Item(I).Operation = GDeclaration.EOperation.EOGroup Then
				ColExp.Operation = GDeclaration.EOperation.EOGroup
				Exit For
			End If
		Next I
		
		'Init du num d'ordre
		ColExp.NumOrder = nbList + 1
		ColExp.RefInfo_Code = GDeclaration.ERefInfoCode.ERIFixedText
		
		' Affiche la dialog box de saisie
		ColExp.Show((TypeExp))
		
		If ColExp.CompanyCode.Value <> "" Then
			
			' Ajout dans la collection des colonnes
			LineExp.ColExpList.Add(ColExp)
			
			' Rajoute une ligne à la liste
			AddRow()
			Modify = True
			
		End If
		
	End Sub
	
	''' <summary>
	''' Adds a separator column straight away, without a dialog.
	''' </summary>
	Private Sub cmdAddSep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddSep.Click
		Dim ColExp As New GColExp
		Dim I As Short
		Dim MoreThanOne As Boolean
		Dim nbSeparator As Short
		Dim AlreadySeparator As Boolean
		Dim Translation As New GTranslation
		Dim RefInfo As New GRefInfo
		
		' The first existing separator supplies the value and translation and stops the scan; any
		' column before it with an operation makes the new separator use the group operation, and
		' columns after it are not checked.
		For I = 1 To LineExp.ColExpList.Count
			If LineExp.ColExpList.Item(I).RefInfo_Code = GDeclaration.ERefInfoCode.ERISeparator Then
				ColExp.Val.Value = LineExp.ColExpList.Item(I).Val.Value
				ColExp.Translation_Code.Value = LineExp.ColExpList.Item(I).Translation_Code.Value
				AlreadySeparator = True
				Exit For
			Else
				If LineExp.ColExpList.Item(I).Operation <> GDeclaration.EOperation.EONone Then
					ColExp.Operation = GDeclaration.EOperation.EOGroup
				End If
			End If
		Next I
		
		' With no separator on the line yet, the translations tied to the separator reference are
		' counted: exactly one gives the new column its code, while none or several leave it with
		' a single space as value.
		If AlreadySeparator = False Then
			' Search default separator
			MoreThanOne = GGlobal.MTranslation.FindFirstTranslationFromRefInfo(GDeclaration.ERefInfoCode.ERISeparator, Translation)
			Do While MoreThanOne
				nbSeparator = nbSeparator + 1
				MoreThanOne = GGlobal.MTranslation.FindNextTranslationFromRefInfo(Translation)
			Loop 
			If nbSeparator = 1 Then
				ColExp.Translation_Code.Value = Translation.Code.Value
			Else
				ColExp.Val.Value = " "
			End If
		End If
		
		' RefInfo is attached to the column before Find loads it with the separator entry.
		ColExp.RefInfo = RefInfo
		RefInfo.Find(GDeclaration.ERefInfoCode.ERISeparator)
		
		ColExp.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
		ColExp.RefInfo.DataType = 1
		ColExp.RefInfo_Code = GDeclaration.ERefInfoCode.ERISeparator
		'Init du num d'ordre
		ColExp.NumOrder = nbList + 1
		
		' Ajout dans la collection des colonnes
		LineExp.ColExpList.Add(ColExp)
		
		' Rajoute une ligne à la liste
		AddRow()
		Modify = True
		
	End Sub
	
	''' <summary>
	''' Closing goes through frmLine_Closing, which asks before discarding unsaved changes.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
		Dim PreviousBookmark As Short
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' Bookmark is the 0-based grid row while ColExpList is 1-based, hence the + 1.
		PreviousBookmark = Me.List.Bookmark
		
		LineExp.ColExpList.Item(PreviousBookmark + 1).Show(TypeExp)
		' Only a column the dialog reports as modified is copied back into its grid row and marks
		' the form dirty.
		If LineExp.ColExpList.Item(PreviousBookmark + 1).Modified Then
			FillRow((PreviousBookmark))
			Me.List.Refresh()
			Modify = True
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Found As Boolean
		Dim I As Short
		
		' Starts True so that when nothing changed the form just closes without touching the
		' database.
		Found = True
		
		If Modify Then
			
			' The validation message is shown by LineIsValid; the form stays open.
			If Not LineIsValid() Then
				Exit Sub
			End If
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			' Ouvre la transaction
			Found = GGlobal.MDB.BeginTransaction
			
			If Found Then
				
				' Création/Mise à jour de la ligne
				If GCreate Then
					
					LineExp.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
					LineExp.Code.Value = Me.mskCode.Text
					LineExp.Label.Value = Me.txtLabel.Text
					LineExp.TypeExp = CShort(GcmbTypeExp.BoundText)
					
					Found = LineExp.AddNew(False)
				Else
					
					LineExp.Label.Value = Me.txtLabel.Text
					Found = LineExp.Update(False)
				End If
			End If
			
			' Columns are not updated one by one: all stored columns of the line are deleted and
			' the in-memory list is inserted again in its current order.
			If Found Then
				' Suppression des colonnes d'edition existantes pour cette ligne
				Found = GGlobal.MColExp.DeleteAllColExpFromLine(LineExp, False)
			End If
			
			' Recréation des colonnes d'édition
			If Found Then
				
				' Création des ColExp
				For I = 1 To LineExp.ColExpList.Count
					' Sets the line code on each column, which for a new line is known only at
					' this point.
					LineExp.ColExpList.Item(I).Line_Code.Value = LineExp.Code.Value
					
					Found = GGlobal.MColExp.AddNew(LineExp.ColExpList.Item(I), False)
					
					If Not Found Then
						Exit For
					End If
				Next I
				
			End If
			
			GGlobal.MDB.EndTransaction(Found)
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		
		' Traitement des erreurs
		If Found Then
			
			' Cleared before Close so frmLine_Closing does not ask for confirmation.
			Modify = False
			Me.Close()
			
		Else
			
			GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
			
		End If
	End Sub
	
	Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
		
		' Double-click follows the same permission and row checks as the Edit button.
		If cmdEdit.Enabled Then
			cmdEdit_Click(cmdEdit, New System.EventArgs())
		End If
		
	End Sub
	
	Private Sub frmLine_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' Ajout des éléments dans le combo type Export
		loadGcmbTypeExp()
		
		LoadMessage()
		
		' An empty code means a new line; a new line that already has an export type is the
		' create-from case.
		GCreate = (LineExp.Code.Value = "")
		GCreateFrom = GCreate And Not (LineExp.TypeExp = GDeclaration.EExportType.EETNone)
		AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")
		
		' Type d'export
		GcmbTypeExp.BoundText = CStr(LineExp.TypeExp)
		
		' Initialisation du maillage
		Call InitGrid()
		
		If GCreateFrom Then
			
			Me.lblCodeValue.Visible = False
			' In both create cases the columns already on LineExp are shown and the code label is
			' replaced by the editable code box.
			Call LoadGrid()
			
		ElseIf GCreate Then 
			
			' Création de la ligne
			nbList = 0
			Me.lblCodeValue.Visible = False
			Call LoadGrid()
			
		Else
			
			' Modification de la ligne
			Me.mskCode.Visible = False
			
			' Chargement des colonnes d'édition
			LineExp.GetAllColExp()
			Call LoadGrid()
			
			Me.lblCodeValue.Text = LineExp.Code.Value
			Me.txtLabel.Text = LineExp.Label.Value
			
		End If
		
		' The size at load becomes the smallest size the form can be shrunk to.
		Me.MinimumSize = Me.Size
		' Filling the code and label boxes above raises their change handlers, which set Modify,
		' so it is reset here to start clean.
		Me.Modify = False
		
	End Sub
	
	' Initialisation des différentes colonnes du maillage de sélection
	
	Private Sub InitGrid()
		Dim Message As New GBasic.GMessage
		Dim Found As Boolean
		Dim Value As C1.Win.C1TrueDBGrid.ValueItem
		
		' Dimensionnement du maillage
		Me.List.Splits(0).DisplayColumns.Item(NBCOL - 1).AllowSizing = False
		' Makes the grid raise FetchCellStyle for the order number column, the only column with
		' this setting.
		Me.List.Splits(0).DisplayColumns.Item(CNUMORDER).FetchStyle = True
		
		Me.List.Splits(0).DisplayColumns.Item(CNUMORDER).Width = 20
		Me.List.Splits(0).DisplayColumns.Item(CLATEFUNCTION).Width = 43
		Me.List.Splits(0).DisplayColumns.Item(CEARLYFUNCTION).Width = 13
		Me.List.Splits(0).DisplayColumns.Item(CREFINFO).Width = 173
		Me.List.Splits(0).DisplayColumns.Item(CTRANSLATION).Width = 73
		Me.List.Splits(0).DisplayColumns.Item(COPERATION).Width = 97
		Me.List.Splits(0).DisplayColumns.Item(CVALUE).Width = 93
		Me.List.Splits(0).DisplayColumns.Item(CSIZEMIN).Width = 63
		Me.List.Splits(0).DisplayColumns.Item(CSIZEMAX).Width = 63
		Me.List.Splits(0).DisplayColumns.Item(CFORMATCOL).Width = 80
		Me.List.Splits(0).DisplayColumns.Item(CSORT).Width = 83
		
		' Initialisation de la liste des RefInfo
		With Me.List.Columns.Item(CREFINFO).ValueItems
			' With Translate on, a cell holding a code shows the matching DisplayValue; FillRow
			' stores codes as numbers so they match these entries.
			.Translate = True
			Found = GGlobal.MMessage.FindFirstMessage(0, Message)
			Do While Found
				Value = New C1.Win.C1TrueDBGrid.ValueItem
				Value.Value = CStr(Message.Code)
				Value.DisplayValue = Message.Message
				' Ajout de la valeur dans la liste
				.Values.Add(Value)
				' Initialise le bloc de message suivant
				Found = GGlobal.MMessage.FindNextMessage(Message)
			Loop 
			' Ajout de l'entrée vide
			Value = New C1.Win.C1TrueDBGrid.ValueItem
			' Here the empty entry uses -1 and goes at the end, while the other lists below use 0
			' and put it first.
			Value.Value = CStr(-1)
			Value.DisplayValue = ""
			.Values.Add(Value)
		End With
		
		' Initialisation de la liste des Operations
		With Me.List.Columns.Item(COPERATION).ValueItems
			.Translate = True
			
			' Ajout de l'entrée vide
			Value = New C1.Win.C1TrueDBGrid.ValueItem
			Value.Value = CStr(0)
			Value.DisplayValue = ""
			.Values.Add(Value)
			
			Found = GGlobal.MMessage.FindFirstMessage(6, Message)
			Do While Found
				Value = New C1.Win.C1TrueDBGrid.ValueItem
				
				Value.Value = CStr(Message.Code)
				Value.DisplayValue = Message.Message
				' Ajout de la valeur dans la liste
				.Values.Add(Value)
				' Initialise le bloc de message suivant
				Found = GGlobal.MMessage.FindNextMessage(Message)
			Loop 
			
		End With
		
		' Initialisation de la liste des Late Function
		With Me.List.Columns.Item(CLATEFUNCTION).ValueItems
			.Translate = True
			
			' Ajout de l'entrée vide
			Value = New C1.Win.C1TrueDBGrid.ValueItem
			Value.Value = CStr(0)
			Value.DisplayValue = ""
			.Values.Add(Value)
			
			Found = GGlobal.MMessage.FindFirstMessage(49, Message)
			Do While Found
				Value = New C1.Win.C1TrueDBGrid.ValueItem
				
				Value.Value = CStr(Message.Code)
				Value.DisplayValue = Message.Message
				' Ajout de la valeur dans la liste
				.Values.Add(Value)
				' Initialise le bloc de message suivant
				Found = GGlobal.MMessage.FindNextMessage(Message)
			Loop 
			
		End With
		
		' Initialisation de la liste des Early Function
		With Me.List.Columns.Item(CEARLYFUNCTION).ValueItems
			.Translate = True
			' Ajout de l'entrée vide
			Value = New C1.Win.C1TrueDBGrid.ValueItem
			Value.Value = CStr(0)
			Value.DisplayValue = ""
			.Values.Add(Value)
			
			Found = GGlobal.MMessage.FindFirstMessage(50, Message)
			Do While Found
				Value = New C1.Win.C1TrueDBGrid.ValueItem
				
				Value.Value = CStr(Message.Code)
				Value.DisplayValue = Message.Message
				' Ajout de la valeur dans la liste
				.Values.Add(Value)
				' Initialise le bloc de message suivant
				Found = GGlobal.MMessage.FindNextMessage(Message)
			Loop 
		End With
		
		' Initialisation de la liste des Sort
		With Me.List.Columns.Item(CSORT).ValueItems
			.Translate = True
			' Ajout de l'entrée vide
			Value = New C1.Win.C1TrueDBGrid.ValueItem
			Value.Value = CStr(0)
			Value.DisplayValue = ""
			.Values.Add(Value)
			
			Found = GGlobal.MMessage.FindFirstMessage(30, Message)
			Do While Found
				Value = New C1.Win.C1TrueDBGrid.ValueItem
				
				Value.Value = CStr(Message.Code)
				Value.DisplayValue = Message.Message
				' Ajout de la valeur dans la liste
				.Values.Add(Value)
				' Initialise le bloc de message suivant
				Found = GGlobal.MMessage.FindNextMessage(Message)
			Loop 
		End With
		
	End Sub
	
	' Chargement de la grille
	
	Private Sub LoadGrid()
		Dim I As Short
		
		' Nombre de lignes à afficher dans la liste
		nbList = LineExp.ColExpList.Count
		' Sizes the array for the current columns, e.g. 5 columns give rows 0 to 4 and columns 0
		' to 11.
		XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
		
		' Chargement du maillage de sélection
		For I = 1 To LineExp.ColExpList.Count
			FillRow((I - 1))
		Next I
		
		' Binding is done after all rows are filled.
		XTab.BindToGrid((List))
	End Sub
	
	''' <summary>
	''' Copies column i + 1 of the collection into grid row i, used both for a full reload and to
	''' refresh a single row after an edit, add or delete.
	''' </summary>
	Private Sub FillRow(ByRef i As Short)
		' The order number is shown on two digits, so 7 appears as 07.
		XTab.Value(i, CNUMORDER) = VB6.Format(LineExp.ColExpList.Item(i + 1).NumOrder, "00")
		XTab.Value(i, CLATEFUNCTION) = CLng(LineExp.ColExpList.Item(i + 1).LateFunction)
		XTab.Value(i, CEARLYFUNCTION) = CLng(LineExp.ColExpList.Item(i + 1).EarlyFunction)
		XTab.Value(i, CREFINFO) = CLng(LineExp.ColExpList.Item(i + 1).RefInfo_Code)
		XTab.Value(i, CTRANSLATION) = LineExp.ColExpList.Item(i + 1).Translation_Code.Value
		XTab.Value(i, COPERATION) = CLng(LineExp.ColExpList.Item(i + 1).Operation)
		XTab.Value(i, CSORT) = CLng(LineExp.ColExpList.Item(i + 1).Sort)
		' The stored value goes through GGlobal.CrlfToVB before it is displayed.
		XTab.Value(i, CVALUE) = GGlobal.CrlfToVB(LineExp.ColExpList.Item(i + 1).Val.Value)
		XTab.Value(i, CSIZEMIN) = FilterZero(LineExp.ColExpList.Item(i + 1).SizeMin)
		XTab.Value(i, CSIZEMAX) = FilterZero(LineExp.ColExpList.Item(i + 1).SizeMax)
		XTab.Value(i, CFORMATCOL) = LineExp.ColExpList.Item(i + 1).FormatCol.Value
		XTab.Value(i, CCOMMENT) = LineExp.ColExpList.Item(i + 1).Comment.Value
	End Sub
	
	''' <summary>
	''' Shows a size of 0 as an empty cell, so 0 gives "" and 12 gives "12".
	''' </summary>
	Private Function FilterZero(ByRef Val_Renamed As Integer) As String
		FilterZero = IIf(Val_Renamed = 0, "", CStr(Val_Renamed))
	End Function
	
	''' <summary>
	''' Swaps two neighbouring rows in both the grid and the collection; both callers pass rows that
	''' differ by one, which is the only case where the remove-and-insert below amounts to a swap.
	''' </summary>
	Private Sub Permut(ByRef lineA As Short, ByRef lineB As Short)
		Dim I As Short
		Dim Temp As String
		Dim TempColExp As GColExp
		
		' Intervertion de la grille
		For I = 0 To NBCOL - 1
			' Column 0 keeps its text, since the displayed order number belongs to the position
			' and not to the moved column.
			If I <> 0 Then
				Temp = CStr(XTab.Value(lineA, I))
				XTab.Value(lineA, I) = XTab.Value(lineB, I)
				XTab.Value(lineB, I) = Temp
			End If
		Next I
		
		' With lineA = 1 and lineB = 2, item 2 gets NumOrder 3 and item 3 gets NumOrder 2; after
		' item 3 is moved before position 2 each position again holds its own order number.
		LineExp.ColExpList.Item(lineA + 1).NumOrder = lineB + 1
		LineExp.ColExpList.Item(lineB + 1).NumOrder = lineA + 1
		
		' Permutation des articles dans la collection
		TempColExp = LineExp.ColExpList.Item(lineB + 1)
		LineExp.ColExpList.Remove(lineB + 1)
		LineExp.ColExpList.Add(TempColExp,  , lineA + 1)
	End Sub
	
	Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
		Dim PreviousBookmark As Short
		
		' No bounds check here; UpdateContext disables Down on the last row and Up on the first.
		PreviousBookmark = Me.List.Bookmark
		Permut(PreviousBookmark, PreviousBookmark + 1)
		Me.List.Bookmark = PreviousBookmark + 1
		
		Me.List.Refresh()
		Modify = True
		
	End Sub
	
	Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
		Dim PreviousBookmark As Short
		
		PreviousBookmark = Me.List.Bookmark
		Permut(PreviousBookmark - 1, PreviousBookmark)
		Me.List.Bookmark = PreviousBookmark - 1
		
		Me.List.Refresh()
		Modify = True
		
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		' Any error jumps to the empty handler, ending the delete without refreshing the grid,
		' updating the buttons or setting Modify.
		On Error GoTo ErrorHandler
		
		Dim PreviousBookMark As Short
		Dim I As Short
		
		PreviousBookMark = Me.List.Bookmark
		
		' The count drops first, so the renumbering loop below stops at the new last row.
		nbList = nbList - 1
		If nbList <> 0 Then
			Me.List.Update()
		End If
		
		' Mise à jour du list
		LineExp.ColExpList.Remove(PreviousBookMark + 1)
		XTab.Delete(1, PreviousBookMark)
		
		' Maj des numOrder
		For I = PreviousBookMark + 1 To nbList
			LineExp.ColExpList.Item(I).NumOrder = I
			FillRow(I - 1)
		Next I
		
		' Selection moves to the row before the deleted one, or stays on row 0; with no rows left
		' the bookmark is not touched.
		If nbList > 0 Then
			If PreviousBookMark > 0 Then
				Me.List.Bookmark = PreviousBookMark - 1
			Else
				Me.List.Bookmark = 0
			End If
		End If
		
		Me.List.Refresh()
		UpdateContext()
		Modify = True
		
		Exit Sub
ErrorHandler: 
		
	End Sub
	
	' **********************************************************************************
	' Ajout d'une ligne dans le maillage et mise à jour des variables de tableau
	' **********************************************************************************
	
	Private Sub AddRow()
		
		' Mise à jour du nombre de lignes du maillage
		nbList = nbList + 1
		
		' Maj du maillage
		If nbList <> 1 Then
			Me.List.Update()
			XTab.Insert(1, nbList - 1)
			
		Else
			XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
		End If
		
		FillRow(nbList - 1)
		
		' The new row becomes the current row.
		Me.List.Bookmark = nbList - 1
		Me.List.Refresh()
		
		UpdateContext()
		
	End Sub
	
	Private Sub loadGcmbTypeExp()
		GcmbTypeExp.DatabaseName = GGlobal.GGEXPI.MMessage.Source
		GcmbTypeExp.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
		GcmbTypeExp.OrderBy = "Label ASC"
		' Excludes the export types returned by GetForbiddenTypeExpList from the combo through a
		' NOT IN filter on Code.
		GcmbTypeExp.CodeLimit = "Code" & " NOT IN (" & GGlobal.MTableExp.GetForbiddenTypeExpList(True) & ")"
		GcmbTypeExp.Domain = CStr(14)
	End Sub
	
	Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
		UpdateContext()
	End Sub
	
	Private Sub UpdateContext()
		Dim IsValid As Boolean
		
		IsValid = True
		' The code is required only when creating and the type only when creating; the label is
		' always required, and OK also needs update rights.
		IsValid = IsValid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And Me.mskCode.Text = ""), Me.lblCode)
		IsValid = IsValid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (Me.txtLabel.Text = ""), Me.lblLabel)
		IsValid = IsValid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And Me.GcmbTypeExp.BoundText = ""), Me.lblTypeExp)
		Me.cmdOK.Enabled = IsValid And AllowUpd
		
		' Bookmark can be DBNull when there is no current row; the Up and Down buttons then keep
		' their previous state.
		If Not IsDbNull(Me.List.Bookmark) Then
			Me.cmdUp.Enabled = (Me.List.Bookmark > 0) And AllowUpd
			Me.cmdDown.Enabled = (Me.List.Bookmark < nbList - 1) And AllowUpd
		End If
		
		Me.cmdEdit.Enabled = (Me.List.VisibleRows > 0) And AllowUpd
		Me.cmdDelete.Enabled = (Me.List.VisibleRows > 0) And AllowUpd
		' When creating, columns can only be added once an export type is chosen, because TypeExp
		' is passed to each column dialog.
		Me.cmdAdd.Enabled = ((Not GCreate) Or (GcmbTypeExp.BoundText <> "")) And AllowUpd
		Me.cmdAddSep.Enabled = Me.cmdAdd.Enabled
		
		' The type can only be changed on a new line without a preset type and before any column
		' exists, since the columns were built for the chosen type.
		Me.GcmbTypeExp.GEnabled = GCreate And Not GCreateFrom And Me.List.VisibleRows = 0
		
		If Not worker Is Nothing Then
			' The worker for the current export type decides whether the late function, early
			' function and operation columns are shown.
			Me.List.Splits(0).DisplayColumns(CLATEFUNCTION).Visible = worker.IsLateFunctionAllowed(TypeExp)
			Me.List.Splits(0).DisplayColumns(CEARLYFUNCTION).Visible = worker.IsEarlyFunctionAllowed(TypeExp)
			Me.List.Splits(0).DisplayColumns(COPERATION).Visible = worker.IsOperationAllowed(TypeExp)
		End If
		
		Me.txtLabel.Enabled = AllowUpd
		
	End Sub
	
	Private Sub List_FetchRowStyleEvent(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles List.FetchRowStyle
		Dim PreviousBookMark As Short
		
		PreviousBookMark = eventArgs.Row
		
		' Columns whose Visible flag is off are greyed; visible separators get a light blue
		' background and other rows white.
		If LineExp.ColExpList.Item(PreviousBookMark + 1).Visible.Value Then
			' Works because FillRow stores the RefInfo code as a number.
			If XTab.Value(PreviousBookMark, CREFINFO) = GDeclaration.ERefInfoCode.ERISeparator Then
				eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
				eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(CType(208, System.Byte), CType(239, System.Byte), CType(255, System.Byte))
			Else
				eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
				eventArgs.CellStyle.BackColor = System.Drawing.Color.White
			End If
		Else
			eventArgs.CellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(128, System.Byte), CType(128, System.Byte), CType(128, System.Byte))
			eventArgs.CellStyle.BackColor = System.Drawing.Color.FromArgb(CType(212, System.Byte), CType(208, System.Byte), CType(200, System.Byte))
		End If
	End Sub
	
	Private Sub List_FetchCellStyle(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles List.FetchCellStyle
		' Only the order number column raises this event, so it alone gets the control background.
		eventArgs.CellStyle.ForeColor = System.Drawing.Color.Black
		eventArgs.CellStyle.BackColor = System.Drawing.SystemColors.Control
	End Sub
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		UpdateContext()
		Modify = True
	End Sub
	
	Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
		UpdateContext()
		Modify = True
	End Sub
	
	Private Sub GcmbTypeExp_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbTypeExp.Change
		
		' An empty selection is ignored, leaving TypeExp and the worker as they were.
		If Not (GcmbTypeExp.BoundText = "") Then
			TypeExp = CShort(GcmbTypeExp.BoundText)
			' The worker is returned through the second argument and is then used by UpdateContext
			' to show or hide columns.
			GGlobal.GetWorker(TypeExp, worker)
			
			UpdateContext()
			Modify = True
		End If
		
	End Sub
	
	''' <summary>
	''' Checks that either every column has an operation or none has; an empty line is valid.
	''' </summary>
	Private Function LineIsValid() As Boolean
		Dim OperationOrGroup As Boolean
		Dim AllOperationGroup As Boolean
		Dim AllNormal As Boolean
		Dim I As Short
		
		If nbList > 0 Then
			
			AllNormal = True
			AllOperationGroup = True
			
			For I = 1 To LineExp.ColExpList.Count
				
				OperationOrGroup = (LineExp.ColExpList.Item(I).Operation <> GDeclaration.EOperation.EONone)
				
				' With operations None then Group, the first column clears AllOperationGroup, so
				' the second column, which has an operation while AllNormal is still True, fails
				' the check.
				If I > 1 And ((AllOperationGroup And Not OperationOrGroup) Or (AllNormal And OperationOrGroup)) Then
					
					GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(10, EfrmLine.EOperationsNotValid), GGlobal.MMessage.FindMessage(10, EfrmLine.ELineNotValidTitle))
					LineIsValid = False
					Exit Function
				End If
				
				If AllNormal Then
					AllNormal = Not OperationOrGroup
				End If
				
				If AllOperationGroup Then
					AllOperationGroup = OperationOrGroup
				End If
			Next I
			
		End If
		
		LineIsValid = True
		
	End Function
	
	' **********************************************************************************
	' Imprime le modèle
	' **********************************************************************************
	
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		
		Dim Found As Boolean
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' Errors from printing are shown with the global error message, like save errors.
		Found = GGlobal.MLine.PrintReport(LineExp)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		If Not Found Then
			GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
		End If
		
	End Sub
	
	Private Sub frmLine_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		
		' Without update rights the form closes without asking, since nothing could have been
		' saved.
		If (Me.Modify) And (Me.AllowUpd) Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		
		' Libere les descendants
		On Error Resume Next
		LineExp = Nothing
		XTab = Nothing
		
		' Ferme les connexions de tous les combos
		GcmbTypeExp.GConnectClose()
		
	End Sub
	
End Class
