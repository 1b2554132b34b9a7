' Stands in for DAO.Recordset of the DAO library: the rows of a query that GBasic's GMDBDAO ran
' (its GMDBResultSet), read as Fields("Name").Value on the current row.

''' <summary>
''' A Recordset is what a GMDBDAO query hands back: passed where the query's result is filled in,
''' it takes the rows of that GMDBResultSet. Nothing stays Nothing either way.
''' </summary>
Public Class Recordset

    Private ReadOnly mResult As GBasic.GMDBResultSet

    Private Sub New(ByVal Result As GBasic.GMDBResultSet)
        mResult = Result
    End Sub

    ''' <summary>
    ''' The columns of the current row by name (without case) or position; .Value is DBNull.Value
    ''' for a NULL.
    ''' </summary>
    Public ReadOnly Property Fields() As GBasic.GMDBColumns
        Get
            Return mResult.rdoColumns
        End Get
    End Property

    Public Sub Close()
        mResult.Close()
    End Sub

    Public Shared Widening Operator CType(ByVal Result As GBasic.GMDBResultSet) As Recordset
        If Result Is Nothing Then Return Nothing
        Return New Recordset(Result)
    End Operator

    Public Shared Narrowing Operator CType(ByVal Records As Recordset) As GBasic.GMDBResultSet
        If Records Is Nothing Then Return Nothing
        Return Records.mResult
    End Operator

End Class
