' Dialog for editing proxy, web service URL, catalog credentials and the log option. The
' constructor fills the controls from My.Settings and GGlobal's catalog state. OK validates the
' proxy URL and writes the values back. It then calls GGlobal.InitWs and persists My.Settings only
' if that call does not throw UriFormatException. The Test button builds its own ContractorService
' from the current control values and reports the server version, without touching stored settings
' or GGlobal.
Imports GWSDTACommon
Friend Class frmConfig
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.CheckBox_proxy.Checked = My.Settings.UseProxy
        Me.GroupBox_proxy.Enabled = My.Settings.UseProxy

        Me.TextBox_proxyUrl.Text = My.Settings.Proxy_url
        Me.TextBox_proxyUser.Text = My.Settings.Proxy_user
        Me.TextBox_proxyPass.Text = My.Settings.Proxy_pass

        If My.Settings.UrlHistory IsNot Nothing Then
            ' The upper bound is Count - 1, so a history of 3 gives indices 0 to 2, and an empty
            ' history gives a zero-length array.
            Dim url(My.Settings.UrlHistory.Count - 1) As String
            My.Settings.UrlHistory.CopyTo(url, 0)
            Me.ComboBox_wsUrl.Items.AddRange(url)
        End If
        Me.ComboBox_wsUrl.Text = My.Settings.ws_add

        ' Items are the GCatalogSettings objects themselves; the selection handler casts
        ' SelectedItem back to that type.
        Me.ComboBox_clientID.Items.AddRange(GGlobal.CatalogSettings.ToArray)
        If GGlobal.SelectedCatalogSetting IsNot Nothing Then
            ' Assigning Text shows the saved ClientID even when it matches no item in the list.
            Me.ComboBox_clientID.Text = GGlobal.SelectedCatalogSetting.ClientID
            Me.TextBox_login.Text = GGlobal.SelectedCatalogSetting.Login
            Me.TextBox_pass.Text = GGlobal.SelectedCatalogSetting.Password
            Me.TextBox_contractorId.Text = GGlobal.SelectedCatalogSetting.ContractorID
        ElseIf Me.ComboBox_clientID.Items.Count > 0 Then
            ' Setting SelectedIndex raises SelectedIndexChanged, so the handler fills login,
            ' password and contractor ID from the first entry.
            Me.ComboBox_clientID.SelectedIndex = 0
        End If
        Me.CheckBox_log.Checked = My.Settings.ShowLog

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' A proxy URL is required only when the proxy is enabled; returning here leaves the dialog
        ' open with nothing written.
        If Me.CheckBox_proxy.Checked And Me.TextBox_proxyUrl.Text = "" Then
            MessageBox.Show("Proxy url is required", "Invalid settings", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return
        End If

        My.Settings.Proxy_url = Me.TextBox_proxyUrl.Text
        My.Settings.Proxy_user = Me.TextBox_proxyUser.Text
        My.Settings.UseProxy = Me.CheckBox_proxy.Checked

        My.Settings.Proxy_pass = TextBox_proxyPass.Text
        ' With no current selection, a new GCatalogSettings is created from the fields; otherwise
        ' the existing object is edited in place.
        If GGlobal.SelectedCatalogSetting Is Nothing Then
            GGlobal.SelectedCatalogSetting = _
                   New GCatalogSettings(Me.ComboBox_clientID.Text, Me.TextBox_login.Text, _
                                             Me.TextBox_pass.Text, Me.TextBox_contractorId.Text)

        Else
            GGlobal.SelectedCatalogSetting.ClientID = Me.ComboBox_clientID.Text
            GGlobal.SelectedCatalogSetting.Login = Me.TextBox_login.Text
            GGlobal.SelectedCatalogSetting.Password = Me.TextBox_pass.Text
            GGlobal.SelectedCatalogSetting.ContractorID = Me.TextBox_contractorId.Text

        End If
        GGlobal.WSUrl = ComboBox_wsUrl.Text

        My.Settings.ws_add = Me.ComboBox_wsUrl.Text

        If My.Settings.UrlHistory Is Nothing Then
            My.Settings.UrlHistory = New System.Collections.Specialized.StringCollection

        End If
        ' The history gains only exact-text URLs it does not already hold, so choosing a listed
        ' URL adds no duplicate.
        If Not My.Settings.UrlHistory.Contains(ComboBox_wsUrl.Text) Then
            My.Settings.UrlHistory.Add(ComboBox_wsUrl.Text)

        End If
        My.Settings.ShowLog = Me.CheckBox_log.Checked

        Try
            ' InitWs runs before Save, so an UriFormatException skips saving and closing. Only
            ' that exception type is caught here.
            GGlobal.InitWs()
            My.Settings.Save()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As UriFormatException
            MessageBox.Show("Incorrect url", "Invalid settings", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ComboBox_clientID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_clientID.SelectedIndexChanged

        ' The selected item is read as a GCatalogSettings, and its stored credentials replace
        ' whatever is in the text fields.
        Dim cs As GCatalogSettings = CType(Me.ComboBox_clientID.SelectedItem, GCatalogSettings)
        Me.TextBox_contractorId.Text = cs.ContractorID
        Me.TextBox_login.Text = cs.Login
        Me.TextBox_pass.Text = cs.Password
    End Sub

    Private Sub CheckBox_proxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_proxy.CheckedChanged

        ' The proxy fields stay editable only while the proxy checkbox is checked.
        Me.GroupBox_proxy.Enabled = Me.CheckBox_proxy.Checked

    End Sub

    Private Function TestConnexion() As GWSDTACommon.Version
        Try
            Dim ws As New ContractorService
            ws.Url = Me.ComboBox_wsUrl.Text
            ' A Timeout of -1 means the call waits with no time limit.
            ws.Timeout = -1

            If Me.CheckBox_proxy.Checked Then
                ' The second argument makes local addresses bypass the proxy.
                ws.Proxy = New System.Net.WebProxy(Me.TextBox_proxyUrl.Text, True)
                ws.Proxy.Credentials = New System.Net.NetworkCredential(Me.TextBox_proxyUser.Text, Me.TextBox_proxyPass.Text)
            End If

            ' The header carries the same four values that OK stores in the selected catalog
            ' setting.
            ws.AuthenticationHeaderValue = New AuthenticationHeader
            With ws.AuthenticationHeaderValue
                .ClientId = Me.ComboBox_clientID.Text
                .ContractorId = Me.TextBox_contractorId.Text
                .UserName = Me.TextBox_login.Text
                .Password = Me.TextBox_pass.Text
            End With
            Return ws.GetVersion
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Private Sub Button_test_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_test.Click

        Me.Cursor = Cursors.WaitCursor
        Dim v As GWSDTACommon.Version = TestConnexion()
        If v Is Nothing Then
            MessageBox.Show("Connection failed", "Connection", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Connection succeeded" & vbCrLf & "System: " & v.ContractorSystemVersion, "Connection", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
        ' The wait cursor stays until the message box is dismissed.
        Me.Cursor = Cursors.Default

    End Sub
End Class
