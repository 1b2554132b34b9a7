Imports System.Globalization

''' <summary>
''' A date and time value and its SQL forms.
''' </summary>
Public Class GBDate

    Public Value As Date

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Date)
        Me.Value = Value
    End Sub

    ''' <summary>
    ''' The date and time as text that the database reads back as the same moment.
    ''' </summary>
    Public Shared Function DateTimeFormatStringDB() As String
        Return "yyyy-MM-dd HH:mm:ss"
    End Function

    ''' <summary>
    ''' The date alone (midnight) as a SQL literal.
    ''' </summary>
    Public Function DateVBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return ToSQL(Value.Date, BaseType)
    End Function

    Public Function DateTimeVBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return ToSQL(Value, BaseType)
    End Function

    Private Shared Function ToSQL(ByVal d As Date, ByVal BaseType As GDeclaration.EDBDriverType) As String
        If BaseType = GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            Return "#" & d.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#"
        End If
        Return "'" & d.ToString(DateTimeFormatStringDB(), CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>
    ''' Takes a column's value; NULL gives the empty date.
    ''' </summary>
    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then
            Value = Nothing
        Else
            Value = CDate(SQLValue)
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function

End Class
