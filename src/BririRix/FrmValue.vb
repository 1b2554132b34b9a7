' Dialog that lets the user pick one value for a limit criterion from a list whose source depends
' on the criterion's reference code. The caller must assign LimitCriteria before the form loads.
' On Load the captions come from the message tables, and LoadList fills the list box either by
' walking a message domain or by running a SQL query. AddItemInList keeps the list rows and
' ValList in step, so row i maps to ValList item i+1. OK writes the chosen code back into
' LimitCriteria.Val.Value, and Closed then drops both references, so the caller reads the result
' through its own reference.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmValue
	Inherits System.Windows.Forms.Form
	
	'==== CollectionVar
    ' Value code collection
	Public LimitCriteria As GLimitCriteria
	''' <summary>
	''' Stored codes in the same order as the list rows; this parallel order is what lets
	''' cmdOK_Click turn a list index into a code.
	''' </summary>
	Private ValList As GBasic.GCollectionString
	
	
	'***** ModuleConst
	
	' Value Message texts
	Private Enum EfrmValue
		''' <summary>
		''' Each member is a message number looked up in the frmValue message domain.
		''' </summary>
		ETitle = 0
		EcmdOK = 1
		EcmdCancel = 2
		EcmdSearch = 3
		ElblSearch = 4
	End Enum
	
	
	'======================== MODULE CONST END ==============================================
	Private Sub  LoadMessage()
		
		' Captions are looked up by message number, so the texts follow whatever language the
		' message tables hold.
		cmdOK.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmValue, EfrmValue.EcmdOK)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmValue, EfrmValue.EcmdCancel)
		cmdSearch.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmValue, EfrmValue.EcmdSearch)
		lblSearch.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmValue, EfrmValue.ElblSearch)
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		' ** Et on quitte
		Me.Close()
		
	End Sub
	
	''' <summary>
	''' With no selection (SelectedIndex -1) the current value is left unchanged and OK behaves like
	''' Cancel. The +1 converts the zero-based row to the one-based ValList position, so row 0 reads
	''' item 1.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		' ** Seulement si l'utilisateur a fait un choix valable
		If ListNotSorted.SelectedIndex >= 0 Then
			
			' ** On renvoie le code à la fenêtre appélente
			LimitCriteria.Val.Value = ValList.Item(ListNotSorted.SelectedIndex + 1)
			
		End If
		
		' ** Dans les autres cas, c'est qu'on ne peut pas avoir de sélection, donc on quitte
		Me.Close()
		
	End Sub
	
	''' <summary>
	''' Finds the next row containing the search text, wrapping around once; an empty search box
	''' does nothing.
	''' </summary>
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
		
		Dim i As Short
		Dim CurIndex As Short
		Dim FoundRow As Boolean
		Dim CountSearch As Byte
		
		' ** Si la zone de saisie n'est pas vide
		If txtSearch.Text <> "" Then
			
			' With nothing selected SelectedIndex is -1, so the scan starts at row 0.
			CurIndex = CShort(ListNotSorted.SelectedIndex)
			
			' Si la ligne courante est égale à count -1 on y retourne
			' Sinon la recherche serait impossible
			If CurIndex = ListNotSorted.Items.Count - 1 Then
				' With 5 rows and row 4 selected, CurIndex becomes -1 and the first pass covers
				' rows 0 to 4.
				CurIndex = -1
			End If
			
			FoundRow = False
			
			' At most two passes are made. The first scans the rows after the current one, and the
			' second restarts at row 0 and covers the whole list. With 5 rows and row 2 selected,
			' pass one checks rows 3 and 4 and pass two checks rows 0 to 4, so a match at row 1 is
			' still found. If neither pass matches, the selection stays where it was.
			Do 
				' ** Recherche dans la ligne courante à accrément à + 1
				For i = CShort(CurIndex + 1) To ListNotSorted.Items.Count - 1
					' InStr returns the one-based position of the text, or 0 when absent, and with
					' Option Strict Off a nonzero position converts to True. CompareMethod.Text
					' makes the match case-insensitive.
					If InStr(1, VB6.GetItemString(ListNotSorted, i), txtSearch.Text, CompareMethod.Text) Then
						FoundRow = True
						
						' Selecting the row raises SelectedIndexChanged, which re-evaluates
						' cmdOK.Enabled.
						ListNotSorted.SetSelected(i, True)
						
						Exit For
					End If
				Next i
				
				' CountSearch starts at 0, so the loop stops after the second pass whatever its
				' outcome.
				CountSearch = CountSearch + 1
				
				If (Not FoundRow) Then
					
					' Forces the second pass to begin at row 0.
					CurIndex = -1
				End If
			Loop Until FoundRow Or CountSearch = 2
			
		End If
		
	End Sub
	
	Private Sub frmValue_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		
		LoadMessage()
		
		' ** On charge les éléments suivant le cas
		LoadList()
		
		' Uses the loaded size as the minimum, so the form can be enlarged but not shrunk below
		' it.
		Me.MinimumSize = Me.Size
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' The selected value has already been written on OK, so clearing LimitCriteria here does not
	''' lose it.
	''' </summary>
	Private Sub frmValue_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		
		'** On vide la mémoire
		LimitCriteria = Nothing
		ValList = Nothing
		
	End Sub
	
	''' <summary>
	''' Each branch feeds AddItemInList with a stored code, a display code and a label;
	''' AddItemInList also preselects the row matching the current value.
	''' </summary>
	Private Sub LoadList()
		
		Dim ValCode As String
		Dim ValLabel As String
		
		Dim MinValue As Short
		Dim MaxValue As Short
		Dim i As Short
		
		Dim SQLQuery As String
		
		Dim Found As Boolean
		
		Dim rsData As GBasic.GMDBResultSet
		Dim TmpMessage As GBasic.GMessage
		
		rsData = Nothing
		
		TmpMessage = New GBasic.GMessage
		ValList = New GBasic.GCollectionString

		' ** On affiche le contenu de la bonne table
		Select Case LimitCriteria.RefCriteria.Code 
			
			' The message branches call FindFirstMessage and then FindNextMessage, which refill
			' TmpMessage and return False once the domain is exhausted.
			Case 21 ''' ** ComReasonCancel
				Found = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindFirstMessage(GData.GDeclaration.EGDDomain.EGDDCardType, TmpMessage)
				
				Do While Found
					AddItemInList(CStr(TmpMessage.Code), CStr(TmpMessage.Code), TmpMessage.Message)
					Found = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindNextMessage(TmpMessage)
				Loop 
			
			' The stored code is prefixed, for example message code 3 becomes "SYS_LIMIT3". The
			' display code is empty, so after LTrim the row shows only the label.
			Case 17, 28 ''' ** *CallMediaType , *ActionCodeDefault 
				Found = GGlobal.MMessage.FindFirstMessage(GDeclaration.EGGEXPDomain.EGGEXPDSystemLimit, TmpMessage)
				
				Do While Found
					AddItemInList("SYS_LIMIT" & CStr(TmpMessage.Code), "", TmpMessage.Message)
					Found = GGlobal.MMessage.FindNextMessage(TmpMessage)
				Loop 
			
			' These three criteria share one message domain, so they offer the same choices.
			Case 10, 22, 24 ''' ** *Do Status, *Do Process, *Do Type
				Found = GGlobal.MMessage.FindFirstMessage(GDeclaration.EGGEXPDomain.EGGEXPDBooleanValue, TmpMessage)
				
				Do While Found
					AddItemInList(CStr(TmpMessage.Code), CStr(TmpMessage.Code), TmpMessage.Message)
					Found = GGlobal.MMessage.FindNextMessage(TmpMessage)
				Loop 
			
			Case 9 ''' ** SaleBlock
				Found = GGlobal.MMessage.FindFirstMessage(GDeclaration.EGGEXPDomain.EGGEXPDSaleOperationType, TmpMessage)
				
				Do While Found
					AddItemInList(CStr(TmpMessage.Code), CStr(TmpMessage.Code), TmpMessage.Message)
					Found = GGlobal.MMessage.FindNextMessage(TmpMessage)
				Loop 
			
			Case 8 ''' ** ReservationStatus
				Found = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindFirstMessage(GData.GDeclaration.EGDDomain.EGDDContractType, TmpMessage)
				
				Do While Found
					AddItemInList(CStr(TmpMessage.Code), CStr(TmpMessage.Code), TmpMessage.Message)
					Found = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindNextMessage(TmpMessage)
				Loop 
			
			' Values come from the invoicing message domain rather than the general one.
			Case 15
				Found = UpgradeSupport.GInvoicingGIGlobal_definst.GI.MMessage.FindFirstMessage(GInvoicing.GDeclaration.EGIDomain.EGIDPaymentType, TmpMessage)
				
				Do While Found
					AddItemInList(CStr(TmpMessage.Code), CStr(TmpMessage.Code), TmpMessage.Message)
					Found = UpgradeSupport.GInvoicingGIGlobal_definst.GI.MMessage.FindNextMessage(TmpMessage)
				Loop 
			
			' Each row expands into one entry per unit from MinUnit to MaxUnit, built from the
			' code plus a two-digit unit.
			Case 6
				SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,MinUnit,MaxUnit,ltrim(rtrim(label)) as TLabel"
				SQLQuery = SQLQuery & " FROM Ticket"
				' Rows are limited to the current company through the fragment VBtoSQLEgal builds
				' from its code.
				SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
				SQLQuery = SQLQuery & " ORDER BY Code"
				
				Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
				Do While Not rsData.EOF
					ValCode = CStr(rsData.rdoColumns("TCode").Value)
					ValLabel = CStr(rsData.rdoColumns("TLabel").Value)
					MinValue = CShort(rsData.rdoColumns("MinUnit").Value)
					MaxValue = CShort(rsData.rdoColumns("MaxUnit").Value)
					' With code "T1", MinUnit 1 and MaxUnit 3, the entries are T101, T102 and
					' T103. A unit of 100 or more formats to three digits, and the loop variable
					' is Short, so the units must fit that range.
					For i = MinValue To MaxValue
						AddItemInList(ValCode & VB6.Format(i, "00"), ValCode & VB6.Format(i, "00"), ValLabel)
					Next i
					rsData.MoveNext()
				Loop 
			
			' Every remaining code runs one query into rsData that returns TCode and TLabel, read
			' by the shared loop below. A code matching none of the inner cases leaves Found False
			' and the list empty.
			Case Else
				Select Case LimitCriteria.RefCriteria.Code 
					
					Case 18
						SQLQuery = "SELECT LTRIM(RTRIM(Code)) AS TCode, '' AS TLabel"
						SQLQuery = SQLQuery & " FROM Payment"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						' Rows sort on the first two characters, then on the rest of the code as
						' converted by SQLConverter.GCLng for the invoicing base type. TLabel is
						' empty, so only the code is shown.
						SQLQuery = SQLQuery & " ORDER BY left(ltrim(rtrim(Code)),2) ASC, " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCLng(UpgradeSupport.GInvoicingGIGlobal_definst.GI.BaseType, "right(ltrim(rtrim(Code)),len(ltrim(rtrim(Code)))-2)")
						
						' The query runs through the invoicing data access rather than the general
						' one.
						Found = UpgradeSupport.GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 14
						SQLQuery = "SELECT ltrim(rtrim(Code)) AS TCode, ltrim(rtrim(Label)) AS TLabel"
						SQLQuery = SQLQuery & " FROM PriceGroup"

                        SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()

                        ' Excludes the reserved price group through the fragment VBtoSQLDiff
                        ' builds.
                        SQLQuery = SQLQuery & " AND Code" & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 13
						' The label already includes the code, and rows sort by label instead of
						' code.
						SQLQuery = "SELECT LTRIM(RTRIM(Code)) AS TCode,Code+' '+Label AS TLabel"
						SQLQuery = SQLQuery & " FROM InfoListItem"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						' The info list code comes from the system client-type list and is wrapped
						' in a GBString to build the clause.
						SQLQuery = SQLQuery & " AND InfoList_Code" & New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysClientType).Code).VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Label"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 5
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM InfoListItem"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " AND InfoList_Code" & New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysContractCustomerType).Code).VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 7
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM TGroup"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						' Cases 7, 12 and 11 query the same group table and differ only in the
						' group type filter.
						SQLQuery = SQLQuery & " AND GroupType_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCCOMPT).VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 12
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM TGroup"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " AND GroupType_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 11
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM TGroup"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " AND GroupType_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTYPE).VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 3
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Name)) as TLabel"
						SQLQuery = SQLQuery & " FROM Cashier"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, rsData, 0)
					
					Case 2
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM CashDeskModel"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 1
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM CashDesk"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					' This query has no company filter.
					Case 0
						' ** PaymentType
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM PaymentType"
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 4
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Name)) as TLabel"
						SQLQuery = SQLQuery & " FROM ContractCustomer "
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
					Case 19
						SQLQuery = "SELECT ltrim(rtrim(Code)) as TCode,ltrim(rtrim(Label)) as TLabel"
						SQLQuery = SQLQuery & " FROM MoreInfo"
						SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
						SQLQuery = SQLQuery & " ORDER BY Code"
						
						Found = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, rsData)
					
				End Select
				
				' Found is the result of the query call; when it is False the recordset is not
				' read.
				If Found Then
					Do While Not rsData.EOF
						ValCode = CStr(rsData.rdoColumns("tCode").Value)
						ValLabel = CStr(rsData.rdoColumns("tLabel").Value)
						
						' The same code is both stored and shown.
						AddItemInList(ValCode, ValCode, ValLabel)
						
						rsData.MoveNext()
					Loop 
				End If
				
		End Select
		
	End Sub
	
	''' <summary>
	''' Pads or cuts the code to a fixed width so the labels line up.
	''' </summary>
	Private Function Formatlst(ByRef Code As String, ByRef Label As String) As String
		Dim Size As Integer
		
		' ** On défini la dimension du code à afficher
		Size = 5
		' ** Dans le cas où on affiche des produits, si le code peut être de 7 caractère
		' ** il faut prévoir un espace adéquat
		
		If LimitCriteria.RefCriteria.Code = 6 And UpgradeSupport.GDataGDGlobal_definst.GD.IsLongProductCode Then
			' Criterion 6 codes are the product code plus two digits, so long product codes need a
			' wider column.
			Size = 7
		End If
		
        ' With Size 5, code "AB" and label "Cash", the result is "AB" plus three spaces plus two
        ' spaces plus "Cash". An empty code gives seven leading spaces, which LTrim removes,
        ' leaving only the label.
        Formatlst = LTrim(Microsoft.VisualBasic.Left(Code & Space(Size), Size) & "  " & Label)

	End Function
	
	''' <summary>
	''' Enables OK whenever the list has rows; this fires both for user clicks and for the
	''' preselection done while loading.
	''' </summary>
	Private Sub ListNotSorted_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListNotSorted.SelectedIndexChanged
		
		' ** Si la liste des disponibles n'est pas vide
		cmdOK.Enabled = ListNotSorted.Items.Count > 0
		
	End Sub
	
	''' <summary>
	''' Double-clicking a row acts as OK, but only while the button is enabled.
	''' </summary>
	Private Sub ListNotSorted_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListNotSorted.DoubleClick
		
		' ** Si le bouton est activé
		If cmdOK.Enabled Then
			
			' ** On force l'exécution de l'évènement
			cmdOK_Click(cmdOK, New System.EventArgs())
			
		End If
		
	End Sub
	
	Private Sub txtSearch_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearch.Enter
		
        ' Makes cmdSearch the default button while the search box has focus, so pressing Enter
        ' runs the search.
        If cmdSearch.Enabled Then
            VB6.SetDefault(cmdSearch, True)
        End If

	End Sub
	''' <summary>
	''' The code is compared with the caller's current value to set the initial selection.
	''' </summary>
	Private Sub AddItemInList(ByRef Code As String, _
                              ByRef DisplayCode As String, _
                              ByRef Label As String)
		
		' The row is added to the list before the code is added to ValList, so both grow together
		' and the new row's index is Items.Count - 1.
		ListNotSorted.Items.Add(Formatlst(DisplayCode, Label))

        ' Appends the code with no key or position, keeping ValList in the same order as the list
        ' rows.
        ValList.Add(Code, Nothing, Nothing, Nothing)

		' ** Positionnement dans la liste
		If Code = LimitCriteria.Val.Value Then
			
			' ** On change la sélection
			ListNotSorted.SetSelected(ListNotSorted.Items.Count - 1, True)
			
		End If
	End Sub
	' Cette routine met la sélection par défaut sur la ligne correspond à la valeur retournée par la
	' fenêtre principale lors de l'appell.
	
End Class
