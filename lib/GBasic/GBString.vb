''' <summary>
''' A text value and its SQL forms.
''' </summary>
Public Class GBString

    Public Property Value() As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As String)
        Me.Value = Value
    End Sub

    ''' <summary>
    ''' The value as a SQL literal, quotes doubled. An empty text is no value: NULL (an unset
    ''' code is stored as NULL, and read back as "").
    ''' </summary>
    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If Text() = "" Then Return "NULL"
        Return "'" & Text().Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' "=literal", to follow a column name; " IS NULL" for an empty text.
    ''' </summary>
    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If Text() = "" Then Return " IS NULL"
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Function VBtoSQLDiff(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If Text() = "" Then Return " IS NOT NULL"
        Return "<>" & VBtoSQL(BaseType)
    End Function

    ''' <summary>
    ''' The same three forms for a text that is not held in a GBString.
    ''' </summary>
    Public Shared Function VBtoSQL(ByVal Value As String, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return New GBString(Value).VBtoSQL(BaseType)
    End Function

    Public Shared Function VBtoSQLEgal(ByVal Value As String, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return New GBString(Value).VBtoSQLEgal(BaseType)
    End Function

    Public Shared Function VBtoSQLDiff(ByVal Value As String, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return New GBString(Value).VBtoSQLDiff(BaseType)
    End Function

    ''' <summary>
    ''' The value, with the user's wildcards * and ? turned into % and _, as a LIKE pattern
    ''' literal; AddPercent lets it match any continuation.
    ''' </summary>
    Public Function TranslateLikeCriteria(Optional ByVal AddPercent As Boolean = False) As String
        Dim s As String = Text().Replace("'", "''").Replace("*", "%").Replace("?", "_")
        If AddPercent AndAlso Not s.EndsWith("%") Then s &= "%"
        Return "'" & s & "'"
    End Function

    Public Shared Function TranslateLikeCriteria(ByVal Value As String, ByVal AddPercent As Boolean) As String
        Return New GBString(Value).TranslateLikeCriteria(AddPercent)
    End Function

    ''' <summary>
    ''' The value as a pattern literal of a Crystal Reports formula (wildcards * and ? kept);
    ''' AddStar lets it match any continuation.
    ''' </summary>
    Public Function TranslateLikeCRCriteria(Optional ByVal AddStar As Boolean = False) As String
        Dim s As String = Text().Replace("'", "''")
        If AddStar AndAlso Not s.EndsWith("*") Then s &= "*"
        Return "'" & s & "'"
    End Function

    ''' <summary>
    ''' The value made fit for a Crystal Reports formula string in single quotes.
    ''' </summary>
    Public Function VBtoCR() As String
        Return Text().Replace("'", "''")
    End Function

    ''' <summary>
    ''' Splits the value at the first Separator: First is the text before it, Remain the text
    ''' after it ("" when there is no separator).
    ''' </summary>
    Public Sub Separate(ByVal Separator As String, ByRef First As String, ByRef Remain As String, Optional ByVal Compare As CompareMethod = CompareMethod.Binary)
        Dim p As Integer = InStr(1, Value, Separator, Compare)
        If p = 0 Then
            First = Value
            Remain = ""
        Else
            First = Left(Value, p - 1)
            Remain = Mid(Value, p + Len(Separator))
        End If
    End Sub

    ''' <summary>
    ''' The position (from 1) of the last Find in the value; 0 when there is none.
    ''' </summary>
    Public Function LastPosition(ByVal Find As String, Optional ByVal Compare As CompareMethod = CompareMethod.Binary) As Integer
        Return InStrRev(Value, Find, -1, Compare)
    End Function

    ''' <summary>
    ''' Replaces every Find of the value by ReplaceWith.
    ''' </summary>
    ' The value, "" for Nothing.
    Private Function Text() As String
        Return If(Value, "")
    End Function

    Public Sub Replace(ByVal Find As String, ByVal ReplaceWith As String)
        Value = Text().Replace(Find, ReplaceWith)
    End Sub

    ''' <summary>
    ''' The value as a field of a file of lines whose fields are separated by ";".
    ''' </summary>
    Public Function ToStringFile() As String
        Return Text().Trim().Replace(";", ",").Replace(vbCrLf, " ")
    End Function

    ''' <summary>
    ''' The bitwise AND, hexadecimal digit by digit, of the value with Other (flags written as hex
    ''' digits); the shorter one is padded on the right with "0".
    ''' </summary>
    Public Function LogicAnd(ByVal Other As String) As String
        Dim a As String = Text(), b As String = If(Other, "")
        Dim n As Integer = Math.Max(a.Length, b.Length)
        a = a.PadRight(n, "0"c) : b = b.PadRight(n, "0"c)
        Dim result As New System.Text.StringBuilder(n)
        For i As Integer = 0 To n - 1
            result.Append((Convert.ToInt32(a(i).ToString(), 16) And Convert.ToInt32(b(i).ToString(), 16)).ToString("X"))
        Next
        Return result.ToString()
    End Function

    Public Shared Widening Operator CType(ByVal Text As GBString) As String
        If Text Is Nothing Then Return Nothing
        Return Text.Value
    End Operator

    ''' <summary>
    ''' A GBString joins a text as its value.
    ''' </summary>
    Public Shared Operator &(ByVal A As GBString, ByVal B As String) As String
        Return CType(A, String) & B
    End Operator

    Public Shared Operator &(ByVal A As String, ByVal B As GBString) As String
        Return A & CType(B, String)
    End Operator

    Public Shared Operator &(ByVal A As GBString, ByVal B As GBString) As String
        Return CType(A, String) & CType(B, String)
    End Operator

    ''' <summary>
    ''' Takes a column's value; NULL gives "".
    ''' </summary>
    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        Value = ConvertFromSQL(SQLValue)
    End Sub

    Public Shared Function ConvertFromSQL(ByVal SQLValue As Object) As String
        SQLValue = GMDBColumn.Unwrap(SQLValue)
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then Return ""
        Return CStr(SQLValue)
    End Function

    Public Overrides Function ToString() As String
        Return Value
    End Function

End Class
