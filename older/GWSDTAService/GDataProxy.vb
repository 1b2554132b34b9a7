' Caches the DTA configs keyed by company code; Init fills the cache from the database and the
' getters read from it.
Imports GDta

Public Class GDataProxy
    Private Shared _configs As Dictionary(Of String, GConfig) = new Dictionary(Of String, GConfig)

    ''' <summary>
    ''' Returns Nothing for an unknown company code.
    ''' </summary>
    Public Shared Function GetConfig(CompanyCode As String) As GConfig
        If _configs.ContainsKey(CompanyCode) Then
            Return _configs.Item(CompanyCode)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetConfigs() As List(Of GConfig)
        Dim configs As New List(Of GConfig)

        For Each config As KeyValuePair(Of String, GConfig) In _configs
            configs.Add(config.Value)
        Next

        Return configs
    End Function

    Friend Shared Sub Init(mdb As GBasic.GMDB)
        ' Replaces the whole cache on each call; a duplicate company code makes Dictionary.Add
        ' throw.
        _configs = new Dictionary(Of String, GConfig)

        For Each config As GConfig In GGDta.GetAllConfigs(mdb)
            _configs.Add(config.CompanyCode.Value, config)
        Next
    End Sub

    Private Sub New()
    End Sub

End Class
