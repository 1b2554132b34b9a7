Imports System.Globalization

''' <summary>
''' A floating value and its SQL form.
''' </summary>
Public Class GBDouble

    Public Value As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Double)
        Me.Value = Value
    End Sub

    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return Value.ToString("R", CultureInfo.InvariantCulture)
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        Value = If(SQLValue Is Nothing OrElse IsDBNull(SQLValue), 0, CDbl(SQLValue))
    End Sub

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function

End Class

Public Class GBLong

    Public Value As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Integer)
        Me.Value = Value
    End Sub

    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return Value.ToString(CultureInfo.InvariantCulture)
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        Value = If(SQLValue Is Nothing OrElse IsDBNull(SQLValue), 0, CInt(SQLValue))
    End Sub

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function

End Class

Public Class GBInteger

    Public Value As Short

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Short)
        Me.Value = Value
    End Sub

    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return Value.ToString(CultureInfo.InvariantCulture)
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        Value = If(SQLValue Is Nothing OrElse IsDBNull(SQLValue), 0S, CShort(SQLValue))
    End Sub

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function

End Class

''' <summary>
''' The value of an enumeration, stored as its number.
''' </summary>
Public Class GBEnum

    Public Value As Integer

    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return Value.ToString(CultureInfo.InvariantCulture)
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        Value = If(SQLValue Is Nothing OrElse IsDBNull(SQLValue), 0, CInt(SQLValue))
    End Sub

End Class

''' <summary>
''' True/False, stored as 1/0 on SQL Server and as True/False on Access.
''' </summary>
Public Class GBBoolean

    Public Value As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Boolean)
        Me.Value = Value
    End Sub

    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If BaseType = GDeclaration.EDBDriverType.EDBDriverTypeAccess Then Return If(Value, "True", "False")
        Return If(Value, "1", "0")
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then
            Value = False
        ElseIf TypeOf SQLValue Is String Then
            Dim s As String = CStr(SQLValue).Trim()
            Value = s = "1" OrElse s = "-1" OrElse String.Equals(s, "true", StringComparison.OrdinalIgnoreCase)
        Else
            Value = CDbl(SQLValue) <> 0
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function

End Class
