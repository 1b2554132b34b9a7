''' <summary>
''' Pairs a label's text with its language, as filled and returned by the label lookups.
''' </summary>
Public Class GLabelView
  Public Label As String
  Public Language As GDeclaration.EListLanguage

  Public Sub New()
  End Sub

  Public Sub New(ByVal label As String, Language As GDeclaration.EListLanguage)
    Me.Label = label
    Me.Language = Language
  End Sub
End Class
