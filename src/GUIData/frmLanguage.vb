Imports GDta
Imports GBasic
Imports GData
Imports GData.GDeclaration
Imports GUI

Friend Class frmLanguage

    ''' <summary>
    ''' Values are indexes into the texts of message 157.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ELFraLanguage = 3
    End Enum

    ' ###########################################################################################
    ' Name: Display
    ' Goal: this function view the form modally
    ' Return: boolean: OK->true , Cancel->false
    ' ###########################################################################################
    Public Function Display() As Boolean
        ' View Form
        ShowDialog()
        ' return answer
        Display = (DialogResult = DialogResult.OK)
    End Function

    ' ###########################################################################################
    ' Name: cmdCancel_Click
    ' Goal: when user clicks cancel command
    ' Parameters: eventSender - command button where user clicked
    '             eventArgs   - event parameters
    ' ###########################################################################################
    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click
        ' close the form and inform cancel
        DialogResult = DialogResult.Cancel
        ' cmdCancel is also the form's CancelButton, so Escape gives the same Cancel result.
        Me.Close()
    End Sub

    ' ###########################################################################################
    ' Name: cmdOK_Click
    ' Goal: when user clicks OK command
    ' Parameters: eventSender - command button where user clicked
    '             eventArgs   - event parameters
    ' ###########################################################################################
    Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOK.Click
        Dim lang As String
        ' Save new language
        Dim ini As New GBasic.GConfig
        ' OK is only enabled while an item is selected, so SelectedItems always has an item 0
        ' here. Tag holds the GItem whose Code is the language number as text, which is converted
        ' back to EListLanguage.
        lang = GD.GetLanguageString(CType(CType(ListViewLang.SelectedItems.Item(0).Tag, GBasic.GItem).Code, EListLanguage))
        ' inform answer OK
        DialogResult = DialogResult.OK
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' save the language in file
        ini.Init(GB.GPath + "\Ini\GBasic.ini")
        ini.WriteString("Database", "Language", lang)
        ' The settings file and GB.Language are both updated before the company data is reloaded.
        GB.Language = lang
        GD.InitCompanies()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list must be filled before UpdateContext so that the preselected language already
    ''' enables OK.
    ''' </summary>
    Private Sub frmLanguage_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' load message
        LoadMessage()
        ' load language list
        LoadLanguageList()
        ' update context
        UpdateContext()
    End Sub

    ' ###########################################################################################
    ' Name: LoadMessage
    ' Goal: load messages
    ' ###########################################################################################
    Private Sub LoadMessage()
        ' set form caption
        Me.Text = MMessage.FindMessage(157)
        cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
    End Sub

    ' ###########################################################################################
    ' Name: LoadLanguageList
    ' Goal: load language, all languages type
    ' ###########################################################################################
    Private Sub LoadLanguageList()
        ' clear list View
        ListViewLang.Items.Clear()
        ' Define ListView format
        ' Standard View
        ListViewLang.View = View.Details
        ' Label can not be edited
        ListViewLang.LabelEdit = False
        ' Not possible move columns
        ListViewLang.AllowColumnReorder = False
        ' No checkboxes
        ListViewLang.CheckBoxes = False
        ' Complet row can be selected
        ListViewLang.FullRowSelect = True
        ' Grid lines
        ListViewLang.GridLines = False
        ' Sorting ...
        ListViewLang.Sorting = SortOrder.None
        ' define Headers
        ListViewLang.Columns.Add(MMessage.FindMessage(157, ELabel.ELFraLanguage), ListViewLang.Width - 5, HorizontalAlignment.Left)
        ' no header
        ListViewLang.HeaderStyle = ColumnHeaderStyle.None

        ' Sorting is None, so the items appear in this order.
        AddLanguageItem(EListLanguage.fr)
        AddLanguageItem(EListLanguage.es)
        AddLanguageItem(EListLanguage.en)
        AddLanguageItem(EListLanguage.de)
        AddLanguageItem(EListLanguage.pt)
        AddLanguageItem(EListLanguage.da)
        AddLanguageItem(EListLanguage.it)
    End Sub

    Private Sub AddLanguageItem(ByVal lang As EListLanguage)
        Dim itemList As GItem
        Dim item As ListViewItem
        itemList = New GItem(CStr(CInt(lang)), "", GD.MMessage.FindMessage(67, CInt(lang)))
        ' The enum value doubles as the image index, so each EListLanguage value must equal the
        ' position of its flag in ImageListLang.
        item = New ListViewItem(itemList.Label, CInt(lang))
        item.Tag = itemList
        ListViewLang.Items.Add(item)
        ' Only the item for the current GB.Language is preselected. If none matches, nothing is
        ' selected and OK stays disabled until the user picks one.
        If lang = GD.GetLanguageFromString(GB.Language) Then
            item.Selected = True
        End If
    End Sub

    Private Sub UpdateContext()
        cmdOK.Enabled = ListViewLang.SelectedItems.Count > 0
    End Sub

    Private Sub ListViewLang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewLang.SelectedIndexChanged
        UpdateContext()
    End Sub
End Class
