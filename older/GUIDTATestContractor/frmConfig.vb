' Edits and persists the connection settings for a contractor web service: proxy, service URL with
' its history, catalog credentials and log display. The constructor fills the controls from
' My.Settings and from the shared CatalogSettings and SelectedCatalogSetting values. OK writes the
' control values back to those same shared values, calls InitWs, and only then saves My.Settings
' and closes. The test button checks the values as typed, through a separate service instance,
' without saving anything.
Imports System.Windows.Forms
Imports System.Net

Friend Class frmConfig


#Region "CONSTRUCTORS"

    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.CheckBox_proxy.Checked = My.Settings.UseProxy
        Me.GroupBox_proxy.Enabled = My.Settings.UseProxy
        Me.TextBox_proxyUrl.Text = My.Settings.Proxy_url
        Me.TextBox_proxyUser.Text = My.Settings.Proxy_user
        Me.TextBox_proxyPass.Text = My.Settings.Proxy_pass
        ' The history may be Nothing until the OK handler has stored a first URL, so the combo
        ' then only gets the last saved address.
        If My.Settings.UrlHistory IsNot Nothing Then
            Dim arr(My.Settings.UrlHistory.Count - 1) As String
            My.Settings.UrlHistory.CopyTo(arr, 0)
            Me.ComboBox_wsUrl.Items.AddRange(arr)
        End If
        Me.ComboBox_wsUrl.Text = My.Settings.ws_add

        Me.ComboBox_clientID.Items.AddRange(CatalogSettings.ToArray)
        If SelectedCatalogSetting IsNot Nothing Then
            Me.ComboBox_clientID.Text = SelectedCatalogSetting.ClientID
            Me.TextBox_login.Text = SelectedCatalogSetting.Login
            Me.TextBox_pass.Text = SelectedCatalogSetting.Password
            Me.TextBox_contractorId.Text = SelectedCatalogSetting.ContractorID
        ElseIf Me.ComboBox_clientID.Items.Count > 0 Then
            Me.ComboBox_clientID.SelectedIndex = 0
        End If

        Me.CheckBox_log.Checked = My.Settings.ShowLog

    End Sub

#End Region

#Region "EVENT HANDLERS"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        If Me.CheckBox_proxy.Checked And Me.TextBox_proxyUrl.Text = "" Then
            MessageBox.Show("Proxy url is required", "Invalid settings", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        My.Settings.Proxy_url = Me.TextBox_proxyUrl.Text
        My.Settings.Proxy_user = Me.TextBox_proxyUser.Text
        My.Settings.UseProxy = Me.CheckBox_proxy.Checked
        My.Settings.Proxy_pass = Me.TextBox_proxyPass.Text

        ' Without a current setting, a new one is built from the typed values; otherwise the
        ' existing object is edited in place.
        If SelectedCatalogSetting Is Nothing Then
            SelectedCatalogSetting = New GCatalogSettings(Me.ComboBox_clientID.Text, TextBox_login.Text, TextBox_pass.Text, Me.TextBox_contractorId.Text)
        Else
            SelectedCatalogSetting.ClientID = Me.ComboBox_clientID.Text
            SelectedCatalogSetting.Login = TextBox_login.Text
            SelectedCatalogSetting.Password = TextBox_pass.Text
            SelectedCatalogSetting.ContractorID = Me.TextBox_contractorId.Text
        End If

        WSUrl = Me.ComboBox_wsUrl.Text
        My.Settings.ws_add = Me.ComboBox_wsUrl.Text

        If My.Settings.UrlHistory Is Nothing Then My.Settings.UrlHistory = New System.Collections.Specialized.StringCollection
        ' Contains keeps the history free of exact duplicates; a URL that differs only in case or
        ' a trailing slash is stored again.
        If Not My.Settings.UrlHistory.Contains(Me.ComboBox_wsUrl.Text) Then My.Settings.UrlHistory.Add(Me.ComboBox_wsUrl.Text)

        My.Settings.ShowLog = Me.CheckBox_log.Checked

        ' Every setting above is already assigned in memory before InitWs runs. If InitWs throws
        ' UriFormatException, Save and Close are skipped and the dialog stays open for correction.
        Try
            InitWs()
            My.Settings.Save()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As UriFormatException
            MessageBox.Show("Incorrect url", "Invalid settings", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ComboBox_clientID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_clientID.SelectedIndexChanged
        ' SelectedItem is taken to be a GCatalogSettings, as the combo is filled only from
        ' CatalogSettings. Text typed by hand does not raise this event, so the boxes keep their
        ' values.
        Dim CurCat As GCatalogSettings = Me.ComboBox_clientID.SelectedItem
        Me.TextBox_contractorId.Text = CurCat.ContractorID
        Me.TextBox_login.Text = CurCat.Login
        Me.TextBox_pass.Text = CurCat.Password
    End Sub

    Private Sub CheckBox_proxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_proxy.CheckedChanged
        Me.GroupBox_proxy.Enabled = Me.CheckBox_proxy.Checked
    End Sub

#End Region

#Region "MISC FUNCTIONS"

    ''' <summary>
    ''' Uses only the current control values, not the saved settings, so a configuration can be
    ''' tried before OK. Any exception becomes Nothing, so the caller cannot tell a bad URL from a
    ''' rejected login.
    ''' </summary>
    Private Function TestConnexion() As GWSDTACommon.Version
        Try
            Dim ws As New GWSDTACommon.ContractorService
            ws.Url = Me.ComboBox_wsUrl.Text
            ' A timeout of -1 means the call waits with no time limit.
            ws.Timeout = -1
            If Me.CheckBox_proxy.Checked Then
                ' The True argument lets local addresses bypass the proxy.
                ws.Proxy = New Net.WebProxy(Me.TextBox_proxyUrl.Text, True)
                ws.Proxy.Credentials = New Net.NetworkCredential(Me.TextBox_proxyUser.Text, Me.TextBox_proxyPass.Text)
            End If

            ' Authentication 
            ws.AuthenticationHeaderValue = New GWSDTACommon.AuthenticationHeader
            With ws.AuthenticationHeaderValue
                .ClientId = Me.ComboBox_clientID.Text
                .ContractorId = Me.TextBox_contractorId.Text
                .UserName = Me.TextBox_login.Text
                .Password = Me.TextBox_pass.Text
            End With

            Return ws.GetVersion()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


#End Region

    Private Sub Button_test_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_test.Click
        ' The call runs synchronously on the UI thread, so the form does not respond until
        ' GetVersion returns or fails.
        Me.Cursor = Cursors.WaitCursor
        Dim Result As GWSDTACommon.Version = TestConnexion()
        If Result Is Nothing Then
            MessageBox.Show("Connection failed", "Connection", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Connection succeeded" & vbNewLine & "System: " & Result.ContractorSystemVersion, "Connection", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Me.Cursor = Cursors.Default
    End Sub

End Class
