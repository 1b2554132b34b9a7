''' <summary>
''' Pairs a time period with a key and a flag that says whether it may be published. GetKey returns
''' the key's "company-code" string for use in keyed collections.
''' </summary>
Friend Class GTmpTimePeriod
    Public Publishable As Boolean
    Public Period As GDTACommon.TimePeriod

    Private Key As GTmpKey

    Public Sub New(ByVal key As GTmpKey, ByVal publishok As Boolean, ByVal period As GDTACommon.TimePeriod)
        Me.Key = key
        Me.Publishable = publishok
        Me.Period = period
    End Sub

    Public Function GetKey() As String
        Return Key.GetKey
    End Function
End Class
