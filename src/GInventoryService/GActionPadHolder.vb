' Wraps a single action pad record for the object pad UI, exposing its fields as properties and
' persisting it through StorableObject's Save, Delete, Retrieve and Clone overrides. Property
' setters write into the wrapped GActionPad and raise OnSaveRequired only when the value actually
' changes. The identifier captured at construction is compared with the current one in Save, so a
' changed code is saved under a free code and the old record and its XML file are then removed.
' System pads can be saved or deleted only when the holder was built with userIsAdmin set.
Imports System.IO

Imports GBasic
Imports GData

Imports Torvozo.Services
Imports TorvoZo.Windows.Forms
Imports Torvozo.Helpers.ExtensionsMethods
Imports TorvoZo.Resources


''' <summary>
''' Holds one GActionPad, while the shared TypeDisplay describes the type for every instance.
''' </summary>
Public Class GActionPadHolder
    Inherits StorableObject

#Region "1. Localization methods"
    ''' <summary>
    ''' Message domain passed with each LocalizationEnum ordinal to MyGMessage.FindMessage, so the
    ''' enum order fixes which message each member reads.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 6

    Private Enum LocalizationEnum
        ActionPadDeletion
        ActionPadModification
        FileIsReadonly
        Singular
        Plural
        GlossaryDefinition
    End Enum

    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

#End Region

#Region "2. Attributes"

    ''' <summary>
    ''' Starts as an empty pad so the properties still work when the constructor receives Nothing.
    ''' </summary>
    Private _actionPad As New GActionPad
    ''' <summary>
    ''' Lets Save and Delete act on pads flagged IsSystem, and becomes the IsSystem value of clones.
    ''' </summary>
    Private _userIsAdmin As Boolean = False
    ''' <summary>
    ''' Company/code id when the holder was built; Save compares it with the current id to detect a
    ''' changed code. Stays Nothing when no pad was passed in.
    ''' </summary>
    Private _initialActionPadId As String = Nothing
    Private Shared _typeDisplay As TypeDisplay

#End Region

#Region "3. Icons"

    ''' <summary>
    ''' Runs once for the type before first use, so the localized names, icon and 32x32 bitmap are
    ''' looked up a single time.
    ''' </summary>
    Shared Sub New()
        _typeDisplay = New TorvoZo.Windows.Forms.TypeDisplay(GetType(GActionPadHolder), _
        FindMessage(LocalizationEnum.Singular), _
        FindMessage(LocalizationEnum.Plural), _
        ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ActionPad"), _
        ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ActionPad", 32, 32), _
        FindMessage(LocalizationEnum.GlossaryDefinition))
    End Sub

#End Region

#Region "4. Construction"
    Public Sub New(ByVal actionPad As GActionPad, _
                    ByVal userIsAdmin As Boolean)

        _userIsAdmin = userIsAdmin

        ' With Nothing the default empty pad is kept and no initial id is recorded.
        If actionPad IsNot Nothing Then
            _actionPad = actionPad
            _initialActionPadId = GGBasic.FormatId(_actionPad.CompanyCode, _actionPad.Code)
        End If

    End Sub

#End Region

