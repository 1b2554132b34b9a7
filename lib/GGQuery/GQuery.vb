''' <summary>
''' One statement to be run later on the database behind DSN.
''' </summary>
Public Class GQuery

    Public DSN As New GBString
    Public Query As New GBString

    ''' <summary>
    ''' Keeps the statement (DSN, Query, the time it was kept); False when GGQ.Init has not
    ''' connected or the insert fails.
    ''' </summary>
    Public Function AddNew(ByVal WithMessage As Boolean) As Boolean
        Dim MDB As GMDB = GGQGlobal.Instance.MDB
        If MDB Is Nothing Then Return False
        Return MDB.ExecuteQuery("INSERT INTO Query (InternalRef, DSN, Query, InsertDate) VALUES (?, ?, ?, ?)", GB.InternalRef(), DSN.Value, Query.Value, Now)
    End Function

End Class
