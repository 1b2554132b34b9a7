' Shows the application's modal dialogs through MsgBox. Display picks a fixed dialog from an
' ETypeMessageBox value and fetches its text and title from the global message catalogue, using
' the message-box domain and ELabel values as indices. The other methods show text supplied by the
' caller with a fixed icon and set of buttons, and return the button that was clicked.
Option Explicit On
Option Strict On

Imports GDeclaration 'ajout

Public Class GMessageBox

    ' --- types enumerés propres à GMessageBox ---
    Private Enum ELabel
        ' --- libellés des messages ---
        ELDelete = 0 'libellés des messages
        ELNoImplemented1
        ELNoImplemented2
        ELExit
        ELCancel
        ELTitleConfirm
        ELTitle
    End Enum

    ' Fonction d'affichage d'un message en fonction de son type
    Public Shared Function Display(ByRef MType As ETypeMessageBox) As MsgBoxResult
        Dim msg As String
        Dim Title As String
        ' All confirmation cases share the ELTitleConfirm title and make the second button (No)
        ' the default, so pressing Enter declines. A type not listed here leaves the result at
        ' zero, which matches no button.
        Select Case MType
            Case ETypeMessageBox.ETMBDelete
                msg = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELDelete))
                Title = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELTitleConfirm))
                Display = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo _
                        Or MsgBoxStyle.DefaultButton2, Title)
            Case ETypeMessageBox.ETMBNoImplemented
                ' The not-implemented notice reads only the second of its two labels and offers OK
                ' alone.
                msg = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELNoImplemented2))
                Dim MTitle As String = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELTitle))
                Display = MsgBox(msg, MsgBoxStyle.Information, MTitle)
            Case ETypeMessageBox.ETMBExit
                msg = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELExit))
                Title = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELTitleConfirm))
                Display = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo _
                        Or MsgBoxStyle.DefaultButton2, Title)
            Case ETypeMessageBox.ETMBCancel
                msg = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELCancel))
                Title = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDMessageBox, CInt(ELabel.ELTitleConfirm))
                Display = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo _
                        Or MsgBoxStyle.DefaultButton2, Title)
        End Select
    End Function

    Public Shared Function Question(ByRef Message As String, ByRef Title As String, _
                Optional ByRef DefaultButton As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
        Dim msgResult As Integer

        ' The styles are added rather than Or-ed. With DefaultButton2 the value is 32 + 4 + 256 =
        ' 292. The default OkOnly adds zero, which leaves Yes as the default button.
        msgResult = MsgBox(Message, CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo _
                + DefaultButton, MsgBoxStyle), Title)
        Question = CType(msgResult, MsgBoxResult)
    End Function

    Public Shared Function QuestionWithCancel(ByRef Message As String, ByRef Title As String) As MsgBoxResult
        Dim msgResult As Integer

        msgResult = MsgBox(Message, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, Title)

        QuestionWithCancel = CType(msgResult, MsgBoxResult)
    End Function

    Public Shared Sub Exclamation(ByRef Message As String, ByRef Title As String)
        ' Nothing is returned, because OK is the only choice.
        MsgBox(Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Title)
    End Sub

    Public Shared Sub Information(ByRef Message As String, ByRef Title As String)
        MsgBox(Message, MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Title)
    End Sub

    Public Shared Function RetryCancel(ByRef Message As String, ByRef Title As String) As MsgBoxResult
        Dim msgResult As Integer

        ' OkCancel (1) Or YesNo (4) gives 5, the Retry/Cancel button set, so the result is Retry
        ' or Cancel.
        msgResult = MsgBox(Message, MsgBoxStyle.Information Or MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo, Title)
        RetryCancel = CType(msgResult, MsgBoxResult)
    End Function

End Class
