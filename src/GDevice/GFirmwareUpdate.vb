''' <summary>
''' Holds a firmware file name and a name, both read-only. The one-argument constructor sets Name to
''' String.Empty.
''' </summary>
Public Class GFirmwareUpdate
    Public ReadOnly Property Filename As String
    Public ReadOnly Property Name As String

    Public Sub New(ByVal filename As String, ByVal name As String)
        Me.Filename = filename
        Me.Name = name
    End Sub

    Public Sub New(ByVal filename As String)
        Me.Filename = filename
        Me.Name = String.Empty
    End Sub
End Class
