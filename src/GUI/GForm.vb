' Sizes, centres and titles a form. The instance methods act on Frm, which the caller sets first,
' while the shared centring methods take any form.
Option Explicit
Public Class GForm

Public Frm As System.Windows.Forms.Form

''' <summary>Status bar panel that shows a list's row count (GStatusBar.State).</summary>
Public Enum EStatusBar
  ESBInfo = 1
End Enum

Public Sub CenterScreen()
  CenterScreen(Frm)
End Sub

''' <summary>
''' The division gives a Double that is rounded when stored in an Integer. Example: a 1920 screen
''' and an 801 form give 559.5, stored as 560.
''' </summary>
Public Shared Sub CenterScreen(ByVal frmToCenter As System.Windows.Forms.Form)
  Dim Left As Integer
  Dim Top As Integer
  
  Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - frmToCenter.Width) / 2
  Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - frmToCenter.Height) / 2
  
  frmToCenter.Left = Left
  frmToCenter.Top = Top
  
End Sub

Public Shared Sub CenterParent(ByVal frmToCenter As System.Windows.Forms.Form, ByVal frmParent As System.Windows.Forms.Form)
  Dim Left As Integer
  Dim Top As Integer
  
  Left = frmParent.Left + ((frmParent.Width - frmToCenter.Width) / 2)
  Top = frmParent.Top + ((frmParent.Height - frmToCenter.Height) / 2)
  
  frmToCenter.Left = Left
  frmToCenter.Top = Top
  
End Sub

''' <summary>
''' Sets the form to 800 by 600, then centres it on the primary screen.
''' </summary>
Public Sub Size()
  Frm.Width = 800
  Frm.Height = 600
  
  CenterScreen()
End Sub

Public Sub Title(ByVal application As GPLApplication.ApplicationEnum, ByVal companyLabel As String, ByVal cashDeskModelLabel As String, ByVal userName As String)
  Call Title(application, companyLabel, cashDeskModelLabel, userName, String.Empty)
End Sub

''' <summary>
''' The season label falls back to the season code when empty. Example: title App, cash desk C1,
''' season S, company Co, no model and user U gives "App C1 : S [Co : U]". The EndsWith checks put "
''' : " only between parts that are present, so a missing company gives "[U]".
''' </summary>
Public Sub Title(ByVal application As GPLApplication.ApplicationEnum, ByVal companyLabel As String, ByVal cashDeskModelLabel As String, ByVal userName As String, ByVal cashDeskLabel As String)

  Dim Tmp As String
  Dim SeasonLabel As String

  Tmp = GGPLApplication_definst.GetApplicationTitle(application)

  If Not String.IsNullOrEmpty(cashDeskLabel) Then
     Tmp = Tmp & " " & cashDeskLabel
  End If

  If GBasicGBGlobal_definst.GB.ActiveSeasonLabel = "" Then
    SeasonLabel = GBasicGBGlobal_definst.GB.ActiveSeasonCode
  Else
    SeasonLabel = GBasicGBGlobal_definst.GB.ActiveSeasonLabel
  End If

  If Not String.IsNullOrEmpty(SeasonLabel) Then
     Tmp = Tmp & " " & ":" & " " & SeasonLabel
  End If
  
  ' The bracketed part is added only when at least one of company, model or user is given.
  If String.IsNullOrEmpty(companyLabel) AndAlso String.IsNullOrEmpty(cashDeskModelLabel) AndAlso String.IsNullOrEmpty(userName) Then
     'Nothing to add
  Else
     ' Add Comapny and User
     Tmp = Tmp & " ["
     If Not String.IsNullOrEmpty(companyLabel) Then
        Tmp = Tmp & companyLabel
     End If
     If Not String.IsNullOrEmpty(cashDeskModelLabel) Then
        If Not Tmp.EndsWith(" [") Then Tmp = Tmp & " : "
        Tmp = Tmp & cashDeskModelLabel
     End If
     If Not String.IsNullOrEmpty(userName) Then
        If Not Tmp.EndsWith(" [") Then Tmp = Tmp & " : "
        Tmp = Tmp & userName
     End If
     Tmp = Tmp & "]"
  End If

  Frm.Text = Tmp

End Sub
End Class
