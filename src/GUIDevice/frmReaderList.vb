' Lists the readers that are not printers in a grid and lets the user open, create or delete one.
' On load, Load_Array fills the four-column GXArray from GReader.GetAllReaders and binds it to the
' grid. Each action reads the reader code from column 0 of the current row to look up the GReader
' or to find an mdiReader window already showing it. New, and Open when a window already exists,
' set GGlobal.FormToShow and ShowAction and then close this list. Delete reloads the grid and
' saves GDev.
Option Strict Off
Option Explicit On

Imports GUI


Friend Class frmReaderList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Message indexes passed with MyDomain to FindMessage for the form title and the grid column
	''' captions.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ETDBGNumber = 1
		ETDBGType = 2
		ETDBGLabel = 3
		ETDBGLocal = 4
		ETDBGUndefine = 5
	End Enum
	
	Private Const MyDomain As GDeclaration.EUIDeviceDomain = GDeclaration.EUIDeviceDomain.EUIDDReaderList
	
	''' <summary>
	''' Grid column positions used for captions; Load_Array writes the same positions as literals 0
	''' to 3.
	''' </summary>
	Private Const ColInt As Short = 0
	Private Const ColType As Short = 1
	Private Const ColLab As Short = 2
	Private Const ColLocal As Short = 3
	
	''' <summary>
	''' True only while Load_Array runs after a deletion, so the grid bookmark returns to the first
	''' row.
	''' </summary>
	Private Suppr As Boolean
	
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Private X As GXArray
	Private Title As String
	Private bComponentsLoaded As Boolean
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Delete is enabled only when rows exist and the current reader has no open mdiReader;
	''' read-only users keep the states set in Load.
	''' </summary>
	Private Sub UpdateContext()
		If GGlobal.ReadOnlyUser Then Exit Sub
		
		If Me.TDBGrid.VisibleRows > 0 Then
			cmdOpen.Enabled = True
			If IsOpen() Is Nothing Then
				Me.cmdDelete.Enabled = True
			Else
				Me.cmdDelete.Enabled = False
			End If
		Else
			Me.cmdDelete.Enabled = False
			cmdOpen.Enabled = False
		End If
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim B As GDevice.GReader
		Dim E As GUI.GDeclaration.ETypeMessageBox
		
		If GUI.GMessageBox.Display(E) = MsgBoxResult.Yes Then
			
			' If no reader matches the code, the method exits before UpdateContext runs.
			B = GDevice.GReader.GetReader(CShort(Me.TDBGrid.Columns(0).Text))
			If B Is Nothing Then Exit Sub
			
			B.Delete()
			
			' The deleted row is gone, so the reload resets the bookmark instead of keeping a
			' position that may no longer exist.
			Suppr = True
			Load_Array()
			Suppr = False
			
			' Saves only after the grid has been rebuilt from the remaining readers.
			UpgradeSupport.GDeviceGDevGlobal_definst.GDev.Save()
		End If
		UpdateContext()
	End Sub
	
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		GGlobal.FormToShow = New frmNewReader
		GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
		Me.Close()
	End Sub
	
	Private Sub frmReaderList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Errors from refresh or focus are ignored, so the cursor is still reset.
		On Error Resume Next
		
		Me.Cursor = Cursors.WaitCursor
		Me.TDBGrid.Refresh()
		UpdateContext()
		Me.cmdOpen.Focus()
		Me.Cursor = Cursors.Default
	End Sub
	
	Private Sub frmReaderList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		bComponentsLoaded = True
		
		Suppr = False
		Me.Cursor = Cursors.WaitCursor
		LoadMessage()
		X = New GXArray
		X.AddColumn(GetType(Object), 4)
		Load_Array()
		
		If GGlobal.ReadOnlyUser = True Then
			Me.cmdDelete.Enabled = False
			Me.cmdNew.Enabled = False
			' UpdateContext exits early for read-only users, so Open is set from the row count
			' here instead.
			Me.cmdOpen.Enabled = (Me.TDBGrid.VisibleRows > 0)
		End If
		Me.Cursor = Cursors.Default
	End Sub
	
	Private Sub LoadMessage()
		Me.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETitle)
		Me.cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		Me.cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		Me.cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		Me.cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		Me.cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
		Me.TDBGrid.Columns(ColInt).Caption = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETDBGNumber)
		Me.TDBGrid.Columns(ColType).Caption = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETDBGType)
		Me.TDBGrid.Columns(ColLab).Caption = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETDBGLabel)
		Me.TDBGrid.Columns(ColLocal).Caption = GGlobal.MMessage.FindMessage(MyDomain, ELabel.ETDBGLocal)
	End Sub
	
	Private Sub TDBGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid.DoubleClick
		cmdOpen.PerformClick()
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		
		Dim I As String
		Dim R As GDevice.GReader
		Dim SM As mdiReader
		
		I = Me.TDBGrid.Columns(0).Text
		R = GDevice.GReader.GetReader(CShort(I))
		If R Is Nothing Then Exit Sub
		
		Me.Cursor = Cursors.WaitCursor
		
		' An already open window is focused through EFocusMdi instead of opening a second one.
		SM = IsOpen()
		If Not (SM Is Nothing) Then
			GGlobal.FormToShow = SM
			GGlobal.ShowAction = GGlobal.EShowAction.EFocusMdi
		Else
			mdiReader.ShowOpen(R)
		End If
		Me.Close()
	End Sub
	
	''' <summary>
	''' Compares the code text in column 0 with each mdiReader's Code, returns the first match, and
	''' returns Nothing when there is none.
	''' </summary>
	Private Function IsOpen() As mdiReader
		Dim I As String
		Dim F As Object
		Dim SM As mdiReader

		I = Me.TDBGrid.Columns(0).Text

		For Each F In GGlobal.MDIMainWindow.MDIs
			If F.GetType Is GetType(mdiReader) Then
				If I = CType(F, mdiReader).Code Then
					SM = CType(F, mdiReader)
					IsOpen = SM
					Exit Function
				End If
			End If
		Next F
		IsOpen = Nothing
	End Function
	
	''' <summary>
	''' Rebuilds from zero rows, appending one row per reader that is not a printer. For example,
	''' three readers with one printer give rows 0 and 1. Column 3 holds ParamTC42 for TC42 readers
	''' and is empty otherwise.
	''' </summary>
	Private Sub Load_Array()
		Dim R As GDevice.GReader
		Dim I As Integer
		Dim S As String
		
		X.NumberOfRows = 0
		
		For Each R In GDevice.GReader.GetAllReaders
			If R.ReaderType.Code <> GDevice.GDeclaration.EReaderType.ERDPrinter Then
				I = X.NumberOfRows
				X.NumberOfRows = X.NumberOfRows + 1
				
				X.Value(I, 0) = R.ReaderCode
				X.Value(I, 1) = R.ReaderType.Label
				X.Value(I, 2) = R.ReaderName
				
				S = ""
				Select Case R.ReaderType.Code
					Case GDevice.GDeclaration.EReaderType.ERDPrinter
						S = R.Printer.PrinterName
					Case GDevice.GDeclaration.EReaderType.ERDTC42
						S = R.ParamTC42
					Case Else
						S = ""
				End Select
				X.Value(I, 3) = S
			End If
		Next 
		
		' The grid is rebound after every rebuild so it shows the current row count.
		X.BindToGrid((TDBGrid))
		If Suppr Then TDBGrid.Bookmark = 0
		Me.TDBGrid.Refresh()
	End Sub
End Class
