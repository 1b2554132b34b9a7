' Edits how records of one data type are presented, meaning their representation and their sort
' order, for one or several GDataPresentationHolder objects at once. BindProperties requires every
' bound object to be exactly GDataPresentationHolder. It builds a working copy from the first
' object, falls back to default values where the objects disagree, and fills the two one-to-one
' controls with localized choices. The controls' SelectedObjectChanged handlers write the user's
' picks into the working copy, while UpdateContext decides whether the representation control is
' enabled and whether the sort order browse button opens the custom order dialog. SaveBoundObjects
' copies the working values onto every bound object and saves each; choosing sort by
' representation also clears the stored custom order through GGlobal.MyGData.
Imports TorvoZo.Windows.Forms
Imports Torvozo.ConfiguratorServices

Public Class PropertySheetDataPresentation
    Inherits PropertySheetControl

#Region "Local declaration"

    ''' <summary>
    ''' The members take the values 0 to 8 in declaration order, and each is handed to the message
    ''' lookup with the domain, so reordering or inserting members changes which text a label or
    ''' exception gets.
    ''' </summary>
    Private Enum LocalizationEnum
        Representation
        SortOrder
        ExceptionTypeNotValid
        ExceptionOneTypeNotValid
        RepresentationName
        RepresentationNameCode
        RepresentationCodeName
        SortOrderRepresentation
        SortOrderCustom
    End Enum

    ''' <summary>
    ''' Domain under which every message of this control is looked up.
    ''' </summary>
    Private Const _cDomain As Int32 = 17
    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cDomain, localizationNumber)
    End Function

    ''' <summary>
    ''' Filled by BindProperties with Add, which throws on a key already present; the working
    ''' object's value is then the key that picks the list item to select.
    ''' </summary>
    Private ReadOnly _dataPresentationRepresentation As New Dictionary(Of DataPresentationRepresentationEnum, OneToOneRelationStruct)
    Private ReadOnly _dataPresentationSortOrder As New Dictionary(Of DataPresentationSortOrderEnum, OneToOneRelationStruct)
    ''' <summary>
    ''' Replaced in the constructor only when a non-null cashier is passed; IsReadOnly asks it for
    ''' the update right.
    ''' </summary>
    Private _cashier As GData.GCashier = New GData.GCashier
    ''' <summary>
    ''' While False, the representation handler ignores SelectedObjectChanged; it starts False, so
    ''' events before the first bind are ignored too.
    ''' </summary>
    Private _updateRepresentation As Boolean
    ''' <summary>
    ''' Same guard for the sort order handler, which also skips UpdateContext while it is False.
    ''' </summary>
    Private _updateSortOrder As Boolean
    ''' <summary>
    ''' Tracks whether oneToOneSortOrder_BrowseButtonClicked is attached, so UpdateContext adds it
    ''' at most once and one click never opens the dialog twice.
    ''' </summary>
    Private _isExistBrowseButtonClickedEvent As Boolean = False   ' Do not delete this code : see below comment
    Private _propertySheetAsModalDialog As Boolean = False

#End Region

#Region "Sub New"

    ''' <summary>
    ''' Localizes the two link labels, pairs each label with its control and ties each control to
    ''' the matching GDataPresentationHolder property.
    ''' </summary>
    Public Sub New(ByVal propertySheetAsModalDialog As Boolean, ByVal cashier As GData.GCashier)
        MyBase.New(GDataPresentationHolder.TypeDisplay)
        Me._propertySheetAsModalDialog = propertySheetAsModalDialog
        If cashier IsNot Nothing Then Me._cashier = cashier
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MassLabel_representation.Text = FindMessage(LocalizationEnum.Representation)
        MassLabel_sortOrder.Text = FindMessage(LocalizationEnum.SortOrder)

        Me.SetLabelControls(MassLabel_representation, oneToOneRepresentation)
        Me.SetLabelControls(MassLabel_sortOrder, oneToOneSortOrder)

#Disable Warning BC42017
        ' Properties are found by name, so renaming Representation or SortOrder on
        ' GDataPresentationHolder makes GetProperty return Nothing here rather than failing to
        ' compile.
        Me.SetControlProperty(oneToOneRepresentation, GetType(GDataPresentationHolder).GetProperty("Representation"))
        Me.SetControlProperty(oneToOneSortOrder, GetType(GDataPresentationHolder).GetProperty("SortOrder"))
#Enable Warning BC42017
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Evaluated on each read, so the cashier's current right decides it without rebinding.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Not _cashier.Allow("SCDIDataPresentationUpdate")
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Does nothing when no object is bound; otherwise it validates types, prepares the working
    ''' copy, loads both lists and selects the working values in them.
    ''' </summary>
    Protected Overrides Sub BindProperties()
        If boundObjects.Count > 0 Then
            ' Check all object to have a consistant type
            For Each objectType As Type In Type.GetTypeArray(boundObjects.ToArray())
                ' Only the exact type passes; a subclass of GDataPresentationHolder also fails
                ' this IsNot comparison.
                If objectType IsNot GetType(GDataPresentationHolder) Then
                    ' Not of the same type
                    Throw New ApplicationException(FindMessage(LocalizationEnum.ExceptionTypeNotValid))
                End If
            Next

            'We add a working object, a copy of the first object, if not already exist
            If (WorkingObject Is Nothing) Or (Not (TypeOf WorkingObject Is GDataPresentationHolder)) Then
                ' The working copy wraps a new GDataPresentation carrying only the first object's
                ' company code plus its data type, representation and sort order, so edits stay
                ' off the bound objects until SaveBoundObjects.
                Dim first As GDataPresentationHolder = CType(boundObjects(0), GDataPresentationHolder)
                Dim copy As New GData.GDataPresentation
                copy.CompanyCode.Value = first.CompanyCode
                WorkingObject = New GDataPresentationHolder(copy) With {.DataType = first.DataType, .Representation = first.Representation, .SortOrder = first.SortOrder}
            End If

            'We check all object to update the values
            For index As Int32 = 0 To boundObjects.Count - 1
                ' Any disagreement sets the working value to Name and it stays there: bound values
                ' NameCode, NameCode, CodeName leave Name, while NameCode on every object keeps
                ' NameCode.
                If CType(boundObjects(index), GDataPresentationHolder).Representation <> CType(WorkingObject, GDataPresentationHolder).Representation Then
                    CType(WorkingObject, GDataPresentationHolder).Representation = DataPresentationRepresentationEnum.Name
                End If
                ' Same rule for sort order: any mixed value leaves Representation in the working
                ' copy.
                If CType(boundObjects(index), GDataPresentationHolder).SortOrder <> CType(WorkingObject, GDataPresentationHolder).SortOrder Then
                    CType(WorkingObject, GDataPresentationHolder).SortOrder = DataPresentationSortOrderEnum.Representation
                End If
            Next

            ' ****************
            ' * Representation
            ' ****************
            _dataPresentationRepresentation.Add(DataPresentationRepresentationEnum.Name, New OneToOneRelationStruct(DataPresentationRepresentationEnum.Name, FindMessage(LocalizationEnum.RepresentationName)))
            _dataPresentationRepresentation.Add(DataPresentationRepresentationEnum.NameCode, New OneToOneRelationStruct(DataPresentationRepresentationEnum.NameCode, FindMessage(LocalizationEnum.RepresentationNameCode)))
            _dataPresentationRepresentation.Add(DataPresentationRepresentationEnum.CodeName, New OneToOneRelationStruct(DataPresentationRepresentationEnum.CodeName, FindMessage(LocalizationEnum.RepresentationCodeName)))

            ' Copies the dictionary's values into an array sized to its count, which is the form
            ' FillValuesList takes.
            Dim valuesList(_dataPresentationRepresentation.Values.Count - 1) As OneToOneRelationStruct
            _dataPresentationRepresentation.Values.CopyTo(valuesList, 0)
            ' With the flag cleared, any SelectedObjectChanged raised while the list is filled
            ' leaves the working copy alone.
            _updateRepresentation = False
            oneToOneRepresentation.FillValuesList(valuesList)
            _updateRepresentation = True
            ' Selection happens after the flag is set again, so the handler may write the same
            ' value back; Item throws KeyNotFoundException if the working value is not one of the
            ' three keys added above.
            oneToOneRepresentation.SelectedObject = _dataPresentationRepresentation.Item(CType(WorkingObject, GDataPresentationHolder).Representation)
            valuesList = Nothing

            ' **************
            ' * Sort Order
            ' **************
            _dataPresentationSortOrder.Add(DataPresentationSortOrderEnum.Representation, New OneToOneRelationStruct(DataPresentationSortOrderEnum.Representation, FindMessage(LocalizationEnum.SortOrderRepresentation)))
            _dataPresentationSortOrder.Add(DataPresentationSortOrderEnum.Custom, New OneToOneRelationStruct(DataPresentationSortOrderEnum.Custom, FindMessage(LocalizationEnum.SortOrderCustom)))

            Dim valuesListOrder(_dataPresentationSortOrder.Values.Count - 1) As OneToOneRelationStruct
            _dataPresentationSortOrder.Values.CopyTo(valuesListOrder, 0)
            ' Same guard as for the representation list while the sort order list is filled.
            _updateSortOrder = False
            oneToOneSortOrder.FillValuesList(valuesListOrder)
            _updateSortOrder = True
            ' If this raises SelectedObjectChanged, the handler also runs UpdateContext, which
            ' settles the representation control's enabled state and the browse handler for this
            ' sort order.
            oneToOneSortOrder.SelectedObject = _dataPresentationSortOrder.Item(CType(WorkingObject, GDataPresentationHolder).SortOrder)
        End If
    End Sub

    ''' <summary>
    ''' Updates the bound objects with the values from the working object.
    ''' </summary>
    Public Overrides Sub SaveBoundObjects()
        ' Bound objects are only touched when a working copy of the right type exists; the
        ' appearance update at the end runs either way.
        If TypeOf WorkingObject Is GDataPresentationHolder Then
            If boundObjects.Count > 0 Then
                ' Check all object to have a consistant type
                For Each objectType As Type In Type.GetTypeArray(boundObjects.ToArray())
                    ' Same exact-type check as in BindProperties, but a mismatch throws with the
                    ' one-type message.
                    If objectType IsNot GetType(GDataPresentationHolder) Then
                        ' Not of the same type
                        Throw New ApplicationException(FindMessage(LocalizationEnum.ExceptionOneTypeNotValid))
                    End If
                Next

                For Each dataPresentation As GDataPresentationHolder In boundObjects
                    ' Only fields whose control is enabled are copied, so a disabled
                    ' representation control leaves each object's own representation as it was.
                    If oneToOneRepresentation.Enabled Then dataPresentation.Representation = CType(WorkingObject, GDataPresentationHolder).Representation
                    If oneToOneSortOrder.Enabled Then
                        dataPresentation.SortOrder = CType(WorkingObject, GDataPresentationHolder).SortOrder
                        ' Sorting by representation discards the custom order stored for the data
                        ' type; ResetSortOrder runs once per bound object and its result is
                        ' ignored.
                        If dataPresentation.SortOrder = DataPresentationSortOrderEnum.Representation Then ResetSortOrder()
                    End If
                    dataPresentation.Save()
                Next
            End If
        End If

        ' Passes True when more than one object is bound, even when nothing was saved.
        UpdateControlsAppearance(boundObjects.Count > 1)
    End Sub

    ''' <summary>
    ''' Sets the focus to the first property of the PropertySheetControl.
    ''' </summary>
    Public Overrides Sub SetFocusOnFirstProperty()
        ' Running UpdateContext whenever the sheet takes focus makes the browse handler and the
        ' representation control follow the current sort order even if the user never changes the
        ' selection.
        oneToOneRepresentation.Select()
        oneToOneRepresentation.Focus()
        UpdateContext()   ' Do not delete this line : see below comment
        ' Update Context : If I click on a browse button instead of selecting or modify the text, Then update datapresentation value ?
        ' ==> Do not shoosing on this for the moment and just popup the value
        ' It is better to have a sortorder not set than to have a value in a property
        ' ==> Active action with the drop down list (actually listview)
        ' ==> but if I click on the browse button (even if drop down list not active), change value ?
        ' SO update context in SetFocus as to modify value, the user have to at least select a value
        ' All other case do not update context et return false on HasChange
    End Sub

#Region "Private Methods"

#Region "Events Gestion"

    ''' <summary>
    ''' Name is also the value BindProperties falls back to when the bound representations differ.
    ''' </summary>
    Private Sub MassLabel_representation_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MassLabel_representation.LinkClicked
        SetWorkingObjectValue(GetType(GDataPresentationHolder).GetProperty("Representation"), DataPresentationRepresentationEnum.Name)
    End Sub

    ''' <summary>
    ''' Representation is also the sort order BindProperties falls back to when the bound objects
    ''' differ.
    ''' </summary>
    Private Sub MassLabel_sortOrder_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MassLabel_sortOrder.LinkClicked
        SetWorkingObjectValue(GetType(GDataPresentationHolder).GetProperty("SortOrder"), DataPresentationSortOrderEnum.Representation)
    End Sub

    ''' <summary>
    ''' A cleared selection falls back to Name; unlike the sort order handler, this one does not
    ''' call UpdateContext.
    ''' </summary>
    Private Sub oneToOneRepresentation_SelectedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oneToOneRepresentation.SelectedObjectChanged
        If _updateRepresentation = True AndAlso TypeOf WorkingObject Is GDataPresentationHolder Then
            Dim dataPresentation As GDataPresentationHolder = DirectCast(WorkingObject, GDataPresentationHolder)
            If oneToOneRepresentation.SelectedObject IsNot Nothing Then
                Dim representationSelected As OneToOneRelationStruct = CType(oneToOneRepresentation.SelectedObject, OneToOneRelationStruct)
                dataPresentation.Representation = DirectCast(representationSelected.RelatedObject, DataPresentationRepresentationEnum)
            Else
                dataPresentation.Representation = DataPresentationRepresentationEnum.Name
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every accepted change ends with UpdateContext, which does nothing unless the working object
    ''' is a GDataPresentationHolder.
    ''' </summary>
    Private Sub oneToOneSortOrder_SelectedObjectChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oneToOneSortOrder.SelectedObjectChanged
        If _updateSortOrder = True Then
            If TypeOf WorkingObject Is GDataPresentationHolder Then
                Dim dataPresentation As GDataPresentationHolder = DirectCast(WorkingObject, GDataPresentationHolder)
                If oneToOneSortOrder.SelectedObject IsNot Nothing Then
                    Dim sortOrderSelected As OneToOneRelationStruct = CType(oneToOneSortOrder.SelectedObject, OneToOneRelationStruct)
                    dataPresentation.SortOrder = CType(sortOrderSelected.RelatedObject, DataPresentationSortOrderEnum)
                Else
                    dataPresentation.SortOrder = DataPresentationSortOrderEnum.Representation
                End If
            End If
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' Opens the custom sort order of the working object's type; OK stores the order the user set.
    ''' </summary>
    Private Sub oneToOneSortOrder_BrowseButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Attached and detached only by UpdateContext, never by Handles, so it runs only while the
        ' selected sort order is not Representation; the dialog is disposed whatever the result,
        ' only OK stores an order, and UpdateSortOrder's result is ignored.
        If TypeOf WorkingObject Is GDataPresentationHolder Then
            Using dialog As New FormCustom(DirectCast(WorkingObject, GDataPresentationHolder))
                If dialog.ShowDialog(Me.FindForm) = DialogResult.OK Then UpdateSortOrder(dialog.ObjectList)
            End Using
        End If
    End Sub

#End Region

#Region "Data Access"

    ''' <summary>
    ''' Copies the untyped list into a list of the entity type matching the working object's data
    ''' type, then stores that order; a null list returns False, and a data type not tested here
    ''' reaches End Function, which returns False.
    ''' </summary>
    Private Function UpdateSortOrder(ByVal list As List(Of Object)) As Boolean
        If list Is Nothing Then
            Return False
        End If
        ' Each For Each casts every item to the branch's type and throws InvalidCastException if
        ' the dialog returned another type; e.g. PaymentTypes builds a List(Of GData.GPaymentType)
        ' for UpdatePaymentTypeSortOrder.
        If CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.ProductCategories Then
            Dim productTypeList As New List(Of GData.GProductType)
            For Each current As GData.GProductType In list
                productTypeList.Add(current)
            Next
            Return GGlobal.MyGData.UpdateProductTypeSortOrder(productTypeList, True)
        ElseIf CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.ConsumerCategories Then
            Dim customerTypeList As New List(Of GData.GCustomerType)
            For Each current As GData.GCustomerType In list
                customerTypeList.Add(current)
            Next
            Return GGlobal.MyGData.UpdateCustomerTypeSortOrder(customerTypeList, True)
        ElseIf CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.ValidityCategories Then
            Dim validityList As New List(Of GData.GValidity)
            For Each current As GData.GValidity In list
                validityList.Add(current)
            Next
            Return GGlobal.MyGData.UpdateValiditySortOrder(validityList, True)
        ElseIf CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.PriceCategories Then
            Dim priceGroupList As New List(Of GData.GPriceGroup)
            For Each current As GData.GPriceGroup In list
                priceGroupList.Add(current)
            Next
            Return GGlobal.MyGData.UpdatePriceGroupSortOrder(priceGroupList, True)
        ElseIf CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.Products Then
            Dim ticketList As New List(Of GData.GTicket)
            For Each current As GData.GTicket In list
                ticketList.Add(current)
            Next
            Return GGlobal.MyGData.UpdateTicketSortOrder(ticketList, True)
        ElseIf CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.B2BCustomers Then
            Dim contractCustomerList As New List(Of GData.GContractCustomer)
            For Each current As GData.GContractCustomer In list
                contractCustomerList.Add(current)
            Next
            Return GGlobal.MyGData.UpdateContractCustomerSortOrder(contractCustomerList, True)
        ElseIf CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.PaymentTypes Then
            Dim paymentTypeList As New List(Of GData.GPaymentType)
            For Each current As GData.GPaymentType In list
                paymentTypeList.Add(current)
            Next
            Return GGlobal.MyGData.UpdatePaymentTypeSortOrder(paymentTypeList, True)
        ElseIf CType(WorkingObject, GDataPresentationHolder).DataType = DataPresentationTypeEnum.SaleProfiles Then
            Dim cashDeskModelList As New List(Of GData.GCashDeskModel)
            For Each current As GData.GCashDeskModel In list
                cashDeskModelList.Add(current)
            Next
            Return GGlobal.MyGData.UpdateCashDeskModelSortOrder(cashDeskModelList, True)
        End If
    End Function

    ''' <summary>
    ''' Same per-type dispatch as UpdateSortOrder, but clears the stored order instead of writing
    ''' one; a data type without a Case returns False.
    ''' </summary>
    Private Function ResetSortOrder() As Boolean
        Select Case CType(WorkingObject, GDataPresentationHolder).DataType
            Case DataPresentationTypeEnum.ProductCategories
                Return GGlobal.MyGData.ResetProductTypeSortOrder(True)
            Case DataPresentationTypeEnum.ConsumerCategories
                Return GGlobal.MyGData.ResetCustomerTypeSortOrder(True)
            Case DataPresentationTypeEnum.ValidityCategories
                Return GGlobal.MyGData.ResetValiditySortOrder(True)
            Case DataPresentationTypeEnum.PriceCategories
                Return GGlobal.MyGData.ResetPriceGroupSortOrder(True)
            Case DataPresentationTypeEnum.Products
                Return GGlobal.MyGData.ResetTicketSortOrder(True)
            Case DataPresentationTypeEnum.B2BCustomers
                Return GGlobal.MyGData.ResetContractCustomerSortOrder(True)
            Case DataPresentationTypeEnum.PaymentTypes
                Return GGlobal.MyGData.ResetPaymentTypeSortOrder(True)
            Case DataPresentationTypeEnum.SaleProfiles
                Return GGlobal.MyGData.ResetCashDeskModelSortOrder(True)
        End Select
    End Function
