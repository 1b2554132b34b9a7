Imports System.Globalization

''' <summary>
''' A floating value and its SQL form.
''' </summary>
Public Class GBDouble

    Private mValue As Double
    Private mIsNull As Boolean

    ''' <summary>
    ''' The value; setting it ends a null (SetNull), and a database NULL given to it (a NULL column)
    ''' makes it null.
    ''' </summary>
    Public Property Value() As Object
        Get
            Return mValue
        End Get
        Set(ByVal NewValue As Object)
            If IsDBNull(NewValue) Then
                SetNull()
            Else
                mValue = CDbl(NewValue)
                mIsNull = False
            End If
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Double)
        Me.Value = Value
    End Sub

    ''' <summary>
    ''' Makes the value null (0, written to SQL as NULL).
    ''' </summary>
    Public Sub SetNull()
        mValue = 0
        mIsNull = True
    End Sub

    Public Function DoubleIsNull() As Boolean
        Return mIsNull
    End Function

    ''' <summary>
    ''' Value read as a number of the culture CultureName (its separators, sign and currency
    ''' symbol); text that is no number there throws.
    ''' </summary>
    Public Shared Function StringToDouble(ByVal Value As String, ByVal CultureName As String) As Double
        Return Double.Parse(Value, NumberStyles.Any, CultureInfo.GetCultureInfo(CultureName))
    End Function

    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If DoubleIsNull() Then Return "NULL"
        Return mValue.ToString("R", CultureInfo.InvariantCulture)
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        SQLValue = GMDBColumn.Unwrap(SQLValue)
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then
            SetNull()
        Else
            Value = CDbl(SQLValue)
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function

End Class

Public Class GBLong

    Private mValue As Integer
    Private mIsNull As Boolean

    ''' <summary>
    ''' The value; setting it ends a null (SetNull, a NULL column).
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return mValue
        End Get
        Set(ByVal NewValue As Integer)
            mValue = NewValue
            mIsNull = False
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal Value As Integer)
        Me.Value = Value
    End Sub

    ''' <summary>
    ''' Makes the value null (0, written to SQL as NULL).
    ''' </summary>
    Public Sub SetNull()
        mValue = 0
        mIsNull = True
    End Sub

    Public Function LongIsNull() As Boolean
        Return mIsNull
    End Function

    Public Function VBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If LongIsNull() Then Return "NULL"
        Return Value.ToString(CultureInfo.InvariantCulture)
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        SQLValue = GMDBColumn.Unwrap(SQLValue)
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then
            SetNull()
        Else
            Value = CInt(SQLValue)
        End If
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
        SQLValue = GMDBColumn.Unwrap(SQLValue)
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
        SQLValue = GMDBColumn.Unwrap(SQLValue)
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

    Public Shared Function VBtoSQL(ByVal Value As Boolean, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return New GBBoolean(Value).VBtoSQL(BaseType)
    End Function

    Public Function VBtoSQLEgal(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return "=" & VBtoSQL(BaseType)
    End Function

    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        Value = ConvertFromSQL(SQLValue)
    End Sub

    Public Shared Function ConvertFromSQL(ByVal SQLValue As Object) As Boolean
        SQLValue = GMDBColumn.Unwrap(SQLValue)
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then
            Return False
        ElseIf TypeOf SQLValue Is String Then
            Dim s As String = CStr(SQLValue).Trim()
            Return s = "1" OrElse s = "-1" OrElse String.Equals(s, "true", StringComparison.OrdinalIgnoreCase)
        Else
            Return CDbl(SQLValue) <> 0
        End If
    End Function

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function

End Class
