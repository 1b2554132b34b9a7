' Lets the user pick one reference-info entry from AlphaRefInfos on three tabs: the full list, a
' list filtered by one of six data types, or a list filtered by the domain prefix of each label.
' The caller sets RefInfo and AlphaRefInfos before the form loads. The field RI follows the
' highlighted entry as the list handlers fire, and OK copies it back into RefInfo. Each filtered
' tab rebuilds a collection in step with its list box, so row i maps to collection item i + 1. The
' flag frmLoaded holds off tab handling and button updates while Load fills the lists.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmRefInfoList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Entry passed in by the caller; on OK it is pointed at the chosen code and its label is
	''' overwritten with the chosen label.
	''' </summary>
	Public RefInfo As GRefInfo
	Public AlphaRefInfos As GCollectionGRefInfo ' la collection olpbar des refinfo
	''' <summary>
	''' Entry currently highlighted; each entry list's SelectedIndexChanged handler replaces it, and
	''' the filtered loaders use its code to keep the same entry selected.
	''' </summary>
	Dim RI As GRefInfo
	Dim TypesRefInfos As GCollectionGRefInfo
	Dim DomainsRefInfos As GCollectionGRefInfo
	
	''' <summary>
	''' Tab page indexes of SSTab, compared with SSTab.SelectedIndex.
	''' </summary>
	Private Const TABDOMAINS As Short = 0
	Private Const TABALPHA As Short = 2
	Private Const TABTYPES As Short = 1
	
	''' <summary>
	''' Message indexes within message group 39.
	''' </summary>
	Private Enum EfrmExport
		ETitle = 0
		EcmdOK = 1
		EcmdCancel = 2
		EtabAlpha = 3
		EtabTypes = 4
		EcmdSearch = 5
		ElblSearch = 6
		EtabDomains = 7
		ENoDomain = 8
	End Enum
	
	Private frmLoaded As Boolean
	
	Private Sub LoadMessage()
		
		Me.Text = GGlobal.MMessage.FindMessage(39, EfrmExport.ETitle)
		Me.SSTab.TabPages.Item(2).Text = GGlobal.MMessage.FindMessage(39, EfrmExport.EtabAlpha)
		Me.SSTab.TabPages.Item(1).Text = GGlobal.MMessage.FindMessage(39, EfrmExport.EtabTypes)
		Me.SSTab.TabPages.Item(0).Text = GGlobal.MMessage.FindMessage(39, EfrmExport.EtabDomains)
		Me.cmdOK.Text = GGlobal.MMessage.FindMessage(39, EfrmExport.EcmdOK)
		Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(39, EfrmExport.EcmdCancel)
		Me.cmdSearch.Text = GGlobal.MMessage.FindMessage(39, EfrmExport.EcmdSearch)
		Me.lblSearch.Text = GGlobal.MMessage.FindMessage(39, EfrmExport.ElblSearch)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' RefInfo is looked up by the chosen code rather than replaced, so the caller keeps the
		' same object reference.
		RefInfo.Find(RI.Code)
		RefInfo.Label = RI.Label
		Me.Close()
	End Sub
	
	Private Sub frmRefInfoList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		frmLoaded = False
		
		LoadMessage()
		
		' RI starts as the caller's entry, so the type and domain loaders, which compare against
		' RI.Code, already have a value.
		RI = RefInfo
		LoadLstAlpha()
		
		LoadLstTypes()
		LoadLstDomains()
		
		' UpdateContext and the tab handler return early until this is set, so selections made
		' while loading do not run them.
		frmLoaded = True
		
		' The designed size becomes the minimum, so the window can grow but not shrink.
		Me.MinimumSize = Me.Size
		UpdateContext()
	End Sub
	
	Private Sub frmRefInfoList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		AlphaRefInfos = Nothing
		TypesRefInfos = Nothing
		DomainsRefInfos = Nothing
		RefInfo = Nothing
		RI = Nothing
	End Sub
	
	Private Sub LoadLstTypes()
		
		Dim I As Short
		
		lstTypes.Items.Clear()
		' Six fixed type labels from message group 38; LoadRefInfoTypes compares the row number
		' directly with DataType, so the rows must stay in DataType order 0 to 5.
		lstTypes.Items.Add(GGlobal.MMessage.FindMessage(38, 0))
		lstTypes.Items.Add(GGlobal.MMessage.FindMessage(38, 1))
		lstTypes.Items.Add(GGlobal.MMessage.FindMessage(38, 2))
		lstTypes.Items.Add(GGlobal.MMessage.FindMessage(38, 3))
		lstTypes.Items.Add(GGlobal.MMessage.FindMessage(38, 4))
		lstTypes.Items.Add(GGlobal.MMessage.FindMessage(38, 5))
		' Selecting row 0 raises lstTypes_SelectedIndexChanged, which fills lstRefInfoTypes.
		lstTypes.SetSelected(0, True)
		
	End Sub
	
	Private Sub LoadLstDomains()
		
		Dim StrDomain As String
		Dim StrDomainPre As String = ""
		Dim K As Short
		Dim IndSelect As Short
		
		DomainsRefInfos = New GCollectionGRefInfo
		lstDomains.Items.Clear()
		' Row 0 is the no-domain line, used for labels whose GetDomain result is empty.
		lstDomains.Items.Add(GGlobal.MMessage.FindMessage(39, EfrmExport.ENoDomain))
		For K = 1 To AlphaRefInfos.Count
			
			StrDomain = GetDomain(AlphaRefInfos.Item(K).Label)
			' A domain is skipped only when it equals the one just before it, so duplicates
			' disappear only if entries of the same domain sit next to each other in
			' AlphaRefInfos.
			If StrDomain <> StrDomainPre And StrDomain <> "" Then
				lstDomains.Items.Add(StrDomain)
			End If
			' For the caller's entry, the row to select is the last one added, which is its own
			' domain; an entry without a domain points to row 0. With no matching code, row 0 is
			' selected.
			If AlphaRefInfos.Item(K).Code = RefInfo.Code Then
				IndSelect = IIf(StrDomain = "", 0, lstDomains.Items.Count - 1)
				RI = AlphaRefInfos.Item(K)
			End If
			StrDomainPre = StrDomain
		Next K
		' Raises lstDomains_SelectedIndexChanged, which fills lstRefInfoDomains for that domain.
		lstDomains.SetSelected(IndSelect, True)
		
	End Sub
	
	Private Sub LoadLstAlpha()
		
		Dim I As Short
		Dim RI As GRefInfo
		
		lstAlpha.Items.Clear()
		For I = 1 To AlphaRefInfos.Count
			lstAlpha.Items.Add(AlphaRefInfos.Item(I).Label)
		Next I
		For I = 0 To lstAlpha.Items.Count - 1
			' Selecting the caller's entry raises lstAlpha_SelectedIndexChanged, which sets the
			' field RI and the comment labels.
			If AlphaRefInfos.Item(I + 1).Code = RefInfo.Code Then
				RI = AlphaRefInfos.Item(I + 1)
				lstAlpha.SetSelected(I, True)
				Exit For
			End If
		Next I
	End Sub
	
	Private Sub lstAlpha_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAlpha.SelectedIndexChanged
		RI = AlphaRefInfos.Item(lstAlpha.SelectedIndex + 1)
		RefreshRefInfoCommnent()
	End Sub
	
	Private Sub lstRefInfoDomains_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoDomains.SelectedIndexChanged
		RI = DomainsRefInfos.Item(lstRefInfoDomains.SelectedIndex + 1)
		RefreshRefInfoCommnent()
	End Sub
	
	Private Sub lstRefInfoTypes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoTypes.SelectedIndexChanged
		RI = TypesRefInfos.Item(lstRefInfoTypes.SelectedIndex + 1)
		RefreshRefInfoCommnent()
	End Sub
	
	Private Sub lstAlpha_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAlpha.DoubleClick
		' A double-click accepts the entry only when OK is enabled, that is when the active entry
		' list has rows.
		If cmdOK.Enabled Then
			cmdOK_Click(cmdOK, New System.EventArgs())
		End If
	End Sub
	
	Private Sub lstRefInfoTypes_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoTypes.DoubleClick
		If cmdOK.Enabled Then
			cmdOK_Click(cmdOK, New System.EventArgs())
		End If
	End Sub
	
	Private Sub lstRefInfoDomains_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstRefInfoDomains.DoubleClick
		If cmdOK.Enabled Then
			cmdOK_Click(cmdOK, New System.EventArgs())
		End If
	End Sub
	
	Private Sub lstDomains_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDomains.SelectedIndexChanged
		LoadRefInfoDomains()
		UpdateContext()
	End Sub
	
	Private Sub lstTypes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstTypes.SelectedIndexChanged
		LoadRefInfoTypes()
		UpdateContext()
	End Sub
	
	Private Sub LoadRefInfoTypes()
		
		Dim I As Short
		Dim TIndex As Short
		Dim SelectIndex As Short
		
		' The selected row number is the DataType searched for; row 3 keeps entries whose DataType
		' is 3.
		TIndex = lstTypes.SelectedIndex
		lstRefInfoTypes.Items.Clear()
		TypesRefInfos = New GCollectionGRefInfo
		SelectIndex = 0
		With AlphaRefInfos
			For I = 1 To AlphaRefInfos.Count
				If AlphaRefInfos.Item(I).DataType = TIndex Then
					lstRefInfoTypes.Items.Add(AlphaRefInfos.Item(I).Label)
					TypesRefInfos.Add(AlphaRefInfos.Item(I), Nothing, Nothing, Nothing)
					' Keeps the highlighted entry selected when it has this type; otherwise row 0
					' is selected and, through the list's SelectedIndexChanged, RI becomes the
					' first entry of the type.
					If AlphaRefInfos.Item(I).Code = RI.Code Then SelectIndex = lstRefInfoTypes.Items.Count - 1
				End If
			Next I
		End With
		' An empty filter leaves nothing selected, and UpdateContext then disables OK and Search.
		If lstRefInfoTypes.Items.Count > 0 Then
			lstRefInfoTypes.SetSelected(SelectIndex, True)
		End If
		
	End Sub
	
	Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
		
        Static PreTab As Short = Me.SSTab.SelectedIndex
		Dim Domain As String
		Dim I As Short
		
		If Not frmLoaded Then
			Exit Sub
		End If
		
		Select Case Me.SSTab.SelectedIndex
			Case TABTYPES
				' The handler is called directly because selecting a row that is already selected
				' raises no SelectedIndexChanged, yet the entry list must still be rebuilt around
				' RI.
				lstTypes.SetSelected(RI.DataType, True)
				lstTypes_SelectedIndexChanged(lstTypes, New System.EventArgs())
			Case TABALPHA
				' The entry is matched by label text, so among equal labels the first one is
				' selected.
				For I = 0 To lstAlpha.Items.Count - 1
					If VB6.GetItemString(lstAlpha, I) = RI.Label Then
						lstAlpha.SetSelected(I, True)
						Exit For
					End If
				Next I
			Case TABDOMAINS
				Domain = GetDomain(RI.Label)
				If Domain = "" Then
					lstDomains.SetSelected(0, True)
				Else
					For I = 0 To lstDomains.Items.Count - 1
						If VB6.GetItemString(lstDomains, I) = Domain Then
							lstDomains.SetSelected(I, True)
							Exit For
						End If
					Next I
				End If
				' Direct call for the same reason as on the types tab: lstRefInfoDomains is
				' rebuilt even when the domain row did not change.
				lstDomains_SelectedIndexChanged(lstDomains, New System.EventArgs())
		End Select
		UpdateContext()
		PreTab = Me.SSTab.SelectedIndex
	End Sub
	
	Private Sub UpdateContext()
		Dim ItemCount As Short
		
		If Not frmLoaded Then
			Exit Sub
		End If
		
		' OK and Search are enabled only when the active tab's entry list has rows; on the alpha
		' tab that is the full list.
		Select Case SSTab.SelectedIndex
			Case TABTYPES
				ItemCount = lstRefInfoTypes.Items.Count
			Case TABALPHA
				ItemCount = lstAlpha.Items.Count
			Case TABDOMAINS
				ItemCount = lstRefInfoDomains.Items.Count
		End Select
		cmdOK.Enabled = ItemCount > 0
		cmdSearch.Enabled = ItemCount > 0
		
	End Sub
	
	Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearch.Click
		
		Dim J As Short
		Dim I As Short
		Dim Trouve As Boolean
		Dim List As System.Windows.Forms.ListBox = Nothing
		Dim StartIndex As Short
		Dim ARR As Byte
		
		If txtSearch.Text <> "" Then
			
			Select Case Me.SSTab.SelectedIndex
				Case TABALPHA
					List = lstAlpha
				Case TABTYPES
					List = lstRefInfoTypes
				Case TABDOMAINS
					List = lstRefInfoDomains
			End Select
			
			' Case-insensitive substring search starting after the current row and wrapping to the
			' top; ARR counts passes, at most two. With five rows and row 2 selected, the first
			' pass checks rows 3 and 4; failing that, the second checks rows 0 to 4. When the last
			' row is selected, the first pass already starts at row 0.
			StartIndex = List.SelectedIndex
			If StartIndex = List.Items.Count - 1 Then StartIndex = -1
			
			Trouve = False
			Do 
				For J = StartIndex + 1 To List.Items.Count - 1
					If InStr(1, VB6.GetItemString(List, J), txtSearch.Text, CompareMethod.Text) Then
						Trouve = True
						List.SetSelected(J, True)
						Exit For
					End If
				Next J
				ARR = ARR + 1
				If Not Trouve Then
					StartIndex = -1
				End If
			Loop While Not (Trouve Or ARR = 2)
		End If
		
	End Sub
	
	Private Sub txtSearch_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearch.TextChanged
		
		UpdateContext()
		
	End Sub
	
	Private Sub txtSearch_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSearch.Enter
		
		UpdateContext()
		If cmdSearch.Enabled Then
			' While the search box has focus, Enter runs Search instead of the form's default
			' button.
			VB6.SetDefault(cmdSearch, True)
		End If
		
	End Sub
	
	Private Sub RefreshRefInfoCommnent()
		
		' Comment text from message group 48, keyed by the entry code, goes to all three tabs'
		' labels so whichever tab is shown stays current.
		lblRefInfoCommentAlpha.Text = GGlobal.MMessage.FindMessage(48, RI.Code)
		lblRefInfoCommentTypes.Text = GGlobal.MMessage.FindMessage(48, RI.Code)
		lblRefInfoCommentDomains.Text = GGlobal.MMessage.FindMessage(48, RI.Code)
	End Sub
	
	Private Function GetDomain(ByRef Label As String) As String
		
		Dim Domain As String = ""
		Dim SubLabel As New GBasic.GBString
		Dim Remain As String = ""
		
		SubLabel.Value = Label
		' Yields the trimmed text before the separator only when Separate leaves text after it;
		' otherwise the domain is empty and the entry falls under the no-domain row.
		SubLabel.Separate("-", Domain, Remain, CompareMethod.Binary)
		GetDomain = IIf(Remain = "", "", Trim(Domain))
		
	End Function
	
	Private Sub LoadRefInfoDomains()
		
		Dim I As Short
		Dim domain As String
		Dim SelectIndex As Short
		
		lstRefInfoDomains.Items.Clear()
		DomainsRefInfos = New GCollectionGRefInfo
		SelectIndex = 0
		For I = 1 To AlphaRefInfos.Count
			domain = GetDomain(AlphaRefInfos.Item(I).Label)
			' Row 0 keeps entries without a domain; any other row keeps entries whose domain
			' equals that row's text.
			If (lstDomains.SelectedIndex = 0 And domain = "") Or domain = VB6.GetItemString(lstDomains, lstDomains.SelectedIndex) Then
				lstRefInfoDomains.Items.Add(AlphaRefInfos.Item(I).Label)
				DomainsRefInfos.Add(AlphaRefInfos.Item(I), Nothing, Nothing, Nothing)
				' Same selection rule as for types: the highlighted entry stays selected if
				' present, otherwise row 0 and RI follow.
				If AlphaRefInfos.Item(I).Code = RI.Code Then SelectIndex = lstRefInfoDomains.Items.Count - 1
			End If
		Next I
		If lstRefInfoDomains.Items.Count > 0 Then
			lstRefInfoDomains.SetSelected(SelectIndex, True)
		End If
		
	End Sub
End Class