#End Region

    ''' <summary>
    ''' Both decisions follow the sort order item selected in the control: Products with Custom
    ''' disables representation and attaches the browse handler, while B2BCustomers with
    ''' Representation enables representation and detaches it.
    ''' </summary>
    Private Sub UpdateContext()
        If TypeOf WorkingObject Is GDataPresentationHolder Then
            Dim dataPresentation As GDataPresentationHolder = DirectCast(WorkingObject, GDataPresentationHolder)
            Dim sortOrderSelected As OneToOneRelationStruct = CType(oneToOneSortOrder.SelectedObject, OneToOneRelationStruct)

            ' The representation control is ever enabled only for B2BCustomers sorted by
            ' representation; every other data type keeps it disabled.
            If dataPresentation.DataType = DataPresentationTypeEnum.B2BCustomers Then
                oneToOneRepresentation.Enabled = DirectCast(sortOrderSelected.RelatedObject, DataPresentationSortOrderEnum) = DataPresentationSortOrderEnum.Representation
            Else
                oneToOneRepresentation.Enabled = False
            End If

            If DirectCast(sortOrderSelected.RelatedObject, DataPresentationSortOrderEnum) = DataPresentationSortOrderEnum.Representation Then
                ' Event for BrowseButtonClicked has already been fired when the property sheet observes the SelectedObjectChanged event
                ' Do not delete this comment : see comment in SetFocusOnFirstProperty
                _isExistBrowseButtonClickedEvent = False
                ' Clearing the flag before detaching lets a later switch to another sort order
                ' attach the handler again.
                RemoveHandler oneToOneSortOrder.BrowseButtonClicked, AddressOf oneToOneSortOrder_BrowseButtonClicked
            Else
                ' Do not delete the boolean '_isExistBrowseButtonClickedEvent' : possible to have 2 events for BrowseButtonClicked instead of 1 when multi-objects
                If Not _isExistBrowseButtonClickedEvent Then
                    _isExistBrowseButtonClickedEvent = True
                    AddHandler oneToOneSortOrder.BrowseButtonClicked, AddressOf oneToOneSortOrder_BrowseButtonClicked
                End If
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property ShowAsModalDialog() As Boolean
        Get
            Return _propertySheetAsModalDialog
        End Get
    End Property

#End Region

End Class
