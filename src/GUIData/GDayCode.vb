' Holds a day's date and a code string as two GBasic-typed properties, each backed by a field that
' starts as a new object, so a read before any set returns that object rather than Nothing.
Option Strict Off
Option Explicit On
Friend Class GDayCode
    Private mvarDateDay As New GBasic.GBDate 'local copy
    Private mvarDayCode As New GBasic.GBString 'local copy

    Public Property DayCode() As GBasic.GBString
        Get
Return mvarDayCode
        End Get
        Set(ByVal newVal As GBasic.GBString)
            mvarDayCode = newVal
        End Set
    End Property

    Public Property DateDay() As GBasic.GBDate
        Get
Return mvarDateDay
        End Get
        Set(ByVal newVal As GBasic.GBDate)
            mvarDateDay = newVal
        End Set
    End Property


End Class
