' Looks up message text for a fixed domain and a code through MMessage.FindMessage and, when
' CleanMsg is set, passes it through the translator's GetCleanMessage; the error variant cleans by
' default and the plain-message variant does not.
Option Strict Off
Option Explicit On
Imports GBasic.GStringEx
Imports GDeclaration

Friend Class GMMsg
    Public Function GetGlobalErrMessage(ByRef Code As ERunGlobalErrMsg, Optional ByRef CleanMsg As Boolean = True) As String
        'Optional parameter for changing defaults
        GetGlobalErrMessage = GetMessage(54, Code, CleanMsg)
    End Function
    Public Function GetGlobalMessage(ByRef Code As EGlobalMessage, Optional ByRef CleanMsg As Boolean = False) As String
        'Optional parameter for changing defaults
        GetGlobalMessage = GetMessage(56, Code, CleanMsg)
    End Function
    Private Function GetMessage(ByRef domain As Short, ByRef Code As Short, ByRef CleanMsg As Boolean) As String
        Dim tmp1 As String
        Dim tmp2 As String
        tmp1 = MMessage.FindMessage(domain, Code)
        If CleanMsg Then
            tmp2 = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(tmp1)
        Else
            tmp2 = tmp1
        End If
        GetMessage = tmp2
    End Function
End Class
