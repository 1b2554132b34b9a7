' Shows the current company's NumCounter rows (Code and Label) in a TrueDBGrid driven through a
' GTDBGrid wrapper, and lets the user open, create or delete them, or pick one in selection mode.
' On load, the form reads the update right, binds the grid to the SQL built by MakeReq, sets the
' captions, refreshes the list and then sets the buttons through UpdateContext. A header click
' rebuilds the SQL with a new sort and refreshes the list. CurRow holds the current row's bookmark
' so that RefreshList can return to it. GSelect turns Open into Select: the chosen code goes into
' CodeSelected and the form closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports UpgradeSupport
Friend Class frmNumCounterList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Must be set before Load, because LoadMessage picks the Open or Select caption from it and
	''' UpdateContext disables Delete while it is True.
	''' </summary>
	Public GSelect As Boolean
	''' <summary>
	''' Supplied by the caller; cmdOpen_Click writes the chosen code into its Value, so it must not
	''' be Nothing when GSelect is True.
	''' </summary>
	Public CodeSelected As GBasic.GBString
	
	Private MyList As New GUI.GTDBGrid
	
	''' <summary>
	''' The same grid as TDBGrid1, taken back from MyList.List in InitGrid; the code uses both names
	''' for it.
	''' </summary>
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	
    ''' <summary>
    ''' Message indexes within this form's domain, passed to FindMessage in LoadMessage.
    ''' </summary>
    Private Enum EfrmNumCounterList
        ETitle = 0
        EcmdOpen = 1
        EcmdNew = 2
        EcmdDelete = 3
        EcmdClose = 4
        ECCode = 5
        ECLabel = 6
        EcmdSelect = 7
    End Enum

	'Nb Colonne
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    Private Const NBCOL As Short = 2
	
	'Ordre de tri
    Private ColOrder As Short
	''' <summary>
	''' Starts False with ColOrder 0, so the first query sorts by Code ascending.
	''' </summary>
	Private DescOrder As Boolean
	'Position courrante
	Private CurRow As String
	
	'Variables locales
	Private AllowUpd As Boolean

    ''' <summary>
    ''' In selection mode this copies column 0 of the current row into CodeSelected and closes.
    ''' Otherwise it looks up the record by company code and key, calls its Show, then refreshes the
    ''' list and the buttons. Ok stays True in selection mode, so no error is shown there.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim NumCounter As New GNumCounter
        Dim Key As New GBasic.GBString
        Dim Ok As Boolean = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If GSelect Then
            If TL.VisibleRows > 0 Then
                CodeSelected.Value = TL.Columns.Item(0).Text
                Me.Close()
            End If
        Else
            Key.Value = TL.Columns.Item(0).Text
            Ok = NumCounter.Find(GGlobal.GGEXPI.Company.Code, Key)

            If Ok Then
                With NumCounter
                    Dim SavTop As Integer = Me.Top
                    ' Moves this form far off screen while the record's Show runs, then restores
                    ' its Top.
                    Me.Top = -500000

                    .Show(False)

                    Me.Top = SavTop
                    RefreshList()
                    UpdateContext()
                End With
            End If
        End If

        If Not Ok Then
            'Affichage du message d'erreur
            GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub frmNumCounterList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")

        'Inits
        InitGrid()

        'Libellés
        LoadMessage()

        ' Empty until a row change or a new record stores a bookmark for RefreshList to return to.
        CurRow = ""

        'Rafraîchit la liste
        RefreshList()

        ' The form can grow but cannot shrink below its design size.
        Me.MinimumSize = Me.Size

        UpdateContext()
    End Sub

    Private Sub frmNumCounterList_Closed(ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Clears selection mode so a later use of this instance starts in normal mode.
        Me.GSelect = False
    End Sub

    Private Sub LoadMessage()
        Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmNumCounterList, EfrmNumCounterList.ETitle)
        ' CInt is needed because IIf returns Object; the index is EcmdSelect in selection mode and
        ' EcmdOpen otherwise.
        cmdOpen.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmNumCounterList, CInt(IIf(Me.GSelect, EfrmNumCounterList.EcmdSelect, EfrmNumCounterList.EcmdOpen)))
        cmdNew.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmNumCounterList, EfrmNumCounterList.EcmdNew)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmNumCounterList, EfrmNumCounterList.EcmdDelete)
        cmdClose.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmNumCounterList, EfrmNumCounterList.EcmdClose)
        'Grille
        TDBGrid1.Columns.Item(0).Caption = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmNumCounterList, EfrmNumCounterList.ECCode)
        TDBGrid1.Columns.Item(1).Caption = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmNumCounterList, EfrmNumCounterList.ECLabel)
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim Obj As New GNumCounter

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        With Obj
            .Show(False)

            ' An empty Code after Show means no record was created, so the list is left as it is.
            If Obj.Code.Value <> "" Then
                'positionne le curseur sur le element cree
                MyList.Refresh()

                ' Walks the rows from the first, comparing the trimmed column 0 text with the new
                ' code. It stops at a match or once Row passes VisibleRows. The matching bookmark
                ' goes into CurRow so that RefreshList lands on the new record.
                TL.MoveFirst()
                Do While TL.Row <= TL.VisibleRows
                    If Trim(TL.Columns.Item(0).CellText(TL.Bookmark)) = Obj.Code.Value Then
                        CurRow = TL.Bookmark
                        Exit Do
                    End If
                    TL.MoveNext()
                Loop

                RefreshList()

                UpdateContext()
            End If
        End With
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub UpdateContext()
        ' Delete needs a row, the update right and normal mode. Open needs a row and fewer than
        ' two selected bookmarks; with two rows selected, Open is disabled.
        cmdDelete.Enabled = (TL.VisibleRows > 0) And Me.AllowUpd And Not Me.GSelect
        cmdNew.Enabled = Me.AllowUpd
        cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2)
    End Sub

    Private Sub RefreshList()
        On Error Resume Next

        MyList.Refresh()

        ' With one row the grid simply goes to it; otherwise it returns to the saved bookmark. On
        ' Error Resume Next lets a failed move, such as one to a deleted row, pass silently.
        If TL.VisibleRows = 1 Then
            TDBGrid1.MoveFirst()
        Else
            TDBGrid1.MoveRelative(0, CurRow)
        End If
    End Sub


    Private Sub InitGrid()
        MyList.List = TDBGrid1
        TL = MyList.List

        'Get requette initial
        MyList.Req = MakeReq()

        MyList.Init(GGlobal.GGEXPI.DSN, 2, 0.3)

        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        TL.Splits(0).DisplayColumns(1).AllowSizing = False

        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"

        TDBGrid1.Splits(0).DisplayColumns(0).Width = 53
        TDBGrid1.Splits(0).DisplayColumns(1).Width = 267
    End Sub

    ''' <summary>
    ''' Builds the list query. The company filter comes from VBtoSQLEgal on the company code. For
    ''' example, ColOrder = CLABEL and DescOrder = True ends in "ORDER BY Label DESC"; any other
    ''' column sorts by Code.
    ''' </summary>
    Function MakeReq() As String
        MakeReq = "SELECT "
        MakeReq = MakeReq & "Code, "
        MakeReq = MakeReq & "Label "
        MakeReq = MakeReq & "FROM NumCounter "
        'Select sur la clé primaire
        MakeReq = MakeReq & "WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
        MakeReq = MakeReq & " ORDER BY "
        Select Case ColOrder
            Case CLABEL
                MakeReq = MakeReq & "Label"
            Case Else
                MakeReq = MakeReq & "Code"
        End Select
        MakeReq = MakeReq & IIf(DescOrder, " DESC", " ASC")
    End Function

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim NumCounter As New GNumCounter
        Dim Key As New GBasic.GBString
        Dim Ok As Boolean = True
        Dim Bookmark As Integer

        'Msg de la Box
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Each selected row is found again by its code and deleted only if IsDeleteValid
            ' agrees. A rejected row is skipped with Ok still True. A failed Find or Delete stops
            ' the loop and shows the error.
            For Each Bookmark In MyList.SelBookmarks
                With NumCounter
                    Key.Value = TL.Columns.Item(CCODE).CellText(Bookmark)
                    Ok = NumCounter.Find(GGlobal.GGEXPI.Company.Code, Key)

                    If Ok Then
                        If GGlobal.MNumCounter.IsDeleteValid(NumCounter) Then
                            Ok = .Delete(True)
                        End If
                    End If
                End With
                If Not Ok Then Exit For
            Next

            If Not Ok Then
                'Affichage du message d'erreur
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "")
            End If

            'Rafraîchit la liste
            RefreshList()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        UpdateContext()
    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Adds the current row to the selection while fewer rows are selected than the list holds,
        ' then remembers it in CurRow.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If

        CurRow = TDBGrid1.Bookmark
        UpdateContext()
    End Sub


    Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' A second click on the sort column flips the direction; a new column starts ascending.
        ' Because the initial state is Code ascending, the first click on Code gives Code
        ' descending.
        If eventArgs.ColIndex = ColOrder Then
            DescOrder = Not DescOrder
        Else
            DescOrder = False
        End If

        'Rafraichissement de l'index d'ordre
        ColOrder = eventArgs.ColIndex

        'Change la chaine de la requête
        MyList.Req = MakeReq()
        RefreshList()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub TDBGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' Double-click follows the same rules as the Open button and does nothing when it is
        ' disabled.
        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs())
        End If
    End Sub
End Class
