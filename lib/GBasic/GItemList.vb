''' <summary>
''' An entry of a pick list: code, company code and the text shown.
''' </summary>
Public Class GItem

    Public Code As String = ""
    Public CompanyCode As String = ""
    Public Label As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Code As String, ByVal CompanyCode As String, ByVal Label As String)
        Me.Code = Code
        Me.CompanyCode = CompanyCode
        Me.Label = Label
    End Sub

    ''' <summary>
    ''' What follows the code in the key: the company code.
    ''' </summary>
    Public Property Suffix() As String
        Get
            Return CompanyCode
        End Get
        Set(ByVal Value As String)
            CompanyCode = Value
        End Set
    End Property

    Public Function GetKey() As String
        Return CompanyCode & Code
    End Function

    Public Overrides Function ToString() As String
        Return Label
    End Function

End Class

''' <summary>
''' A pick list of GItem, keyed by company code and code; its items are numbered from 0, as its
''' callers count them (SearchItem's place is an index of the list).
''' </summary>
Public Class GItemList
    Inherits GGenericCollection(Of GItem)

    Public ReadOnly IsSorted As Boolean
    Public ReadOnly DisplayCompanyCode As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal IsSorted As Boolean, ByVal DisplayCompanyCode As Boolean)
        Me.IsSorted = IsSorted
        Me.DisplayCompanyCode = DisplayCompanyCode
    End Sub

    Protected Overrides ReadOnly Property FirstIndex() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Orders the items by their shown text.
    ''' </summary>
    Public Sub Sort()
        SortItems(Function(a, b) String.Compare(a.Label, b.Label, StringComparison.CurrentCultureIgnoreCase))
    End Sub

    ''' <summary>
    ''' The position (from 0) of the item of Code and Suffix (codes compared trimmed); -1 when
    ''' there is none.
    ''' </summary>
    Public Function SearchItem(ByVal Code As String, ByVal Suffix As String) As Integer
        For i As Integer = 0 To Count - 1
            If Trim(Item(i).Code) = Trim(Code) AndAlso Trim(Item(i).Suffix) = Trim(Suffix) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The rows of Query as items: the shown text is the label, preceded by the code (padded to
    ''' CodeLength) when DisplayCode and followed by the company code in brackets when
    ''' DisplayCompanyCode.
    ''' </summary>
    Public Shared Function MakeListCodeAndCompany(ByVal MDB As GMDB, ByVal IsSorted As Boolean, ByVal DisplayCompanyCode As Boolean, ByVal Query As String, ByVal CodeColumn As String, ByVal CompanyColumn As String, ByVal LabelColumn As String, Optional ByVal DisplayCode As Boolean = True, Optional ByVal CodeLength As Integer = 5) As GItemList
        Dim list As New GItemList(IsSorted, DisplayCompanyCode)
        Dim rs As GMDBResultSet = Nothing
        If Not MDB.ExecuteQueryWithResultNoNbr(Query, rs) Then Return list
        While Not rs.EOF
            Dim code As String = GBString.ConvertFromSQL(rs.rdoColumns(CodeColumn).Value).Trim()
            Dim company As String = GBString.ConvertFromSQL(rs.rdoColumns(CompanyColumn).Value).Trim()
            Dim label As String = GBString.ConvertFromSQL(rs.rdoColumns(LabelColumn).Value).Trim()
            If DisplayCode Then label = code.PadRight(CodeLength) & " " & label
            If DisplayCompanyCode Then label &= " (" & company & ")"
            Dim item As New GItem(code, company, label)
            If Not list.ExistItem(item.GetKey()) Then list.Add(item, item.GetKey())
            rs.MoveNext()
        End While
        rs.Close()
        Return list
    End Function

    ''' <summary>
    ''' Code, CompanyCode and Label of TableName, filtered by Where, ordered by code; the code is
    ''' shown padded to CodeLength characters.
    ''' </summary>
    Public Shared Function MakeDefaultListCodeAndCompany(ByVal MDB As GMDB, ByVal DisplayCompanyCode As Boolean, ByVal TableName As String, ByVal Where As String, Optional ByVal DisplayCode As Boolean = True, Optional ByVal CodeLength As Integer = 5) As GItemList
        Dim query As String = "SELECT Code, CompanyCode, Label FROM " & TableName & " " & Where & " ORDER BY Code, CompanyCode"
        Return MakeListCodeAndCompany(MDB, True, DisplayCompanyCode, query, "Code", "CompanyCode", "Label", DisplayCode, CodeLength)
    End Function

    Public Shared Function MakeListCodeOnly(ByVal MDB As GMDB, ByVal Query As String, ByVal CodeColumn As String, ByVal LabelColumn As String, ByVal CodeLength As Integer) As GItemList
        Dim list As New GItemList(True, False)
        Dim rs As GMDBResultSet = Nothing
        If Not MDB.ExecuteQueryWithResultNoNbr(Query, rs) Then Return list
        While Not rs.EOF
            Dim code As String = GBString.ConvertFromSQL(rs.rdoColumns(CodeColumn).Value).Trim()
            Dim item As New GItem(code, "", code.PadRight(CodeLength) & " " & GBString.ConvertFromSQL(rs.rdoColumns(LabelColumn).Value).Trim())
            If Not list.ExistItem(item.GetKey()) Then list.Add(item, item.GetKey())
            rs.MoveNext()
        End While
        rs.Close()
        Return list
    End Function

End Class
