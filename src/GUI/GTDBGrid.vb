' Drives a C1TrueDBGrid as a read-only list filled by an ODBC query. A GTDBGrid owns a DataTable
' that Refresh fills from the Req query and binds to List; Init applies the shared styling and
' selection settings, then calls Refresh. List must be set, and MultipleSelect and FontSize
' chosen, before Init, which reads them once. GetSelBookmarks turns the selection into a
' collection of row indexes, and GMapColumn writes column settings straight into the grid.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Imports C1.Win.C1TrueDBGrid

Public Class GTDBGrid
    Implements IDisposable

    Public MultipleSelect As Boolean
    Public DataConnection As String
    ''' <summary>
    ''' Row count of the last successful Refresh; SelectAllRows and the selection reset in Refresh
    ''' rely on it rather than on the grid itself.
    ''' </summary>
    Public RowCount As Integer
    Public FontSize As Integer = 10
    Public List As C1TrueDBGrid
    ''' <summary>
    ''' True assigns the table to DataSource on each Refresh; False rebinds it through
    ''' SetDataBinding instead.
    ''' </summary>
    Public bResetGrid As Boolean = True

    Private mvarReq As String
    Private bReqChanged As Boolean
    Private dt As New DataTable

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal List As C1TrueDBGrid)
        MyBase.New()
        Me.List = List
    End Sub

    Public Property Req() As String
        Get
            Req = mvarReq
        End Get
        Set(ByVal Value As String)
            ' The Or keeps a pending change until Refresh clears it: setting a new query and then
            ' the old one again still leaves the flag True.
            bReqChanged = bReqChanged Or Not (Value = mvarReq)
            mvarReq = Value
        End Set
    End Property

    ''' <summary>
    ''' Reduced size uses 8-point fonts, otherwise 10-point.
    ''' </summary>
    Public Shared Sub SetStandardStyle(ByVal TGrid As C1TrueDBGrid, Optional ByVal bReducedSize As Boolean = False)

        Dim FontSize As Integer
        If bReducedSize Then FontSize = 8 Else FontSize = 10

        Call SetStandardStyle(TGrid, FontSize)

    End Sub

    ''' <summary>
    ''' Draws the column titles flat, without the visual style of the system.
    ''' </summary>
    Public Shared Sub SetFlatStyle(ByVal TGrid As C1TrueDBGrid)
        TGrid.EnableHeadersVisualStyles = False
    End Sub

    Private Shared Sub SetStandardStyle(ByVal TGrid As C1TrueDBGrid, ByVal FontSize As Integer)

        Dim HeadFont As New System.Drawing.Font("Tahoma", FontSize, System.Drawing.FontStyle.Bold)
        Dim GridFont As New System.Drawing.Font("Courier New", FontSize, System.Drawing.FontStyle.Regular)

        With TGrid
            .ExtendRightColumn = True
            .HeadingStyle.Font = HeadFont
            .Font = GridFont
            With .SelectedStyle
                .Font = GridFont
                .ForeColor = System.Drawing.SystemColors.HighlightText
                .BackColor = System.Drawing.SystemColors.Highlight
            End With
            With .HighLightRowStyle
                .Font = GridFont
                .ForeColor = System.Drawing.SystemColors.HighlightText
                .BackColor = System.Drawing.SystemColors.Highlight
            End With
            .RowHeight = 0
        End With

    End Sub


    ''' <summary>
    ''' Uses the FontSize field, not the shared overload's 8 or 10 choice; with MultipleSelect
    ''' False, row selection, record selectors and multi-selection are all turned off.
    ''' </summary>
    Public Sub Init(ByVal DSN As String)

        DataConnection = DSN

        SetStandardStyle(List, FontSize)

        List.HeadingStyle.HorizontalAlignment = 2
        List.MarqueeStyle = MarqueeEnum.HighlightRow

        If MultipleSelect Then
            List.MultiSelect = MultiSelectEnum.Simple
        Else
            List.MultiSelect = MultiSelectEnum.None
        End If
        List.AllowRowSelect = MultipleSelect
        List.RecordSelectors = MultipleSelect
        List.AllowSort = False
        List.AllowColSelect = False
        List.AllowColMove = False
        List.AllowFilter = False
        List.AllowColSelect = False
        List.AllowRowSizing = RowSizingEnum.None
        List.AllowUpdate = False
        List.Splits(0).AllowHorizontalSizing = False


        Refresh()

    End Sub

    ''' <summary>
    ''' The two extra arguments are ignored.
    ''' </summary>
    Public Sub Init(ByVal DSN As String, ByVal not_used1 As Integer, ByVal not_used2 As Double)
        Init(DSN)
    End Sub


    ''' <summary>
    ''' Selects indexes 0 to RowCount - 1, so it covers the rows of the last Refresh; with RowCount
    ''' 0 it only clears the selection.
    ''' </summary>
    Public Sub SelectAllRows()

        Dim i As Integer

        List.SelectedRows.Clear()
        For i = 0 To RowCount - 1
            List.SelectedRows.Add(i)
        Next


    End Sub


    Public Sub Refresh()

        ' Without a query nothing is loaded, and the grid, table and RowCount stay as they are.
        If mvarReq = "" Then Exit Sub

        ' Credentials come from the GBasic global user name and password, and the query passes
        ' through ConvertSQL before it runs.
        Dim da As OdbcDataAdapter = New OdbcDataAdapter(GBasic.GMDB.ConvertSQL(mvarReq), "DSN=" & DataConnection & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password)
        ' A timeout of 0 lets the query run without a time limit.
        da.SelectCommand.CommandTimeout = 0

        ' When Req changed, a new table holds the new query's columns only (Reset would leave the
        ' grid's view of the table empty under Mono). Otherwise the same table is reused: Clear
        ' drops rows but keeps columns, and Fill adds any columns the query brings. If Fill throws
        ' then, the grid's table is already empty while RowCount still holds the old count.
        If bReqChanged Then dt = New DataTable Else dt.Clear()
        da.Fill(dt)
        da.Dispose()

        If bResetGrid Then List.DataSource = dt Else List.SetDataBinding(dt, "", True)

        ' Selected row indexes survive only when the query is unchanged and the row count is the
        ' same: 5 rows before and 5 after keeps the selection, 5 then 4 clears it.
        If bReqChanged Or (dt.Rows.Count <> RowCount) Then
            List.SelectedRows.Clear()
        End If

        ' Reached only when Fill succeeded, so a failed load leaves the change flag set for the
        ' next call.
        bReqChanged = False
        RowCount = dt.Rows.Count

    End Sub

    ''' <summary>
    ''' Collects each selected row index keyed by its text, then adds the current row (Bookmark)
    ''' when it is not already selected. With rows 2 and 5 selected and Bookmark 7 the result is 2,
    ''' 5, 7; with Bookmark 5 it stays 2, 5, and the IndexOf check keeps the duplicate key from
    ''' raising an error. A negative Bookmark adds nothing.
    ''' </summary>
    Public Shared Function GetSelBookmarks(ByVal TGrid As C1TrueDBGrid) As Collection

        Dim i As Integer
        Dim ColBkm As New Collection
        Dim item As Object

        For Each item In TGrid.SelectedRows
            i = CInt(item)
            ColBkm.Add(i, i.ToString)
        Next

        If TGrid.Bookmark >= 0 Then
            If TGrid.SelectedRows.IndexOf(TGrid.Bookmark) < 0 Then
                ColBkm.Add(TGrid.Bookmark, TGrid.Bookmark.ToString)
            End If
        End If

        GetSelBookmarks = ColBkm

    End Function

    Public ReadOnly Property SelBookmarks() As Collection
        Get
            SelBookmarks = GetSelBookmarks(List)
        End Get
    End Property

    Public Shared Function IsDateEmpty(ByVal text As String) As Boolean
        IsDateEmpty = text = "__/__/____"
    End Function

    ''' <summary>
    ''' Each call returns a new GMapColumn that writes into column nColumn of List.
    ''' </summary>
    Public Function MapColumn(ByVal nColumn As Integer) As GMapColumn
        MapColumn = New GMapColumn(List, nColumn)
    End Function

    ''' <summary>
    ''' Releases only the table, not the grid; an error while disposing is ignored, and a second
    ''' call does nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If dt IsNot Nothing Then
            Try
                dt.Dispose()
            Catch
            End Try
            dt = Nothing
        End If
    End Sub
End Class

''' <summary>
''' Write-only accessor for one grid column; data settings go to Columns, display settings to the
''' first split's DisplayColumns.
''' </summary>
Public Class GMapColumn

    Private List As C1TrueDBGrid
    Private nColumn As Integer

    Friend Sub New(ByVal MyList As C1TrueDBGrid, ByVal nColumn As Integer)
        List = MyList
        Me.nColumn = nColumn
    End Sub

    Public WriteOnly Property DataField() As String
        Set(ByVal Value As String)
            List.Columns(nColumn).DataField = Value
        End Set
    End Property

    Public WriteOnly Property NumberFormat() As String
        Set(ByVal Value As String)
            List.Columns(nColumn).NumberFormat = Value
        End Set
    End Property

    Public WriteOnly Property Caption() As String
        Set(ByVal Value As String)
            List.Columns(nColumn).Caption = Value
        End Set
    End Property

    Public WriteOnly Property Width() As Integer
        Set(ByVal Value As Integer)
            ' Integer division by 15: 1500 gives 100, and 20 gives 1.
            List.Splits(0).DisplayColumns(nColumn).Width = Value \ 15
        End Set
    End Property

    Public WriteOnly Property Alignment() As Integer
        Set(ByVal Value As Integer)
            List.Splits(0).DisplayColumns(nColumn).Style.HorizontalAlignment = ConvertHorizontalAlignement(Value)
        End Set
    End Property

    Public WriteOnly Property Visible() As Boolean
        Set(ByVal Value As Boolean)
            List.Splits(0).DisplayColumns(nColumn).Visible = Value
        End Set
    End Property

    Public WriteOnly Property HeadBackColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            List.Splits(0).DisplayColumns(nColumn).HeadingStyle.BackColor = Value
        End Set
    End Property

    Public WriteOnly Property BackColor() As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            List.Splits(0).DisplayColumns(nColumn).Style.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps 0 to Near, 1 to Far, 2 to Center and 3 to General; any other value leaves the Select
    ''' without a Return, so the function yields the enum's zero value.
    ''' </summary>
    Private Function ConvertHorizontalAlignement(ByVal align As Integer) As AlignHorzEnum
        Select Case align
            Case 2
                Return AlignHorzEnum.Center
            Case 3
                Return AlignHorzEnum.General
            Case 0
                Return AlignHorzEnum.Near
            Case 1
                Return AlignHorzEnum.Far
        End Select
    End Function
End Class
