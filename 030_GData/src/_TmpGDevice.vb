' TEMPORARY local dev aid, NOT to be kept: GDevice types 017 does not define yet.
Namespace Global.GDevice
    Public Module GDevTmp
        Public ReadOnly Property GDev As GGDevice
            Get
                Return (New GDevGlobal).GDev
            End Get
        End Property
    End Module
    Public Class CoderFamily
        Public Value As Integer
        Public Class Setting
            Public DefaultValue As Integer
        End Class
        Public PrintStrobe As New Setting
        Public EraseStrobe As New Setting
        Public Pressure As Setting
        Public Function ToSQL() As String
            Return CStr(Value)
        End Function
        Public Shared Function FromSQL(ByVal v As Object) As CoderFamily
            Return New CoderFamily With {.Value = CInt(v)}
        End Function
    End Class
End Namespace
