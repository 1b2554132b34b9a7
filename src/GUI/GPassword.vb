' Asks for a password through a new frmPassword on each call, passes this instance to the dialog
' and records whether the dialog was cancelled.
Option Strict On
Option Explicit On 

Public Class GPassword

    Public Login As String
    Public Password As String
    Public Newpassword As String
    Public Changed As Boolean
    Public canceled As Boolean


    Public Sub Ask(ByVal AllowChange As Boolean, Optional ByVal Title As String = "")
        Dim PassForm As New frmPassword
        ' Differs from AskWithLogin only in the False second argument. Each call overwrites
        ' canceled.
        canceled = PassForm.ShowMe(Me, False, AllowChange, Title) = DialogResult.Cancel
    End Sub

    Public Sub AskWithLogin(ByVal AllowChange As Boolean, Optional ByVal Title As String = "")
        Dim PassForm As New frmPassword
        canceled = PassForm.ShowMe(Me, True, AllowChange, Title) = DialogResult.Cancel
    End Sub


    '/////////////////////////////////////////////////////////////////////////////
    '//   Constructeur de la classe
    '/////////////////////////////////////////////////////////////////////////////
    Private Sub Class_Initialize_Renamed()
        ' Login is not reset here, so it starts as Nothing.
        canceled = False
        Changed = False
        Password = ""
        Newpassword = ""

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
