Imports System.Data.Odbc

''' <summary>
''' The code/label combo box of the forms. Its items are GBasic.GItem (code, company code as the
''' suffix, label shown), given by SetItemList or read from the rows of SQL on the ODBC DSN
''' (code from BoundColumn, label from ListField) once DSN, SQL, BoundColumn and ListField are all
''' set. BoundText is the code of the selected item. Change and SelectedItemChanged are raised when
''' the selection changes.
''' </summary>
Public Class GComboBox
    Inherits ComboBox
    Implements System.ComponentModel.ISupportInitialize

    Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedItemChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private mGEnabled As Boolean = True
    Private mMask As String = ""
    Private mUpperLower As Boolean = True
    Private mTabul As Boolean
    Private mTextProportion As Double
    Private mVisibleText As Boolean = True
    Private mDSN As String = ""
    Private mSQL As String = ""
    Private mBoundColumn As String = ""
    Private mListField As String = ""
    Private mConnection As OdbcConnection
    Protected mLoading As Boolean

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        mLoading = True
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        mLoading = False
    End Sub

#Region "Look"
    Public Property GEnabled() As Boolean
        Get
            Return mGEnabled
        End Get
        Set(ByVal value As Boolean)
            mGEnabled = value
            Enabled = value
            BackColor = If(value, SystemColors.Window, SystemColors.Control)
        End Set
    End Property

    Public Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal value As Single)
            Font = New Font(Font.FontFamily, value, Font.Style)
        End Set
    End Property

    ''' <summary>
    ''' Mask, UpperLower, Tabul, TextProportion and VisibleText are the settings of the code part
    ''' of the original control; the list shows the labels.
    ''' </summary>
    Public Property Mask() As String
        Get
            Return mMask
        End Get
        Set(ByVal value As String)
            mMask = If(value, "")
        End Set
    End Property

    Public Property UpperLower() As Boolean
        Get
            Return mUpperLower
        End Get
        Set(ByVal value As Boolean)
            mUpperLower = value
        End Set
    End Property

    Public Property Tabul() As Boolean
        Get
            Return mTabul
        End Get
        Set(ByVal value As Boolean)
            mTabul = value
        End Set
    End Property

    Public Property TextProportion() As Double
        Get
            Return mTextProportion
        End Get
        Set(ByVal value As Double)
            mTextProportion = value
        End Set
    End Property

    Public Property VisibleText() As Boolean
        Get
            Return mVisibleText
        End Get
        Set(ByVal value As Boolean)
            mVisibleText = value
        End Set
    End Property
#End Region

#Region "Items"
    ''' <summary>
    ''' Replaces the items by those of List (none when Nothing); nothing is selected after.
    ''' </summary>
    Public Sub SetItemList(ByVal List As GBasic.GItemList)
        BeginUpdate()
        Items.Clear()
        If List IsNot Nothing Then
            For Each item As GBasic.GItem In List
                Items.Add(item)
            Next
        End If
        EndUpdate()
        SelectedIndex = -1
    End Sub

    Private ReadOnly Property Selected() As GBasic.GItem
        Get
            Return TryCast(SelectedItem, GBasic.GItem)
        End Get
    End Property

    Public Function GetSelectedCode() As String
        Return If(Selected Is Nothing, "", Selected.Code)
    End Function

    Public Function GetSelectedSuffix() As String
        Return If(Selected Is Nothing, "", Selected.CompanyCode)
    End Function

    Public Function GetSelectedLabel() As String
        Return If(Selected Is Nothing, "", Selected.Label)
    End Function

    ''' <summary>
    ''' Selects the item of Code and Suffix (codes compared trimmed); nothing is selected and False
    ''' is returned when there is none.
    ''' </summary>
    Public Function SelectItemByCodeAndSuffix(ByVal Code As String, ByVal Suffix As String) As Boolean
        Return SelectWhere(Function(item) Trim(item.Code) = Trim(Code) AndAlso Trim(item.CompanyCode) = Trim(Suffix))
    End Function

    Public Function SelectItemByCode(ByVal Code As String) As Boolean
        Return SelectWhere(Function(item) Trim(item.Code) = Trim(Code))
    End Function

    Private Function SelectWhere(ByVal Match As Func(Of GBasic.GItem, Boolean)) As Boolean
        For i As Integer = 0 To Items.Count - 1
            Dim item As GBasic.GItem = TryCast(Items(i), GBasic.GItem)
            If item IsNot Nothing AndAlso Match(item) Then
                SelectedIndex = i
                Return True
            End If
        Next
        SelectedIndex = -1
        Return False
    End Function

    ''' <summary>
    ''' The code of the selected item; setting it selects the item of that code. A combo whose
    ''' code can be typed (DropDown) gives the code typed when no item shows it.
    ''' </summary>
    Public Property BoundText() As String
        Get
            If DropDownStyle <> ComboBoxStyle.DropDownList AndAlso Trim(MyBase.Text) <> "" AndAlso (Selected Is Nothing OrElse MyBase.Text <> Selected.Label) Then Return Trim(MyBase.Text)
            Return GetSelectedCode()
        End Get
        Set(ByVal value As String)
            SelectItemByCode(If(value, ""))
        End Set
    End Property

    ''' <summary>
    ''' The code part of the combo, as the callers read and set it (a code, or a code pattern
    ''' typed): the code of the selected item, as BoundText. The control itself shows the label.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return BoundText
        End Get
        Set(ByVal value As String)
            BoundText = value
            If SelectedIndex = -1 AndAlso DropDownStyle <> ComboBoxStyle.DropDownList Then MyBase.Text = If(value, "")
        End Set
    End Property

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If mLoading Then Return
        RaiseEvent Change(Me, EventArgs.Empty)
        RaiseEvent SelectedItemChanged(Me, EventArgs.Empty)
    End Sub
#End Region

#Region "Rows of a query"
    Public Property DSN() As String
        Get
            Return mDSN
        End Get
        Set(ByVal value As String)
            mDSN = If(value, "")
            GConnectClose()
            LoadRows()
        End Set
    End Property

    Public Property SQL() As String
        Get
            Return mSQL
        End Get
        Set(ByVal value As String)
            mSQL = If(value, "")
            LoadRows()
        End Set
    End Property

    Public Property BoundColumn() As String
        Get
            Return mBoundColumn
        End Get
        Set(ByVal value As String)
            mBoundColumn = If(value, "")
            LoadRows()
        End Set
    End Property

    Public Property ListField() As String
        Get
            Return mListField
        End Get
        Set(ByVal value As String)
            mListField = If(value, "")
            LoadRows()
        End Set
    End Property

    ''' <summary>
    ''' The connection of DSN, opened on first use with the user of GB and kept until
    ''' GConnectClose.
    ''' </summary>
    Protected Function Connection(ByVal DSN As String) As OdbcConnection
        If mConnection Is Nothing Then
            Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
            mConnection = New OdbcConnection("DSN=" & DSN & ";UID=" & gb.UserName & ";PWD=" & gb.Password)
            mConnection.Open()
        End If
        Return mConnection
    End Function

    Public Sub GConnectClose()
        If mConnection IsNot Nothing Then
            mConnection.Close()
            mConnection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the items from Query (Code and Label columns named), after an empty item when
    ''' WithEmpty, and selects again the code that was selected.
    ''' </summary>
    Protected Sub LoadQuery(ByVal DSN As String, ByVal Query As String, ByVal CodeColumn As String, ByVal LabelColumn As String, ByVal Params As Object(), ByVal WithEmpty As Boolean)
        Dim code As String = GetSelectedCode()
        Dim table As New DataTable
        Using command As New OdbcCommand(Query, Connection(DSN))
            For Each p As Object In Params
                command.Parameters.AddWithValue("@p" & command.Parameters.Count, p)
            Next
            Using adapter As New OdbcDataAdapter(command)
                adapter.Fill(table)
            End Using
        End Using
        Dim wasLoading As Boolean = mLoading
        mLoading = True
        BeginUpdate()
        Items.Clear()
        If WithEmpty Then Items.Add(New GBasic.GItem("", "", ""))
        For Each row As DataRow In table.Rows
            Items.Add(New GBasic.GItem(Trim(CStr(row(CodeColumn))), "", Trim(Convert.ToString(row(LabelColumn)))))
        Next
        EndUpdate()
        SelectItemByCode(code)
        mLoading = wasLoading
    End Sub

    Private Sub LoadRows()
        If mDSN = "" OrElse mSQL = "" OrElse mBoundColumn = "" OrElse mListField = "" Then Return
        LoadQuery(mDSN, mSQL, mBoundColumn, mListField, New Object() {}, False)
    End Sub
#End Region

End Class
