' Emulates a two-dimensional array with chosen lower bounds on top of a DataTable, for binding to
' a C1TrueDBGrid. Dimension 1 is rows and dimension 2 is columns; LoRow and LoCol are subtracted
' from indexes in Value, IsEmpty and SetEmpty, while RemoveRowAt, InsertRowAt, Delete and Insert
' take zero-based table positions. The first Redim fixes the column range and creates the rows;
' later calls may only resize rows. Columns can instead be added directly, and BindToGrid then
' maps grid columns onto them by position.
Option Strict Off
Option Explicit On
Imports System.Data
Public Class GXArray


    Private table As DataTable
    ''' <summary>
    ''' Set by the first Redim; from then on Redim checks the column bounds instead of creating
    ''' columns.
    ''' </summary>
    Private bDim As Boolean
    Private LoRow As Integer
    ''' <summary>
    ''' With LoRow 1 and LoCol 1, Value(1, 1) reads table row 0, column 0.
    ''' </summary>
    Private LoCol As Integer

    Public Sub New()
        MyBase.New()
        table = New DataTable
    End Sub

    ''' <summary>
    ''' Grid column i is bound to table column i by name, so the table needs at least as many
    ''' columns as the grid; the DataTable gives unnamed columns default names, so columns added
    ''' without a name can still be mapped.
    ''' </summary>
    Public Sub BindToGrid(ByVal DbGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Dim i As Integer

        For i = 0 To DbGrid.Columns.Count - 1
            DbGrid.Columns(i).DataField = table.Columns(i).ColumnName
        Next i
        DbGrid.SetDataBinding(table, "", True)
    End Sub
    ''' <summary>
    ''' Adds one column per grid column, Boolean for a checkbox column and Object otherwise, after
    ''' any columns already present, before binding.
    ''' </summary>
    Public Sub BindToGrid(ByVal DbGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal bCreateColumns As Boolean)
        If bCreateColumns Then
            Dim Col As C1.Win.C1TrueDBGrid.C1DataColumn
            For Each Col In DbGrid.Columns
                Select Case Col.ValueItems.Presentation
                    Case C1.Win.C1TrueDBGrid.PresentationEnum.CheckBox
                        AddColumn(GetType(Boolean))
                    Case Else
                        AddColumn(GetType(Object))
                End Select
            Next
        End If
        BindToGrid(DbGrid)
    End Sub
    Public Sub AddColumnsRange(ByVal ParamArray Types As Type())
        Dim DC As DataColumn
        Dim T As Type
        For Each T In Types
            DC = New DataColumn
            DC.DataType = T
            table.Columns.Add(DC)
        Next
    End Sub
    Public Sub AddColumn(ByVal type As Type)
        Dim DC As New DataColumn
        DC.DataType = type
        table.Columns.Add(DC)
    End Sub
    Public Sub AddColumn(ByVal type As Type, ByVal number As Integer)
        Dim DC As DataColumn
        Dim i As Integer
        For i = 1 To number
            DC = New DataColumn
            DC.DataType = type
            table.Columns.Add(DC)
        Next
    End Sub
    Public Sub Clear()
        table.Clear()
    End Sub
    ''' <summary>
    ''' Grows or shrinks at the end only: 3 rows set to 5 appends 2 empty rows, and 5 set to 2
    ''' removes the last 3.
    ''' </summary>
    Public Property NumberOfRows() As Integer
        Get
            NumberOfRows = table.Rows.Count
        End Get
        Set(ByVal Value As Integer)
            Dim CurrentRows As Integer
            Dim i As Integer
            CurrentRows = table.Rows.Count
            If Value = 0 Then
                Clear()
            ElseIf Value > CurrentRows Then
                Dim DR As DataRow
                For i = 1 To Value - CurrentRows
                    DR = table.NewRow
                    table.Rows.Add(DR)
                Next
            ElseIf CurrentRows > Value Then
                For i = 1 To CurrentRows - Value
                    table.Rows.RemoveAt(table.Rows.Count - 1)
                Next
            End If
        End Set
    End Property

    Default Public Property Value(ByVal nRow As Integer, ByVal nColumn As Integer) As Object
        Get
            Value = table.Rows(nRow - LoRow).Item(nColumn - LoCol)
        End Get
        Set(ByVal Value As Object)
            ' Nothing is stored as an empty string, so writing Nothing does not make a cell empty
            ' for IsEmpty; new rows and SetEmpty leave DBNull.
            If Value Is Nothing Then Value = ""
            table.Rows(nRow - LoRow).Item(nColumn - LoCol) = Value
        End Set
    End Property

    Public Function IsEmpty(ByVal nRow As Integer, ByVal nColumn As Integer) As Boolean
        IsEmpty = IsDBNull(table.Rows(nRow - LoRow).Item(nColumn - LoCol))
    End Function

    Public Sub SetEmpty(ByVal nRow As Integer, ByVal nColumn As Integer)
        table.Rows(nRow - LoRow).Item(nColumn - LoCol) = DBNull.Value
    End Sub

    Public Sub RemoveRowAt(ByVal index As Integer)
        table.Rows.RemoveAt(index)
    End Sub
    ''' <summary>
    ''' Appends when index is at or past the end; otherwise copies the table, clears it and
    ''' re-imports each row, adding a blank row before position index: rows A, B, C with index 1
    ''' become A, blank, B, C.
    ''' </summary>
    Public Sub InsertRowAt(ByVal index As Integer)
        If index >= table.Rows.Count Then
            table.Rows.Add(table.NewRow)
        Else
            Dim CopyRow As DataTable
            CopyRow = table.Copy()
            table.Clear()
            Dim i As Integer
            For i = 0 To CopyRow.Rows.Count - 1
                If i = index Then
                    table.Rows.Add(table.NewRow)
                End If
                table.ImportRow(CopyRow.Rows(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The first call creates HiCol - LoCol + 1 Object columns and HiRow - LoRow + 1 rows; Redim(1,
    ''' 3, 0, 2) gives 3 rows and 3 columns. Later calls must repeat the same LoCol and the current
    ''' upper column bound, or an ArgumentException is raised.
    ''' </summary>
    Public Sub [Redim](ByVal LoRow As Integer, ByVal HiRow As Integer, ByVal LoCol As Integer, ByVal HiCol As Integer)
        If LoCol > HiCol Then Throw New ArgumentException("Redim Error: LoCol > HiCol - Locol:" & LoCol & " Hicol:" & HiCol)
        Dim colAdded As Integer
        Dim i As Integer
        If Not bDim Then
            bDim = True
            Me.LoCol = LoCol : Me.LoRow = LoRow
            For i = LoCol To HiCol
                Dim col As New DataColumn
                col.DataType = GetType(Object)
                table.Columns.Add(col)
            Next
            Dim row As DataRow
            For i = LoRow To HiRow
                row = table.NewRow
                table.Rows.Add(row)
            Next
        Else
            If LoCol <> Me.LoCol Then Throw New ArgumentException("Redim Error: LoColumn cannot be changed - old:" & Me.LoCol & " new:" & LoCol)
            colAdded = Me.LoCol + table.Columns.Count - 1
            If HiCol <> colAdded Then
                Throw New ArgumentException("Redim Error: HiColumn cannot be changed - old:" & colAdded & " new:" & HiCol)
            End If
            If HiRow < LoRow Then
                'erase table if LoRow>Hi Row()
                LoRow = 0
                Clear()
            Else
                ' Rows are kept from the top and only the bound moves: after rows 1 to 3, Redim(0,
                ' 3, ...) gives 4 rows, and the old data is now read at indexes 0 to 2.
                NumberOfRows = HiRow - LoRow + 1
                Me.LoRow = LoRow
            End If
        End If
    End Sub

    ''' <summary>
    ''' With LoRow 1 and 3 rows the upper row bound is 3; an empty table gives LoRow - 1.
    ''' </summary>
    Public ReadOnly Property UpperBound(ByVal nDim As Integer) As Integer
        Get
            Select Case nDim
                Case 1
                    UpperBound = LoRow + table.Rows.Count - 1
                Case 2
                    UpperBound = LoCol + table.Columns.Count - 1
                Case Else
                    Throw New ArgumentException("Value not supported : nDim=" & nDim)
            End Select
        End Get
    End Property

    ''' <summary>The nDim of Delete, Insert, UpperBound and LowerBound.</summary>
    Public Enum EDirection
        Line = 1
    End Enum

    Public ReadOnly Property UBound(ByVal nDim As Integer) As Integer
        Get
            Return UpperBound(nDim)
        End Get
    End Property

    Public ReadOnly Property LBound(ByVal nDim As Integer) As Integer
        Get
            Return LowerBound(nDim)
        End Get
    End Property

    Public ReadOnly Property LowerBound(ByVal nDim As Integer) As Integer
        Get
            Select Case nDim
                Case 1
                    LowerBound = LoRow
                Case 2
                    LowerBound = LoCol
                Case Else
                    Throw New ArgumentException("Value not supported : nDim=" & nDim)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Only dimension 1 is supported, and index is the zero-based table position, not shifted by
    ''' LoRow.
    ''' </summary>
    Public Sub Delete(ByVal nDim As Integer, ByVal index As Integer)
        If nDim <> 1 Then
            Throw New ArgumentException("Value not supported : nDim=" & nDim)
        End If
        RemoveRowAt(index)
    End Sub
    Public Sub Insert(ByVal nDim As Integer, ByVal index As Integer)
        If nDim <> 1 Then
            Throw New ArgumentException("Value not supported : nDim=" & nDim)
        End If
        InsertRowAt(index)
    End Sub

End Class
