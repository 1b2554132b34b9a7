' Shows a text file in a text box, with buttons to print it or save a copy. The caller sets
' FilePath, FileType and AdditionalTitle before the form loads, because Load and LoadMessage read
' them. Load reads the whole file. If the file has under 32000 characters, it is shown in the box.
' If it is longer, the box shows a message instead and the file is opened in Write.exe.
Option Strict Off
Option Explicit On
Friend Class frmFileExp
	Inherits System.Windows.Forms.Form
  Public FileType As GDeclaration.EFileType
  Public FilePath As String
  Public AdditionalTitle As String

  Private Enum EfrmFileExp
    EcmdOK = 1
    EcmdPrint
    EmsgFileTooLong
    EcmdSaveAs
    EfileFilter
  End Enum
  Private Sub LoadMessage()

    Me.Text = GGlobal.MMessage.FindMessage(27, CShort(FileType)) & IIf(AdditionalTitle = "", "", " - " & AdditionalTitle)

    cmdOK.Text = GGlobal.MMessage.FindMessage(29, EfrmFileExp.EcmdOK)
    cmdPrint.Text = GGlobal.MMessage.FindMessage(29, EfrmFileExp.EcmdPrint)
    cmdSaveAs.Text = GGlobal.MMessage.FindMessage(29, EfrmFileExp.EcmdSaveAs) & "..."
  End Sub
  
  Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
    Me.Close()
  End Sub
  
  Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    ' The printout holds the window title, a blank line, then the text.
    GUI.GGUI.PrintText(Me.Text & vbCrLf & vbCrLf & txtFileExp.Text, txtFileExp.Font, "", False)
    Me.Cursor = System.Windows.Forms.Cursors.Default
  End Sub
  Private Sub cmdSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveAs.Click
    Dim dlgSave As New SaveFileDialog
    With dlgSave
      .Filter = GGlobal.MMessage.FindMessage(29, EfrmFileExp.EfileFilter) & " (*.txt)|*.txt"
      .CheckPathExists = True
      .OverwritePrompt = True
      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        ' Copies the file at FilePath, not the box's text, so files too long to show still save in
        ' full.
        If Not UpgradeSupport.GBasicGBGlobal_definst.GB.CopyFile(FilePath, .FileName, False) Then
          GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
        End If
      Else
      End If
    End With
  End Sub
  
  Private Sub frmFileExp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Try
      Dim fileSize As Integer
      ' The starting size becomes the minimum, so the form can only grow.
      Me.MinimumSize = Me.Size
      LoadMessage()

      With New System.IO.StreamReader(FilePath, True)
        Dim str As String = .ReadToEnd()
        .Close()
        fileSize = str.Length
        ' Counts decoded characters, not bytes.
        If fileSize < 32000 Then
          txtFileExp.Text = str
        End If
      End With
      cmdSaveAs.Enabled = fileSize > 0
      cmdPrint.Enabled = (fileSize > 0) And (System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0)
      ' A 40000-character file leaves the box empty here, so this branch runs. An empty file gives
      ' fileSize 0 and skips it.
      If fileSize > 0 And txtFileExp.Text = "" Then
        txtFileExp.Text = GGlobal.MMessage.FindMessage(29, EfrmFileExp.EmsgFileTooLong)
        Shell("Write.exe """ & FilePath & """", AppWinStyle.MaximizedFocus)
      End If
    Catch ex As Exception
      ' Errors raised after the text is filled, such as from Shell, leave the form unchanged and
      ' show no message.
      If txtFileExp.Text = "" Then
        cmdSaveAs.Enabled = False
        cmdPrint.Enabled = False
        MsgBox(ex.Message, MsgBoxStyle.Exclamation)
      End If
    End Try
  End Sub
End Class