#Region "6. Properties"
    Friend Shared ReadOnly Property TypeDisplay As TypeDisplay
        Get
            Return _typeDisplay
        End Get
    End Property

    ''' <summary>
    ''' Get the company of the action pad
    ''' </summary>
    Public ReadOnly Property CompanyCode() As String
        Get
            Return _actionPad.CompanyCode.Value
        End Get
    End Property

    ''' <summary>
    ''' Get/set the code of the action pad
    ''' </summary>
    Public Property Code() As String
        Get
            Return _actionPad.Code.Value
        End Get
        Set(ByVal value As String)
            ' Only a real change marks the holder as needing a save.
            If Code <> value Then
                _actionPad.Code.Value = value
                OnSaveRequired(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get/set the label of the action pad
    ''' </summary>
    Public Property Label() As String
        Get
            Return _actionPad.Label.Value
        End Get
        Set(ByVal value As String)
            If Label <> value Then
                _actionPad.Label.Value = value
                OnSaveRequired(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get/set the Xml layout designer description of the action pad 
    ''' </summary>
    Public Property XMLDescription() As String
        Get
            Return _actionPad.XMLDescription
        End Get
        Set(ByVal value As String)
            ' "Empty" is the placeholder stored for new pads and is kept verbatim. Other text is
            ' trimmed to the span from the first "<" to the last ">", so "  x<Root/>y " becomes
            ' "<Root/>".
            If Not String.IsNullOrEmpty(value) AndAlso String.Compare(value, "Empty") <> 0 Then
                value = value.Trim
                value = value.Substring(value.IndexOf("<"), value.LastIndexOf(">") - value.IndexOf("<") + 1).Trim
            End If
            ' Compared after normalizing, so setting the same XML with extra surrounding text
            ' raises no save request.
            If XMLDescription <> value Then
                _actionPad.XMLDescription = value
                OnSaveRequired(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get/set true if the action pad is a system item
    ''' </summary>
    Public Property IsSystem() As Boolean
        Get
            Return _actionPad.IsSystem.Value
        End Get
        Set(ByVal value As Boolean)
            If IsSystem <> value Then
                _actionPad.IsSystem.Value = value
                OnSaveRequired(EventArgs.Empty)
            End If
        End Set
    End Property

#End Region

#Region "7. Methods"


    ''' <summary>
    ''' Deletes the object 
    ''' </summary>
    Public Overrides Sub Delete()
        ' Non-system pads can be deleted by anyone; system pads only through an admin holder;
        ' otherwise a localized exception is raised.
        If Not _actionPad.IsSystem.Value Or _userIsAdmin Then
            ' delete the action pad file (xml)
            _actionPad.Delete(True)
            ' The layout file lives at G7Path\Model\ActionPad\<code>.xml, named by the code alone
            ' without the company.
            Dim fileName As String = Path.Combine(Path.Combine(MyGBasic.G7Path, "Model"), "ActionPad")
            fileName = Path.Combine(fileName, _actionPad.Code.Value & ".xml")
            If File.Exists(fileName) Then
                ' Clears a read-only attribute first, since File.Delete throws on read-only files.
                File.SetAttributes(fileName, FileAttributes.Normal)
                File.Delete(fileName)
            End If
        Else
            Throw New System.ApplicationException(FindMessage(LocalizationEnum.ActionPadDeletion))
        End If
    End Sub

    ''' <summary>
    ''' Load information about the object
    ''' </summary>
    Public Overrides Sub Retrieve()
        ' Reloads the wrapped pad from storage using its current company and code.
        _actionPad.Find(_actionPad.CompanyCode.Value, _actionPad.Code.Value)
    End Sub

    ''' <summary>
    ''' Inserts/updates the object 
    ''' </summary>
    Public Overrides Sub Save()
        If Not _actionPad.IsSystem.Value Or _userIsAdmin Then
            ' Same format as _initialActionPadId and UniqueId, so equality means the code has not
            ' changed since construction or the last save.
            Dim id As String = GBasic.GGBasic.FormatId(_actionPad.CompanyCode, _actionPad.Code)
            If (id <> _initialActionPadId) Then
                ' Find a free code if the code already exists
                Dim actionPadToFind As New GData.GActionPad
                ' When the new code is taken, a counter starting at 0 is appended until a free
                ' code is found. Example: code "PAD" with "PAD" and "PAD0" existing is saved as
                ' "PAD1".
                If actionPadToFind.Find(_actionPad.CompanyCode.Value, _actionPad.Code.Value) Then
                    Dim idx As Integer = 0
                    Dim label As String = (_actionPad.Code.Value & idx.ToString)
                    ' Keeps the result within 32 characters by cutting the code, not the counter:
                    ' a 31-character code with idx 10 gives 33 characters, so the code is cut to
                    ' 31 - 1 = 30 characters and "10" is appended.
                    If label.Length > 32 Then
                        label = _actionPad.Code.Value.Substring(0, _actionPad.Code.Value.Length - (label.Length - 32)) & idx.ToString
                    End If
                    While actionPadToFind.Find(_actionPad.CompanyCode.Value, label)
                        idx += 1
                        label = (_actionPad.Code.Value & idx.ToString)
                        If label.Length > 32 Then
                            label = _actionPad.Code.Value.Substring(0, _actionPad.Code.Value.Length - (label.Length - 32)) & idx.ToString
                        End If
                    End While
                    _actionPad.Code.Value = label
                End If

            End If

            ' The exception carries the last error message recorded by MyGBasic.
            If Not _actionPad.Update(True) Then
                Throw New ApplicationException(MyGBasic.Error.message.Message)
            End If

            ' The old pad is removed only after the new one was updated, and through a holder so
            ' its XML file goes too.
            If (id <> _initialActionPadId) Then
                Dim actionPadToDelete As GData.GActionPad
                ' delete old action pad
                actionPadToDelete = New GData.GActionPad
                ' The old pad is deleted through a holder so its XML file is removed too. This
                ' happens after Update, so if Update fails the old pad is kept.
                If actionPadToDelete.Find(GBasic.GGBasic.GetCompanyCodeFromId(_initialActionPadId).Value, GBasic.GGBasic.GetCodeFromId(_initialActionPadId).Value) Then
                    'produce the holder using the found object (table ActionPad is handled by Configurator and Inventory but 
                    'to not modify program we construct a GActionPadHolder based on a GActionPadse to maintain the existing code
                    Dim actionPadToDeleteToDelete = New GActionPadHolder(actionPadToDelete, _userIsAdmin)
                    ' delete the action pad file (xml)
                    actionPadToDeleteToDelete.Delete()
                End If
                ' Moves the baseline to the saved id so a later Save without a new code neither
                ' renames nor deletes.
                _initialActionPadId = GBasic.GGBasic.FormatId(_actionPad.CompanyCode, _actionPad.Code)
            End If
        Else
            Throw New System.ApplicationException(FindMessage(LocalizationEnum.ActionPadModification))
        End If

    End Sub

    ''' <summary>
    ''' Identity used by the object pad; built the same way as the ids Save compares.
    ''' </summary>
    Public Overrides ReadOnly Property UniqueId() As Object
        Get
            Return GBasic.GGBasic.FormatId(_actionPad.CompanyCode, _actionPad.Code)
        End Get
    End Property

    ''' <summary>
    ''' Builds an unsaved copy whose code is made free the same way as in Save. Because the new
    ''' holder records the clone's code as its initial id, saving it only updates and deletes
    ''' nothing.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim actionPadClone As GData.GActionPad = Nothing
        If _actionPad IsNot Nothing Then
            actionPadClone = New GData.GActionPad()
            ' Clone'
            Dim idx As Integer = 0
            Dim label As String = (_actionPad.Code.Value & idx.ToString)
            If label.Length > 32 Then
                label = _actionPad.Code.Value.Substring(0, _actionPad.Code.Value.Length - (label.Length - 32)) & idx.ToString
            End If
            While actionPadClone.Find(_actionPad.CompanyCode.Value, label)
                idx += 1
                label = (_actionPad.Code.Value & idx.ToString)
                If label.Length > 32 Then
                    label = _actionPad.Code.Value.Substring(0, _actionPad.Code.Value.Length - (label.Length - 32)) & idx.ToString
                End If
            End While

            actionPadClone.CompanyCode.Value = _actionPad.CompanyCode.Value
            actionPadClone.Code.Value = label
            actionPadClone.Label.Value = _actionPad.Label.Value
            actionPadClone.XMLDescription = _actionPad.XMLDescription

            'The action pad code on the duplicated action pad in xml description tag must be adapted
            If Not String.IsNullOrEmpty(actionPadClone.XMLDescription) AndAlso String.Compare(actionPadClone.XMLDescription, "Empty") <> 0 Then
                Dim tagToReplace As String = "ActionPadPanel def:Name=" & """" & _actionPad.Code.Value & """"
                If actionPadClone.XMLDescription.Contains(tagToReplace) Then
                    Dim newTag As String = "ActionPadPanel def:Name=" & """" & label & """"
                    actionPadClone.XMLDescription = actionPadClone.XMLDescription.Replace(tagToReplace, newTag)
                End If
                tagToReplace = "<String>" & _actionPad.Code.Value & "</String>"
                If actionPadClone.XMLDescription.Contains(tagToReplace) Then
                    Dim newTag As String = "<String>" & label & "</String>"
                    actionPadClone.XMLDescription = actionPadClone.XMLDescription.Replace(tagToReplace, newTag)
                End If
            End If

            ' A clone is a system pad exactly when it is made by an admin holder.
            actionPadClone.IsSystem.Value = _userIsAdmin
        End If
        Return New GActionPadHolder(actionPadClone, _userIsAdmin)
    End Function

    ''' <summary>
    ''' Gets the string representation of an action pad holder
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Display text comes from MyGData.GetLabel on the wrapped pad.
        Return MyGData.GetLabel(_actionPad)
    End Function
#End Region

End Class
