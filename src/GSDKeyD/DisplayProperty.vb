' Pairs a name with a value as two public, writable strings.
Option Explicit On 

Public Structure DisplayProperty

    Public Name As String
    Public Value As String

    Public Sub New(ByVal name As String,
                   ByVal value As String)
        Me.Name = name
        Me.Value = value
    End Sub

End Structure
