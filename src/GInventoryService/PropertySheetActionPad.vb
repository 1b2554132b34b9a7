' Edits one or several action pad holders (code, label and the pad's layout, kept as an XML
' description) inside a property sheet with an embedded panel designer. The constructor localizes
' the captions, links the text boxes to holder properties and registers the designer services.
' BindProperties then picks the working object, loads the designer and binds the text boxes. Edits
' flow into the working object through the TextChanged, Validating and PanelChanged handlers.
' SaveBoundObjects copies the enabled fields to every bound holder and saves each one, while
' _storedCode tells validation whether a duplicate-code lookup is needed.
Imports TorvoZo.Design.ActionPadPanelDesigner
Imports TorvoZo.Windows.Forms
Imports Torvozo.PresentationLayer
Public Class PropertySheetActionPad
    Inherits TorvoZo.Windows.Forms.PropertySheetControl
    Private Const _cDomain As Int32 = 3
    ''' <summary>
    ''' Each member is passed as the message identifier within domain _cDomain, so reordering the
    ''' members changes which text is shown.
    ''' </summary>
    Private Enum LocalizationEnum
        Code
        Label
        ActionPad
        ExceptionTypeNotValid
        ExceptionOneTypeNotValid
        CodeAlreadyExists
    End Enum
    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cDomain, localizationNumber)
    End Function
    Private _objectPad As GObjectPadActionPad = Nothing
    ''' <summary>
    ''' Kept as a fresh cashier when the constructor receives Nothing, so the rights checks below
    ''' never meet a null cashier.
    ''' </summary>
    Private _cashier As GData.GCashier = New GData.GCashier
    ''' <summary>
    ''' The code the pad is stored under. A typed code is checked against the other pads only when
    ''' it differs from it.
    ''' </summary>
    Private _storedCode As String = Nothing
    Public Sub New(ByVal objectPad As GObjectPadActionPad, ByVal propertySheetAsModalDialog As Boolean, ByVal actionPad As GActionPadHolder, ByVal cashier As GData.GCashier)
        MyBase.New(GActionPadHolder.TypeDisplay)
        _propertySheetAsModalDialog = propertySheetAsModalDialog
        If cashier IsNot Nothing Then
            _cashier = cashier
        End If
        _objectPad = objectPad
        InitializeComponent()
        Me.MassLabel_code.Text = FindMessage(LocalizationEnum.Code)
        Me.MassLabel_label.Text = FindMessage(LocalizationEnum.Label)
        Me.MassLabel_touch.Text = FindMessage(LocalizationEnum.ActionPad)
        ' Links each text box to its holder property by reflection, so the base sheet knows which
        ' property a control edits.
        MyBase.SetControlProperty(Me.TextBox_code, GetType(GActionPadHolder).GetProperty("Code"))
        MyBase.SetControlProperty(Me.TextBox_label, GetType(GActionPadHolder).GetProperty("Label"))
        MyBase.SetLabelControls(Me.MassLabel_label, Me.TextBox_label)
        ' Designers for the pad panel and its buttons, plus a property editor that opens
        ' GTouchButtonControl for button connectors, are registered before any panel is created or
        ' loaded in BindProperties.
        Dim myDesignerCreationService As New DesignerCreationService
        myDesignerCreationService.RegisterDesigner(GetType(ActionPadPanel), GetType(ActionPadPanelRootDesigner))
        myDesignerCreationService.RegisterDesigner(GetType(ActionButton), GetType(ActionButtonDesigner))
        Designer.RegisterService(GetType(IDesignerCreationService), myDesignerCreationService)
        Dim myPropertyEditorProvider As New PropertySheetBasedEditorProviderService
        myPropertyEditorProvider.RegisterPropertySheetCtrlType(GetType(ActionButtonConnector), GetType(GTouchButtonControl))
        Designer.RegisterService(GetType(IPropertyEditorProviderService), myPropertyEditorProvider)
    End Sub
    Protected Overrides Sub BindProperties()
        ' With no bound objects nothing is bound and the sheet stays empty.
        If boundObjects.Count > 0 Then
            Dim myBoundTypes As System.Type() = System.Type.GetTypeArray(boundObjects.ToArray)
            For i As Integer = 0 To myBoundTypes.Length - 1 Step 1
                ' Type identity is compared, so a subclass of GActionPadHolder is rejected as
                ' well.
                If myBoundTypes(i) IsNot GetType(GActionPadHolder) Then
                    Throw New ApplicationException(FindMessage(LocalizationEnum.ExceptionTypeNotValid))
                End If
            Next
            ' When the working object is missing or of another type, the first bound holder
            ' becomes the working object.
            If WorkingObject Is Nothing Or Not TypeOf WorkingObject Is GActionPadHolder Then
                WorkingObject = boundObjects.Item(0)
            End If
            If boundObjects.Count = 1 Then
                ' The literal "Empty" marks a pad without a layout, so a new panel is created
                ' instead of parsing XML.
                If DirectCast(Me.WorkingObject, GActionPadHolder).XMLDescription = "Empty" Then
                    Designer.CreatePanel()
                Else
                    Designer.LoadFromXmlString(DirectCast(Me.WorkingObject, GActionPadHolder).XMLDescription)
                End If
            Else
                ' With several holders the code box is disabled and no layout is loaded;
                ' SaveBoundObjects then leaves each holder's code as it was.
                Me.TextBox_code.Enabled = False
            End If
            ' If any holder's label differs, the working label is cleared so mass editing starts
            ' blank. Example: labels "Bar", "Bar" keep "Bar"; labels "Bar", "Food" give an empty
            ' label.
            For i As Integer = 0 To boundObjects.Count - 1 Step 1
                Dim item As GActionPadHolder = boundObjects.Item(i)
                If item.Label <> DirectCast(Me.WorkingObject, GActionPadHolder).Label Then
                    DirectCast(Me.WorkingObject, GActionPadHolder).Label = String.Empty
                End If
            Next
            ' Captured before the bindings are added; TextBox_code_Validating compares against it
            ' to skip the lookup when the code is unchanged.
            _storedCode = DirectCast(Me.WorkingObject, GActionPadHolder).Code
            Me.TextBox_label.DataBindings.Add("Text", Me.WorkingObject, "Label")
            Me.TextBox_code.DataBindings.Add("Text", Me.WorkingObject, "Code")
            ' System pads are locked to everyone except admins and super admins, and focus moves
            ' to the designer.
            If DirectCast(Me.WorkingObject, GActionPadHolder).IsSystem Then
                If Not _cashier.IsAdmin AndAlso Not _cashier.IsSuperAdmin Then
                    Me.MassLabel_code.MassEditionAllowed = False
                    Me.MassLabel_label.MassEditionAllowed = False
                    Me.TextBox_code.Enabled = False
                    Me.TextBox_label.Enabled = False
                    Me.Designer.Select()
                    Me.Designer.Focus()
                End If
            End If
        End If
    End Sub
    Public Overrides Sub SaveBoundObjects()
        If TypeOf Me.WorkingObject Is GActionPadHolder And boundObjects.Count > 0 Then
            Dim myBoundTypes As System.Type() = System.Type.GetTypeArray(boundObjects.ToArray)
            For i As Integer = 0 To myBoundTypes.Length - 1 Step 1
                If myBoundTypes(i) IsNot GetType(GActionPadHolder) Then
                    Throw New ApplicationException(FindMessage(LocalizationEnum.ExceptionOneTypeNotValid))
                End If
            Next
            ' Only fields whose editor is still enabled are copied, so a locked or disabled field
            ' keeps each holder's own value. _storedCode ends up holding the last saved code,
            ' which becomes the new baseline for validation.
            For Each myKey As GActionPadHolder In boundObjects
                If TextBox_code.Enabled = True Then myKey.Code = DirectCast(Me.WorkingObject, GActionPadHolder).Code
                If TextBox_label.Enabled = True Then myKey.Label = DirectCast(Me.WorkingObject, GActionPadHolder).Label
                If Designer.Enabled Then myKey.XMLDescription = DirectCast(Me.WorkingObject, GActionPadHolder).XMLDescription
                myKey.Save()
                _storedCode = myKey.Code
            Next
        End If
        ' Appearance is refreshed for single or mass mode, and the owning object pad reloads so it
        ' shows the saved values.
        Me.UpdateControlsAppearance(boundObjects.Count > 1)
        If _objectPad IsNot Nothing Then _objectPad.RefreshData()
    End Sub
    ''' <summary>
    ''' The code box gets focus unless binding disabled it, in which case the label box is used.
    ''' </summary>
    Public Overrides Sub SetFocusOnFirstProperty()
        If TextBox_code.Enabled Then
            TextBox_code.Select()
            TextBox_code.Focus()
        Else
            TextBox_label.Select()
            TextBox_label.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Clicking the mass-edition link clears the value on the working object.
    ''' </summary>
    Private Sub MassLabel_code_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MassLabel_code.LinkClicked
        Me.SetWorkingObjectValue(GetType(GActionPadHolder).GetProperty("Code"), String.Empty)
    End Sub
    Private Sub MassLabel_label_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MassLabel_label.LinkClicked
        Me.SetWorkingObjectValue(GetType(GActionPadHolder).GetProperty("Label"), String.Empty)
    End Sub
    Private _propertySheetAsModalDialog As Boolean = False
    Public Overrides ReadOnly Property ShowAsModalDialog() As Boolean
        Get
            Return _propertySheetAsModalDialog
        End Get
    End Property
    ''' <summary>
    ''' Read-only when the cashier lacks the update permission; otherwise it is read-only only for a
    ''' system pad edited by a user who is neither admin nor super admin.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            If Not _cashier.Allow("SCDIActionPadUpdate") Then
                Return True
            Else
                Return Not (_cashier.IsAdmin OrElse _cashier.IsSuperAdmin) AndAlso (Me.WorkingObject IsNot Nothing) AndAlso (TypeOf Me.WorkingObject Is GActionPadHolder AndAlso DirectCast(Me.WorkingObject, GActionPadHolder).IsSystem)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Every keystroke is pushed to the working object, and the mandatory indicator is set only
    ''' while the code is non-empty.
    ''' </summary>
    Private Sub TextBox_code_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_code.TextChanged
        DirectCast(Me.WorkingObject, GActionPadHolder).Code = TextBox_code.Text
        MyBase.SetMandatoryDataFilled((Me.WorkingObject IsNot Nothing) AndAlso (DirectCast(Me.WorkingObject, GActionPadHolder).Code IsNot Nothing AndAlso DirectCast(Me.WorkingObject, GActionPadHolder).Code.Length > 0))
    End Sub
    ''' <summary>
    ''' The store is searched only when the typed code differs from _storedCode. Example: stored
    ''' "P1", typed "P1" passes at once; typed "P2" that Find locates for the same company shows the
    ''' message and cancels, keeping focus in the box.
    ''' </summary>
    Private Sub TextBox_code_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TextBox_code.Validating
        If TypeOf Me.WorkingObject Is GActionPadHolder Then
            Dim myKey As GActionPadHolder = Me.WorkingObject
            Dim actionPadFind As GData.GActionPad = New GData.GActionPad
            'If the code was changed, check if it was already defined for the same company
            If TextBox_code.Text <> _storedCode Then
                If actionPadFind.Find(myKey.CompanyCode, TextBox_code.Text) Then
                    TorvoZo.Windows.Forms.StandardMessageBox.Show(FindForm(), FindMessage(LocalizationEnum.CodeAlreadyExists), GGlobal.MyGPLApplication.GetApplicationTitle(GPLApplication.ApplicationEnum.InventoryService))
                    e.Cancel = True
                    Exit Sub
                End If
            End If
            myKey.Code = TextBox_code.Text
            MyBase.SetMandatoryDataFilled((Me.WorkingObject IsNot Nothing) AndAlso (DirectCast(Me.WorkingObject, GActionPadHolder).Code IsNot Nothing AndAlso DirectCast(Me.WorkingObject, GActionPadHolder).Code.Length > 0))
            e.Cancel = False
        End If
    End Sub
    Private Sub TextBox_label_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_label.TextChanged
        If TypeOf Me.WorkingObject Is GActionPadHolder Then DirectCast(Me.WorkingObject, GActionPadHolder).Label = TextBox_label.Text
    End Sub
    Private Sub Designer_PanelChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Designer.PanelChanged
        ' Each panel change hands the working holder's XML description to SaveToXmlString, keeping
        ' the designer's layout tied to the holder that SaveBoundObjects copies from.
        If TypeOf Me.WorkingObject Is GActionPadHolder Then Designer.SaveToXmlString(DirectCast(Me.WorkingObject, GActionPadHolder).XMLDescription)
    End Sub
    ''' <summary>
    ''' Resize and Layout both re-run the mandatory-panel update, so it follows size changes as well
    ''' as relayouts.
    ''' </summary>
    Private Sub TableLayoutPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TableLayoutPanel.Resize
        Torvozo.PresentationLayer.PresentationLayerHelper.UpdateMandatoryPanelOnResize(sender)
    End Sub

    Private Sub TableLayoutPanel_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles TableLayoutPanel.Layout
        Torvozo.PresentationLayer.PresentationLayerHelper.UpdateMandatoryPanelOnResize(sender)
    End Sub

    ''' <summary>
    ''' Shared by the code and label boxes. Char.IsLetterOrDigit accepts Unicode letters and digits,
    ''' and backspace is let through so text can still be deleted. Every other character, space
    ''' included, is swallowed by setting Handled.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_label.KeyPress, TextBox_code.KeyPress
        ' Allow only alpha numeric characters
        If Not [Char].IsLetterOrDigit(e.KeyChar) Then
            If Asc(e.KeyChar) = System.Windows.Forms.Keys.Back Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub
End Class
