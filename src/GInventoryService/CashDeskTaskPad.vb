' Cash desk task pad that shows topic links for action pads and preferences, plus two admin-only
' links that import action pads. The constructor looks up the cashier from the login, restricts
' tabs and panels by role and permission, then fills icons, captions, counts and link targets in
' that order. Counts come from an ODBC COUNT query and from the number of .ini files in three
' local folders. A topic link raises DoubleClick carrying a slash-joined path, while an import
' link runs a bulk import, reports the outcome in a message box and recounts.
Imports TorvoZo.Windows.Forms
Imports TorvoZo.Resources
Imports TorvoZo.Resources.CashDeskServices
Imports GData

Partial Public Class CashDeskTaskPad
  Inherits TaskPadControl
  '-------------------------------------------------------------------------------
  Private Const _cLocalizationDomain As Integer = 7

  Private Const _cUpdateSystemActionPads As Integer = 0
  Private Const _cLoadActionPadsFromFolder As Integer = 1
  '-------------------------------------------------------------------------------
  Private Const _cUpdateComplete As Integer = 2
  ''' <summary>
  ''' Message indexes 2 and 3 in the localization domain, shown after an import succeeds or fails.
  ''' </summary>
  Private Const _cUpdateError As Integer = 3
  '-------------------------------------------------------------------------------
  Private _cashier As GCashier = Nothing
  '-------------------------------------------------------------------------------
  Private _imageActionPad As Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ActionPad", 16, 16)
  ''' <summary>
  ''' Only the preference icon is loaded through ResourceAccessor instead of ResourceAccessorNew.
  ''' All four bitmaps are fetched at 16x16 when the control is created, even if the cashier never
  ''' sees them.
  ''' </summary>
  Private _imagePreference As Image = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences", 16, 16)
  Private _imageSystemActionPad As Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ActionPad", 16, 16)
  Private _imageFolderActionPad As Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ActionPad", 16, 16)
  '-------------------------------------------------------------------------------
  Public Sub New(ByVal login As Torvozo.Services.LoginView)
    '-------------------------------------------------------------------------
    InitializeComponent()
    '-------------------------------------------------------------------------
    _cashier = GetGCashier(login.UserId)
    ' An unknown cashier, or one with neither admin flag, is limited to the General tab.
    If (_cashier Is Nothing OrElse ((Not _cashier.IsAdmin AndAlso Not _cashier.IsSuperAdmin))) Then
      TabPages = DisplayedTabPages.General
    End If
    '-------------------------------------------------------------------------
    'TaskPad
    '-------------------------------------------------------------------------
    PanelActionPads.Visible = If(_cashier Is Nothing, False, _cashier.Allow("SCDIActionPad"))
    ' These permission keys are the same ones the Set* methods check, so a hidden panel also gets
    ' no icon, caption or count.
    PanelPreferences.Visible = If(_cashier Is Nothing, False, _cashier.Allow("SCDIPreference"))
    '-------------------------------------------------------------------------
    'Init TaskPad
    '-------------------------------------------------------------------------
    SetTopicIcons(_cashier)
    SetTopicName(_cashier)
    ' SetTopicQty opens a database connection, so an ODBC failure there is raised out of the
    ' constructor.
    SetTopicQty(_cashier)
    SetTopicLink()
  End Sub
  '-------------------------------------------------------------------------------
  Private Sub SetTopicIcons(ByVal cashier As GCashier)
    'TaskPad
    If (Not cashier Is Nothing AndAlso cashier.Allow("SCDIActionPad")) Then pictureBoxActionPad.Image = _imageActionPad
    If (Not cashier Is Nothing AndAlso cashier.Allow("SCDIPreference")) Then pictureBoxProfile.Image = _imagePreference
    ' The two import links depend on the role flags rather than on Allow keys.
    If (Not cashier Is Nothing AndAlso (cashier.IsAdmin OrElse cashier.IsSuperAdmin)) Then pictureSystemActionPad.Image = _imageSystemActionPad
    If (Not cashier Is Nothing AndAlso (cashier.IsAdmin OrElse cashier.IsSuperAdmin)) Then pictureFolderActionPad.Image = _imageFolderActionPad
  End Sub
  '-------------------------------------------------------------------------------
  Private Sub SetTopicName(ByVal cashier As GCashier)
    'TaskPad
    If (Not cashier Is Nothing AndAlso cashier.Allow("SCDIActionPad")) Then linkLabelActionPads.Text = MyGMessage.FindMessage(2, 3)
    If (Not cashier Is Nothing AndAlso cashier.Allow("SCDIPreference")) Then linkLabelPreferences.Text = MyGMessage.FindMessage(2, 4)
    If (Not cashier Is Nothing AndAlso (cashier.IsAdmin OrElse cashier.IsSuperAdmin)) Then labelUpdateSystemActionPads.Text = MyGMessage.FindMessage(_cLocalizationDomain, 0)
    If (Not cashier Is Nothing AndAlso (cashier.IsAdmin OrElse cashier.IsSuperAdmin)) Then labelLoadActionPadsFromFolder.Text = MyGMessage.FindMessage(_cLocalizationDomain, 1)
  End Sub
  '-------------------------------------------------------------------------------
  Private Sub SetTopicQty(ByVal cashier As GCashier)
    ' The DSN and the basic user's credentials form the connection string. Open is called before
    ' the Try, so the Finally only runs once the connection is open.
    Dim odbcConnection As New Data.Odbc.OdbcConnection("DSN=" & MyGData.DSN & ";UID=" & MyGBasic.UserName & ";PWD=" & MyGBasic.Password)
    odbcConnection.Open()
    Try
      ' Counts ActionPad rows for the current company. The WHERE clause puts the VBtoSQLEgal
      ' output straight after the column name, so that text must supply the comparison, and
      ' ConvertSQL adapts the statement before it runs. The connection is opened even when this
      ' permission is denied.
      If (Not cashier Is Nothing AndAlso cashier.Allow("SCDIActionPad")) Then labelQtyActionPads.Text = New Data.Odbc.OdbcCommand(GBasic.GMDB.ConvertSQL("SELECT COUNT(*) FROM ActionPad WHERE [CompanyCode] " & GGInventoryService.MyInstance.Company.Code.VBtoSQLEgal()), odbcConnection).ExecuteScalar.ToString
    Finally
      odbcConnection.Close()
    End Try
    If (Not cashier Is Nothing AndAlso cashier.Allow("SCDIPreference")) Then
      Dim preferencesCount As Integer = 0
      ' Builds GLocalPath\LOCALINI\<season>\GUISALE\<company>. For example, "C:\G", season "S1"
      ' and company "01" give "C:\G\LOCALINI\S1\GUISALE\01".
      Dim path As String = System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(MyGBasic.GLocalPath, "LOCALINI"), MyGBasic.ActiveSeasonCode), "GUISALE"), MyGData.CompanyCode.Value)
      Dim pathUser As String = System.IO.Path.Combine(path, "User")
      Dim pathCashDeskModel As String = System.IO.Path.Combine(path, "CashDeskModel")
      '-----------------------------------------------------------------------
      For Each folderPath As String In {path, pathCashDeskModel, pathUser}
        ' Only top-level *.ini files are counted, and a missing folder adds nothing. With 2 files
        ' in the company folder, no CashDeskModel folder and 3 files in User, the total is 5.
        If (System.IO.Directory.Exists(folderPath)) Then
          preferencesCount += System.IO.Directory.GetFiles(folderPath, "*.ini").Length
        Else 'Aktueller Pfad existiert nicht (z.B. CashDeskModel)
          '-------------------------------------------------------------------
        End If
        '-----------------------------------------------------------------------
      Next
      ' Without the preference permission this label keeps its designer text.
      labelQtyPreferences.Text = preferencesCount.ToString
    End If
    '---------------------------------------------------------------------------
  End Sub

  Private Sub SetTopicLink()
    ' The Tag holds the message (2,0)/(2,2)/(2,3) path. Its last part is the same message used as
    ' this link's caption in SetTopicName, and linkLabel_LinkClicked forwards it to the host.
    linkLabelActionPads.Tag = MyGMessage.FindMessage(2, 0) & "/" & MyGMessage.FindMessage(2, 2) & "/" & MyGMessage.FindMessage(2, 3)
    linkLabelPreferences.Tag = MyGMessage.FindMessage(2, 0) & "/" & MyGMessage.FindMessage(2, 2) & "/" & MyGMessage.FindMessage(2, 4)
  End Sub
  '-------------------------------------------------------------------------------
  'Event Handler
  '-------------------------------------------------------------------------------
  Private Sub linkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkLabelPreferences.LinkClicked, linkLabelActionPads.LinkClicked
    ' The handler is shared by both topic links, so the clicked label is taken from sender.
    If (TypeOf sender Is LinkLabel) Then
      Dim label As LinkLabel = sender
      '-----------------------------------------------------------------------
      label.LinkVisited = True
      ' Raises the control's DoubleClick with a LayoutEventArgs whose property string is the Tag
      ' path, letting a host listening on this control open that topic.
      OnDoubleClick(New LayoutEventArgs(Me, label.Tag.ToString))
    End If
  End Sub
  '-------------------------------------------------------------------------------
  Private Sub labelActionPads_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles labelUpdateSystemActionPads.LinkClicked, labelLoadActionPadsFromFolder.LinkClicked
    ' The sender decides the import: the folder link imports from a chosen directory, and the
    ' other link imports from the model.
    If (sender Is labelLoadActionPadsFromFolder) Then
      ' Cancelling returns before the import and before the recount at the end.
      If (FolderBrowserDialog.ShowDialog(Me.FindForm) = DialogResult.Cancel) Then Return
      '-------------------------------------------------------------------------
      If (MyGData.ImportActionPadsFromFolderForAllCompanies(FolderBrowserDialog.SelectedPath)) Then
        StandardMessageBox.Show(Me.FindForm, MyGMessage.FindMessage(_cLocalizationDomain, _cUpdateComplete), GApplicationService.MyInstance.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else
        StandardMessageBox.Show(Me.FindForm, MyGMessage.FindMessage(_cLocalizationDomain, _cUpdateError), GApplicationService.MyInstance.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      End If
    Else
      'Import systemweiter ActionPads
      If (MyGData.ImportActionPadsFromModelForAllCompanies()) Then
        StandardMessageBox.Show(Me.FindForm, MyGMessage.FindMessage(_cLocalizationDomain, _cUpdateComplete), GApplicationService.MyInstance.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else
        ' Only the model import failure appends MyGData.Error to the message.
        StandardMessageBox.Show(Me.FindForm, MyGMessage.FindMessage(_cLocalizationDomain, _cUpdateError) & vbCrLf & MyGData.Error.ToString, GApplicationService.MyInstance.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      End If
    End If
    ' Recounts after either import so the action pad quantity reflects newly imported rows.
    SetTopicQty(_cashier)
  End Sub
  '-------------------------------------------------------------------------------
  Private Sub linkLabel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles labelLoadActionPadsFromFolder.MouseEnter, labelUpdateSystemActionPads.MouseEnter, linkLabelPreferences.MouseEnter, linkLabelActionPads.MouseEnter
    ' Marking a link visited on hover switches it to the visited colour as a highlight. This
    ' handler is shared by all four links.
    If (TypeOf sender Is LinkLabel) Then
      Dim linkLabel As LinkLabel = sender
      '------------------------------------------------------------------------
      linkLabel.LinkVisited = True
    End If
  End Sub
  '-------------------------------------------------------------------------------
  Private Sub linkLabel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles labelLoadActionPadsFromFolder.MouseLeave, labelUpdateSystemActionPads.MouseLeave, linkLabelPreferences.MouseLeave, linkLabelActionPads.MouseLeave
    ' Clears the visited state on leave, which also undoes the flag set by linkLabel_LinkClicked.
    If (TypeOf sender Is LinkLabel) Then
      Dim linkLabel As LinkLabel = sender
      '------------------------------------------------------------------------
      linkLabel.LinkVisited = False
    End If
  End Sub
End Class
