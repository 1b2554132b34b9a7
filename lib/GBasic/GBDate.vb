Imports System.Globalization

''' <summary>
''' A date and time value and its SQL forms. A new GBDate holds the present moment; the null
''' date (SetDateNull, a NULL column) is Date.MinValue and goes to SQL as NULL.
''' </summary>
Public Class GBDate

    Private mValue As Date

    ''' <summary>
    ''' The date. It takes an Object, so that a column's value reaches it as read (a Date typed
    ''' Value had the caller convert a NULL first, which failed): a NULL (DBNull or Nothing) is the
    ''' null date, any other value is read as a date.
    ''' </summary>
    Public Property Value As Object
        Get
            Return mValue
        End Get
        Set(ByVal v As Object)
            mValue = ConvertDateFromSQL(v)
        End Set
    End Property

    Private Const DBDateFormat As String = "yyyy-MM-dd"
    Private Const DBDateTimeFormat As String = "yyyy-MM-dd HH:mm:ss"

    Public Sub New()
        mValue = Now
    End Sub

    Public Sub New(ByVal Value As Date)
        mValue = Value
    End Sub

    ''' <summary>
    ''' The date alone as text that sorts and compares like the date.
    ''' </summary>
    Public Function DateFormatStringDB() As String
        Return mValue.ToString(DBDateFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The date and time as text that the database reads back as the same moment.
    ''' </summary>
    Public Function DateTimeFormatStringDB() As String
        Return mValue.ToString(DBDateTimeFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The date as yyyyMMdd (the form the calendar controls take).
    ''' </summary>
    Public Function DateFormatStringRevDB() As String
        Return mValue.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The user's short date pattern (a .NET format string).
    ''' </summary>
    Public Shared Function StringFormatOfDate() As String
        Return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
    End Function

    ''' <summary>
    ''' The date as the user writes it; the time as hours, minutes and seconds.
    ''' </summary>
    Public Function DateFormatString() As String
        Return mValue.ToString(StringFormatOfDate())
    End Function

    Public Function TimeFormatString() As String
        Return mValue.ToString("HH:mm:ss")
    End Function

    Public Function DateTimeFormatString() As String
        Return DateFormatString() & " " & TimeFormatString()
    End Function

    Public Function ConvertToISO8601Date() As String
        Return mValue.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    Public Function ConvertToISO8601DateTime() As String
        Return mValue.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Takes a date or date and time written in ISO 8601; text that is none keeps the null date.
    ''' </summary>
    Public Sub ConvertFromISO8601DateTime(ByVal Text As String)
        Dim d As Date
        If Date.TryParse(Text, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
            mValue = d
        Else
            SetDateTimeNull()
        End If
    End Sub

    Public Sub SetDateNull()
        mValue = Date.MinValue
    End Sub

    Public Sub SetDateTimeNull()
        mValue = Date.MinValue
    End Sub

    Public Function DateIsNull() As Boolean
        Return mValue.Date = Date.MinValue
    End Function

    Public Function DateTimeIsNull() As Boolean
        Return mValue = Date.MinValue
    End Function

    Public Function IsSupTo(ByVal Other As GBDate) As Boolean
        Return mValue > Other.mValue
    End Function

    Public Function IsSupOrEgalTo(ByVal Other As GBDate) As Boolean
        Return mValue >= Other.mValue
    End Function

    Public Function IsInfTo(ByVal Other As GBDate) As Boolean
        Return mValue < Other.mValue
    End Function

    Public Function IsInfOrEgalTo(ByVal Other As GBDate) As Boolean
        Return mValue <= Other.mValue
    End Function

    Public Function IsEgalTo(ByVal Other As GBDate) As Boolean
        Return mValue = Other.mValue
    End Function

    ''' <summary>
    ''' True when both are of the same calendar day.
    ''' </summary>
    Public Function IsDayEgalTo(ByVal Other As GBDate) As Boolean
        Return mValue.Date = Other.mValue.Date
    End Function

    ''' <summary>
    ''' True when this date's day comes after Other's (times of day ignored).
    ''' </summary>
    Public Function IsDaySupTo(ByVal Other As GBDate) As Boolean
        Return mValue.Date > Other.mValue.Date
    End Function

    ''' <summary>
    ''' The same time on the last day of the month.
    ''' </summary>
    Public Function EndOfMonth() As GBDate
        Return New GBDate(mValue.AddDays(Date.DaysInMonth(mValue.Year, mValue.Month) - mValue.Day))
    End Function

    ''' <summary>
    ''' The value in a .NET date and time format.
    ''' </summary>
    Public Function FormatString(ByVal Format As String) As String
        Return mValue.ToString(Format)
    End Function

    Public Function IsToday() As Boolean
        Return mValue.Date = Today
    End Function

    ''' <summary>
    ''' Midnight of the day; the last second of the day.
    ''' </summary>
    Public Function StartOfDay() As Date
        Return mValue.Date
    End Function

    Public Shared Function StartOfDay(ByVal d As Date) As Date
        Return d.Date
    End Function

    Public Function EndOfDay() As Date
        Return mValue.Date.AddDays(1).AddSeconds(-1)
    End Function

    ''' <summary>
    ''' d moved on by the time of day of Time.
    ''' </summary>
    Public Shared Function AddTime(ByVal d As Date, ByVal Time As Date) As Date
        Return d.Add(Time.TimeOfDay)
    End Function

    ''' <summary>
    ''' The date alone (midnight) as a SQL literal.
    ''' </summary>
    Public Function DateVBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If DateTimeIsNull() Then Return "NULL"
        Return ToSQL(mValue.Date, BaseType)
    End Function

    Public Shared Function DateVBtoSQL(ByVal d As Date, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        Return New GBDate(d).DateVBtoSQL(BaseType)
    End Function

    Public Function DateTimeVBtoSQL(Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer) As String
        If DateTimeIsNull() Then Return "NULL"
        Return ToSQL(mValue, BaseType)
    End Function

    Private Shared Function ToSQL(ByVal d As Date, ByVal BaseType As GDeclaration.EDBDriverType) As String
        If BaseType = GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            Return "#" & d.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#"
        End If
        Return "'" & d.ToString(DBDateTimeFormat, CultureInfo.InvariantCulture) & "'"
    End Function

    ''' <summary>
    ''' Takes a column's value; NULL gives the null date.
    ''' </summary>
    Public Sub SQLToVB(ByVal SQLValue As Object, Optional ByVal BaseType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.GDBOSQLServer)
        mValue = ConvertDateFromSQL(SQLValue)
    End Sub

    ''' <summary>
    ''' Takes a value of VB: a date, or text that reads as one; anything else (NULL) gives the
    ''' null date.
    ''' </summary>
    Public Sub VBSetValue(ByVal VBValue As Object)
        If IsDate(VBValue) Then
            mValue = CDate(VBValue)
        Else
            SetDateTimeNull()
        End If
    End Sub

    Public Shared Function ConvertDateFromSQL(ByVal SQLValue As Object) As Date
        SQLValue = GMDBColumn.Unwrap(SQLValue)
        If SQLValue Is Nothing OrElse IsDBNull(SQLValue) Then Return Date.MinValue
        Return CDate(SQLValue)
    End Function

    Public Overrides Function ToString() As String
        Return mValue.ToString()
    End Function

End Class

''' <summary>
''' A period from StartDate to EndDate.
''' </summary>
Public Class GBTimePeriod

    Public StartDate As GBDate
    Public EndDate As GBDate

    Public Sub New(ByVal StartDate As GBDate, ByVal EndDate As GBDate)
        Me.StartDate = StartDate
        Me.EndDate = EndDate
    End Sub

End Class
