Imports TorvoZo.Windows.Forms
Imports Torvozo.Internationalization

Partial Class OneToNRelationAction
    Inherits OneToNRelation

    ''' <summary>
    ''' Creates a new instance of the control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Template for localization of text elements.
    ''' </summary>
    ''' <remarks>
    ''' This region must be copied 1:1 to all forms that have localized text.
    ''' </remarks>
#Region "Localization"
    ''' <summary>
    ''' Localization domain of this class.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 13
    ''' <summary>
    ''' Enumeration of text elements associated to local IDs.
    ''' </summary>
    Private Enum LocalizationEnum
        ''' <summary>
        ''' The members are numbered from 0 and that number is the local ID within domain 13, so
        ''' Action reads ID 0 and Target ID 1. Reordering or inserting members changes which
        ''' text is loaded.
        ''' </summary>
        Action
        Target
    End Enum
    ''' <summary>
    ''' Convenience function to load a text with the default localization domain.
    ''' </summary>
    Private Shared Function FindMessage(ByVal localizationNumber As OneToNRelationAction.LocalizationEnum) As String
        Return MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function
#End Region

    ''' <summary>
    ''' Overridden to adjust the size of each column to half of the total size.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' The headers are Nothing until InitializeComponent has run, so any resize before that
        ' is skipped.
        If Not (Me.ColumnHeaderAction Is Nothing) AndAlso Not (Me.ColumnHeaderTarget Is Nothing) Then
            Me.ColumnHeaderAction.Width = CInt(0.5 * Me.listViewSelection.ClientSize.Width)
            ' Subtracting 1 keeps the total within the client width when both halves round up.
            ' At width 303 each half is 152, which would total 304.
            Me.ColumnHeaderTarget.Width = CInt(0.5 * Me.listViewSelection.ClientSize.Width) - 1
        End If
    End Sub

    ''' <summary>
    ''' Overridden to localize the text elements in this control.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If Not Me.DesignMode Then
            Me.ColumnHeaderAction.Text = FindMessage(OneToNRelationAction.LocalizationEnum.Action)
            Me.ColumnHeaderTarget.Text = FindMessage(OneToNRelationAction.LocalizationEnum.Target)
        End If
        ' Applies the proportional widths once on load, even if no resize event follows.
        Me.OnResize(e)
        Me.listViewSelection.MultiSelect = False
    End Sub

    ''' <summary>
    ''' Overridden to fill in text for actions.
    ''' </summary>
    ''' <param name="pCollection">A collection of <see cref="GAction"/> objects.</param>
    ''' <param name="pFavouriteObject">An objects that is the favourite.</param>
    ''' <remarks>
    '''   The displayed text consists of two text points:<br/>
    '''   - The priority and the label of the ActionPadAction of the action<br/>
    '''   - The labels of the ReferenceIds of the action, separated by semicolons
    ''' </remarks>
    Public Overrides Sub FillListView(ByVal pCollection As ICollection, ByVal pFavouriteObject As Object)
        Dim lListViewItemList As List(Of ListViewItem) = New List(Of ListViewItem)
        Dim lAction As GAction
        Dim lActionPadActionText As String
        Dim lAllReferenceIdsText As System.Text.StringBuilder
        Dim lListViewItem As ListViewItem
        For Each lObject As Object In pCollection
            If TypeOf lObject Is GAction Then
                lAction = CType(lObject, GAction)
                ' Determine the prefix (priority, i.e. the screen position)
                lActionPadActionText = String.Empty
                ' The zero padding has as many digits as Count has, so with 25 objects priority 3
                ' shows as "03". Larger priorities are not cut off. Count also includes
                ' entries that are not actions.
                lActionPadActionText += lAction.Priority.ToString(New String("0"c, pCollection.Count.ToString.Length))
                lActionPadActionText += "  -  "
                lActionPadActionText += GAction.GetActionPadActionLabel(lAction.ActionPadAction)
                lAllReferenceIdsText = New System.Text.StringBuilder

                For Each lReferenceId As String In lAction.ReferenceIds
                    ' The separator goes only between labels, so an action without
                    ' ReferenceIds gets an empty target column.
                    If lAllReferenceIdsText.Length > 0 Then
                        lAllReferenceIdsText.Append(LocalizedText.SemiColon)
                        lAllReferenceIdsText.Append(" "c)
                    End If
                    lAllReferenceIdsText.Append(GAction.GetReferenceIdLabel(lAction, lReferenceId))
                Next
                lListViewItem = New ListViewItem(New String() {lActionPadActionText, lAllReferenceIdsText.ToString})
                ' The Tag links the row back to its action when it is selected.
                lListViewItem.Tag = lAction
                lListViewItemList.Add(lListViewItem)
            End If
        Next

        ' Objects that are not GAction are skipped, and the new rows replace the previous
        ' contents in one AddRange.
        Me.listViewSelection.Items.Clear()
        Me.listViewSelection.Items.AddRange(lListViewItemList.ToArray)

        Me.CustomizeGui()
    End Sub

End Class
