' Code behind a company maintenance form. It builds a three-level service tree from the Service
' table and marks the services linked to the current company. It moves companies between "in" and
' "out" lists for configuration and exploitation links, loads the company's bank accounts only
' when their tab is first opened, and reads invoice footer settings from an INI file. The handlers
' share flags: Modify records pending edits, CompLink records link changes, ClickOK blocks one
' tree click after an expand or collapse, and IbanOK marks the account tab as loaded. LoadTree
' must run before LoadService, because LoadService finds nodes by the keys LoadTree creates.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class mdiCompany
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to True by the change handlers below to record that the form holds unsaved edits.
	''' </summary>
	Private Modify As Boolean
	Private Auto_Renamed As Boolean
	''' <summary>
	''' Set when a link list or the cash desk limit changes, separately from the general Modify
	''' flag.
	''' </summary>
	Private CompLink As Boolean
	
	''' <summary>
	''' Row count of the Service query in LoadTree; the later loops use it as the 1-based upper
	''' bound when walking CServices by position.
	''' </summary>
	Private NbrService As Integer
	
	''' <summary>
	''' False right after an expand or collapse, so that the next TV1 click only re-arms this flag
	''' and does not toggle a node image.
	''' </summary>
	Private ClickOK As Boolean
    ''' <summary>
    ''' Number of linked account rows found by LoadList; it sets the row count of ArrayIban.
    ''' </summary>
    Private NbIban As Integer
    ''' <summary>
    ''' True once LoadList has run, so that the account tab loads its data only on the first visit.
    ''' </summary>
    Private IbanOK As Boolean

    Public WithEvents mskLabel As GXMask.GMask
    Public WithEvents mskContactName As GXMask.GMask
    Public WithEvents GComboPriceGroup As GXCombo.GCombo
    Public WithEvents CmdAdd As System.Windows.Forms.Button
    Public WithEvents CmdRemove As System.Windows.Forms.Button
    Public WithEvents ListFrom As System.Windows.Forms.ListBox
	
	''' <summary>
	''' Switches the image of each tree node whose service is linked to the current company in
	''' CompanyService to "ON". The loop runs on the returned row count rather than on EOF.
	''' </summary>
	Private Sub LoadService()
        Dim sSql As String
        Dim MoService As GBasic.GMDBResultSet = Nothing
		Dim nbr As Integer
		Dim i As Short
		Dim ServiceOK As MSComctlLib.Node
        Dim k As String

        sSql = "Select Company_Code,Service_Code "
        sSql = sSql & " from CompanyService "
        sSql = sSql & " where Company_Code " & Company.Code.VBtoSQLEgal
        GDataGDGlobal_definst.GD.ExecuteQueryWithResult((sSql), MoService, nbr)
        For i = 0 To nbr - 1
            k = Trim(MoService.rdoColumns("Service_Code").Value)
            ' A service code with no node in TV1 comes back as Nothing and is skipped, so stale
            ' CompanyService rows do no harm.
            ServiceOK = FindService(k)
            If Not ServiceOK Is Nothing Then
                ServiceOK.Image = "ON"
            End If
            MoService.MoveNext()
        Next
        If Not IsNothing(MoService) Then MoService.Close()
    End Sub
	''' <summary>
	''' On Error turns the error raised for a missing node key into Nothing, so callers can test the
	''' result instead of handling the error.
	''' </summary>
	Private Function FindService(ByRef k As String) As MSComctlLib.Node
		On Error GoTo searchError
		FindService = TV1.Nodes.Item(k)
		
		Exit Function
searchError: 
        FindService = Nothing
    End Function
	''' <summary>
	''' Uses the same error-to-Nothing pattern as FindService, but looks the key up in the CServices
	''' collection.
	''' </summary>
	Private Function FindServiceCollection(ByRef k As String) As GSafe.GService
		On Error GoTo searchError
		FindServiceCollection = CServices.Item(k)
		
		Exit Function
searchError: 
        FindServiceCollection = Nothing
    End Function
    ''' <summary>
    ''' Works in two phases. First it reads every service into CServices, keyed by code. Then it
    ''' makes three passes (k = 0, 1, 2) that add categories, then subcategories, then services, so
    ''' each parent node exists before its children look for it. All nodes start with the "OFF"
    ''' image.
    ''' </summary>
    Private Sub LoadTree()
        Dim sSql As String
        Dim MoService As GBasic.GMDBResultSet = Nothing
        Dim i, j, k As Short
        Dim BService As GSafe.GService
        Dim PService As New GSafe.GService
        Dim ServiceNode As MSComctlLib.Node

        sSql = "Select Code,Flag, Label "
        sSql = sSql & " from Service "
        sSql = sSql & " order by Label "
        GSafeGSGlobal_definst.GSA.ExecuteQueryWithResult(sSql, MoService, NbrService)
        For i = 0 To NbrService - 1
            BService = New GSafe.GService
            BService.Code.SQLToVB(MoService.rdoColumns("Code").Value)
            BService.Flag.SQLToVB(MoService.rdoColumns("Flag").Value)
            BService.Label.SQLToVB(MoService.rdoColumns("Label").Value)
            ' The collection key is the service code. LoadTree's later lookups by node key depend
            ' on this, because every node key is also a service code.
            CServices.Add(BService, BService.Code.Value)
            MoService.MoveNext()
        Next
        If Not IsNothing(MoService) Then MoService.Close()
        For k = 0 To 2
            For i = 1 To NbrService
                ' Reads by 1-based position, from 1 to NbrService, which matches the items added
                ' in the first phase.
                BService = CServices.Item(i)
                Select Case BService.Level
                    Case GSafe.GDeclaration.EGSServiceLevel.EGS_S_Category
                        If k = 0 Then
                            ServiceNode = TV1.Nodes.Add( , , BService.Code.Value, BService.Label.Value, "OFF")
                        End If
                    Case GSafe.GDeclaration.EGSServiceLevel.EGS_S_SubCategory
                        If k = 1 Then
                            For j = 1 To TV1.Nodes.Count
                                ServiceNode = TV1.Nodes.Item(j)
                                PService = CServices.Item(ServiceNode.Key)
                                If PService.Level = GSafe.GDeclaration.EGSServiceLevel.EGS_S_Category Then
                                    ' A child is placed under a parent of the level above when
                                    ' LogicAnd of the child flag with the parent flag gives back
                                    ' the parent flag. A subcategory or service with no such
                                    ' parent gets no node.
                                    If BService.Flag.LogicAnd(PService.Flag.Value) = PService.Flag.Value Then
                                        With ServiceNode
                                            TV1.Nodes.Add(.Key, MSComctlLib.TreeRelationshipConstants.tvwChild, BService.Code.Value, BService.Label.Value, "OFF")
                                        End With
                                        ' Only the first matching parent, in node order, receives
                                        ' the child. This also keeps each code to a single node,
                                        ' since node keys must be unique.
                                        Exit For
                                    End If
                                End If
                            Next j
                        End If
                    Case GSafe.GDeclaration.EGSServiceLevel.EGS_S_Service
                        If k = 2 Then
                            For j = 1 To TV1.Nodes.Count
                                ServiceNode = TV1.Nodes.Item(j)
                                PService = CServices.Item(ServiceNode.Key)
                                If PService.Level = GSafe.GDeclaration.EGSServiceLevel.EGS_S_SubCategory Then
                                    If BService.Flag.LogicAnd(PService.Flag.Value) = PService.Flag.Value Then
                                        With ServiceNode
                                            TV1.Nodes.Add(.Key, MSComctlLib.TreeRelationshipConstants.tvwChild, BService.Code.Value, BService.Label.Value, "OFF")
                                        End With
                                        Exit For
                                    End If
                                End If
                            Next j
                        End If
                End Select
            Next i
        Next k
    End Sub
	
	''' <summary>
	''' Enables Remove only when the account grid shows rows; Add stays disabled on both branches.
	''' </summary>
	Private Sub TDBGridIban_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGridIBAN.Click
		If TDBGridIBAN.VisibleRows > 0 Then
			CmdRemove.Enabled = True
			CmdAdd.Enabled = False
		Else
			CmdRemove.Enabled = False
			CmdAdd.Enabled = False
		End If
		
	End Sub
	
	''' <summary>
	''' Toggles the clicked node. Turning it OFF clears the node and all its descendants. Turning it
	''' ON sets the node, every ancestor up to the root, and all its descendants. Nothing happens
	''' while ClickOK is False, and the flag is reset at the end so the following click takes
	''' effect.
	''' </summary>
	Private Sub TV1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TV1.ClickEvent
        Dim MyChild, MyNxt As MSComctlLib.Node
		Dim nb As MSComctlLib.Node
		
		If TV1.Nodes.Count > 0 Then
			If ClickOK Then
				Modify = True
				Auto_Renamed = True
				MyChild = TV1.Nodes.Item(TV1.SelectedItem.Index)
				
				If MyChild.Image = "ON" Then
                    MyChild.Image = "OFF"
                    '           What's the next ?
                    MyChild = MyChild.Child

                    ' Walks the descendants depth first: the inner loop follows Child and falls
                    ' back to Next when there is no child, and the outer loop resumes from the
                    ' next sibling of the child it started with. For the three levels LoadTree
                    ' builds, this reaches every node below; some nodes may be visited twice,
                    ' which is harmless since the code only sets the image.
                    Do While Not MyChild Is Nothing
                        '               Keep in mind for latest usage
                        MyNxt = MyChild
                        Do While Not MyChild Is Nothing
                            '                   Metter a jour le Node Child (estce bien obligatoire?)
                            MyChild.Image = "OFF"
                            '                   Garder l'item courant
                            nb = MyChild
                            '                   Z'y a-t'il un child
                            MyChild = MyChild.Child
                            '                   NON: donc chercher un suivant
                            If MyChild Is Nothing Then MyChild = nb.Next
                        Loop 'MyChild <> Nothing
                        '               Est-ce qu'il y avait quelque chose ?
                        If Not MyNxt Is Nothing Then MyChild = MyNxt.Next
                    Loop 'MyChild <> Nothing
                Else
                    '           Remplacer le champ partiellement rempli
                    Dim MyParent As MSComctlLib.Node
                    ' Keeps the clicked node, because the ancestor loop below moves MyChild upward
                    ' and the descendant walk must start from the clicked node.
                    MyParent = MyChild
                    MyChild.Image = "ON"
                    MyChild = MyChild.Parent
                    Do While Not MyChild Is Nothing
                        '               Metter a jour les parents
                        MyChild.Image = "ON"
                        MyChild = MyChild.Parent
                    Loop 'Not (MyChild Is Nothing)

                    '       Metter a jour les enfants
                    MyParent = MyParent.Child
                    Do While Not MyParent Is Nothing
                        '           Keep in mind for latest usage
                        MyNxt = MyParent
                        Do While Not MyParent Is Nothing
                            '               Metter a jour le Node Child (estce bien obligatoire?)
                            MyParent.Image = "ON"
                            '               Garder l'item courant
                            nb = MyParent
                            '               Z'y a-t'il un enfant
                            MyParent = MyParent.Child
                            '               Non
                            If MyParent Is Nothing Then MyParent = nb.Next
                        Loop 'MyParent <> Nothing
                        '           Est-ce qu'il y a quelque chose ?
                        If Not MyNxt Is Nothing Then MyParent = MyNxt.Next
                    Loop 'MyParent <> Nothing
                End If
            End If
            ' Re-armed after every click on a non-empty tree, including the click that was skipped
            ' after an expand or collapse.
            ClickOK = True
        End If
    End Sub
	
	Private Sub TV1_Collapse(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_CollapseEvent) Handles TV1.Collapse
        ' Blocks the next click from toggling an image; see TV1_ClickEvent.
        ClickOK = False
    End Sub
	
	Private Sub TV1_Expand(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_ExpandEvent) Handles TV1.Expand
        ClickOK = False
    End Sub
	
	
	
	''' <summary>
	''' Fills lstConfOut with companies outside the configuration set (ConfigCodeToSQLDiff) and
	''' lstConfIn with those inside it (ConfigCodeToSQLEgal), both ordered by code. Each line is
	''' built by FormatlstCompany from the CodeLabel column.
	''' </summary>
	Private Sub LoadConfLinkList()
        Dim lSql As String
        Dim MoComp As GBasic.GMDBResultSet = Nothing
		Dim i, j As Short
		Dim nbr As Integer
		Dim codelabel, Separ As String
		
		' Configuration
		' Copy in lstConfOut all Company's Code not in CompanyConfig
        lSql = " Select ltrim(rtrim(Code)),ltrim(rtrim(Code))+' '+ltrim(rtrim(Name)) As CodeLabel "
        lSql = lSql & " from Company "
        lSql = lSql & " where Code" & Company.ConfigCodeToSQLDiff(True)
        lSql = lSql & " order by Code,Name "
        GDataGDGlobal_definst.GD.ExecuteQueryWithResult((lSql), MoComp, nbr)
        For i = 0 To nbr - 1
            '   Remove redandant code and label.
            codelabel = MoComp.rdoColumns("CodeLabel").Value
            ' The query puts a single space between the trimmed code and the name, so the first
            ' space ends the code. For example, "AB Acme" gives j = 3, Separ = "AB", and codelabel
            ' = " Acme", with the leading space kept.
            j = InStr(codelabel, " ")
            Separ = Microsoft.VisualBasic.Left(codelabel, j - 1)
            codelabel = Mid(codelabel, j)
            codelabel = FormatlstCompany(Separ, codelabel)

            lstConfOut.Items.Add(codelabel)
            MoComp.MoveNext()
        Next 'i
        If Not IsNothing(MoComp) Then MoComp.Close()


        ' Copy in lstConfIn all Company's Code in CompanyConfig
        lSql = " Select ltrim(rtrim(Code)),ltrim(rtrim(Code))+' '+ltrim(rtrim(Name)) As CodeLabel "
        lSql = lSql & " from Company "
        lSql = lSql & " where Code" & Company.ConfigCodeToSQLEgal(True)
        lSql = lSql & " order by Code,Name "
        GDataGDGlobal_definst.GD.ExecuteQueryWithResult((lSql), MoComp, nbr)
        For i = 0 To nbr - 1
            '   Remove redandant code and label.
            codelabel = MoComp.rdoColumns("CodeLabel").Value
            j = InStr(codelabel, " ")
            Separ = Microsoft.VisualBasic.Left(codelabel, j - 1)
            codelabel = Mid(codelabel, j)
            codelabel = FormatlstCompany(Separ, codelabel)

            lstConfIn.Items.Add(codelabel)
            MoComp.MoveNext()
        Next 'i
        If Not IsNothing(MoComp) Then MoComp.Close()
	End Sub
	
	''' <summary>
	''' Uses the same list-building pattern as LoadConfLinkList, applied to the exploitation
	''' companies: lstExplOut gets codes that differ from ExploitCompanys and lstExplIn gets codes
	''' that match it.
	''' </summary>
	Private Sub LoadExplLinkList()
        Dim lSql As String
        Dim MoComp As GBasic.GMDBResultSet = Nothing
		Dim i, j As Short
        Dim nbr As Integer
        Dim codelabel, Separ As String

        lSql = " Select ltrim(rtrim(Code)),ltrim(rtrim(Code))+' '+ltrim(rtrim(Name)) As CodeLabel "
        lSql = lSql & " from Company "
        lSql = lSql & " where Code" & Company.ExploitCompanys.VBToSQLDiff
        lSql = lSql & " order by Code,Name "
        GDataGDGlobal_definst.GD.ExecuteQueryWithResult((lSql), MoComp, nbr)
        For i = 0 To nbr - 1
            '   Remove redandant code and label.
            codelabel = MoComp.rdoColumns("CodeLabel").Value
            j = InStr(codelabel, " ")
            Separ = Microsoft.VisualBasic.Left(codelabel, j - 1)
            codelabel = Mid(codelabel, j)
            codelabel = FormatlstCompany(Separ, codelabel)

            lstExplOut.Items.Add(codelabel)
            MoComp.MoveNext()
        Next 'i
        If Not IsNothing(MoComp) Then MoComp.Close()

        lSql = " Select ltrim(rtrim(Code)),ltrim(rtrim(Code))+' '+ltrim(rtrim(Name)) As CodeLabel "
        lSql = lSql & " from Company "
        lSql = lSql & " where Code" & Company.ExploitCompanys.VBToSQLEgal
        lSql = lSql & " order by Code,Name "
        GDataGDGlobal_definst.GD.ExecuteQueryWithResult((lSql), MoComp, nbr)
        For i = 0 To nbr - 1
            '   Remove redandant code and label.
            codelabel = MoComp.rdoColumns("CodeLabel").Value
            j = InStr(codelabel, " ")
            Separ = Microsoft.VisualBasic.Left(codelabel, j - 1)
            codelabel = Mid(codelabel, j)
            codelabel = FormatlstCompany(Separ, codelabel)

            lstExplIn.Items.Add(codelabel)
            MoComp.MoveNext()
        Next 'i
        If Not IsNothing(MoComp) Then MoComp.Close()
    End Sub
	
	''' <summary>
	''' Pads or cuts the code to exactly six characters, filled from the left, and appends the
	''' label. For example, "AB" and " Acme" become "AB    " &amp; " Acme", which is "AB     Acme".
	''' A code of eight characters keeps only its first six.
	''' </summary>
	Private Function FormatlstCompany(ByRef code As String, ByRef Label As String) As String
		Dim Temp As String
		
		Temp = Microsoft.VisualBasic.Left(VB6.Format(code, "!" & New String("@"c, 6)), 6) & Label
		
		FormatlstCompany = Temp
	End Function
	
	''' <summary>
	''' Reverses FormatlstCompany by returning, through code, the text before the first space of
	''' item i. For example, "AB     Acme" gives "AB". An empty item leaves code as it was.
	''' </summary>
	Private Sub TextlstCompany(ByRef lst As System.Windows.Forms.ListBox, ByRef i As Short, ByRef code As String)
        Dim Separ, label As String
        Dim j As Integer

        label = GUIGUIGlobal_definst.GU.GetItemString(lst, i)
        '  Remove redandant code and label.
        If label <> "" Then
            j = InStr(label, " ")
            Separ = Microsoft.VisualBasic.Left(label, j - 1)
            code = Separ
        End If
    End Sub
	
	Private Sub LoadIban()
		
	End Sub
	
	Private Sub LoadList()
        Dim StrQuery As String
        Dim Mo As GBasic.GMDBResultSet = Nothing

        ' Set first so that SSTab1_SelectedIndexChanged does not call LoadList again.
        IbanOK = True
        CmdAdd.Enabled = False
        CmdRemove.Enabled = False

        'Carge la grille avec les bqs  de la company
        StrQuery = "SELECT A.Code, A.Label, A.Num"
        StrQuery = StrQuery & " FROM Account AS A, AccountCompany AS AC"
        StrQuery = StrQuery & " WHERE A.CompanyCode" & CompanyCode.VBtoSQLEgal()
        StrQuery = StrQuery & " AND AC.Account_Code = A.Code "
        StrQuery = StrQuery & " AND AC.Account_CompanyCode = A.CompanyCode "

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult((StrQuery), Mo, NbIban)
        ' Sizes the grid array to rows 0 to NbIban - 1 and columns 0 to 3; only columns 0 to 2 are
        ' filled below.
        ArrayIban.Redim(0, (NbIban - 1), 0, 3)

        Dim j As Short
        Dim label As String
        Dim i As Integer
        j = 0
        ' Walks the rows on EOF and uses j as the row index, so the array holds the rows in query
        ' order.
        While Not Mo.EOF
            ArrayIban.Value(j, 0) = Trim(Mo.rdoColumns("Code").Value)
            ArrayIban.Value(j, 1) = Trim(Mo.rdoColumns("Label").Value)
            ArrayIban.Value(j, 2) = Trim(Mo.rdoColumns("Num").Value)
            j = j + 1
            Mo.MoveNext()
        End While
        If Not IsNothing(Mo) Then Mo.Close()
        ArrayIban.BindToGrid(TDBGridIBAN)
        TDBGridIBAN.Refresh()
        TDBGridIBAN.MoveFirst()

        'Remplit la liste des bqs non utilisées par cette company
        StrQuery = "SELECT Code, Label, Num FROM Account"
        StrQuery = StrQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal()
        StrQuery = StrQuery & " AND Code NOT IN (SELECT Account_Code FROM AccountCompany "
        StrQuery = StrQuery & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & ")"

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult((StrQuery), Mo, i)

        While Not Mo.EOF
            ' Each entry joins the code and label through GB.Tabul, with widths 7 and 15, followed
            ' by the trimmed account number.
            label = GBasicGBGlobal_definst.GB.Tabul(Trim(Mo.rdoColumns("Code").Value), 7) _
                & GBasicGBGlobal_definst.GB.Tabul(Trim(Mo.rdoColumns("label").Value), 15) _
                & Trim(Mo.rdoColumns("Num").Value)
            ListFrom.Items.Add(label)
            Mo.MoveNext()
        End While
        If Not IsNothing(Mo) Then Mo.Close()

    End Sub
	
    ''' <summary>
    ''' Moves focus to a fixed control on each of tabs 0 to 4. Tab 3 also loads the account lists,
    ''' but only on its first visit, while IbanOK is still False.
    ''' </summary>
    Private Sub SSTab1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSTab1.SelectedIndexChanged
        If SSTab1.SelectedIndex = 0 Then
            mskLabel.Focus()
        End If
        If SSTab1.SelectedIndex = 1 Then
            mskContactName.Focus()
        End If
        If SSTab1.SelectedIndex = 2 Then
            GComboPriceGroup.Focus()
        End If
        If SSTab1.SelectedIndex = 3 Then
            ListFrom.Focus()
            If Not IbanOK Then
                LoadList()
            End If
        End If
        If SSTab1.SelectedIndex = 4 Then
            lstConfOut.Focus()
        End If

    End Sub

#Region "Multilanguage label"
    ' Language labels
    Private LanguageLabels As GData.GLabelView()
    ' State flag used to update language labels
    Private bUpdateLanguageLabels As Boolean


    Private Sub cmdNamesManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNamesManager.Click
        ' The dialog receives the company code, the current label, the "SGDCompanyUpd" permission
        ' and the shared LanguageLabels array. When it returns True, bUpdateLanguageLabels marks
        ' the labels for UpdateLanguageLabels.
        If (frmNamesManager.Display(Company.Code.Value, mskLabel.Text, GGlobal.UI.Cashier.Allow("SGDCompanyUpd"), LanguageLabels)) Then
            Modify = True
            bUpdateLanguageLabels = True
        End If
    End Sub

    ' Update localized labels
    Private Function UpdateLanguageLabels() As Boolean
        ' Inside one transaction, deletes all localized labels of the company and adds back each
        ' non-empty one, stopping at the first failed add. The final result is passed to
        ' EndTransaction and also returned. Because empty labels are skipped, clearing a label
        ' removes it.
        GDataGDGlobal_definst.GD.BeginTransaction()
        UpdateLanguageLabels = Company.DeleteLocalizedLabels(False)
        If (UpdateLanguageLabels) Then
            For Each iLocalizedLabel As GData.GLabelView In LanguageLabels
                If (Not String.IsNullOrEmpty(iLocalizedLabel.Label)) Then
                    UpdateLanguageLabels = Company.AddNewLocalizedLabel(iLocalizedLabel, False)
                    If Not UpdateLanguageLabels Then
                        Exit For
                    End If
                End If
            Next
        End If
        GDataGDGlobal_definst.GD.EndTransaction(UpdateLanguageLabels)
    End Function

#End Region


    Private Sub ChkUseTax_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseTax.CheckedChanged
        ' Each change handler below marks the form as modified and then calls UpdateContext.
        Modify = True
        Call UpdateContext()
    End Sub
	
	''' <summary>
	''' Moves every selected item from lstConfIn to lstConfOut. i advances only past unselected
	''' items, because RemoveAt shifts the later items down. For example, with A, B, C where A and B
	''' are selected, A and B are both removed at index 0, then C is kept and i becomes 1.
	''' </summary>
	Private Sub cmdDelCompLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelCompLink.Click
		Dim T As String
		Dim i As Short
        If lstConfIn.SelectedIndex <> -1 Then
            While i < lstConfIn.Items.Count
                If lstConfIn.GetSelected(i) Then
                    T = GUIGUIGlobal_definst.GU.GetItemString(lstConfIn, i)
                    lstConfIn.Items.RemoveAt(i)
                    lstConfOut.Items.Add(T)
                Else
                    i = i + 1
                End If
            End While
            ' Clears the selection and disables the button until a new selection is made, then
            ' flags the link change.
            lstConfIn.SelectedIndex = -1
            lstConfIn.Refresh()
            cmdDelCompLink.Enabled = False
            Modify = True
            CompLink = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmdDelCompLink_Click, moving selected items from lstConfOut into lstConfIn.
    ''' </summary>
    Private Sub cmdAddCompLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddCompLink.Click
        Dim T As String
        Dim i As Short
        If lstConfOut.SelectedIndex <> -1 Then
            While i < lstConfOut.Items.Count
                If lstConfOut.GetSelected(i) Then
                    T = GUIGUIGlobal_definst.GU.GetItemString(lstConfOut, i)
                    lstConfOut.Items.RemoveAt(i)
                    lstConfIn.Items.Add(T)
                Else
                    i = i + 1
                End If
            End While
            lstConfOut.SelectedIndex = -1
            lstConfOut.Refresh()
            cmdAddCompLink.Enabled = False
            Modify = True
            CompLink = True
        End If
    End Sub
	
	''' <summary>
	''' Uses the same remove-and-shift loop, moving selected items from lstExplOut into lstExplIn.
	''' </summary>
	Private Sub CmdAddExpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddExpLink.Click
		Dim T As String
		Dim i As Short
        If lstExplOut.SelectedIndex <> -1 Then
            While i < lstExplOut.Items.Count
                If lstExplOut.GetSelected(i) Then
                    T = GUIGUIGlobal_definst.GU.GetItemString(lstExplOut, i)
                    lstExplOut.Items.RemoveAt(i)
                    lstExplIn.Items.Add(T)
                Else
                    i = i + 1
                End If
            End While
            lstExplOut.SelectedIndex = -1
            lstExplOut.Refresh()
            CmdAddExpLink.Enabled = False
            Modify = True
            CompLink = True
        End If
    End Sub
	
	''' <summary>
	''' Uses the same remove-and-shift loop, moving selected items from lstExplIn back to
	''' lstExplOut.
	''' </summary>
	Private Sub cmdDelExpLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelExpLink.Click
		Dim T As String
		Dim i As Short
        If lstExplIn.SelectedIndex <> -1 Then
            While i < lstExplIn.Items.Count
                If lstExplIn.GetSelected(i) Then
                    T = GUIGUIGlobal_definst.GU.GetItemString(lstExplIn, i)
                    lstExplIn.Items.RemoveAt(i)
                    lstExplOut.Items.Add(T)
                Else
                    i = i + 1
                End If
            End While
            lstExplIn.SelectedIndex = -1
            lstExplIn.Refresh()
            cmdDelExpLink.Enabled = False
            Modify = True
            CompLink = True
        End If
    End Sub
	
	Private Sub lstConfIn_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConfIn.DoubleClick
        ' A double click runs the matching move button, so the move logic lives in one place.
        If lstConfIn.SelectedIndex <> -1 Then cmdDelCompLink.PerformClick()
    End Sub
	
	Private Sub lstConfIn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConfIn.SelectedIndexChanged
        ' The move button is enabled only while the list has a selection; the other three list
        ' handlers below follow the same rule.
        If lstConfIn.SelectedIndex = -1 Then
            cmdDelCompLink.Enabled = False
        Else
            cmdDelCompLink.Enabled = True
        End If
    End Sub
	
	Private Sub lstConfOut_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConfOut.DoubleClick
        If lstConfOut.SelectedIndex <> -1 Then cmdAddCompLink.PerformClick()
    End Sub
	
	Private Sub lstConfOut_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConfOut.SelectedIndexChanged
        If lstConfOut.SelectedIndex = -1 Then
            cmdAddCompLink.Enabled = False
        Else
            cmdAddCompLink.Enabled = True
        End If
    End Sub
	
	Private Sub lstExplIn_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExplIn.DoubleClick
        If lstExplIn.SelectedIndex <> -1 Then cmdDelExpLink.PerformClick()
    End Sub
	
	Private Sub lstExplIn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExplIn.SelectedIndexChanged
        If lstExplIn.SelectedIndex = -1 Then
            cmdDelExpLink.Enabled = False
        Else
            cmdDelExpLink.Enabled = True
        End If
    End Sub
	
	Private Sub lstExplOut_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExplOut.DoubleClick
        If lstExplOut.SelectedIndex <> -1 Then CmdAddExpLink.PerformClick()
	End Sub
	
	Private Sub lstExplOut_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExplOut.SelectedIndexChanged
        If lstExplOut.SelectedIndex = -1 Then
            CmdAddExpLink.Enabled = False
        Else
            CmdAddExpLink.Enabled = True
        End If
    End Sub
	
	''' <summary>
	''' One handler serves five combo boxes.
	''' </summary>
	Private Sub cmb_SelectedItemChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmbTermBook.SelectedItemChanged, cmbFreeBookSaleDiscount.SelectedItemChanged, cmbAddReport.SelectedItemChanged, cmbFreeBookInfo1.SelectedItemChanged, cmbFreeBookInfo2.SelectedItemChanged
		Modify = True
		Call UpdateContext()
    End Sub

    Private Sub cmbSecondCurrency_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSecondCurrency.SelectedItemChanged
        Modify = True
        Call UpdateContext()
    End Sub

	
	Private Sub _optAutomaticMoreInfoCancel_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optAutomaticMoreInfoCancel_0.CheckedChanged
		Modify = True
		Call UpdateContext()
	End Sub
	
	Private Sub _optAutomaticMoreInfoCancel_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optAutomaticMoreInfoCancel_1.CheckedChanged
		Modify = True
		Call UpdateContext()
	End Sub
	
	Private Sub cmbB2BOrderBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbB2BOrderBy.SelectedIndexChanged
		Modify = True
		Call UpdateContext()
	End Sub
	
	Private Sub mskCashDeskLimit_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles mskCashDeskLimit.Change
		Modify = True
		' Unlike the other field handlers, the cash desk limit also counts as a link change.
		CompLink = True
		Call UpdateContext()
	End Sub
	
	Private Sub MskCDK_WithOrder_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MskCDK_WithOrder.Change
		Modify = True
		Call UpdateContext()
	End Sub
	
	
	Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
		' Removing the logo only clears the picture box and marks the form as modified.
		picLogo.Image = Nothing
		Modify = True
	End Sub

	Private Sub txtLogin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogin.TextChanged
        Modify = True
        Call UpdateContext()
    End Sub
	
	Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        Modify = True
        Call UpdateContext()
    End Sub
	
	Private Sub txtServerName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServerName.TextChanged
        Modify = True
        Call UpdateContext()
    End Sub
	
	Private Sub txtServerPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServerPort.TextChanged
        Dim val As Integer
        ' Text that is not an integer is replaced by "0". That assignment raises TextChanged
        ' again, and since "0" parses, the second pass sets Modify. For example, "80a" becomes
        ' "0".
        If Not Integer.TryParse(txtServerPort.Text, val) Then
            txtServerPort.Text = 0
        Else
            Modify = True
            Call UpdateContext()
        End If
    End Sub
	
	Private Sub chkSSL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSSL.CheckedChanged
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub txtReceiptFooter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReceiptFooter.TextChanged
        ' The footer text marks the form as modified but does not call UpdateContext.
        Modify = True
    End Sub


    ''' <summary>
    ''' Font for the receipt footer, set by LoadInvoiceData.
    ''' </summary>
    Private FooterFont As System.Drawing.Font

    ''' <summary>
    ''' Reads the [Invoice] section of INI\GSeason.ini under GB.GPath. The section's e-mail body and
    ''' footer fill the text boxes, with each literal "\n" turned into a line break. The font reads
    ''' are chained on lSuccess, so each runs only if the previous step succeeded.
    ''' </summary>
    Private Sub LoadInvoiceData()
        Dim lConfig As GBasic.GConfig
        Dim lSuccess As Boolean
        Dim lFileName As String
        Dim lFontName As String
        Dim lFontStyle As String
        Dim lFontSize As Double
        Dim lValue As String
        Dim lValueOut As Integer
        Dim lSectionValues As System.Collections.Generic.Dictionary(Of String, String)

        lConfig = New GBasic.GConfig()

        lFileName = GBasicGBGlobal_definst.GB.GPath & "\INI\GSeason.ini"
        lConfig.Init(lFileName)

        lFontName = String.Empty
        lFontStyle = String.Empty
        lFontSize = 0
        lValue = String.Empty

        lSectionValues = lConfig.ReadSection(lFileName, "Invoice")
        lSuccess = (lSectionValues IsNot Nothing)
        If lSuccess Then
            If lSectionValues.TryGetValue("EMailBody", lValue) Then
                txtReceiptEmailBody.Text = lValue.Replace("\n", vbCrLf)
            End If
            If lSectionValues.TryGetValue("Footer", lValue) Then
                txtReceiptFooter.Text = lValue.Replace("\n", vbCrLf)
            End If
        End If

        If lSuccess Then
            lSuccess = lConfig.ReadString("Invoice", "FooterFontName", "", lFontName, False)
        End If
        If lSuccess Then
            lSuccess = lConfig.ReadDouble("Invoice", "FooterFontSize", 9, lFontSize)
        End If
        If lSuccess Then
            lSuccess = lConfig.ReadString("Invoice", "FooterFontStyle", "", lFontStyle, False)
        End If

        If lSuccess Then
            ' The style is stored as an integer and cast to FontStyle. For example, "1" gives Bold
            ' and "3" gives Bold and Italic. If any earlier step failed, the Arial 9.75 regular
            ' font is used instead.
            FooterFont = New System.Drawing.Font(lFontName, lFontSize, CType(CInt(lFontStyle), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point)
        Else
            FooterFont = New System.Drawing.Font("Arial", 9.75, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        End If

        If lSuccess Then
            ' Reads the multilingual flag straight into the check box; the property is passed by
            ' reference and written back after the call.
            lSuccess = lConfig.ReadBoolean("Invoice", "MultiLang", False, chkMultilingual.Checked)
        End If
        If lSuccess And chkMultilingual.Checked Then
            If lConfig.ReadString("Invoice", "SecondLang", "", lValue, False) Then
                lValueOut = -1
                ' SecondLang must parse as an integer. The loop does not stop at a match, so the
                ' last item with that Code is selected, and with no match the selection is left as
                ' it was.
                If Integer.TryParse(lValue, lValueOut) Then
                    For Each iLanguage As GBasic.GMessage In cmbLanguages.Items
                        If (iLanguage.Code = lValueOut) Then
                            cmbLanguages.SelectedItem = iLanguage
                        End If
                    Next iLanguage
                End If
            End If
        End If

    End Sub

End Class
