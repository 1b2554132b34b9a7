' Edits one security profile: its label and the services it authorises. The services are shown as
' a tree of departments, services and mnemos, and each node carries an "ON" or "OFF" image. On
' load the profile is fetched by ProfileCode, and the tree is built from the Service table
' filtered by the company's rights. The profile's existing links then switch their nodes ON.
' Clicking a node toggles it, spreads ON up to its ancestors and ON or OFF down to its
' descendants, and sets Modify. OK saves the label and replaces all links with the ON nodes in one
' transaction, while closing with unsaved changes asks for confirmation and removes the form from
' the main window's MDIs collection.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class mdiProfile
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Must be set by the caller before the form loads, because Load looks the profile up with it
	''' under the current company's code.
	''' </summary>
	Public ProfileCode As GBasic.GBString
	Private Profile As GSafe.GProfile
	Private MDIKey As String 'Used for the global management of sub forms
	''' <summary>
	''' Set by label edits and toggling clicks, and cleared after load and after a successful save;
	''' OK writes to the store only while it is True, and closing asks for confirmation only while
	''' it is True.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Services the company may use, keyed by service code; every tree node key is one of these
	''' codes, so a node's service can be read back by its key.
	''' </summary>
	Private CServices As Collection
	''' <summary>
	''' Left by LoadTree as the number of kept services, not the number of rows read.
	''' </summary>
	Private NbrService As Integer
	''' <summary>
	''' False after load and after each expand or collapse, so the next click only sets it back to
	''' True instead of toggling a node.
	''' </summary>
	Private ClickOK As Boolean
	''' <summary>
	''' Read once at load from the cashier's "SGDProfileUpd" right; without it OK stays disabled and
	''' the title gets the read-only marker.
	''' </summary>
	Private AllowUpd As Boolean
	
	Public Sub New()
		MyBase.New()
		ProfileCode = New GBasic.GBString
		Profile = New GSafe.GProfile
		CServices = New Collection
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		MdiParent = mdiMainForm
        mdiMainForm.Show()
		
		Form_Initialize_Renamed()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click

	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim Success As Boolean
		Dim ErrorDefault As GUI.GErrorMessage
		Dim i As Short
		Dim Serv As GSafe.GService
		Dim CodeServ As GBasic.GBString
		
		Success = True
		ErrorDefault = New GUI.GErrorMessage
		Serv = New GSafe.GService
		CodeServ = New GBasic.GBString
		
		' With no change, Success stays True and the form just closes without touching the store.
		If Modify Then
            mdiMainForm.Cursor = Cursors.WaitCursor
			
			' The profile update, the removal of its old links and the relinking of every ON node
			' all happen before EndTransaction, which receives the final Success value.
			GSafeGSGlobal_definst.GSA.BeginTransaction()
			
			Profile.CompanyCode.Value = GGlobal.UI.Company.Code.Value
			Profile.Code.Value = lblCodeValue.Text
			Profile.Label.Value = mskLabel.Text
			Success = Profile.Update
			
			If Success Then
				' Links are rebuilt from scratch: all are dropped, then one is added for each node
				' whose image is "ON", so unchecked nodes end up unlinked without tracking what
				' changed.
				Success = Profile.DeleteAllAutorisations
				If Success Then
					' Nodes are one-based; the first failing lookup or link leaves the loop with
					' Success False.
					For i = 1 To TreeView.Nodes.Count
						If TreeView.Nodes(i).Image = "ON" Then
							CodeServ.Value = TreeView.Nodes(i).Key
							Success = GDataGDGlobal_definst.GD.FindService(CodeServ, Serv)
							If Success Then
								Success = Profile.LinkAutorisation(Serv)
							End If
						End If
						If Not Success Then
							Exit For
						End If
					Next 
				End If
			End If
			
			GSafeGSGlobal_definst.GSA.EndTransaction(Success)
			mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		End If
		
		If Success Then
			Modify = False
			' When the edited profile is the one assigned to the current cashier, the cashier
			' object is read again through FindCashier; that result overwrites Success, but the
			' form closes either way.
			If Profile.Code.Value = GGlobal.UI.Cashier.Profile_Code.Value And Profile.CompanyCode.Value = GGlobal.UI.Cashier.Profile_CompanyCode.Value Then
				Success = GDataGDGlobal_definst.GD.FindCashier(GGlobal.UI.Cashier.CompanyCode, GGlobal.UI.Cashier.Code, GGlobal.UI.Cashier)
			End If
			Me.Close()
		Else
			Call GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
		End If
	End Sub
	
	Private Sub mdiProfile_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Errors from setting focus are ignored, so activation itself never fails.
		On Error Resume Next
		
		mskLabel.Focus()
	End Sub
	Private Sub Form_Initialize_Renamed()
		'Manage the global allocation of Mdi Index
		MDIKey = VB.Trim(Str(mdiMainForm.MDIKey))
		mdiMainForm.MDIs.Add(Me,MDIKey,Nothing)
		mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1
	End Sub
	
	Private Sub mdiProfile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Taken before maximizing, so a restored window cannot be shrunk below its designed size.
		Me.MinimumSize = Me.Size
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDProfileUpd")
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		Call mdiMainForm.CenterMDI(Me)
		
		' If no profile is found, the code and label controls keep their designer text.
		If GSafeGSGlobal_definst.GSA.FindProfile(GGlobal.UI.Company.Code,ProfileCode,Profile) Then
			lblCodeValue.Text = Profile.Code.Value
			mskLabel.Text = Profile.Label.Value
		End If
		
		
		' The order matters: LoadService marks nodes that LoadTree created, LoadMessage puts the
		' profile code into the title, and UpdateContext reads the label just filled.
		LoadTree()
		
		LoadService()
		
		LoadMessage()
		UpdateContext()
		
		picProfile.BackColor = System.Drawing.SystemColors.Control
		
		' Filling mskLabel above can raise its Change event, which sets Modify; clearing it here
		' keeps a freshly loaded form from counting as changed.
		Modify = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub mdiProfile_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' Only users allowed to update are asked; answering No cancels the close and leaves the
		' form registered.
		If Modify And AllowUpd Then
			If (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No) Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		
		If mdiMainForm.MDIs.Contains(MDIKey) Then
			mdiMainForm.MDIs.Remove(MDIKey)
		End If
		
		' With ReturnList set, the profile list is shown again when IsOpen reports no open form of
		' this type.
		If GGlobal.UI.ReturnList Then
            If Not mdiMainForm.IsOpen(Me.GetType()) Then
                Me.Hide()
                GGlobal.ShowFormList(GetType(frmProfileList))
            End If
		End If
	End Sub
	
	Private Sub LoadMessage()
		' The title is message 242 followed by the profile code, plus the translated read-only
		' marker when AllowUpd is False.
		Me.Text = GGlobal.MMessage.FindMessage(242) & " " & Profile.Code.Value
		
		If Not AllowUpd Then
			Me.Text = Me.Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
		End If
		
        lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lbllabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        fraId.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIdentification)
        
		cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
	End Sub
	
	Private Sub UpdateContext()
		Dim Success As Boolean
		
		Success = AllowUpd
		
		' VB's And does not short-circuit, so IsFieldValid is called with lbllabel even when
		' AllowUpd is False; OK is enabled only when updates are allowed and the trimmed label is
		' not blank.
		Success = Success And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lbllabel)
		
		cmdOk.Enabled = Success
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub LoadService()
		Dim SQLQuery As String
		Dim rs As GBasic.GMDBResultSet
		Dim i As Short
		Dim CodeSer As String
		Dim OneNode As MSComctlLib.Node
		' This local count hides the NbrService field, so the number of links read here leaves
		' LoadTree's count untouched.
		Dim NbrService As Integer

		rs = Nothing
		SQLQuery = "SELECT Profile_CompanyCode, Profile_Code,Service_Code "
		SQLQuery = SQLQuery & " FROM ProfileService "
		SQLQuery = SQLQuery & " WHERE Profile_CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal
		SQLQuery = SQLQuery & " AND Profile_Code " & Profile.Code.VBtoSQLEgal
		GSafeGSGlobal_definst.GSA.ExecuteQueryWithResult(SQLQuery, rs, NbrService)
		For i = 0 To NbrService - 1
			CodeSer = VB.Trim(rs.rdoColumns("Service_Code").Value)
			' Links to services that have no node, because the company filtered them out or no
			' parent matched, are skipped.
			OneNode = FindService(CodeSer)
			If OneNode IsNot Nothing Then
				OneNode.Image = "ON"
			End If
			rs.MoveNext()
		Next i
		rs.Close()
	End Sub
	
	''' <summary>
	''' Nodes.Item raises an error for an unknown key; the handler turns that into Nothing so
	''' callers can test for it.
	''' </summary>
	Private Function FindService(ByRef k As String) As MSComctlLib.Node
		'UPGRADE_WARNING: Impossible de déterminer un type approprié pour l'objet TreeView.Nodes. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
		On Error GoTo NodeNotFound
		
		FindService = TreeView.Nodes.Item(k)
		Exit Function
		
		NodeNotFound: 
		FindService = Nothing
	End Function
	
	''' <summary>
	''' Same pattern for CServices: an unknown code yields Nothing instead of an error.
	''' </summary>
	Private Function FindServiceCollection(ByRef k As String) As GSafe.GService
		'UPGRADE_WARNING: Impossible de déterminer un type approprié pour l'objet CServices().  Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
		On Error GoTo ServiceNotFound
		
		FindServiceCollection = CServices.Item(k)
		Exit Function
		
		ServiceNotFound: 
		FindServiceCollection = Nothing
	End Function
	
	Private Sub LoadTree()
		Dim rs As GBasic.GMDBResultSet
		Dim level As Short
		Dim ExistServ As Short
		Dim i As Short
		Dim Serv As GSafe.GService
		Dim Ser As New GSafe.GService
		Dim OneNode As MSComctlLib.Node
		Dim SQLQuery As String
		
		rs = Nothing
		SQLQuery = "SELECT Code, Flag, Label "
		SQLQuery = SQLQuery & " FROM Service "
		' Rows arrive in label order, and each pass below adds nodes in CServices order, so
		' siblings appear sorted by label.
		SQLQuery = SQLQuery & " ORDER BY Label "
		
        GSafeGSGlobal_definst.GSA.ExecuteQueryWithResult(SQLQuery, rs, NbrService)
        For i = 0 To NbrService - 1
            Serv = New GSafe.GService
            Serv.Code.SQLToVB(rs.rdoColumns("Code").Value)
            Serv.Flag.SQLToVB(rs.rdoColumns("Flag").Value)
            Serv.Label.SQLToVB(rs.rdoColumns("Label").Value)
            
            ' Services the company is not allowed are dropped here and never reach the tree.
            If GGlobal.UI.Company.Allow(Serv.Code.Value) Then
                CServices.Add(Serv, Serv.Code.Value)
            End If
            rs.MoveNext()
        Next i
        
        
        NbrService = CServices.Count 'not all services are considered because of a condition.
        
        ' The three passes make sure every parent node exists before its children are added: pass
        ' 0 adds departments as roots, pass 1 adds services and pass 2 adds mnemos.
        For ExistServ = 0 To 2
            For i = 1 To NbrService
                Serv = CServices.Item(i)
                
                'UPGRADE_WARNING: Enumérateur pouvant ne pas être initialisé. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="97BB8E5C-572A-449C-B436-CAC1A0295A83"'
                Select Case Serv.Level
                    Case GSafe.GDeclaration.EGSServiceLevel.EGSService_Department
                        
                        If ExistServ = 0 Then
                            'Level 0
                            OneNode = TreeView.Nodes.Add(,, Serv.Code.Value, Serv.Label.Value, "OFF")
                        End If
                        
                    Case GSafe.GDeclaration.EGSServiceLevel.EGSService_Service
                        
                        If ExistServ = 1 Then
                            'Level 1
                            For level = 1 To TreeView.Nodes.Count
                                OneNode = TreeView.Nodes.Item(level)
                                ' Every node key is a code in CServices, so this gives the service
                                ' behind the candidate parent node.
                                Ser = CServices.Item(OneNode.Key)
                                
                                If Ser.Level = GSafe.GDeclaration.EGSServiceLevel.EGSService_Department Then
                                    ' A child attaches to the first candidate parent, in node
                                    ' order, whose flag equals LogicAnd of the child's flag with
                                    ' that parent's flag; a service that matches no department, or
                                    ' a mnemo that matches no service, is never added.
                                    If Serv.Flag.LogicAnd(Ser.Flag.Value) = Ser.Flag.Value Then
                                        TreeView.Nodes.Add(OneNode.Key, MSComctlLib.TreeRelationshipConstants.tvwChild, Serv.Code.Value, Serv.Label.Value, "OFF")
                                        Exit For
                                    End If
                                End If
                            Next level
                        End If
                        
                    Case GSafe.GDeclaration.EGSServiceLevel.EGSService_Mnemo
                        
                        If ExistServ = 2 Then
                            'Level 2
                            For level = 1 To TreeView.Nodes.Count
                                OneNode = TreeView.Nodes.Item(level)
                                Ser = CServices.Item(OneNode.Key)
                                
                                If Ser.Level = GSafe.GDeclaration.EGSServiceLevel.EGSService_Service Then
                                    If Serv.Flag.LogicAnd(Ser.Flag.Value) = Ser.Flag.Value Then
                                        TreeView.Nodes.Add(OneNode.Key, MSComctlLib.TreeRelationshipConstants.tvwChild, Serv.Code.Value, Serv.Label.Value, "OFF")
                                        
                                        Exit For
                                    End If
                                End If
                            Next level
                        End If
                End Select
            Next i
        Next ExistServ
        rs.Close()
    End Sub

    Private Sub TV1_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TreeView.ClickEvent
        Dim Node As MSComctlLib.Node, Top_Renamed As MSComctlLib.Node, Bottom As MSComctlLib.Node
        Dim Copy As MSComctlLib.Node

        ' On an empty tree nothing happens and ClickOK stays as it was.
        If TreeView.Nodes.Count > 0 Then
            If ClickOK Then
                Modify = True
                'UPGRADE_WARNING: Impossible de déterminer un type approprié pour l'objet TreeView.SelectedItem.Index. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
                Node = TreeView.Nodes.Item(TreeView.SelectedItem.Index)
                ' Unchecking turns the node and everything below it OFF, and checking turns it ON
                ' along with every ancestor and everything below it, so a click never leaves an ON
                ' node under an OFF parent.
                If Node.Image = "ON" Then
                    Node.Image = "OFF"
                    Node = Node.Child
                    ' The inner loop descends through first children and, at a node without
                    ' children, steps to that node's next sibling; for a service with mnemos m1
                    ' and m2 it visits the service, m1 and m2, then the outer loop moves on to the
                    ' service's next sibling.
                    While Not Node Is Nothing
                        Copy = Node
                        While Not Node Is Nothing
                            Node.Image = "OFF"
                            Bottom = Node
                            Node = Node.Child
                            If Node Is Nothing Then
                                Node = Bottom.Next
                            End If
                        End While
                        If Not Copy Is Nothing Then
                            Node = Copy.Next
                        End If
                    End While
                Else
                    ' Top_Renamed keeps the clicked node so its descendants can still be walked
                    ' after the climb through Parent has used up Node.
                    Top_Renamed = Node
                    Node.Image = "ON"
                    Node = Node.Parent
                    While Not Node Is Nothing
                        Node.Image = "ON"
                        Node = Node.Parent
                    End While
                    Top_Renamed = Top_Renamed.Child
                    While Not Top_Renamed Is Nothing
                        Copy = Top_Renamed
                        While Not Top_Renamed Is Nothing
                            Top_Renamed.Image = "ON"
                            Bottom = Top_Renamed
                            Top_Renamed = Top_Renamed.Child
                            If Top_Renamed Is Nothing Then
                                Top_Renamed = Bottom.Next
                            End If
                        End While
                        If Not Copy Is Nothing Then
                            Top_Renamed = Copy.Next
                        End If
                    End While
                End If
            End If
            ' Set after any click on a non-empty tree, whether or not it toggled, so only the one
            ' click after an expand or collapse is skipped.
            ClickOK = True
        End If
    End Sub

    Private Sub TV1_Collapse(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_CollapseEvent) Handles TreeView.Collapse
        ClickOK = False
    End Sub

    Private Sub TV1_Expand(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_ExpandEvent) Handles TreeView.Expand
        ClickOK = False
    End Sub
    Private Enum ELabel
        ETitle
    End Enum
End Class
