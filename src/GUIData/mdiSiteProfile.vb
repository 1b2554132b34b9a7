''' <summary>
''' Edits one site profile: a code, a label, a server per database and two photo folders. On Load it
''' either seeds a new profile from the current company's database configuration (when Create is
''' set) or fetches the one named by SiteProfileCode. It then builds one SPFrame per group box, and
''' each frame copies profile values into its controls. Every edit sets Modify and calls
''' UpdateContext, which enables OK only when the user may update and all fields are valid. OK
''' copies the controls back through each frame's UpdateData and then adds or updates the profile,
''' so Create and SiteProfileCode must be set before the form loads.
''' </summary>
Public Class mdiSiteProfile

  'local variable(s) to hold property value(s)
  Public Create As Boolean         'Property variable to set the form to modification or to add a new one

  ''' <summary>
  ''' Read by Load to find the profile to edit when Create is False; UpdateSiteProfile overwrites it
  ''' with the profile's code as held before the controls are copied in.
  ''' </summary>
  Public SiteProfileCode As String
  ''' <summary>
  ''' UpdateContext does nothing until this is set at the end of Load. Filling the controls during
  ''' Load raises change events while _frames is still Nothing.
  ''' </summary>
  Private _formLoaded As Boolean  'Used to know the state of the form
  ''' <summary>
  ''' Set by every edit handler and reset at the end of Load, so the filling done by Load is not
  ''' counted as an edit.
  ''' </summary>
  Private Modify As Boolean        'Used to control the modification state
  Private SiteProfile As GData.GSiteProfile
  Private _heatings As List(Of GData.GCoderHeating)

  Private MDIKey As String 'Used for the MDI management
  Private AllowUpd As Boolean      'To know if the user is allow to update the form
  Private _frames As List(Of SPFrame)

  ''' <summary>
  ''' Shared by all instances, so the server list is fetched once and reused by later editors.
  ''' </summary>
  Private Shared _SqlServerInstances As String()

  ''' <summary>
  ''' Looks up this form's texts in message group 250 by ELabel value; it is Shared so that SPFrame
  ''' can call it.
  ''' </summary>
  Private Shared Function FindMsg(ByVal num As ELabel) As String
    Return GGlobal.MMessage.FindMessage(250, num)
  End Function

  Private ReadOnly Property SqlServerInstances() As String()
    Get
      ' Fetched lazily on first use, since it is only needed when a server combo is opened.
      If _SqlServerInstances Is Nothing Then
        _SqlServerInstances = GBasic.GSQLServer.GetAvailableServerNames
      End If
      Return _SqlServerInstances
    End Get
  End Property

  Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
    Me.Close()
  End Sub

  Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
    Dim error_ As New GUI.GErrorMessage
    Dim Ret As Boolean = True

    ' When nothing changed, Ret stays True and OK just closes without saving.
    If Modify Then    'Pas de modification, pas de recalcul
      GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor

      ' The profile must carry the control values before AddNew or Update writes it.
      UpdateSiteProfile()

      If Create Then   'Creation
        Ret = SiteProfile.AddNew(True)
      Else 'Update
        Ret = SiteProfile.Update(True)
      End If

      GGlobal.mdiMainForm.Cursor = Cursors.Default

    End If

    If Ret Then
      ' Cleared before Close so that Closing does not ask whether to discard the changes.
      Modify = False
      Me.Close()
    Else
      ' On failure the form stays open and the user's edits are kept.
      GUI.GErrorMessage.Display(GD.Error, True, "", "", Nothing)
    End If

  End Sub

  ''' <summary>
  ''' The editor is a child of the main window from its creation, as the other editors are: made a
  ''' child only once shown (in Load), Mono keeps its first window, which outlives the closed form.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
    Me.MdiParent = GGlobal.mdiMainForm
  End Sub

  Private Sub mdiSiteProfile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    ' Uses the main window's counter as this form's key, then increments it so each editor gets
    ' its own key. For example, counter 7 gives Str " 7", trimmed to "7", and the counter becomes
    ' 8.
    MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
    GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
    GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
    GGlobal.mdiMainForm.CenterMDI(Me)

    If Create Then
      InitProfileFromCurrentConfig()
    Else
      SiteProfile = GData.GSiteProfile.Find(SiteProfileCode)
      ' Load's own cursor reset at the end is skipped by Exit Sub, so it is done here.
      If SiteProfile Is Nothing Then
        GUI.GErrorMessage.Display(GD.Error, True, "", "", Nothing)
        Me.Close()
        GGlobal.mdiMainForm.Cursor = Cursors.Default
        Exit Sub
      End If
    End If
    ' Decides whether OK can ever be enabled, whether the title shows the read-only suffix and
    ' whether Closing asks before discarding.
    AllowUpd = GGlobal.UI.Cashier.Allow("SGDSiteProfileUpd")

    ' A new profile takes its code from mskCode. An existing one shows it in a label, but mskCode
    ' is still filled so that the non-empty check passes and UpdateSiteProfile writes the same
    ' code back.
    If Create Then
      lblCodeValue.Visible = False
      mskCode.Visible = True
    Else
      lblCodeValue.BackColor = SystemColors.Control
      lblCodeValue.Visible = True
      mskCode.Visible = False
      With SiteProfile
        lblCodeValue.Text = .Code
        mskCode.Text = .Code
        mskLabel.Text = .Label
      End With
    End If

    LoadIcon()
    LoadMessage()
    ' Must run before _formLoaded is set, because UpdateContext loops over _frames.
    InitFrames()

    _formLoaded = True
    UpdateContext()

    ' UpdateFrame in InitFrames sets control texts, and their handlers set Modify.
    Modify = False

    WindowState = FormWindowState.Maximized

    GGlobal.mdiMainForm.Cursor = Cursors.Default

  End Sub

  Private Sub mdiSiteProfile_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
    If Create Then
      mskCode.Focus()
    Else
      mskLabel.Focus()
    End If
  End Sub

  Private Sub mdiSiteProfile_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    Dim MsgBox_Renamed As New GUI.GMessageBox

    ' Asks only about unsaved edits to an existing profile the user may update; unsaved edits to a
    ' new profile are dropped without asking. Answering No cancels the close and leaves the form
    ' registered.
    If Modify And Not Create And AllowUpd Then
      If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
        e.Cancel = True
        Exit Sub
      End If
    End If

    If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
      GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
    End If

    ' With the return-to-list option on, and no form of this type reported open, the editor hides
    ' and the profile list is shown.
    If GGlobal.UI.ReturnList AndAlso Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
      Me.Hide()
      GGlobal.ShowFormList(GetType(frmSiteProfileList))
    End If

  End Sub

  Private Sub LoadIcon()
  End Sub

  Private Sub LoadMessage()
    If Create Then
      Text = FindMsg(ELabel.Caption)
    Else
      ' An existing profile's title also shows its code; the read-only suffix below is appended in
      ' both cases.
      Text = FindMsg(ELabel.Caption) + " - " + SiteProfile.Code
    End If
    If Not AllowUpd Then
      Text = Text + " " + GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
    End If

    lblCode.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
    lblLabel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)

    cmdOK.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
    cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

    fraId.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUIdentification)
    fraSHR.Text = FindMsg(ELabel.fraSHR)

    lblCRMPhoto.Text = FindMsg(ELabel.lblPhotoPath)
    lblSHRPhoto.Text = FindMsg(ELabel.lblGSharedPath)
    lblCRMServer.Text = FindMsg(ELabel.lblServer)
    ' All four database frames share the same server label text.
    lblGSLServer.Text = FindMsg(ELabel.lblServer)
    lblSTKServer.Text = FindMsg(ELabel.lblServer)
    lblDTAServer.Text = FindMsg(ELabel.lblServer)

  End Sub

  Private Sub UpdateContext()

    If _formLoaded Then
      Dim ret As Boolean

      ret = AllowUpd
      ' And, not AndAlso, so IsFieldValid runs for every field even after one fails, and each
      ' invalid field's label gets marked.
      ret = ret And GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
      ret = ret And GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)

      For Each f As SPFrame In _frames
        ' Each frame's UpdateContext also enables or disables its controls, so it must run for
        ' every frame.
        ret = ret And f.UpdateContext()
      Next

      cmdOK.Enabled = ret

    End If

  End Sub

  Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
    Modify = True
    UpdateContext()
  End Sub

  Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
    Modify = True
    UpdateContext()
  End Sub

  Private Sub chkEnabled_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCRM.CheckedChanged, chkDTA.CheckedChanged, chkGSL.CheckedChanged, chkSHR.CheckedChanged, chkSTK.CheckedChanged
    Modify = True
    UpdateContext()
  End Sub

  Private Sub cmbServer_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCRMServer.TextChanged, cmbDTAServer.TextChanged, cmbGSLServer.TextChanged, cmbSTKServer.TextChanged
    Modify = True
    UpdateContext()
  End Sub

  Private Sub txtPhoto_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCRMPhoto.TextChanged, txtSHRPhoto.TextChanged
    Modify = True
    UpdateContext()
  End Sub

  ''' <summary>
  ''' Set once the first drop-down has filled all four server combos, so later drop-downs do not
  ''' reload them.
  ''' </summary>
  Private bt As Boolean
  Private Sub cmbServer_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCRMServer.DropDown, cmbDTAServer.DropDown, cmbGSLServer.DropDown, cmbSTKServer.DropDown
    ' Opening any one server combo fills all four at once, with the wait cursor shown while the
    ' server list may be fetched.
    If Not bt Then
      Me.Cursor = Cursors.WaitCursor
      LoadComboServer(cmbCRMServer)
      LoadComboServer(cmbDTAServer)
      LoadComboServer(cmbGSLServer)
      LoadComboServer(cmbSTKServer)
      Me.Cursor = Cursors.Default
      bt = True
    End If
  End Sub

  Private Sub LoadComboServer(ByVal cmb As ComboBox)
    cmb.Items.Clear()
    cmb.Items.AddRange(Me.SqlServerInstances)
  End Sub

  Private Sub InitFrames()
    _frames = New List(Of SPFrame)

    _frames.Add(New SPFrame(GData.GDeclaration.EDatabaseDescriptor.DallaBex, fraCRM, chkCRM, lblCRMServer, cmbCRMServer, lblCRMPhoto, txtCRMPhoto, cmdCRMPhotoBrowse))
    _frames.Add(New SPFrame(GData.GDeclaration.EDatabaseDescriptor.GSale, fraGSL, chkGSL, lblGSLServer, cmbGSLServer))
    _frames.Add(New SPFrame(GData.GDeclaration.EDatabaseDescriptor.GStock, fraSTK, chkSTK, lblSTKServer, cmbSTKServer))
    _frames.Add(New SPFrame(GData.GDeclaration.EDatabaseDescriptor.GDTA, fraDTA, chkDTA, lblDTAServer, cmbDTAServer))
    ' The shared photo frame has no server controls; MakeSpecial leaves them Nothing, and SPFrame
    ' skips them.
    _frames.Add(SPFrame.MakeSpecial(SPFrame.ESpecial.SharedPhoto, fraSHR, chkSHR, lblSHRPhoto, txtSHRPhoto, cmdSHRPhotoBrowse))

    For Each f In _frames
      f.InitFrame()
      ' Copies the profile into each frame's controls; with _formLoaded still False, the resulting
      ' change events only set Modify.
      f.UpdateFrame(SiteProfile)
    Next
  End Sub

  Private Sub UpdateSiteProfile()
    SiteProfileCode = SiteProfile.Code

    With SiteProfile
      .Code = mskCode.Text
      .Label = mskLabel.Text
      For Each f As SPFrame In _frames
        ' Each frame adds, overwrites or removes its own item, or sets its path, in the same
        ' profile object.
        f.UpdateData(SiteProfile)
      Next
    End With

  End Sub

  Private Sub cmdCRMPhotoBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCRMPhotoBrowse.Click
    Dim path As String = SelectFolder(txtCRMPhoto.Text)
    ' SelectFolder returns Nothing on cancel, which leaves the text unchanged.
    If Not String.IsNullOrEmpty(path) Then
      txtCRMPhoto.Text = path
    End If

  End Sub

  Private Sub cmdSHRPhotoBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSHRPhotoBrowse.Click
    Dim path As String = SelectFolder(txtSHRPhoto.Text)
    If Not String.IsNullOrEmpty(path) Then
      txtSHRPhoto.Text = path
    End If
  End Sub

  Private Function SelectFolder(ByVal existingPath As String) As String

    With GUI.GGUI.FolderBrowserDialogMyNetworkPlaces
      .ShowNewFolderButton = False
      ' Preselects the current text only when it passes CheckUNCPath; otherwise the dialog keeps
      ' its previous selection.
      If GGlobal.CheckUNCPath(existingPath) Then
        .SelectedPath = existingPath
      End If
      If .ShowDialog = Windows.Forms.DialogResult.OK Then
        Return .SelectedPath
      End If
    End With
    Return Nothing

  End Function

  ''' <summary>
  ''' Seeds a new profile with the global shared path and, for each of the four databases, one
  ''' enabled SQL Server item. An item is added only when the company's DSN exists and uses the SQL
  ''' Server driver; any other driver adds nothing, and that frame starts unchecked.
  ''' </summary>
  Private Sub InitProfileFromCurrentConfig()
    'Shared phot

    SiteProfile = New GData.GSiteProfile
    SiteProfile.SharedDataPath = GD.GSharedPath

    Dim dsn As GBasic.GDsn

    'DTA
    dsn = GDta.GGDta.GetDatabaseConfigurator.GetDSN(GGlobal.UI.Company.Code.Value)
    If dsn IsNot Nothing AndAlso dsn.Type = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
      Dim item As New GData.GSiteProfileItem
      item.ItemType = GData.GDeclaration.EDatabaseDescriptor.GDTA
      item.ServerName = dsn.SQLServer
      item.Enabled = True
      item.DatabaseType = GData.GDeclaration.EProfileItemDatabaseType.SQLServer

      SiteProfile.Items.Add(item)
    End If

    'STK
    dsn = GStock.GGStock.GetDatabaseConfigurator().GetDSN(GGlobal.UI.Company.Code.Value)
    If dsn IsNot Nothing AndAlso dsn.Type = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
      Dim item As New GData.GSiteProfileItem
      item.ItemType = GData.GDeclaration.EDatabaseDescriptor.GStock
      item.ServerName = dsn.SQLServer
      item.Enabled = True
      item.DatabaseType = GData.GDeclaration.EProfileItemDatabaseType.SQLServer

      SiteProfile.Items.Add(item)
    End If

    'GGC
    Dim conf As GBasic.IDatabaseConfigurator = (New DallaBex.GGCGlobal).GGC
    dsn = conf.GetDSN(GGlobal.UI.Company.Code.Value)
    If dsn IsNot Nothing AndAlso dsn.Type = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
      Dim item As New GData.GSiteProfileItem
      item.ItemType = GData.GDeclaration.EDatabaseDescriptor.DallaBex
      item.ServerName = dsn.SQLServer
      item.Enabled = True
      item.DatabaseType = GData.GDeclaration.EProfileItemDatabaseType.SQLServer

      ' The CRM photo path is copied only when the CRM DSN qualifies, so it stays unset otherwise.
      SiteProfile.CRMPhotoPath = conf.PhotoPath

      SiteProfile.Items.Add(item)
    End If

    'GSL
    dsn = CType((New GSale.GSLGlobal).GSL, GBasic.IDatabaseConfigurator).GetDSN(GGlobal.UI.Company.Code.Value)
    If dsn IsNot Nothing AndAlso dsn.Type = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
      Dim item As New GData.GSiteProfileItem
      item.ItemType = GData.GDeclaration.EDatabaseDescriptor.GSale
      item.ServerName = dsn.SQLServer
      item.Enabled = True
      item.DatabaseType = GData.GDeclaration.EProfileItemDatabaseType.SQLServer

      SiteProfile.Items.Add(item)
    End If
  End Sub

  ''' <summary>
  ''' Values are message numbers within group 250, passed to FindMsg.
  ''' </summary>
  Private Enum ELabel
    Caption = 0

    fraSHR = 1

    lblServer = 2
    lblPhotoPath = 3
    chkEnabled = 4

    lblGSharedPath = 5

  End Enum

  ''' <summary>
  ''' Ties one group box's checkbox to either a database item type or a special setting. It handles
  ''' loading from the profile, saving to it and validating, and any control it was not given is
  ''' Nothing.
  ''' </summary>
  Friend Class SPFrame

    Public Enum ESpecial As Integer
      SharedPhoto = 0
    End Enum

    ''' <summary>
    ''' Meaningful only when _isSpecial is True; _itemType is then left at its default value and
    ''' ignored.
    ''' </summary>
    Private _special As ESpecial
    Private _isSpecial As Boolean = False
    Private _itemType As GData.GDeclaration.EDatabaseDescriptor
    Private _fra As GroupBox
    Private _chk As CheckBox
    Private _lblServer As Label
    Private _cmbServer As ComboBox
    Private _lblPhoto As Label
    Private _txtPhoto As TextBox
    Private _cmdBrowsePhoto As Button

    Public Sub New( _
    ByVal databaseType As GData.GDeclaration.EDatabaseDescriptor, _
    ByVal fra As GroupBox, ByVal chk As CheckBox, ByVal lblServer As Label, ByVal cmbServer As ComboBox)
      ' Builds a database frame without photo controls.
      Me.New(databaseType, fra, chk, lblServer, cmbServer, Nothing, Nothing, Nothing)
    End Sub

    Public Sub New( _
    ByVal itemType As GData.GDeclaration.EDatabaseDescriptor, _
    ByVal fra As GroupBox, ByVal chk As CheckBox, _
    ByVal lblServer As Label, ByVal cmbServer As ComboBox, _
    ByVal lblPhoto As Label, ByVal txtPhoto As TextBox, ByVal cmdBrowsePhoto As Button)
      _itemType = itemType
      _fra = fra
      _chk = chk
      _lblServer = lblServer
      _cmbServer = cmbServer
      _lblPhoto = lblPhoto
      _txtPhoto = txtPhoto
      _cmdBrowsePhoto = cmdBrowsePhoto
    End Sub

    ''' <summary>
    ''' Used only by MakeSpecial, which fills in the fields itself.
    ''' </summary>
    Private Sub New()
      'Nothing yet
    End Sub

    Public Shared Function MakeSpecial(ByVal special As ESpecial, _
      ByVal fra As GroupBox, ByVal chk As CheckBox, _
      ByVal lblPhoto As Label, ByVal txtPhoto As TextBox, ByVal cmdBrowsePhoto As Button) As SPFrame

      Dim f As New SPFrame
      f._isSpecial = True
      f._special = special
      f._fra = fra
      f._chk = chk
      f._lblPhoto = lblPhoto
      f._txtPhoto = txtPhoto
      f._cmdBrowsePhoto = cmdBrowsePhoto
      Return f

    End Function

    ''' <summary>
    ''' Unchecked shared photo saves "". For a database, checked finds or creates the item and
    ''' overwrites its server, enabled flag and type; unchecked removes the item. For example,
    ''' unchecking the GSale frame of a profile that has a GSale item removes that item from Items.
    ''' </summary>
    Public Sub UpdateData(ByVal siteProfile As GData.GSiteProfile)
      If _isSpecial Then
        Select Case _special
          Case ESpecial.SharedPhoto
            If _chk.Checked Then
              siteProfile.SharedDataPath = GGlobal.CleanPath(_txtPhoto.Text)
            Else
              siteProfile.SharedDataPath = ""
            End If
        End Select
      Else
        Dim item As GData.GSiteProfileItem = siteProfile.FindItem(_itemType)

        If _chk.Checked Then
          If item Is Nothing Then
            'Create
            item = New GData.GSiteProfileItem
            siteProfile.Items.Add(item)
          End If
          'Update
          item.ItemType = _itemType
          item.ServerName = _cmbServer.Text.Trim
          item.Enabled = True
          item.DatabaseType = GData.GDeclaration.EProfileItemDatabaseType.SQLServer
        Else
          If item IsNot Nothing Then
            siteProfile.Items.Remove(item)
          End If
        End If

        ' The CRM photo path follows the CRM checkbox: it is cleaned when checked and emptied when
        ' not.
        If _itemType = GData.GDeclaration.EDatabaseDescriptor.DallaBex Then
          If _chk.Checked Then
            siteProfile.CRMPhotoPath = GGlobal.CleanPath(_txtPhoto.Text)
          Else
            siteProfile.CRMPhotoPath = ""
          End If
        End If
      End If
    End Sub

    ''' <summary>
    ''' Shared photo is checked exactly when SharedDataPath is non-empty. A database frame with no
    ''' item is unchecked and its server cleared, while its photo text is left as it was.
    ''' </summary>
    Public Sub UpdateFrame(ByVal siteProfile As GData.GSiteProfile)
      If _isSpecial Then
        Select Case _special
          Case ESpecial.SharedPhoto
            _chk.Checked = Not String.IsNullOrEmpty(siteProfile.SharedDataPath)
            _txtPhoto.Text = siteProfile.SharedDataPath
        End Select
      Else
        Dim item As GData.GSiteProfileItem = siteProfile.FindItem(_itemType)
        If item IsNot Nothing Then
          _chk.Checked = item.Enabled
          _cmbServer.Text = item.ServerName

          If _itemType = GData.GDeclaration.EDatabaseDescriptor.DallaBex Then
            _txtPhoto.Text = siteProfile.CRMPhotoPath
          End If
        Else
          _chk.Checked = False
          _cmbServer.Text = ""
        End If
      End If
    End Sub

    ''' <summary>
    ''' Enables each control the frame has according to its checkbox. Only checked fields are
    ''' validated: the server must be non-blank and the photo path must pass CheckUNCPath. For
    ''' unchecked fields IsFieldValid(True) clears any earlier invalid mark, so an unchecked frame
    ''' always returns True.
    ''' </summary>
    Public Function UpdateContext() As Boolean
      Dim ret As Boolean = True
      If _lblPhoto IsNot Nothing Then
        _lblPhoto.Enabled = _chk.Checked
      End If
      If _lblServer IsNot Nothing Then
        _lblServer.Enabled = _chk.Checked
      End If
      If _cmdBrowsePhoto IsNot Nothing Then
        _cmdBrowsePhoto.Enabled = _chk.Checked
      End If
      If _cmbServer IsNot Nothing Then
        _cmbServer.Enabled = _chk.Checked
        If _chk.Checked Then
          ret = ret And GU.IsFieldValid(_cmbServer.Text.Trim <> "", _lblServer)
        Else
          GU.IsFieldValid(True, _lblServer)
        End If
      End If
      If _txtPhoto IsNot Nothing Then
        _txtPhoto.Enabled = _chk.Checked
        If _chk.Checked Then
          ret = ret And GU.IsFieldValid(GGlobal.CheckUNCPath(_txtPhoto.Text), _lblPhoto)
        Else
          GU.IsFieldValid(True, _lblPhoto)
        End If
      End If

      Return ret

    End Function

    Public Sub InitFrame()
      ' Every frame's checkbox gets the same text.
      _chk.Text = mdiSiteProfile.FindMsg(ELabel.chkEnabled)

      If _isSpecial Then
        Select Case _special
          Case ESpecial.SharedPhoto
            _fra.Text = mdiSiteProfile.FindMsg(ELabel.fraSHR)
        End Select
      Else
        ' Database frames take their title from the descriptor of their item type.
        _fra.Text = GD.FindMsgDatabaseDescriptor(_itemType)
      End If
    End Sub


  End Class


End Class
