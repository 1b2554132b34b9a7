''' <summary>
''' Holds display settings and a message. The constructor creates only DisplayType.
''' </summary>
Public Class GDisplay
    Public DisplayType As GDisplayType
    Public Param As String
    Public ExistDisplay As Boolean
    Public Message As String

    Public Sub New()
        DisplayType = New GDisplayType
    End Sub

End Class
