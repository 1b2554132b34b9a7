' Wraps the delete-list dialog. AddItem fills its list, Init links the form back to this object,
' and Show opens it modally and returns the dialog result.
Option Explicit
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Public Class GDeleteList

Private frm As frmDeleteList
Public ObjectCode As String
Public EnableDelete As Boolean
Public Tabul As Short
Public ShowCheckBox As Boolean
Public CheckBoxlabel As String
Public Checked As Boolean

Public Sub New()
  EnableDelete = True
  ShowCheckBox = False
  Checked = False
  frm = New frmDeleteList
End Sub

Public Function Show() As System.Windows.Forms.DialogResult
  Show = frm.ShowDialog()
End Function

''' <summary>
''' Splits S at its first colon. S is ByRef, so the caller also gets the formatted text. Example:
''' "AB:Name" becomes "AB" padded to Tabul characters, followed by ":Name", because the label keeps
''' the colon.
''' </summary>
Public Sub AddItem(ByRef S As String)
  Dim P As Short
  Dim Code As String
  Dim Label As String
  
  P = InStr(S, ":")
  
  If P > 0 Then
    Code = Left(S, P - 1)
    Label = Mid(S, P)
    S = Formatlst(Code, Label)
  End If
  
  frm.lst.Items.Add(S)
End Sub

Public Sub Init()
  frm.DeleteList = Me
  EnableDelete = True
End Sub

Private Function Formatlst(ByRef Code As String, ByRef Label As String) As String
  If Tabul = 0 Then Tabul = 22
  Formatlst = Left(VB6.Format(Code, "!" & New String("@"c, Tabul)), Tabul) & Label
End Function
End Class
