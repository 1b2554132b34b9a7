Option Explicit
Public Class GCalculate

'-------------------------------------------------------------------------------
'Sub: Show
'-------------------------------------------------------------------------------
'Cette sub ouvre la calculatrice Windows 95, si elle n'est pas deja ouverte
'Cette sub valide l'existence de la calculatrice a chaque appel
'-------------------------------------------------------------------------------
Public Shared Sub Show()
  'gestion d'erreur specifique
  On Error Resume Next

    Dim Wnd As Integer
    Dim Titre As String

    ' The running calculator is looked up by this localized title. An empty lookup result falls
    ' back to the French caption.
    Titre = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDCalculate, 0)
      '...de l'incompetence du globmessage Microsoft
    If Titre = "" Then Titre = "Calculatrice"

    Wnd = GBasicGBGlobal_definst.GB.FSystem.FindWindowByName(vbNullString, Titre)
    
    ' An open calculator is brought to the front instead of starting a second one.
    If Wnd <> 0 Then
      GBasicGBGlobal_definst.GB.FSystem.SetFocusWindow(Wnd)
    Else
      Shell("CALC.EXE", vbNormalFocus)
    End If

End Sub
'-------------------------------------------------------------------------------
'-------------------------------------------------------------------------------
'-------------------------------------------------------------------------------

Public Shared Sub Hide()
    Dim Wnd As Integer
    Dim Titre As String

    ' Errors are ignored. When no window has the title, nothing is closed.
    On Error Resume Next

    Titre = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDCalculate, 0)
      '...de l'incompetence du globmessage Microsoft
    If Titre = "" Then Titre = "Calculatrice"

    Wnd = GBasicGBGlobal_definst.GB.FSystem.FindWindowByName(vbNullString, Titre)
    
    If Wnd <> 0 Then
      GBasicGBGlobal_definst.GB.FSystem.CloseWindow(Wnd)
    End If

End Sub

Private Enum Elabel
  ECalculate
End Enum
End Class
