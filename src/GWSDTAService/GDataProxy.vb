' Holds the per-company configs in a shared dictionary keyed by company code, filled by Init from
' the database and read by startup and by sessions.
Imports GBasic, GDta, GDta.GDTAPersist

Public Class GDataProxy
    Private Sub New()
    End Sub

    Private Shared ReadOnly _configs As New Dictionary(Of String, Config)

    ''' <summary>
    ''' Returns Nothing for an unknown company code instead of throwing.
    ''' </summary>
    Public Shared Function GetConfig(CompanyCode As String) As Config
        If Not _configs.ContainsKey(CompanyCode) Then
            Return Nothing
        End If

        Return _configs(CompanyCode)
    End Function

    Public Shared Function GetConfigs() As IEnumerable(Of Config)
        Return _configs.Values
    End Function

    ''' <summary>
    ''' Dictionary.Add throws on a duplicate company code, so Init is only called while the cache is
    ''' empty, as Start does.
    ''' </summary>
    Friend Shared Sub Init(mdb As GMDB)
        For Each cfg In GGDta.GetAllConfigs(mdb)
            _configs.Add(cfg.CompanyCode.Value, Config.FromConfig(cfg))
        Next
    End Sub
End Class
