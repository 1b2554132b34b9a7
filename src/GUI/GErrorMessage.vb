' Shows a GError to the user in one of three ways: the frmError dialog with details and a log
' path, a plain message box whose icon depends on the error level, or a Yes/No prompt asking
' whether to continue. Captions and labels come from the global message catalog under the
' error-message domain, indexed by the private label enum.
Option Explicit
Public Class GErrorMessage

''' <summary>
''' Each value is the index passed to FindMessage, so reordering these members changes which text is
''' fetched.
''' </summary>
Private Enum ELabel
  ELTitle
  ELInfo
  ELTech
  ELTitleAdvert
  ELContinu
End Enum

'-------------------------------------------------------------------------------
'Sub : Display
'-------------------------------------------------------------------------------
'Cette sub permet d'afficher le GError
'-------------------------------------------------------------------------------
'Liste des Paramètres
'
'          LogPath  : Chemin et fichier du fichier log
'
'-------------------------------------------------------------------------------
Public Shared Sub Display(ByVal Error_Renamed As GBasic.GError, Optional ByVal WithDetails As Boolean = True, _
                   Optional ByVal LogPath As String = "", Optional ByVal Title As String = "", Optional ByVal Owner As System.Windows.Forms.IWin32Window = Nothing)

  Dim Frm As frmError

  Frm = New frmError
  
  ' With details, the form receives the error, the log path and an optional caption, and is shown
  ' modally. Otherwise a MsgBox is built from the catalog texts.
  If WithDetails Then
    Frm.AllowDetails = True
    Frm.LogPath = LogPath
    ' Affector l'objet Error a la Form
    Frm.ErrorObject = Error_Renamed
    ' A title given replaces the window's caption; the window is modal to Owner when one is given.
    If Title <> "" Then Frm.Text = Title
    Frm.ShowDialog(Owner)
  Else
    Dim MessageTitle As String
    Dim MessageInfos As String
    MessageTitle = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELInfo)
    MessageInfos = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELTitle)
    
    ' ELError adds the Question flag to the Critical style, while other levels show Critical only.
    ' In both cases a non-empty Info follows a blank line, prefixed by the ELInfo label, and the
    ' ELTitle text is the caption.
    If (Error_Renamed.Level = GBasic.GDeclaration.EErrorLevel.ELError) Then
      If (Error_Renamed.Info <> "") Then
         ' display some infos in the additionnal message
         MsgBox(Error_Renamed.message.Message & vbCrLf & vbCrLf & MessageTitle & " " & Error_Renamed.Info, MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, MessageInfos)
      Else
         ' no infos
         MsgBox(Error_Renamed.message.Message, MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, MessageInfos)
      End If
    Else
      If (Error_Renamed.Info <> "") Then
         ' display some infos in the additionnal message
         MsgBox(Error_Renamed.message.Message & vbCrLf & vbCrLf & MessageTitle & " " & Error_Renamed.Info, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, MessageInfos)
      Else
         ' no infos
         MsgBox(Error_Renamed.message.Message, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, MessageInfos)
      End If
    End If
  End If
  
End Sub

''' <summary>
''' Returns Yes or No from a prompt whose text ends with the ELContinu label, under the
''' ELTitleAdvert caption. Example: Info "X" gives the message, a blank line, the ELInfo label and
''' X, a blank line, then the continue text.
''' </summary>
Public Shared Function DisplayAdvertWithContinu(ByVal Error_Renamed As GBasic.GError) As MsgBoxResult
  Dim Titre As String
  Dim TitreAdvert As String
  Dim Continu As String
  Dim MessageTitle As String
  
  Titre = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELInfo)
  Continu = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELContinu)

  TitreAdvert = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELTitleAdvert)

  If (Error_Renamed.Info <> "") Then
    MessageTitle = Error_Renamed.message.Message & vbCrLf & vbCrLf & Titre & " " & Error_Renamed.Info & vbCrLf & vbCrLf & Continu
  Else
    MessageTitle = Error_Renamed.message.Message & vbCrLf & vbCrLf & Continu
  End If

  DisplayAdvertWithContinu = MsgBox(MessageTitle, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, TitreAdvert)

End Function

Public Shared Sub DisplaySingleMessage(ByVal M As String)
  Dim Titre As String
  Dim MessageInfos As String
  
  Titre = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELInfo)
  MessageInfos = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELTitle)

  MsgBox(M, MsgBoxStyle.Exclamation, MessageInfos)
  
End Sub
End Class
