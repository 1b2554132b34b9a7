''' <summary>
''' Lists the companies from the Company table in a grid and lets the user open, create or delete
''' one. Load binds the grid wrapper to the query from MakeReq and sets the captions. Only the first
''' activation refreshes the list and restores the saved row. Deactivate and Closing save that row
''' position through GGlobal. UpdateContext recomputes the button states after load, refresh, delete
''' and each row change, and does nothing until formLoaded is set. Opening or creating a company
''' hands control to another window and closes this one.
''' </summary>
Friend Class frmCompanyList
	Inherits System.Windows.Forms.Form
	Dim MyForm As New GUI.GForm
	Private MyList As New GUI.GTDBGrid
	Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Private formLoaded As Boolean = False
	Private StatusMessage As String
	
	'ICOL
	Private Enum ELabel
		EColCode = 0
		EColLabel = 1
		ETitle = 2
		EStatus = 3
	End Enum
	
	Private Const CCODE As Short = 0
	Private Const CLABEL As Short = 1
	Private Const CTYPE_Renamed As Short = 2
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' With no visible rows, every row action is disabled. Delete stays disabled while the selected
	''' company already has a window, as found by IsOpen. The formLoaded guard matters because TL is
	''' only assigned in Load.
	''' </summary>
	Private Sub UpdateContext()
		If formLoaded = True Then
			If TL.VisibleRows > 0 Then
				cmdOpen.Enabled = True
                cmdPrint.Enabled = True
				If IsOpen Is Nothing Then
					cmdDelete.Enabled = True
				Else
					cmdDelete.Enabled = False
				End If
			Else
				cmdDelete.Enabled = False
				cmdOpen.Enabled = False
				cmdPrint.Enabled = False
			End If
		End If
		
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub

	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyMsgBox As New GUI.GMessageBox
        Dim Err As New GUI.GErrorMessage
		Dim MyCompany As New GData.GCompany
		Dim Code As New GBasic.GBString
		Dim ErrorCode As Boolean = True
		
		' ErrorCode carries success through the steps, and each step runs only if the previous one
		' returned True. Both stores open a transaction, and each is ended with the final
		' ErrorCode, GSA before GD.
		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Code.Value = TL.Columns(ELabel.EColCode).Text
			
			
            ErrorCode = GDataGDGlobal_definst.GD.FindCompany(Code, MyCompany)

            If ErrorCode Then
                ErrorCode = GDataGDGlobal_definst.GD.BeginTransaction()
                If ErrorCode Then
                    ErrorCode = GSafeGSGlobal_definst.GSA.BeginTransaction()
                    If ErrorCode Then
                        ErrorCode = MyCompany.DeleteAll(MyCompany.Code, False)

                        If ErrorCode Then
                            ErrorCode = GSafeGSGlobal_definst.GSA.DeleteAll(MyCompany.Code, False)
                        End If

                        If ErrorCode Then
                            ' Deleting the last company resets the counter to 0 and also removes
                            ' the shared common data in both stores. Otherwise the counter only
                            ' drops by one.
                            If GDataGDGlobal_definst.GD.NumberOfCompany = 1 Then
                                GDataGDGlobal_definst.GD.NumberOfCompany = 0
                                ErrorCode = MyCompany.DeleteAllCommon(False)

                                If ErrorCode Then
                                    ErrorCode = GSafeGSGlobal_definst.GSA.DeleteAllCommon(False)
                                End If
                            Else
                                GDataGDGlobal_definst.GD.NumberOfCompany = GDataGDGlobal_definst.GD.NumberOfCompany - 1
                            End If

                        End If

                    End If
                    GSafeGSGlobal_definst.GSA.EndTransaction(ErrorCode)
                End If
                GDataGDGlobal_definst.GD.EndTransaction(ErrorCode)
            End If


            If ErrorCode = False Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If
            ' Saves the current bookmark so that RefreshList reselects near the deleted row.
            GGlobal.ChangeCurRows(GGlobal.EChangeIn.EComp, CStr(TL.Bookmark))
			RefreshList()
			UpdateContext()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim MyNewCompany As New frmNewCompany
		
		' With no companies yet, a language must be picked first. If frmLanguage.Display returns
		' False, nothing is queued, but this form still closes.
		If GDataGDGlobal_definst.GD.NumberOfCompany = 0 Then
			Dim MyChoice As New frmLanguage
			If MyChoice.Display Then
				GGlobal.FormToShow = MyNewCompany
				GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
			End If
		Else
			GGlobal.FormToShow = MyNewCompany
			GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
		End If
		Me.Close()
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim Fmc As System.Windows.Forms.Form
		Dim NewMyMDIChild As mdiCompany
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' An existing window for the selected code is restored and focused instead of opening a
		' second one.
		Fmc = IsOpen
		If Fmc Is Nothing Then
			NewMyMDIChild = New mdiCompany
			NewMyMDIChild.CompanyCode.Value = TL.Columns(ELabel.EColCode).Text
			Me.Cursor = System.Windows.Forms.Cursors.Default
			NewMyMDIChild.Show()
			Me.Close()
		Else
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Fmc.WindowState = System.Windows.Forms.FormWindowState.Normal
			Fmc.Focus()
			Me.Close()
		End If
	End Sub
	
	Private Sub frmCompanyList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Static keeps the flag between calls, so the refresh runs only on the first activation;
		' later activations return at once.
		Static Reentrant As Boolean = True
		If Reentrant = False Then Exit Sub

		
		Reentrant = False
		
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		RefreshList()
		            UpdateContext()

        cmdOpen.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub RefreshList()
		
		MyList.Refresh()
		
		' When the wrapper reports -1 rows, the count shown in the status bar comes from CountReq
		' instead.
		If MyList.RowCount = -1 Then MyList.RowCount = CountReq
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, CStr(MyList.RowCount) & " " & StatusMessage)
		
		If MyList.RowCount > 0 Then
			If GGlobal.GetCurRows(GGlobal.EChangeIn.EComp) = "" Then
				TL.MoveFirst()
			Else
				' The saved value from GetCurRows is used as a relative move. If the move raises
				' an error, as when that row no longer exists, control jumps to Error0 and steps
				' back one row instead.
				On Error GoTo Error0
				TL.MoveRelative(0, CInt(GGlobal.GetCurRows(GGlobal.EChangeIn.EComp)))
				Exit Sub
Error0: 
				TL.MovePrevious()
			End If
		End If
	End Sub
	
	Private Sub frmCompanyList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		' Stores the row count and bookmark so the selection can be restored later, then clears
		' the row count shown in the status bar.
		GGlobal.SaveCurRows(GGlobal.EChangeIn.EComp, MyList.RowCount, TL.Bookmark)
		
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, "")
		
		
	End Sub
	
	Private Sub frmCompanyList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		
		MyForm.CenterScreen()
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		MyList.List = TDBGrid1
		TL = MyList.List
		
		MyList.MultipleSelect = False
		' MakeReq runs here, and its SQL string is what the wrapper loads.
		MyList.Req = MakeReq
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 2, CDbl(0.3))
		
		
		' These field names must match the columns selected by MakeReq.
		TL.Columns(ELabel.EColCode).DataField = "Code"
		TL.Columns(ELabel.EColLabel).DataField = "Name"
		
		LoadMessage()
		
		formLoaded = True
		
		UpdateContext()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub LoadMessage()
		
		
		' The enum value doubles as the message id, so captions follow the column order.
		TL.Columns(ELabel.EColCode).Caption = GGlobal.MMessage.FindMessage(EModelCode.EMCompany, CShort(ELabel.EColCode))
		TL.Columns(ELabel.EColLabel).Caption = GGlobal.MMessage.FindMessage(EModelCode.EMCompany, CShort(ELabel.EColLabel))
		Me.Text = GGlobal.MMessage.FindMessage(EModelCode.EMCompany, CShort(ELabel.ETitle))
		StatusMessage = GGlobal.MMessage.FindMessage(EModelCode.EMCompany, CShort(ELabel.EStatus))
		
		'CmdOpen
		cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		'cmdNew
		cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		'CmdDelete
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		'CmdPrint
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		'cmdClose
		cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)


		
	End Sub
	
	Private Function MakeReq() As String
		Dim cmdReq As String
		
		cmdReq = "SELECT Code, Name FROM Company ORDER BY Code,Name "
		
		
		MakeReq = cmdReq
		
	End Function
	
	Private Function CountReq() As Integer
		Dim rdoResult As GBasic.GMDBResultSet = Nothing
		Dim req As String

        req = "SELECT count(*) as Nbr FROM Company "
        ' If the query fails, the count falls back to 0.
        If (GDataGDGlobal_definst.GD.ExecuteQueryWithResult(req, rdoResult, 0)) Then
            CountReq = CInt(rdoResult.rdoColumns("Nbr").Value)
        Else
            CountReq = 0
        End If
	End Function

	Private Sub frmCompanyList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    ' Cancel is read and written back unchanged, so saving the row position never stops the close.
    Dim Cancel As Short = CShort(eventArgs.Cancel)
	
		GGlobal.SaveCurRows(GGlobal.EChangeIn.EComp, MyList.RowCount, TL.Bookmark)
	
	
        eventArgs.Cancel = CShort(Cancel)
		
	End Sub
	
	''' <summary>
	''' Clears the row count from the status bar once the form is gone.
	''' </summary>
	Private Sub frmCompanyList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, "")
	End Sub
	
	Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
		' A double-click behaves exactly like the Open button, including its closing of this form.
		cmdOpen.PerformClick()
	End Sub
	
	Private Function IsOpen() As Object
        Dim MyMDI As Object
        Dim CompanyCode As String = TL.Columns(ELabel.EColCode).Text

        ' Windows are matched by type name and by trimmed company code, so padding does not
        ' prevent a match. The first match is returned, or Nothing if none matches.
        For Each MyMDI In GGlobal.mdiMainForm.MDIs
            If TypeName(MyMDI) = "mdiCompany" Then
                If Trim(DirectCast(MyMDI, mdiCompany).CompanyCode.Value) = Trim(CompanyCode) Then
                    IsOpen = MyMDI
                    Exit Function
                End If
            End If
        Next

        IsOpen = Nothing
    End Function

    ''' <summary>
    ''' Button states depend on the selected row, so they are recomputed on every row change.
    ''' </summary>
    Private Sub TDBGrid1_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        UpdateContext()
    End Sub
End Class
