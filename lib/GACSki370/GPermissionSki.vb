''' <summary>
''' A ski permission on a keycard. DomainNumber is the ski-control company (SDCompanyID) of its
''' layer; 0 when the company is unknown.
''' </summary>
<Serializable()> Public Class GPermissionSkiKC
    Inherits GSDControl.PermissionView
    Public DomainNumber As Integer

    Public Sub New(ByVal DataCarrierId As GSDControl.DataCarrierIdView)
        MyBase.New(DataCarrierId)
    End Sub

    ''' <summary>Used on the given day (the last use falls on it).</summary>
    Public Function IsUsedThisDay(ByVal Day As Date) As Boolean
        Return IsAlreadyUsed AndAlso LastUseDate.Date = Day.Date
    End Function
End Class

''' <summary>A permission of another (occasional) application on the keycard.</summary>
<Serializable()> Public Class GPermissionOcc
    Inherits GSDControl.PermissionView
    Public DomainNumber As Integer

    Public Sub New(ByVal DataCarrierId As GSDControl.DataCarrierIdView)
        MyBase.New(DataCarrierId)
    End Sub
End Class

''' <summary>
''' A time permission: TimeType 3 counts days (TimeValue 1: today only), TimeType 2 counts hours
''' (TimeValue) from the issue time.
''' </summary>
<Serializable()> Public Class GPermissionSkiTime
    Inherits GPermissionSkiKC
    Public TimeType As Integer
    Public TimeValue As Integer
    Public IssueTimeHour As Integer
    Public IssueTimeMinute As Integer

    Public Sub New(ByVal DataCarrierId As GSDControl.DataCarrierIdView)
        MyBase.New(DataCarrierId)
    End Sub
End Class

''' <summary>
''' A permission of a number of days; SDHourByDay (when above 0) limits each day to that many hours
''' from its first entry, FirstEntry in 10-minute steps from midnight.
''' </summary>
<Serializable()> Public Class GPermissionSkiLimited
    Inherits GPermissionSkiKC
    Public RemainingDays As Integer
    Public SDHourByDay As Integer
    Public FirstEntry As Integer

    Public Sub New(ByVal DataCarrierId As GSDControl.DataCarrierIdView)
        MyBase.New(DataCarrierId)
    End Sub
End Class

''' <summary>A permission counted by section: the passages left in each.</summary>
<Serializable()> Public Class GPermissionSkiSections
    Inherits GPermissionSkiKC

    <Serializable()> Public Class DataSection
        Public SectionName As String = ""
        Public Counter As Integer
    End Class

    Public Sections As New List(Of DataSection)

    Public Sub New(ByVal DataCarrierId As GSDControl.DataCarrierIdView)
        MyBase.New(DataCarrierId)
    End Sub
End Class

''' <summary>A permission counted by ski area: the days left in each pool.</summary>
<Serializable()> Public Class GPermissionSkiAreaLimited
    Inherits GPermissionSkiKC

    <Serializable()> Public Class DataSkiAreaLimited
        Public PoolName As String = ""
        Public Days As Integer
    End Class

    Public Areas As New List(Of DataSkiAreaLimited)

    Public Sub New(ByVal DataCarrierId As GSDControl.DataCarrierIdView)
        MyBase.New(DataCarrierId)
    End Sub
End Class
