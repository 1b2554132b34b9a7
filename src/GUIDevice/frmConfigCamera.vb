' Shows a modal dialog where the user picks a webcam, previews it in picCapture and opens its
' format and source dialogs, then hands back the chosen device index. ShowConfig passes the
' starting index in. The Load handler fills the combo and selects the matching device. That
' selection runs the SelectedIndexChanged handler, which stops the old device and starts a preview
' of the new one. UpdateContext enables OK, Format and Source only while a preview is running.
Option Explicit On 
Option Strict On
Imports GData.GLanguage
Imports GUI
Imports GDevice.GFrameworkDevice
Imports GDevice.GDeclaration
Imports SelraLia
Imports System.Collections.Generic
Imports GUI.GDeclaration

Partial Public Class frmConfigCamera
   Inherits Form

   Public Enum ELabel
      Title
      cmdFormat
      cmdSource
      ErrCapConnect
   End Enum


   Private Const MyDomain As Integer = 22

   Private _webcam As WebCamDevice
   Private _initialIndex As Integer

   ''' <summary>
   ''' On cancel this returns False and leaves indexWebCam unchanged. On OK it writes the previewing
   ''' device's index, or -1 when no device connected.
   ''' </summary>
   Public Shared Function ShowConfig(ByRef indexWebCam As Integer) As Boolean
      Dim ref As New frmConfigCamera
      With ref
         ._initialIndex = indexWebCam
         If .ShowDialog() <> DialogResult.OK Then
            Return False
         End If
         If ._webcam IsNot Nothing Then
            indexWebCam = ._webcam.Index
         Else
            indexWebCam = -1
         End If
      End With
      Return True
   End Function


   Private Sub LoadMessage()
      Me.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.Title)
      Me.cmdFormat.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.cmdFormat)
      Me.cmdSource.Text = GGlobal.MMessage.FindMessage(MyDomain, ELabel.cmdSource)
      Me.cmdOk.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
      Me.cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
   End Sub

   Private Sub frmConfigCamera_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      LoadMessage()
      Me.cmdFormat.Enabled = False
      Me.cmdSource.Enabled = False

      Me.cboDriver.Items.AddRange(WebCamDevice.GetAllDevices)

      If Me.cboDriver.Items.Count > 0 Then
         For Each wc As WebCamDevice In Me.cboDriver.Items
            If wc.Index = Me._initialIndex Then
               ' Setting SelectedItem raises SelectedIndexChanged, which starts the preview for
               ' this device.
               Me.cboDriver.SelectedItem = wc
               Exit For
            End If
         Next
         ' No device matched the initial index, for example when -1 was passed in, so the first
         ' device is used.
         If Me.cboDriver.SelectedIndex < 0 Then
            Me.cboDriver.SelectedIndex = 0
         End If
      End If

      ' Read-only users can preview but cannot confirm, because UpdateContext returns early and
      ' never re-enables OK.
      If GGlobal.ReadOnlyUser Then
         Me.cmdOk.Enabled = False
      End If

      UpdateContext()
   End Sub

   Private Sub cmdFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFormat.Click
      Me._webcam.ShowDialogVideoFormat()
   End Sub
   Private Sub cmdSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSource.Click
      Me._webcam.ShowDialogVideoSource()
   End Sub

   Private Sub cboDriver_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDriver.SelectedIndexChanged
      ' The previous device is stopped before switching, so only one device drives the preview.
      If Me._webcam IsNot Nothing Then
         Me._webcam.Stop()
         Me._webcam = Nothing
      End If

      If Me.cboDriver.SelectedIndex < 0 Then
         UpdateContext()
         Return
      End If

      Me._webcam = DirectCast(Me.cboDriver.SelectedItem, WebCamDevice)
      ' If the connection fails, the field is cleared so the buttons disable and ShowConfig would
      ' report -1.
      If Not Me._webcam.ShowWindow(Me.picCapture) Then
         MsgBox(GGlobal.MMessage.FindMessage(MyDomain, ELabel.ErrCapConnect) & " " & Me._webcam.Name)
         Me._webcam = Nothing
      End If

      UpdateContext()
   End Sub

   Private Sub UpdateContext()
      If GGlobal.ReadOnlyUser Then
         Exit Sub
      End If
      Dim b As Boolean = (Me._webcam IsNot Nothing)
      Me.cmdOk.Enabled = b
      Me.cmdFormat.Enabled = b
      Me.cmdSource.Enabled = b
   End Sub

End Class
