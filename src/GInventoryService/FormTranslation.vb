Imports TorvoZo.Windows.Forms
Imports Torvozo.PresentationLayer

Partial Class FormTranslation
    Inherits SecondaryWindowForm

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
    Private Const _cLocalizationDomain As Integer = 9
    ''' <summary>
    ''' Enumeration of text elements associated to local IDs.
    ''' </summary>
    Private Enum LocalizationEnum
        ''' <summary>
        ''' Numbered from 0 as local IDs in domain 9, so Language is ID 0 and Translation is ID
        ''' 1.
        ''' </summary>
        Language
        Translation
    End Enum
    ''' <summary>
    ''' Convenience function to load a text with the default localization domain.
    ''' </summary>
    Private Shared Function FindMessage(ByVal localizationNumber As FormTranslation.LocalizationEnum) As String
        Return MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function
#End Region

    ''' <summary>
    ''' Type display dependent styles.
    ''' </summary>
    Private Shared _manager As SecondaryWindowManager = New SecondaryWindowManager(GActionPadHolder.TypeDisplay.Icon, GActionPadHolder.TypeDisplay.SingularText, String.Empty, GActionPadHolder.TypeDisplay.Image, GActionPadHolder.TypeDisplay.GlossaryDefinition)

    ''' <summary>
    ''' Parameterless constructor
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Creates a new instance of the class with the given <see cref="GLocalizedText"/> object
    ''' </summary>
    Public Sub New(ByVal pLocalizedText As GLocalizedText)
        MyBase.New()
        InitializeComponent()
        If Not DesignMode Then
            Me.LabelTranslation.Text = FindMessage(FormTranslation.LocalizationEnum.Translation)
        End If
        ' _manager is Shared, so this size and the Manager object are the same for every
        ' instance of this form.
        _manager.Size = PresentationLayerHelper.cSecondaryWindowSmallSize
        Me.Manager = _manager
        ' Must follow setting Manager, because the setter writes the header only when Manager
        ' is set.
        Me.LocalizedText = pLocalizedText
    End Sub

    ''' <summary>
    ''' Gets or sets the <see cref="GLocalizedText"/> object to display the edit form with.
    ''' </summary>
    Public Property LocalizedText() As GLocalizedText
        Get
            Return _localizedText
        End Get
        Set(ByVal value As GLocalizedText)
            _localizedText = value
            ' Assigning Nothing clears the field but leaves the header and text box showing
            ' the previous text.
            If Me.LocalizedText IsNot Nothing Then
                If Me.Manager IsNot Nothing Then
                    ' The header reads as the "Language" text followed by the language name.
                    Me.Manager.ControlHeader = FindMessage(FormTranslation.LocalizationEnum.Language) & " " & Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(Me.LocalizedText.Language)

                End If
                Me.TextBoxTranslation.Text = Me.LocalizedText.Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overridden to proper select the active control.
    ''' </summary>
    ''' <param name="e">The unused parameter is propagated to the base function.</param>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        ' Focus goes to the text box only once the form is visible.
        Me.TextBoxTranslation.Select()
    End Sub

    ''' <summary>
    ''' Overridden to set the Translation if <see cref="DialogResult"/> = OK.
    ''' </summary>
    ''' <param name="e">The unused parameter is propagated to the base function.</param>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        ' The object is changed only when the dialog closed with OK, and any other result
        ' leaves its value untouched. An empty text box stores an empty string.
        If Me.LocalizedText IsNot Nothing AndAlso Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.LocalizedText.Value = Me.TextBoxTranslation.Text
        End If
    End Sub

    ''' <summary>
    ''' The edited localized text.
    ''' </summary>
    Private _localizedText As GLocalizedText = Nothing

End Class
