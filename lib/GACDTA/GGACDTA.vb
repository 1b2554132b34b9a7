Imports GBasic

Namespace GACDTA

    ''' <summary>
    ''' The GACDTA database (DSN from GPath\Ini\GSDControl.ini [Database] GACDTA, default GACDTA):
    ''' the sales channel and notification configuration, the contractor catalogues and the fixed
    ''' ticket attributes of the imported catalogues.
    ''' </summary>
    Friend Class GGACDTA
        Private Shared mMDB As GMDB

        Friend Shared Function MDB() As GMDB
            If mMDB Is Nothing Then
                Dim dsn As String = "GACDTA"
                Dim config As New GConfig(New GBGlobal().GB.GPath & "\Ini\GSDControl.ini")
                config.ReadString("Database", "GACDTA", "GACDTA", dsn)
                Dim db As New GMDB
                If Not db.Init(dsn) Then Return Nothing
                mMDB = db
            End If
            Return mMDB
        End Function

        Friend Shared Function Query(ByVal Sql As String, ByRef Result As GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
            If MDB() Is Nothing Then Return False
            Return mMDB.ExecuteQueryWithResult(Sql, Result, 0, Values)
        End Function

        Friend Shared Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
            If MDB() Is Nothing Then Return False
            Return mMDB.ExecuteQuery(Sql, Values)
        End Function

        Friend Shared Function Col(ByVal rs As GMDBResultSet, ByVal Name As String) As String
            Dim v As Object = rs.rdoColumns(Name).Value
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            Return CStr(v)
        End Function
    End Class

End Namespace
