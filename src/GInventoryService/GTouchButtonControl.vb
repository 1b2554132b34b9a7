' Edits an action button connector's UserTagTable as two kinds of data: a list of GAction entries,
' and a text and a tooltip string for each culture. BindProperties reads the table into three
' in-memory collections and fills the list views. Each edit handler then changes a collection,
' refills its list view and calls UpdateUserTagTableProperty, which rebuilds the whole table from
' the collections. Deleting actions spans two events: DeleteClicking records the selection and
' DeleteClicked removes those actions.
Imports TorvoZo.Design.ActionPadPanelDesigner
Imports TorvoZo.Windows.Forms

Public Class GTouchButtonControl
    Inherits ActionButtonConnectorPropertySheetCtrl

#Region "ROLandDataAcces"
    ''' <summary>
    ''' Looks up a caption in the global message store, using the fixed domain and the enum value as
    ''' the message number.
    ''' </summary>
    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function
#End Region

    ''' <summary>
    ''' Message domain passed to every FindMessage lookup.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 1
    ''' <summary>
    ''' First id of a table key that holds a localized text. The second id is the culture name, and
    ''' the two are joined by AppendIds.
    ''' </summary>
    Private Const _cLocalizedTextTag As String = "localizedtext"
    Private Const _cLocalizedToolTipTag As String = "localizedtooltip"

    ''' <summary>
    ''' True while BindProperties reloads the collections, so UpdateUserTagTableProperty does not
    ''' rewrite the table during that time.
    ''' </summary>
    Private _doNotUpdateUserTagTable As Boolean = False

    ''' <summary>
    ''' Message numbers for the four captions set in OnLoad.
    ''' </summary>
    Private Enum LocalizationEnum
        Actions
        Internationalization
        LocalizedText
        LocalizedToolTip
    End Enum

    ''' <summary>
    ''' Actions in table order, rebuilt on every bind and written back in this order.
    ''' </summary>
    Private _actionsList As New List(Of GAction)
    ''' <summary>
    ''' Holds one entry for every culture enum value. The entries are created in the constructor and
    ''' never added or removed later, and only their Value changes, so indexing by any culture
    ''' always finds an entry.
    ''' </summary>
    Private _localizedTextList As New Dictionary(Of Torvozo.Internationalization.LocalizedCultureEnum, GLocalizedText)
    Private _localizedToolTipList As New Dictionary(Of Torvozo.Internationalization.LocalizedCultureEnum, GLocalizedText)
    ''' <summary>
    ''' Selection captured by DeleteClicking and used up by DeleteClicked.
    ''' </summary>
    Private _selectedItemsBeforeDeletionAction As New List(Of GAction)

    Public Sub New()
        Me.New(String.Empty)
    End Sub

    Sub New(ByVal currentActionPad As String)
        MyBase.New()

        ' This method is required by the Windows Form Designer.
        InitializeComponent()

        ' Seeds an empty entry for each culture, so both list views show every culture even before
        ' any connector is bound.
        For Each l As Torvozo.Internationalization.LocalizedCultureEnum In _
            [Enum].GetValues( _
            GetType(Torvozo.Internationalization.LocalizedCultureEnum))

            _localizedTextList.Add(l, New GLocalizedText(l, String.Empty))
            _localizedToolTipList.Add(l, New GLocalizedText(l, String.Empty))
        Next

        ' All three lists store their data in the connector's single UserTagTable property.
        Me.SetControlProperty(Me.oneToNRelationActions, GetType(ActionButtonConnector).GetProperty("UserTagTable"))
        Me.SetControlProperty(Me.oneToNRelationLocalizedText, GetType(ActionButtonConnector).GetProperty("UserTagTable"))
        Me.SetControlProperty(Me.oneToNRelationLocalizedToolTip, GetType(ActionButtonConnector).GetProperty("UserTagTable"))

        Me.SetLabelControls(Me.labelActions, Me.oneToNRelationActions)
        Me.SetLabelControls(Me.labelLocalizedText, Me.oneToNRelationLocalizedText)
        Me.SetLabelControls(Me.labelLocalizedToolTip, Me.oneToNRelationLocalizedToolTip)

        Me.oneToNRelationLocalizedText.FillListView(Me._localizedTextList.Values)
        Me.oneToNRelationLocalizedToolTip.FillListView(Me._localizedToolTipList.Values)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Captions come from the message store only at run time. In the designer, the labels keep
        ' their own texts.
        If Not Me.DesignMode Then
            Me.labelActions.Text = FindMessage(LocalizationEnum.Actions)
            Me.tabPageInternationalization.Text = FindMessage(LocalizationEnum.Internationalization)
            Me.labelLocalizedText.Text = FindMessage(LocalizationEnum.LocalizedText)
            Me.labelLocalizedToolTip.Text = FindMessage(LocalizationEnum.LocalizedToolTip)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the collections from the connector's table and refreshes the three list views.
    ''' </summary>
    Protected Overrides Sub BindProperties()
        MyBase.BindProperties()

        If TypeOf Me.WorkingObject Is ActionButtonConnector Then
            Dim connector As ActionButtonConnector = DirectCast(Me.WorkingObject, ActionButtonConnector)
            Me._doNotUpdateUserTagTable = True

            ' Get Actions from Property table
            Me._actionsList.Clear()
            ' Blanks the existing objects instead of recreating them, so any culture with no key
            ' in the table ends up empty.
            For Each l As Torvozo.Internationalization.LocalizedCultureEnum In Me._localizedTextList.Keys
                Me._localizedTextList(l).Value = String.Empty
                Me._localizedToolTipList(l).Value = String.Empty
            Next l
            For Each key As String In connector.UserTagTable.Keys
                If Not String.IsNullOrEmpty(key) Then
                    ' Splits a composite key back into its ids. A key built from the localized
                    ' text tag and a culture returns those two parts.
                    Dim ids As String() = GData.GActionPad.SplitIds(key)
                    If ids Is Nothing OrElse ids.Length = 0 Then
                        Continue For
                    End If
                    If (ids(0) = _cLocalizedTextTag OrElse ids(0) = _cLocalizedToolTipTag) Then
                        Dim culture As Torvozo.Internationalization.LocalizedCultureEnum
                        ' A tagged key is expected to carry a culture as its second id. If that id
                        ' does not parse, the value is stored under the culture whose underlying
                        ' value is 0.
                        If Not Torvozo.Helpers.EnumHelper.EnumTryParse(Of Torvozo.Internationalization.LocalizedCultureEnum)( _
                                ids(1), culture) _
                                Then
                            culture = CType(0, Torvozo.Internationalization.LocalizedCultureEnum)
                        End If
                        If ids(0) = _cLocalizedTextTag Then
                            Me._localizedTextList(culture).Value = connector.UserTagTable.Item(key)
                        ElseIf ids(0) = _cLocalizedToolTipTag Then
                            Me._localizedToolTipList(culture).Value = connector.UserTagTable.Item(key)
                        End If
                        Continue For
                    End If
                    ' Remaining keys that GAction recognises become actions. Any other key is
                    ' skipped here, and it disappears at the next UpdateUserTagTableProperty,
                    ' because that method clears the table.
                    If GAction.IsGAction(key) Then
                        Me._actionsList.Add(GAction.GetGAction(key, connector.UserTagTable.Item(key)))
                        Continue For
                    End If
                End If
            Next key

            'Fill Localized List
            Me.oneToNRelationLocalizedText.FillListView(Me._localizedTextList.Values)
            Me.oneToNRelationLocalizedToolTip.FillListView(Me._localizedToolTipList.Values)

            'Fill actions
            Me.oneToNRelationActions.FillListView(Me._actionsList)

            Me._doNotUpdateUserTagTable = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the table, then writes all actions, then the localized texts, then the tooltips.
    ''' Because of the clear, only entries written in this pass remain.
    ''' </summary>
    Private Sub UpdateUserTagTableProperty()
        If Not Me._doNotUpdateUserTagTable AndAlso TypeOf Me.WorkingObject Is ActionButtonConnector Then
            Dim connector As ActionButtonConnector = DirectCast(Me.WorkingObject, ActionButtonConnector)
            'reset existing usertagtable
            connector.UserTagTable.Clear()

            For Each action As GAction In Me._actionsList
                connector.AddUserTagTableEntry(action.UserTagTableKey, action.UserTagTableValue)
            Next action

            For Each localizedText As GLocalizedText In Me._localizedTextList.Values
                'text
                Dim key As String = GData.GActionPad.AppendIds(New String() { _
                                            _cLocalizedTextTag, _
                                            localizedText.Language.ToString})
                ' Only non-empty values are stored. An empty value leaves no key for its culture,
                ' which BindProperties reads back as an empty string.
                If Not localizedText Is Nothing AndAlso _
                        Not String.IsNullOrEmpty(localizedText.Value) Then
                    If connector.ContainsUserTagTableEntry(key) Then
                        connector.ModifyUserTagTableEntry(key, localizedText.Value)
                    Else
                        connector.AddUserTagTableEntry(key, localizedText.Value)
                    End If
                Else
                    If connector.ContainsUserTagTableEntry(key) Then
                        connector.RemoveUserTagTableEntry(key)
                    End If
                End If
            Next localizedText

            ' Tooltips follow the same rule under their own tag, so a culture can have a text
            ' without a tooltip.
            For Each localizedToolTip As GLocalizedText In Me._localizedToolTipList.Values
                'tooltip
                Dim key As String = GData.GActionPad.AppendIds(New String() { _
                                            _cLocalizedToolTipTag, _
                                            localizedToolTip.Language.ToString})
                If Not localizedToolTip Is Nothing AndAlso _
                        Not String.IsNullOrEmpty(localizedToolTip.Value) Then
                    If connector.ContainsUserTagTableEntry(key) Then
                        connector.ModifyUserTagTableEntry(key, localizedToolTip.Value)
                    Else
                        connector.AddUserTagTableEntry(key, localizedToolTip.Value)
                    End If
                Else
                    If connector.ContainsUserTagTableEntry(key) Then
                        connector.RemoveUserTagTableEntry(key)
                    End If
                End If
            Next localizedToolTip
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both localized lists, and the sender decides which collection refills its
    ''' view. The table is rewritten only when the dialog returns OK.
    ''' </summary>
    Private Sub OneToNRelationLocalizedText_OpenClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oneToNRelationLocalizedToolTip.OpenClicked, oneToNRelationLocalizedText.OpenClicked
        If TypeOf sender Is OneToNRelationLocalizedText Then
            Dim oneToNRelationLocalizedTextList As OneToNRelationLocalizedText = DirectCast(sender, OneToNRelationLocalizedText)
            Using formTranslations As New FormTranslation( _
                    DirectCast(oneToNRelationLocalizedTextList.FocusedObject, GLocalizedText))
                formTranslations.Size = New Size(400, 200)
                If formTranslations.ShowDialog(Me.FindForm) = DialogResult.OK Then
                    If oneToNRelationLocalizedTextList Is Me.oneToNRelationLocalizedText Then
                        oneToNRelationLocalizedTextList.FillListView(Me._localizedTextList.Values)
                    ElseIf oneToNRelationLocalizedTextList Is Me.oneToNRelationLocalizedToolTip Then
                        oneToNRelationLocalizedTextList.FillListView(Me._localizedToolTipList.Values)
                    End If
                    Me.UpdateUserTagTableProperty()
                End If
            End Using
        End If
    End Sub

    Private Sub oneToNRelationActions_AddClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oneToNRelationActions.AddClicked
        ' The new action's first argument is the current count. With three actions it gets 3, and
        ' its type starts as Undefined.
        Using dialog As New FormGAction(New GAction(_actionsList.Count, Torvozo.Services.ActionPadActionEnum.Undefined, Nothing))
            dialog.CreateControl()
            If dialog.ShowDialog(Me.FindForm) = DialogResult.OK Then
                Me._actionsList.Add(dialog.GAction)
                Me.oneToNRelationActions.FillListView(Me._actionsList)
                ' Selects the newly added action so the user sees it after the refill.
                Me.oneToNRelationActions.SelectedObjects = New Object() {dialog.GAction}
                Me.UpdateUserTagTableProperty()
            End If
        End Using
    End Sub

    Private Sub oneToNRelationActions_OpenClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oneToNRelationActions.OpenClicked
        If Me.oneToNRelationActions.SelectedObjects.Length = 0 Then
            Exit Sub
        End If
        ' Only the first selected action is edited, even when several are selected. Nothing in
        ' _actionsList is replaced here. The edited object is refilled into the view and
        ' reselected.
        Dim actionToModify As GAction = DirectCast(Me.oneToNRelationActions.SelectedObjects(0), GAction)
        Using dialog As New FormGAction(actionToModify)
            If dialog.ShowDialog(Me.FindForm) = DialogResult.OK Then
                Me.oneToNRelationActions.FillListView(Me._actionsList)
                Me.oneToNRelationActions.SelectedObjects = New Object() {actionToModify}
                Me.UpdateUserTagTableProperty()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Records the non-null selected actions at the start of a delete, so DeleteClicked removes the
    ''' same ones from _actionsList.
    ''' </summary>
    Private Sub oneToNRelationActions_DeleteClicking(ByVal sender As Object, ByVal e As System.EventArgs) Handles oneToNRelationActions.DeleteClicking
        Me._selectedItemsBeforeDeletionAction.Clear()
        If Me.oneToNRelationActions.SelectedObjects.Length > 0 Then
            For Each selectedObject As GAction In Me.oneToNRelationActions.SelectedObjects
                If selectedObject IsNot Nothing Then
                    Me._selectedItemsBeforeDeletionAction.Add(selectedObject)
                End If
            Next
        End If
    End Sub

    Private Sub oneToNRelationActions_DeleteClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles oneToNRelationActions.DeleteClicked
        ' When nothing was captured, for example with an empty selection, the collections and the
        ' table stay unchanged.
        If Me._selectedItemsBeforeDeletionAction.Count = 0 Then
            Exit Sub
        End If
        For Each actionToRemove As GAction In Me._selectedItemsBeforeDeletionAction
            Me._actionsList.Remove(actionToRemove)
        Next actionToRemove
        Me._selectedItemsBeforeDeletionAction.Clear()
        Me.oneToNRelationActions.FillListView(Me._actionsList)
        ' After removal, the first remaining action is selected if one exists. The table is
        ' rewritten even when the list is now empty, which leaves only the localized entries.
        If Me._actionsList.Count > 0 Then
            Me.oneToNRelationActions.SelectedObjects = New Object() {Me._actionsList(0)}
        End If
        Me.UpdateUserTagTableProperty()
    End Sub
End Class
