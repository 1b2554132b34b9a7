Imports TorvoZo.Windows.Forms
Imports Torvozo.Internationalization

Partial Class OneToNRelationLocalizedText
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
    Private Const _cLocalizationDomain As Integer = 10
    ''' <summary>
    ''' Enumeration of text elements associated to local IDs.
    ''' </summary>
    Private Enum LocalizationEnum
        ''' <summary>
        ''' Numbered from 0 as local IDs in domain 10, so Language is ID 0 and Value is ID 1.
        ''' The order must match the stored texts.
        ''' </summary>
        Language
        Value
    End Enum
    ''' <summary>
    ''' Convenience function to load a text with the default localization domain.
    ''' </summary>
    Private Shared Function FindMessage(ByVal localizationNumber As OneToNRelationLocalizedText.LocalizationEnum) As String
        Return MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function
#End Region

    ''' <summary>
    ''' Overridden to adjust the size of the first column to 25% of total size.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' Skipped while the headers have not yet been created by InitializeComponent.
        If Not (Me.ColumnHeaderLanguage Is Nothing) AndAlso Not (Me.ColumnHeaderValue Is Nothing) Then
            Me.ColumnHeaderLanguage.Width = CInt(0.25 * Me.listViewSelection.ClientSize.Width)
            ' The first column gets a quarter and the second the rest minus 1, so rounding
            ' cannot exceed the client width. At width 400 the columns are 100 and 299.
            Me.ColumnHeaderValue.Width = CInt(0.75 * Me.listViewSelection.ClientSize.Width) - 1
        End If
    End Sub

    ''' <summary>
    ''' Overridden to localize the text elements in this control.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If Not Me.DesignMode Then
            Me.ColumnHeaderLanguage.Text = FindMessage(OneToNRelationLocalizedText.LocalizationEnum.Language)
            Me.ColumnHeaderValue.Text = FindMessage(OneToNRelationLocalizedText.LocalizationEnum.Value)
        End If
        ' Applies the 25/75 split on load without waiting for a resize.
        Me.OnResize(e)
        Me.listViewSelection.MultiSelect = False
    End Sub

#Region "Fill ListViews"
    ''' <summary>
    ''' Overridden to fill in a localized text infos.
    ''' </summary>
    ''' <param name="pCollection">A collection of <see cref="GLocalizedText"/> objects.</param>
    ''' <param name="pFavouriteObject">An objects that is the favourite.</param>
    ''' <remarks>
    '''   The displayed text consists of two text points:<br/>
    '''   - The localized name of the language<br/>
    '''   - The language specific translation
    ''' </remarks>
    Public Overrides Sub FillListView(ByVal pCollection As ICollection, ByVal pFavouriteObject As Object)
        Dim lListViewItemList As List(Of ListViewItem) = New List(Of ListViewItem)
        Dim lLocalizedText As GLocalizedText
        Dim lListViewItem As ListViewItem

        For Each lObject As Object In pCollection
            If TypeOf lObject Is GLocalizedText Then
                lLocalizedText = CType(lObject, GLocalizedText)
                ' The language column shows the language name in the current UI language, and
                ' the value column shows the stored translation unchanged. The Tag keeps the
                ' object for selection.
                lListViewItem = New ListViewItem(New String() {LocalizedText.MyInstance.GetLocalizedText(lLocalizedText.Language), lLocalizedText.Value})
                lListViewItem.Tag = lLocalizedText
                lListViewItemList.Add(lListViewItem)
            End If
        Next

        ' Entries of other types are skipped, and the new rows replace all previous rows.
        Me.listViewSelection.Items.Clear()
        Me.listViewSelection.Items.AddRange(lListViewItemList.ToArray)

        Me.CustomizeGui()
    End Sub
#End Region

End Class
