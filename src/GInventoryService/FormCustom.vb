' Lets a user pick and order the records of one data category for a company. Records whose sort
' order is above zero start in an ordered list box, and the rest start in a grid of codes and
' labels that are still available. The constructor builds the grid table, loads the records
' through InitLists and sets up the shared secondary-window manager. After that, Add and Delete
' move records between grid and list, and the four arrow buttons reorder the list. Each list
' change is applied in the same way to listBox.Items and _objectList, so ObjectList holds the
' chosen records in display order, and UpdateContext recomputes which buttons are enabled after
' every change.
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports GBasic
Imports GData
Imports TorvoZo.Resources
Imports Torvozo.ConfiguratorServices
Imports Torvozo.PresentationLayer
Imports TorvoZo.Windows.Forms

Friend Class FormCustom

    ''' <summary>
    ''' Shared, so every FormCustom instance uses this one manager; each constructor overwrites its
    ''' header and size before assigning it to Manager.
    ''' </summary>
    Private Shared _manager As New SecondaryWindowManager(GDataPresentationHolder.TypeDisplay.Icon, _
                                                          GDataPresentationHolder.TypeDisplay.SingularText, _
                                                          String.Empty, _
                                                          GDataPresentationHolder.TypeDisplay.Image, _
                                                          GDataPresentationHolder.TypeDisplay.GlossaryDefinition)

    ''' <summary>
    ''' The members are passed as message numbers inside the form's domain: CodeColumn is 0 and
    ''' LabelColumn is 1, so reordering them swaps the grid captions.
    ''' </summary>
    Private Enum LocalizationEnum
        CodeColumn
        LabelColumn
    End Enum
    ' diese Konstante kennzeichnet die Nummer des Formulars in der Lokalisierungs-/Textdomäne
    ' diese müssen mit der des Datenbankinhaltes "LANG01" übereinstimmen
    Private Const _cLocalizationDomain As Integer = 18
    ''' <summary>
    ''' Looks up the localized text for one LocalizationEnum member in domain 18; used only for the
    ''' two grid column captions.
    ''' </summary>
    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

    ''' <summary>
    ''' Set by OnKeyDown when Ctrl is pressed. The next UpdateContext disables the four move buttons
    ''' and then clears the flag, so the effect lasts for one refresh only.
    ''' </summary>
    Private _controlKey As Boolean = False
    Private Const CCODE As String = "Code"
    Private Const CLABEL As String = "Label"
    ''' <summary>
    ''' Backing table of the grid, with one row per record in _itemsToSelect. Code holds the key
    ''' string and Label holds the label (a contract customer's name). UpdateGridView rebuilds it
    ''' from scratch.
    ''' </summary>
    Private _dataTableToSelect As DataTable = Nothing
    ''' <summary>
    ''' Pool of records shown in the grid, keyed by the same string as _items. cmdAdd removes
    ''' entries and cmdDelete adds them back; SortedDictionary.Add throws on a duplicate key.
    ''' </summary>
    Private _itemsToSelect As New SortedDictionary(Of String, Object)
    ''' <summary>
    ''' Every record loaded by InitLists, whether it starts in the list or in the grid. cmdAdd
    ''' resolves grid keys through it, and nothing removes entries after loading.
    ''' </summary>
    Private _items As New SortedDictionary(Of String, Object)

    ''' <summary>
    ''' Button glyphs are fetched at 32 by 32 pixels for each new form and assigned to the buttons
    ''' in the constructor.
    ''' </summary>
    Private _imageAdd _
        As System.Drawing.Image = ResourceAccessorNew.MyInstance _
                                  .GetBitmap("TorvoZo.Resources.Actions.NavigateRight", _
                                              32, _
                                              32)

    Private _imageDelete _
        As System.Drawing.Image = ResourceAccessorNew.MyInstance _
                                  .GetBitmap("TorvoZo.Resources.Actions.NavigateLeft", _
                                              32, _
                                              32)

    Private _imageFirst _
        As System.Drawing.Image = ResourceAccessorNew.MyInstance _
                                  .GetBitmap("TorvoZo.Resources.Actions.NavigateBeginingUp", _
                                              32, _
                                              32)

    Private _imageUp _
        As System.Drawing.Image = ResourceAccessorNew.MyInstance _
                                  .GetBitmap("TorvoZo.Resources.Actions.NavigateUp", _
                                              32, _
                                              32)

    Private _imageDown _
        As System.Drawing.Image = ResourceAccessorNew.MyInstance _
                                  .GetBitmap("TorvoZo.Resources.Actions.NavigateDown", _
                                              32, _
                                              32)

    Private _imageLast _
        As System.Drawing.Image = ResourceAccessorNew.MyInstance _
                                  .GetBitmap("TorvoZo.Resources.Actions.NavigateEndDown", _
                                              32, _
                                              32)

    Public Sub New()
        MyClass.New(Nothing)
    End Sub

    Public Sub New(ByVal gDataPresentation As GDataPresentationHolder)
        ' Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        cmdAdd.Image = _imageAdd
        cmdDelete.Image = _imageDelete
        buttonFirst.Image = _imageFirst
        buttonUp.Image = _imageUp
        buttonDown.Image = _imageDown
        buttonLast.Image = _imageLast

        ' Order matters here: SetGridDataSource creates _dataTableToSelect, which InitLists then
        ' fills. UpdateContext runs last so the button states match the loaded list and its
        ' first-item selection.
        _manager.ControlHeader = gDataPresentation.ToString
        SetGridDataSource(gDataPresentation.Representation)
        InitLists(gDataPresentation.CompanyCode, gDataPresentation.DataType)
        _manager.Size = PresentationLayerHelper.cSecondaryWindowSmallSize
        Manager = _manager
        UpdateContext()
    End Sub

    Private _objectList _
        As List(Of Object) = New List(Of Object)
    ''' <summary>
    ''' The chosen records in list order. Every add, delete and move handler keeps it index-aligned
    ''' with listBox.Items. The getter returns the live field itself.
    ''' </summary>
    Public ReadOnly Property ObjectList() As List(Of Object)
        Get
            Return _objectList
        End Get
    End Property

    ''' <summary>
    ''' Creates a fresh two-column string table and binds it to the grid, then styles the columns
    ''' the grid created for it, looked up by CCODE and CLABEL. The code column is sorted ascending,
    ''' is 25 wide, and is visible only for the NameCode and CodeName representations. The label
    ''' column stays visible and unsorted, and neither column can be moved.
    ''' </summary>
    Private Sub SetGridDataSource _
        (ByVal representation As DataPresentationRepresentationEnum)
        '
        _dataTableToSelect = New DataTable
        _dataTableToSelect.Columns.Add(CCODE, GetType(String))
        _dataTableToSelect.Columns.Add(CLABEL, GetType(String))
        GridToSelect.DataSource = _dataTableToSelect
        ' code column
        '
        Dim gridColumn As GridColumn
        ' code
        '
        gridColumn = GridViewToSelect.Columns(CCODE)
        gridColumn.Caption = FindMessage(LocalizationEnum.CodeColumn)
        gridColumn.Width = 25
        gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
        gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        ' Because this column is sorted, GridViewToSelect_CustomDrawColumnHeader replaces its
        ' header sort glyph.
        gridColumn.SortOrder = ColumnSortOrder.Ascending
        gridColumn.OptionsColumn.AllowMove = False
        gridColumn.Visible =
            representation = DataPresentationRepresentationEnum.NameCode _
            Or representation = DataPresentationRepresentationEnum.CodeName
        '
        ' label
        '
        gridColumn = GridViewToSelect.Columns(CLABEL)
        gridColumn.Caption = FindMessage(LocalizationEnum.LabelColumn)
        gridColumn.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
        gridColumn.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        gridColumn.SortOrder = ColumnSortOrder.None
        gridColumn.OptionsColumn.AllowMove = False
        '
    End Sub

    ''' <summary>
    ''' Loads the company's records of the given type and splits them by SortOrder. Records above
    ''' zero go to the list box and _objectList in the order the finder returns them; all others go
    ''' to the grid table and _itemsToSelect. Every record also enters _items. If the finder returns
    ''' False or the type matches no case, both sides stay empty. Only the list, the table and the
    ''' object list are cleared first, so the two dictionaries must be empty when this runs.
    ''' </summary>
    Private Sub InitLists _
        (ByVal companyCode As String, _
         ByVal dataType As DataPresentationTypeEnum)
        '
        listBox.Items.Clear()
        _dataTableToSelect.Rows.Clear()
        _objectList.Clear()
        Dim foundData As Boolean
        Select Case dataType
            Case DataPresentationTypeEnum.ProductCategories
                '
                Dim productTypeList As New List(Of GProductType)
                foundData = GGlobal.MyGData.FindAllProductTypes(New GBString(companyCode), productTypeList)
                If foundData Then
                    '
                    For Each productType As GProductType In productTypeList
                        ' Example: a record with SortOrder 3 starts in the list, while one with 0
                        ' or a negative value starts in the grid.
                        If productType.SortOrder > 0 Then
                            listBox.Items.Add(productType)
                            _objectList.Add(productType)
                        Else
                            _dataTableToSelect.Rows.Add(New Object() {productType.Code, productType.Label})
                            _itemsToSelect.Add(productType.Code.Value, productType)
                        End If
                        _items.Add(productType.Code.Value, productType)
                    Next productType
                    '
                End If
            Case DataPresentationTypeEnum.ConsumerCategories
                '
                Dim customerTypeList As New List(Of GCustomerType)
                foundData = GGlobal.MyGData.FindAllCustomerTypes(New GBString(companyCode), customerTypeList)
                If foundData Then
                    '
                    For Each customerType As GCustomerType In customerTypeList
                        If customerType.SortOrder > 0 Then
                            listBox.Items.Add(customerType)
                            _objectList.Add(customerType)
                        Else
                            _dataTableToSelect.Rows.Add(New Object() {customerType.Code, customerType.Label})
                            _itemsToSelect.Add(customerType.Code.Value, customerType)
                        End If
                        _items.Add(customerType.Code.Value, customerType)
                    Next customerType
                    '
                End If
            Case DataPresentationTypeEnum.ValidityCategories
                '
                Dim validityList _
                    As New List(Of GValidity)
                foundData = GGlobal.MyGData.FindAllValidities(New GBString(companyCode), validityList)
                If foundData Then
                    '
                    For Each validity As GValidity In validityList
                        If validity.SortOrder > 0 Then
                            listBox.Items.Add(validity)
                            _objectList.Add(validity)
                        Else
                            ' A validity's key is its code followed by its usage text, so two
                            ' validities with one code but different usages stay distinct.
                            ' CodeFromObject and UpdateGridView rebuild the same concatenation.
                            _dataTableToSelect.Rows.Add(New Object() {validity.Code.Value & validity.Usage.ToString, validity.Label})
                            _itemsToSelect.Add(validity.Code.Value & validity.Usage.ToString, validity)
                        End If
                        _items.Add(validity.Code.Value & validity.Usage.ToString, validity)
                    Next validity
                    '
                End If
            Case DataPresentationTypeEnum.PriceCategories
                '
                Dim priceGroupList As New List(Of GPriceGroup)
                foundData = GGlobal.MyGData.FindAllPriceGroup(New GBString(companyCode), priceGroupList)
                If foundData Then
                    '
                    For Each priceGroup As GPriceGroup In priceGroupList
                        If priceGroup.SortOrder > 0 Then
                            listBox.Items.Add(priceGroup)
                            _objectList.Add(priceGroup)
                        Else
                            _dataTableToSelect.Rows.Add(New Object() {priceGroup.Code, priceGroup.Label})
                            _itemsToSelect.Add(priceGroup.Code.Value, priceGroup)
                        End If
                        _items.Add(priceGroup.Code.Value, priceGroup)
                    Next priceGroup
                    '
                End If
            Case DataPresentationTypeEnum.Products
                '
                Dim ticketList As New List(Of GTicket)
                foundData = GGlobal.MyGData.FindAllTickets(New GBString(companyCode), ticketList)
                If foundData Then
                    '
                    For Each ticket As GTicket In ticketList
                        If ticket.SortOrder > 0 Then
                            listBox.Items.Add(ticket)
                            _objectList.Add(ticket)
                        Else
                            ' Tickets are keyed the same way, with MinUnit appended to the code.
                            _dataTableToSelect.Rows.Add(New Object() {ticket.Code.Value & ticket.MinUnit.ToString, ticket.Label})
                            _itemsToSelect.Add(ticket.Code.Value & ticket.MinUnit.ToString, ticket)
                        End If
                        _items.Add(ticket.Code.Value & ticket.MinUnit.ToString, ticket)
                    Next ticket
                    '
                End If
            Case DataPresentationTypeEnum.B2BCustomers
                '
                Dim contractCustomerList As New List(Of GContractCustomer)
                foundData = GGlobal.MyGData.FindAllContractCustomer(New GBString(companyCode), contractCustomerList)
                If foundData Then
                    '
                    For Each contractCustomer As GContractCustomer In contractCustomerList
                        If contractCustomer.SortOrder > 0 Then
                            listBox.Items.Add(contractCustomer)
                            _objectList.Add(contractCustomer)
                        Else
                            ' Contract customers fill the label column with Name instead of Label,
                            ' here and in UpdateGridView.
                            _dataTableToSelect.Rows.Add(New Object() {contractCustomer.Code, contractCustomer.Name})
                            _itemsToSelect.Add(contractCustomer.Code.Value, contractCustomer)
                        End If
                        _items.Add(contractCustomer.Code.Value, contractCustomer)
                    Next contractCustomer
                    '
                End If
            Case DataPresentationTypeEnum.PaymentTypes
                '
                Dim paymentTypeList As New List(Of GPaymentType)
                foundData = GGlobal.MyGData.FindAllPaymentTypes(New GBString(companyCode), paymentTypeList)
                If foundData Then
                    '
                    For Each paymentType As GPaymentType In paymentTypeList
                        If paymentType.SortOrder > 0 Then
                            listBox.Items.Add(paymentType)
                            _objectList.Add(paymentType)
                        Else
                            _dataTableToSelect.Rows.Add(New Object() {paymentType.Code, paymentType.Label})
                            _itemsToSelect.Add(paymentType.Code.Value, paymentType)
                        End If
                        _items.Add(paymentType.Code.Value, paymentType)
                    Next paymentType
                    '
                End If
            Case DataPresentationTypeEnum.SaleProfiles
                '
                Dim cashDeskModelList As New List(Of GCashDeskModel)
                foundData = GGlobal.MyGData.FindAllCashDeskModel(New GBString(companyCode), cashDeskModelList)
                If foundData Then
                    '
                    For Each cashDeskModel As GCashDeskModel In cashDeskModelList
                        If cashDeskModel.SortOrder > 0 Then
                            listBox.Items.Add(cashDeskModel)
                            _objectList.Add(cashDeskModel)
                        Else
                            _dataTableToSelect.Rows.Add(New Object() {cashDeskModel.Code, cashDeskModel.Label})
                            _itemsToSelect.Add(cashDeskModel.Code.Value, cashDeskModel)
                        End If
                        _items.Add(cashDeskModel.Code.Value, cashDeskModel)
                    Next cashDeskModel
                    '
                End If
        End Select
        '
        listBox.Select()
        listBox.Focus()
        ' Selecting the first item raises SelectedIndexChanged, which refreshes the buttons. An
        ' empty list keeps SelectedIndex at -1, which disables every move button.
        If listBox.Items.Count > 0 Then
            listBox.SelectedIndex = 0
        End If
        GridToSelect.Update()
        '
    End Sub


    ' Button handling
    Private Sub buttonFirst_Click _
        (ByVal sender As Object, _
         ByVal e As System.EventArgs) _
         Handles buttonFirst.Click
        '
        If (listBox.SelectedIndex < 1) _
            Then Return
        '
        ' compute selection range
        '
        Dim selectionFrom As Integer = listBox.SelectedIndices(0)
        ' The selection is taken item by item from SelectedIndices, in list order. For example,
        ' A B C D E with C and D selected gives from 2,
        ' range 2, and the result C D A B E.
        Dim selectionRange = listBox.SelectedIndices.Count
        ' The guard above uses SelectedIndex, the lowest selected index. It therefore returns when
        ' nothing is selected or when the selection already includes the first item; for example,
        ' A and C selected in A B C D leaves the list unchanged.
        Dim itemsCount As Integer = listBox.Items.Count
        Dim afterSelection As Integer = itemsCount - 1
        '
        ' 1st part, copy of all items and of the selection
        '
        Dim itemsList As New List(Of Object)
        Dim selectionList As New List(Of Object)
        '
        For positionIndex As Integer = 0 To afterSelection
            '
            itemsList.Add(listBox.Items(positionIndex))
            '
        Next positionIndex
        '
        For selectionIndex As Integer = 0 To selectionRange - 1
            '
            Dim positionIndex As Integer = listBox.SelectedIndices(selectionIndex)
            ' The selected objects are copied out before the list is cleared, because clearing
            ' drops the selection.
            Dim objectToAdd As Object = listBox.Items(positionIndex)
            selectionList.Add(objectToAdd)
            '
        Next selectionIndex
        '
        ' 2nd part, selection first, then the other items
        '
        listBox.Items.Clear()
        ' _objectList is cleared together with the list box so that both are rebuilt in the same
        ' order.
        _objectList.Clear()
        '
        For afterIndex = 0 To selectionRange - 1
            ' Each selected item is removed from the copy, wherever it stood.
            itemsList.Remove(selectionList(afterIndex))
        Next afterIndex
        '
        For selectionIndex As Integer = 0 To selectionRange - 1
            ' 
            Dim objectToAdd As Object = selectionList(selectionIndex)
            listBox.Items.Add(objectToAdd)
            _objectList.Add(objectToAdd)
            ' The moved items now occupy positions 0 to count - 1, so selectionIndex is also their
            ' new list index.
            listBox.SetSelected(selectionIndex, True)
            '
        Next selectionIndex
        '
        For afterIndex As Integer = 0 To itemsList.Count - 1
            Dim positionIndex As Integer = (selectionRange - 1) + afterIndex
            Dim objectToAdd As Object = itemsList(afterIndex)
            ' The remaining items are appended in their original relative order.
            listBox.Items.Add(objectToAdd)
            _objectList.Add(objectToAdd)
        Next afterIndex
        '
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Moves each selected item up by one place. The guard returns when nothing is selected or when
    ''' the top selected item is already first.
    ''' </summary>
    Private Sub buttonUp_Click _
        (ByVal sender As Object, _
         ByVal e As System.EventArgs) _
         Handles buttonUp.Click
        '
        If (listBox.SelectedIndex < 1) _
            Then Return
        '
        ' one by one move
        '
        Dim selection(listBox.SelectedIndices.Count - 1) As Integer
        ' The indices are copied first, because every swap and SetSelected changes SelectedIndices
        ' while the loop runs.
        listBox.SelectedIndices.CopyTo(selection, 0)
        ' SelectedIndex on a multi-select list is the lowest selected index, so a block already at
        ' the top is not moved. The loop walks the selected items top-down and swaps each with the
        ' one above it, so the item above a block ends up below it. For example, A B C D with C and
        ' D selected becomes A C B D, then A C D B.
        For selectionIndex As Integer = 0 To listBox.SelectedIndices.Count - 1
            '
            ' a) myself
            '
            Dim selectedIndex As Integer = selection(selectionIndex)
            Dim selected As Object = listBox.Items(selectedIndex)
            '
            ' b) the one before
            '
            Dim precedingIndex As Integer = selectedIndex - 1
            Dim preceding As Object = listBox.Items(precedingIndex)
            '
            ' and swap
            '
            listBox.Items.RemoveAt(precedingIndex)
            _objectList.RemoveAt(precedingIndex)
            listBox.Items.Insert(precedingIndex, selected)
            _objectList.Insert(precedingIndex, selected)
            listBox.Items.RemoveAt(selectedIndex)
            _objectList.RemoveAt(selectedIndex)
            listBox.Items.Insert(selectedIndex, preceding)
            _objectList.Insert(selectedIndex, preceding)
            ' select the one before
            listBox.SetSelected(precedingIndex, True)
            '
        Next selectionIndex
        '
        UpdateContext()
        '
    End Sub

    ''' <summary>
    ''' Moves each selected item down by one place. The guard returns when nothing is selected or
    ''' when the lowest selected item is the last one.
    ''' </summary>
    Private Sub buttonDown_Click _
        (ByVal sender As Object, _
         ByVal e As System.EventArgs) _
         Handles buttonDown.Click
        '
        If listBox.SelectedIndex < 0 _
        OrElse listBox.SelectedIndex = listBox.Items.Count - 1 _
            Then Return
        '
        ' one by one move
        '
        Dim selection(listBox.SelectedIndices.Count - 1) As Integer
        ' As in buttonUp, the indices are copied before the swaps change them.
        listBox.SelectedIndices.CopyTo(selection, 0)
        ' Walks the selected items bottom-up from the last selected index and swaps each with the
        ' one below it. The item below a block therefore ends up above it.
        For selectionIndex As Integer = 0 To listBox.SelectedIndices.Count - 1
            '
            ' a) myself
            '
            Dim selectedIndex As Integer = selection(selection.Length - 1 - selectionIndex)
            Dim selected As Object = listBox.Items(selectedIndex)
            '
            ' b) the one after
            '
            Dim followingIndex As Integer = selectedIndex + 1
            ' If the last selected item is already at the bottom, the first iteration exits and
            ' nothing moves; for example, B and D selected in A B C D.
            If followingIndex >= listBox.Items.Count Then Exit For
            Dim following As Object = listBox.Items(followingIndex)
            '
            ' and swap
            '
            listBox.Items.RemoveAt(followingIndex)
            _objectList.RemoveAt(followingIndex)
            listBox.Items.Insert(followingIndex, selected)
            _objectList.Insert(followingIndex, selected)
            listBox.Items.RemoveAt(selectedIndex)
            _objectList.RemoveAt(selectedIndex)
            listBox.Items.Insert(selectedIndex, following)
            _objectList.Insert(selectedIndex, following)
            ' select the one after
            listBox.SetSelected(followingIndex, True)
            '
        Next selectionIndex
        '
        UpdateContext()
        '
    End Sub

    ''' <summary>
    ''' Moves the selection to the end of the list and keeps its relative order, with the same guard
    ''' as buttonDown.
    ''' </summary>
    Private Sub buttonLast_Click _
        (ByVal sender As Object, _
         ByVal e As System.EventArgs) _
         Handles buttonLast.Click
        '
        If listBox.SelectedIndex < 0 _
        OrElse listBox.SelectedIndex = listBox.Items.Count - 1 _
            Then Return
        '
        ' list and count of selection
        '
        Dim selectionFrom As Integer = listBox.SelectedIndices(0)
        ' As in buttonFirst, the selection is taken item by item from SelectedIndices. For
        ' example, A B C D E with B and C selected becomes A D E B C, with B
        ' and C reselected.
        Dim selectionRange = listBox.SelectedIndices.Count
        '
        ' list of the selected 
        '
        Dim selectionList As New List(Of Object)
        Dim selected As Integer
        Dim itemObject As Object
        For selectionIndex As Integer = 0 To selectionRange - 1
            '
            selected = listBox.SelectedIndices(selectionIndex)
            itemObject = listBox.Items(selected)
            selectionList.Add(itemObject)
            '
        Next selectionIndex
        '
        ' delete the selected
        '
        For selectionIndex As Integer = 0 To selectionRange - 1
            ' Each selected item is removed wherever it stands.
            listBox.Items.Remove(selectionList(selectionIndex))
            ' Removal is by object, not by index, so listBox and _objectList drop the same record
            ' even though earlier removals shift positions.
            _objectList.Remove(selectionList(selectionIndex))
        Next selectionIndex
        '
        ' then add at the end
        '
        Dim afterLastPosition As Integer = listBox.Items.Count
        Dim selectionCounter As Integer = 0
        For selectionIndex As Integer = 0 To selectionRange - 1
            '
            selected = afterLastPosition + selectionIndex
            itemObject = selectionList(selectionCounter)
            listBox.Items.Add(itemObject)
            _objectList.Add(itemObject)
            selectionCounter += 1 ' counter for selectionList(selectionCounter)
            listBox.SetSelected(selected, True)
            '
        Next selectionIndex
        '
        UpdateContext()
        '
    End Sub
    '
    Private Sub UpdateContext()
        ' First and Up need a lowest selected index above zero, Down and Last need a highest
        ' selected index below the end, and all four are disabled while _controlKey is set.
        buttonFirst.Enabled = _
            listBox.SelectedIndex > 0 _
            AndAlso listBox.Items.Count > 0 _
            AndAlso Not _controlKey
        buttonUp.Enabled = _
            listBox.SelectedIndex > 0 _
            AndAlso listBox.Items.Count > 0 _
            AndAlso Not _controlKey
        Dim lastSelected As Integer
        ' With nothing selected, SelectedIndices is empty, lastSelected falls back to -1 and the
        ' SelectedIndex <> -1 test disables Down and Last. For example, A B C with B and C
        ' selected enables First and Up but not Down and Last, since lastSelected is 2.
        If listBox.SelectedIndices.Count > 0 _
            Then lastSelected = listBox.SelectedIndices(listBox.SelectedIndices.Count - 1) _
            Else lastSelected = listBox.SelectedIndex
        buttonDown.Enabled = _
            listBox.SelectedIndex <> -1 _
            AndAlso lastSelected <> listBox.Items.Count - 1 _
            AndAlso listBox.Items.Count > 0 _
            AndAlso Not _controlKey
        buttonLast.Enabled = _
            listBox.SelectedIndex <> -1 _
            AndAlso lastSelected <> listBox.Items.Count - 1 _
            AndAlso listBox.Items.Count > 0 _
            AndAlso Not _controlKey
        '
        _controlKey = False
        ' Add depends only on selected grid rows and Delete only on selected list items; neither
        ' looks at the Ctrl flag cleared just above.
        cmdAdd.Enabled = GridViewToSelect.GetSelectedRows IsNot Nothing _
                         AndAlso GridViewToSelect.GetSelectedRows.Length > 0
        cmdDelete.Enabled = listBox.SelectedItems IsNot Nothing _
                            AndAlso listBox.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' Appends the grid's selected rows to the list. Each row's Code cell is used as a key into
    ''' _items; unknown keys are skipped, and found records leave the pool. The grid is rebuilt once
    ''' after the loop, because the handles in selectedRows refer to the table as it stood before
    ''' the rebuild.
    ''' </summary>
    Private Sub cmdAdd_Click _
        (ByVal sender As Object, _
         ByVal e As System.EventArgs) _
         Handles cmdAdd.Click
        '
        Dim selectedRows As Integer() = GridViewToSelect.GetSelectedRows
        If selectedRows IsNot Nothing AndAlso selectedRows.Length > 0 Then
            For Each selectedRow As Integer In selectedRows
                ' The cell text must equal the dictionary key, which for validities and tickets is
                ' the concatenated code string.
                Dim key As String = GridViewToSelect.GetRowCellValue(selectedRow, CCODE).ToString
                If _items.ContainsKey(key) Then
                    _objectList.Add(_items.Item(key))
                    listBox.Items.Add(_items.Item(key))
                    _itemsToSelect.Remove(key)
                End If
            Next selectedRow
            Me.UpdateGridView()
        End If
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Returns the selected list items to the grid pool under the key from CodeFromObject. Each
    ''' item is removed from the list and from _objectList at the same index, and then the grid is
    ''' rebuilt from the pool.
    ''' </summary>
    Private Sub cmdDelete_Click _
        (ByVal sender As Object, _
         ByVal e As System.EventArgs) _
    Handles cmdDelete.Click
        If listBox.SelectedIndices IsNot Nothing AndAlso listBox.SelectedIndices.Count > 0 Then
            Dim selectedLastIndex As Integer = listBox.SelectedIndices(listBox.SelectedIndices.Count - 1)
            Dim selectedFirstIndex As Integer = listBox.SelectedIndices(0)
            ' Walks from the last selected index back to the first, so RemoveAt does not shift
            ' indices still to be visited. Only the selected indices are handled.
            Dim selectedIndexList As New List(Of Integer)
            ' The indices are copied first, because each RemoveAt changes SelectedIndices.
            For Each index As Integer In listBox.SelectedIndices
                selectedIndexList.Add(index)
            Next index
            For position As Integer = selectedIndexList.Count - 1 To 0 Step -1
                Dim selectedRow As Integer = selectedIndexList(position)
                Dim code As String = Me.CodeFromObject(listBox.Items(selectedRow))
                If _objectList.Contains(listBox.Items(selectedRow)) Then
                    ' SortedDictionary.Add throws if this key is already in the pool.
                    _itemsToSelect.Add(code, listBox.Items(selectedRow))
                    _objectList.RemoveAt(selectedRow)
                    listBox.Items.RemoveAt(selectedRow)
                End If
            Next position
            Me.UpdateGridView()
        End If
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Rebuilds the key that InitLists gave a record, choosing by runtime type. Most types use the
    ''' code alone; validities append Usage and tickets append MinUnit. Any other object yields an
    ''' empty string, so these branches must match InitLists and UpdateGridView.
    ''' </summary>
    Private Function CodeFromObject(ByVal genericObject As Object) As String
        Dim code As String
        If TypeOf genericObject Is GProductType Then
            code = CType(genericObject, GProductType).Code.Value
        ElseIf TypeOf genericObject Is GCustomerType Then
            code = CType(genericObject, GCustomerType).Code.Value
        ElseIf TypeOf genericObject Is GValidity Then
            code = CType(genericObject, GValidity).Code.Value & CType(genericObject, GValidity).Usage.ToString
        ElseIf TypeOf genericObject Is GPriceGroup Then
            code = CType(genericObject, GPriceGroup).Code.Value
        ElseIf TypeOf genericObject Is GTicket Then
            code = CType(genericObject, GTicket).Code.Value & CType(genericObject, GTicket).MinUnit.ToString
        ElseIf TypeOf genericObject Is GContractCustomer Then
            code = CType(genericObject, GContractCustomer).Code.Value
        ElseIf TypeOf genericObject Is GPaymentType Then
            code = CType(genericObject, GPaymentType).Code.Value
        ElseIf TypeOf genericObject Is GCashDeskModel Then
            code = CType(genericObject, GCashDeskModel).Code.Value
        Else
            code = String.Empty
        End If
        Return code
    End Function

    ''' <summary>
    ''' Refills the grid table from the pool, which SortedDictionary enumerates in ascending key
    ''' order. Column values match those of InitLists, records of other types are skipped, and an
    ''' empty pool leaves the grid empty.
    ''' </summary>
    Private Sub UpdateGridView()
        _dataTableToSelect.Rows.Clear()
        If Me._itemsToSelect IsNot Nothing AndAlso Me._itemsToSelect.Count > 0 Then
            For Each genericObject As Object In Me._itemsToSelect.Values
                If TypeOf genericObject Is GProductType Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GProductType).Code, CType(genericObject, GProductType).Label})
                ElseIf TypeOf genericObject Is GCustomerType Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GCustomerType).Code, CType(genericObject, GCustomerType).Label})
                ElseIf TypeOf genericObject Is GValidity Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GValidity).Code.Value & CType(genericObject, GValidity).Usage.ToString, CType(genericObject, GValidity).Label})
                ElseIf TypeOf genericObject Is GPriceGroup Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GPriceGroup).Code, CType(genericObject, GPriceGroup).Label})
                ElseIf TypeOf genericObject Is GTicket Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GTicket).Code.Value & CType(genericObject, GTicket).MinUnit.ToString, CType(genericObject, GTicket).Label})
                ElseIf TypeOf genericObject Is GContractCustomer Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GContractCustomer).Code, CType(genericObject, GContractCustomer).Name})
                ElseIf TypeOf genericObject Is GPaymentType Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GPaymentType).Code, CType(genericObject, GPaymentType).Label})
                ElseIf TypeOf genericObject Is GCashDeskModel Then
                    _dataTableToSelect.Rows.Add(New Object() {CType(genericObject, GCashDeskModel).Code, CType(genericObject, GCashDeskModel).Label})
                End If
            Next genericObject
        End If
        GridToSelect.Update()
    End Sub

    ''' <summary>
    ''' A change in grid row selection can toggle the Add button.
    ''' </summary>
    Private Sub GridViewToSelect_SelectionChanged _
        (ByVal sender As Object, _
         ByVal e As SelectionChangedEventArgs) Handles GridViewToSelect.SelectionChanged
        Me.UpdateContext()
    End Sub

    ''' <summary>
    ''' A change in list selection can toggle Delete and the four move buttons.
    ''' </summary>
    Private Sub listBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listBox.SelectedIndexChanged
        Me.UpdateContext()
    End Sub

    ''' <summary>
    ''' Handles only the Ctrl key: it sets _controlKey and refreshes, which disables the move
    ''' buttons until the next UpdateContext.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            _controlKey = True
            UpdateContext()
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the grid adds its selected rows, just as the Add button does.
    ''' </summary>
    Private Sub GridViewToSelect_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles GridViewToSelect.DoubleClick
        Me.cmdAdd_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Double-clicking the list returns its selected items to the grid, just as the Delete button
    ''' does.
    ''' </summary>
    Private Sub listBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles listBox.DoubleClick
        Me.cmdDelete_Click(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' For a sorted column, empties the bounds of the built-in sort glyph while the default painter
    ''' draws the header, then restores them. It then draws image 0 (ascending) or 1 (descending)
    ''' from imageListSortOrder in that spot, and Handled stops further header painting. Unsorted
    ''' headers, or headers without a glyph element, are painted normally.
    ''' </summary>
    Private Sub GridViewToSelect_CustomDrawColumnHeader _
        (ByVal sender As Object, _
         ByVal e As ColumnHeaderCustomDrawEventArgs) Handles GridViewToSelect.CustomDrawColumnHeader

        If e.Column IsNot Nothing AndAlso e.Column.SortOrder <> DevExpress.Data.ColumnSortOrder.None Then
            Dim elem As DevExpress.Utils.Drawing.DrawElementInfo = Nothing
            For Each dei As DevExpress.Utils.Drawing.DrawElementInfo In CType(e.Info, DevExpress.Utils.Drawing.HeaderObjectInfoArgs).InnerElements
                If TypeOf dei.ElementPainter Is DevExpress.Utils.Drawing.SortedShapeObjectPainter Then
                    elem = dei
                    Exit For
                End If
            Next dei
            If elem IsNot Nothing Then
                Dim bnd As Rectangle = elem.ElementInfo.Bounds
                elem.ElementInfo.Bounds = Rectangle.Empty
                e.Painter.DrawObject(e.Info)
                elem.ElementInfo.Bounds = bnd
                Dim index As Integer = 0
                If e.Column.SortOrder = ColumnSortOrder.Descending Then index = 1
                ' The image is centred in the glyph bounds, then shifted 5 pixels left and 1 up.
                ' For example, X 100, width 15 and a 10-pixel image give CInt(2.5), which rounds
                ' to even as 2, so x is 97.
                e.Graphics.DrawImageUnscaled(Me.imageListSortOrder.Images(index), bnd.X + CInt((bnd.Width - Me.imageListSortOrder.ImageSize.Width) / 2) - 5, bnd.Y + CInt((bnd.Height - Me.imageListSortOrder.ImageSize.Height) / 2) - 1)
                e.Handled = True
            End If
        End If

    End Sub

End Class
