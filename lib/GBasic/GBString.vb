''' <summary>
''' A text value and its SQL forms.
''' </summary>
Public Class GBString

    Public Value As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As String)
        Me.Value = Value
    End Sub

    ''' <summary>
    ''' The value as a SQL literal, quotes doubled.
    ''' </summary>
    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "'" & Replace(Value, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' "=literal", to follow a column name.
    ''' </summary>
    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Function VBtoSQLDiff(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "<>" & VBtoSQL(BaseType)
    End Function

    ''' <summary>
    ''' The value, with the user's wildcards * and ? turned into % and _, as a LIKE pattern
    ''' literal; AddPercent lets it match any continuation.
    ''' </summary>
    Public Function TranslateLikeCriteria(ByVal AddPercent As Boolean) As String
        Dim s As String = Replace(Replace(Replace(Value, "'", "''"), "*", "%"), "?", "_")
        If AddPercent AndAlso Not s.EndsWith("%") Then s &= "%"
        Return "'" & s & "'"
    End Function

    ''' <summary>
    ''' Takes a column's value; NULL gives "".
    ''' </summary>
    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        Value = ConvertFromSQL(SQLValue)
    End Sub

    Public Shared Function ConvertFromSQL(ByVal SQLValue As Object) As String
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then Return ""
        Return CStr(SQLValue)
    End Function

    Public Overrides Function ToString() As String
        Return Value
    End Function

End Class
