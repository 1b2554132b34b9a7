' Turns a cash-desk transaction into an order on the remote sales service. GetTmpTransaction walks
' the transaction's operations and wraps each sale operation in a TmpOperation subclass chosen by
' its product object type. Linked operations are nested under the kept main operation that
' precedes them. CloseTransactionWithAttributes then resolves contact ids, creating or updating
' remote contacts for clients, builds a CreateOrderRequest from that tree, sends it, and writes
' the returned order id and confirmation number back onto each operation as sale more-info
' records. Shared state is a singleton instance, a persistence flag set between BeginPersistence
' and EndPersistence and passed inverted to every more-info write, and a dictionary of price
' attributes that storeAttrib fills and CreateOrder empties.
Imports Torvozo.CashDeskServices
Imports Torvozo.Services
Imports GSale.GDeclaration
Imports GACDTA
Imports GBasic.GGBasic
Imports GDTAServices.MapperModule
Imports SelraLia.GMGenericBasicCS
Imports GSale
Imports GData
Imports GData.GDeclaration
Imports DallaBex
Imports GSDControl.GSDControl
Imports GACDTA.GAccessControlDTA
Imports GACDTA.SalesService, GWSDTACommon
Imports GBasic
Imports GDevice
Imports GSDControl

Public Class GTransactionService
    Inherits TransactionService

#Region " Fields "

    ''' <summary>
    ''' Domain number that FindMessage sends with every LocalizationEnum value to the message
    ''' lookup.
    ''' </summary>
    Const _cLocalizationDomain As Integer = 1
    Private Enum LocalizationEnum As Integer
        CanNotBookLinkedProductAlone
    End Enum
    ''' <summary>
    ''' Chooses which operation types IsRequiredType accepts; the close path in this class only ever
    ''' asks for Sale.
    ''' </summary>
    Private Enum TypeFilterEnum As Integer
        Sale
        Cancelation
    End Enum

    ''' <summary>
    ''' In-memory tree for one transaction: the kept main operations, each holding its linked
    ''' operations, plus the payment operation and the contact id for the whole order.
    ''' </summary>
    Private Class TmpTransaction
        Friend tmpOperations As List(Of TmpOperation)
        ''' <summary>
        ''' Set in GetTmpTransaction each time a payment operation is met, so with several payments
        ''' the last one wins; PrepareAllContactIds prefers its contact for the order.
        ''' </summary>
        Friend paymentOperation As GSOperation
        Friend contactId As String
        Public Sub New()
            tmpOperations = New List(Of TmpOperation)
        End Sub

        ''' <summary>
        ''' Visits main operations and their direct linked operations only, which covers the whole
        ''' tree because GetTmpTransaction never nests deeper than one level.
        ''' </summary>
        Friend Sub StoreSaleMoreInfo(ByVal smiCode As String, ByVal smiValue As String)
            For Each op As TmpOperation In tmpOperations
                op.StoreSaleMoreInfo(smiCode, smiValue)
                For Each linkedOp As TmpOperation In op.linkedOperations
                    linkedOp.StoreSaleMoreInfo(smiCode, smiValue)
                Next
            Next

        End Sub

    End Class

    ''' <summary>
    ''' Base wrapper around one sale operation; subclasses decide which OrderItem type is built, how
    ''' the main quantity is counted, which attributes are sent and whether the operation is kept at
    ''' all.
    ''' </summary>
    Private MustInherit Class TmpOperation
        Friend contactId As String
        Public operation As GSOperation
        ''' <summary>
        ''' Nothing for a main operation and set to the owning main for a linked one; GetQuantity
        ''' and the ticket ValidFrom date both branch on it.
        ''' </summary>
        Friend mainTmpOperation As TmpOperation
        Friend linkedOperations As List(Of TmpOperation)

        Protected Sub New()
            linkedOperations = New List(Of TmpOperation)
        End Sub

        ''' <summary>
        ''' Fills the fields common to all order items and then recurses: GetOrderItems calls
        ''' GetOrderItem on each linked operation, which comes back here, so linked operations
        ''' become child items. Package items put children in PackageOrderSubItems and all other
        ''' items in OrderItems, and GetTotalPrice prices those two lists differently.
        ''' </summary>
        Protected Sub InitOrderItem(ByVal oi As OrderItem)
            With oi
                .ProductId = GetProductId(operation)
                .PriceCategoryId = GetPriceCategoryId(operation)
                .ConsumerCategoryId = GetConsumerCategoryId(operation)
                ' GetString maps an empty contact id to Nothing so it is left out of the request
                ' instead of sent as an empty string.
                .ContactId = GetString(contactId)
                ' The unit price comes from the operation's own ticket price, for linked
                ' operations as well as main ones.
                .UnitPrice = GetUnitPrice(operation.TicketPrice.Value)
                .Quantity = GetQuantity()
                .Attributes = GetAttributes()

                .DiscountSpecified = False
            End With
            If (TypeOf (oi) Is PackageOrderItem) Then
                Dim poi As PackageOrderItem = CType(oi, PackageOrderItem)
                poi.PackageOrderSubItems = GetOrderItems(linkedOperations)
            Else
                oi.OrderItems = GetOrderItems(linkedOperations)
            End If
        End Sub

        ''' <summary>
        ''' A main operation uses its subclass count; a linked one uses its LinkQuantity, which is
        ''' per unit of the parent. GetTotalPrice multiplies it by the parent quantity: parent
        ''' quantity 2 and LinkQuantity 1 at unit price 5 adds 10.
        ''' </summary>
        Private Function GetQuantity() As ULong
            If (Me.mainTmpOperation Is Nothing) Then
                Return CULng(GetMainQuantity())
            Else
                Return CULng(operation.LinkQuantity)
            End If

        End Function

#Region " must be Inherited methods "

        Public MustOverride Sub StoreSaleMoreInfo(ByVal smiCode As String, ByVal smiValue As String)
        Public MustOverride Function GetOrderItem() As OrderItem
        Public MustOverride Function GetMainQuantity() As Integer
        ''' <summary>
        ''' A False result drops the operation and also clears the current main in
        ''' GetTmpTransaction, so later linked operations have no parent to join.
        ''' </summary>
        Public MustOverride Function KeepOperation() As Boolean
        Protected MustOverride Function GetAttributes() As Attribute()

#End Region

        ''' <summary>
        ''' Converts the Double ticket price to Decimal with CDec and tags it with the main currency
        ''' code, so every item in an order shares one currency.
        ''' </summary>
        Private Function GetUnitPrice(ByVal ticketPrice As Double) As Money
            Dim mon As New Money
            With mon
                .Amount = CDec(ticketPrice)
                .CurrencyCode = GetMainCurrencyCode()
            End With
            Return mon
        End Function

    End Class

    ''' <summary>
    ''' Wrapper for merchandise: builds a plain OrderItem whose quantity is the operation quantity
    ''' and whose attributes come from stored more-infos plus the fixed catalog attributes.
    ''' </summary>
    Private Class TmpMerchandizeOperation
        Inherits TmpOperation

        ''' <summary>
        ''' Loaded once in the constructor; only entries for which GetAttributeKey yields a
        ''' non-empty key are kept.
        ''' </summary>
        Private moreInfos As List(Of GSSaleMoreInfo)

        Friend Sub New(ByVal operation As GSOperation)
            MyBase.New()
            Me.moreInfos = New List(Of GSSaleMoreInfo)
            Me.operation = operation
            LoadMoreInfos()
        End Sub

#Region " Overrides "

        ''' <summary>
        ''' Writes one record per unit, numbered 1 to Quantity, so each sold unit carries the value;
        ''' a quantity of 0 writes nothing.
        ''' </summary>
        Public Overrides Sub StoreSaleMoreInfo(ByVal smiCode As String, ByVal smiValue As String)
            For index As Short = 1 To operation.Quantity
                AddNewSSaleMoreInfo(operation, smiCode, smiValue, index)
            Next
        End Sub

        Public Overrides Function GetOrderItem() As OrderItem
            Dim oi As New OrderItem
            InitOrderItem(oi)
            Return oi
        End Function

        Public Overrides Function GetMainQuantity() As Integer
            Return operation.Quantity
        End Function

        ''' <summary>
        ''' The operation is sent only when a product id can be resolved for it.
        ''' </summary>
        Public Overrides Function KeepOperation() As Boolean
            Dim prId As String = GetProductId(operation)
            Return Not prId Is Nothing
        End Function

        ''' <summary>
        ''' More-info attributes come first and fixed attributes after; Nothing is returned instead
        ''' of an empty array when neither source yields anything.
        ''' </summary>
        Protected Overrides Function GetAttributes() As Attribute()
            Dim attrs As Attribute()
            Dim prId As String = GetProductId(operation)
            Dim prCatId As String = GetPriceCategoryId(operation)
            Dim coId As String = GetConsumerCategoryId(operation)
            Dim catId As String = GetCatalogId(operation)
            Dim lst As New List(Of Attribute)
            attrs = MapperModule.GetAttributes(moreInfos)
            If (attrs IsNot Nothing) Then
                lst.AddRange(attrs)
            End If
            attrs = GetFixedAttributes(catId, prId, coId, prCatId)
            If (attrs IsNot Nothing) Then
                lst.AddRange(attrs)
            End If
            If lst.Count > 0 Then Return lst.ToArray Else Return Nothing

        End Function

#End Region

        ''' <summary>
        ''' Walks the operation's more-info records with FindFirst and FindNext; a fresh object is
        ''' created before each FindNext so every entry added to the list keeps its own values.
        ''' </summary>
        Private Sub LoadMoreInfos()
            Dim moreInfo As New GSSaleMoreInfo
            Dim res As Boolean
            res = operation.FindFirstSSaleMoreInfo(moreInfo, False, Nothing, 1)
            While res
                If Not String.IsNullOrEmpty(GetAttributeKey(moreInfo)) Then
                    moreInfos.Add(moreInfo)
                End If
                moreInfo = New GSSaleMoreInfo
                res = operation.FindNextSSaleMoreInfo(moreInfo, False)
            End While
        End Sub

    End Class

    ''' <summary>
    ''' Wrapper for packages: same as merchandise except it builds a PackageOrderItem, so linked
    ''' operations land in PackageOrderSubItems and GetTotalPrice may derive the package price from
    ''' them.
    ''' </summary>
    Private Class tmpPackageOperation
        Inherits TmpOperation

        Private moreInfos As List(Of GSSaleMoreInfo)

        Friend Sub New(ByVal operation As GSOperation)
            MyBase.New()
            Me.moreInfos = New List(Of GSSaleMoreInfo)
            Me.operation = operation
            LoadMoreInfos()
        End Sub

#Region " Overrides "

        ''' <summary>
        ''' One record per unit, numbered 1 to Quantity, as for merchandise.
        ''' </summary>
        Public Overrides Sub StoreSaleMoreInfo(ByVal smiCode As String, ByVal smiValue As String)
            For index As Short = 1 To operation.Quantity
                AddNewSSaleMoreInfo(operation, smiCode, smiValue, index)
            Next
        End Sub

        ''' <summary>
        ''' Building a PackageOrderItem is what makes InitOrderItem route the linked operations into
        ''' PackageOrderSubItems.
        ''' </summary>
        Public Overrides Function GetOrderItem() As OrderItem
            Dim oi As New PackageOrderItem
            InitOrderItem(oi)
            Return oi
        End Function

        Public Overrides Function GetMainQuantity() As Integer
            Return operation.Quantity
        End Function

        ''' <summary>
        ''' Kept only when a product id resolves.
        ''' </summary>
        Public Overrides Function KeepOperation() As Boolean
            Dim prId As String = GetProductId(operation)
            Return Not prId Is Nothing
        End Function

        ''' <summary>
        ''' Attribute order and empty handling match the merchandise wrapper.
        ''' </summary>
        Protected Overrides Function GetAttributes() As Attribute()
            Dim attrs As Attribute()
            Dim prId As String = GetProductId(operation)
            Dim prCatId As String = GetPriceCategoryId(operation)
            Dim coId As String = GetConsumerCategoryId(operation)
            Dim catId As String = GetCatalogId(operation)
            Dim lst As New List(Of Attribute)
            attrs = MapperModule.GetAttributes(moreInfos)
            If (attrs IsNot Nothing) Then
                lst.AddRange(attrs)
            End If
            attrs = GetFixedAttributes(catId, prId, coId, prCatId)
            If (attrs IsNot Nothing) Then
                lst.AddRange(attrs)
            End If
            If lst.Count > 0 Then Return lst.ToArray Else Return Nothing

        End Function

#End Region

        ''' <summary>
        ''' Same FindFirst/FindNext walk as the merchandise wrapper, filtering out records without
        ''' an attribute key.
        ''' </summary>
        Private Sub LoadMoreInfos()
            Dim moreInfo As New GSSaleMoreInfo
            Dim res As Boolean
            res = operation.FindFirstSSaleMoreInfo(moreInfo, False, Nothing, 1)
            While res
                If Not String.IsNullOrEmpty(GetAttributeKey(moreInfo)) Then
                    moreInfos.Add(moreInfo)
                End If
                moreInfo = New GSSaleMoreInfo
                res = operation.FindNextSSaleMoreInfo(moreInfo, False)
            End While
        End Sub

    End Class

    ''' <summary>
    ''' Base for ticket products, where each sold ticket is a TmpTicketItem with its own index,
    ''' identification and attributes.
    ''' </summary>
    Private MustInherit Class TmpTicketOperation
        Inherits TmpOperation

        Protected ticketItems As List(Of TmpTicketItem)

        Protected MustOverride Sub LoadTicketItems()
        Protected MustOverride Function GetTicketItem(ByVal ticketItem As TmpTicketItem) As TicketItem

        ''' <summary>
        ''' LoadTicketItems runs inside this base constructor, before any derived constructor body,
        ''' so an override must not rely on fields that a derived constructor assigns.
        ''' </summary>
        Public Sub New(ByVal operation As GSOperation)
            MyBase.New()
            Me.ticketItems = New List(Of TmpTicketItem)
            Me.operation = operation
            LoadTicketItems()
        End Sub

#Region " Overrides "

        ''' <summary>
        ''' Builds a TicketOrderItem with one TicketItem per ticket. ValidFrom takes the main
        ''' operation's start date when this is a linked operation and the main has a date,
        ''' otherwise the operation's own date, and is sent in UTC. A deposit ticket needs both the
        ''' operation's Deposit flag and IsDepotAllowed.
        ''' </summary>
        Public Overrides Function GetOrderItem() As OrderItem
            Dim toi As New TicketOrderItem
            InitOrderItem(toi)
            With toi
                .TicketItems = GetTicketItems()
                .IsDepotTicket = operation.Deposit.Value And IsDepotAllowed(operation)
                If Not Me.mainTmpOperation Is Nothing AndAlso Not Me.mainTmpOperation.operation.StartValidityDate.DateIsNull Then
                    .ValidFrom = Me.mainTmpOperation.operation.StartValidityDate.Value.ToUniversalTime
                Else
                    .ValidFrom = operation.StartValidityDate.Value.ToUniversalTime
                End If
                .ValidFromSpecified = True
                .PermissionType = PermissionTypeEnum.AccessControl
                .PermissionTypeSpecified = True
            End With
            Return toi
        End Function

        ''' <summary>
        ''' A ticket operation with no ticket items is dropped even when its product resolves.
        ''' </summary>
        Public Overrides Function KeepOperation() As Boolean
            Return ticketItems.Count > 0 AndAlso Not GetProductId(operation) Is Nothing
        End Function

        ''' <summary>
        ''' Records are numbered by each ticket item's index rather than 1 to Quantity, so they line
        ''' up with the indexes used when the items were loaded.
        ''' </summary>
        Public Overrides Sub StoreSaleMoreInfo(ByVal smiCode As String, ByVal smiValue As String)
            For Each ti As TmpTicketItem In ticketItems
                AddNewSSaleMoreInfo(operation, smiCode, smiValue, ti.index)
            Next
        End Sub

        ''' <summary>
        ''' For controlled tickets this is the number of CTNUM entries found, for paper tickets the
        ''' operation quantity.
        ''' </summary>
        Public Overrides Function GetMainQuantity() As Integer
            Return ticketItems.Count
        End Function

#End Region

        ''' <summary>
        ''' Returns Nothing rather than an empty array when there are no ticket items.
        ''' </summary>
        Private Function GetTicketItems() As TicketItem()
            Dim lst As New List(Of TicketItem)
            For Each ti As TmpTicketItem In ticketItems
                lst.Add(GetTicketItem(ti))
            Next
            If lst.Count = 0 Then Return Nothing Else Return lst.ToArray
        End Function

    End Class

    ''' <summary>
    ''' Wrapper for controlled tickets: every ticket item comes from a CTNUM more-info entry whose
    ''' value is the carrier string used to build its identification.
    ''' </summary>
    Private Class TmpControlledOperation
        Inherits TmpTicketOperation

        Private moreInfos As List(Of GSSaleMoreInfo)

        Public Sub New(ByVal operation As GSOperation)
            MyBase.New(operation)
            ' Assigned only after the base constructor has already run LoadTicketItems, which is
            ' why that method works with its own local list.
            Me.moreInfos = New List(Of GSSaleMoreInfo)
        End Sub

#Region " Overrides "

        ''' <summary>
        ''' Creates one ticket item per CTNUM record with the record's NumOrder as the index. Then,
        ''' for each item, it reads the permission id and switches to barcode identification when
        ''' the printed support is paper.
        ''' </summary>
        Protected Overrides Sub LoadTicketItems()

            Dim moreInfos As List(Of GSSaleMoreInfo) = Nothing
            With operation
                If .FindAllSSaleMoreInfos(moreInfos, False, New GBString("CTNUM"), 0) AndAlso moreInfos IsNot Nothing Then
                    For Each mi As GSSaleMoreInfo In moreInfos
                        ticketItems.Add(New TmpTicketItem(mi.Info.Value, mi.NumOrder, operation))
                    Next
                End If
            End With
            For Each ti As TmpTicketItem In ticketItems
                With operation
                    ' A permission id is taken only when exactly one UPID record exists for that
                    ' index; none or several leave it Nothing.
                    If .FindAllSSaleMoreInfos(moreInfos, False, New GBString("UPID"), ti.index) And Not moreInfos Is Nothing AndAlso moreInfos.Count = 1 Then
                        ti.permissionId = moreInfos(0).Info.Value
                    End If
                End With
                Dim ss As New GSSaleSupport
                ' Items stay DataCarrier by default; they become Barcode only when a sale support
                ' record exists for the index and its paper source is known as paper.
                If operation.FindSSaleSupport(ti.index, ss) AndAlso PrinterSource.GetKnownPrinterSource(ss.PaperSource).IsPaper Then
                    ti.identificationType = TmpTicketItem.IdentificationTypeEnum.Barcode
                End If
            Next
        End Sub

        ''' <summary>
        ''' Collects fixed catalog attributes, then index-0 more-info attributes loaded here rather
        ''' than in the constructor, then price attributes stored for the same product view. Each
        ''' block is added only when non-empty, and the final result is Nothing when all three are
        ''' empty.
        ''' </summary>
        Protected Overrides Function GetAttributes() As Attribute()
            Dim prId As String = GetProductId(operation)
            Dim prCatId As String = GetPriceCategoryId(operation)
            Dim coId As String = GetConsumerCategoryId(operation)
            Dim catId As String = GetCatalogId(operation)
            Dim attrs As Attribute()
            Dim lst As New List(Of Attribute)
            attrs = GetFixedAttributes(catId, prId, coId, prCatId)
            If (attrs IsNot Nothing) AndAlso (attrs.Length > 0) Then
                lst.AddRange(attrs)
            End If
            LoadMoreInfos(operation)
            attrs = MapperModule.GetAttributes(moreInfos)
            If (attrs IsNot Nothing) AndAlso (attrs.Length > 0) Then
                lst.AddRange(attrs)
            End If
            ' try also the atttributes of productView indexed in price.GetAttribute()
            attrs = Me.GetAttributeOfProductView(prId, prCatId, coId, operation.StartValidityDate.Value)

            If (attrs IsNot Nothing) AndAlso (attrs.Length > 0) Then
                lst.AddRange(attrs)
            End If
            If lst.Count > 0 Then Return lst.ToArray Else Return Nothing
        End Function

        ''' <summary>  try to find some Attributes added in MyGsale.MyGSaleEvent.AddAttributesForPricingService() </summary>
        Friend Function GetAttributeOfProductView(ByVal prId As String, ByVal prCatId As String, ByVal coId As String, ByVal dVal As Date) As Attribute()
            If AttribFromPrice Is Nothing OrElse AttribFromPrice.Count = 0 Then
                Return Nothing
            End If
            Dim lst As New List(Of Attribute)
            ' In VB a Nothing id concatenates as an empty string, which matches
            ' MakeKeyForAttribFromPrice leaving a blank between separators for an empty part.
            Dim filter As String = "##" & prId & "##" & prCatId & "##" & coId & "##" & dVal.ToShortDateString & dVal.ToShortTimeString & "##"
            For Each key As String In AttribFromPrice.Keys
                If key.EndsWith(filter) Then
                    lst.Add(AttribFromPrice.Item(key))
                End If
            Next
            Return lst.ToArray
        End Function


        ''' <summary>
        ''' Controlled tickets always carry an identification and a permission id, so booking
        ''' without identification is False.
        ''' </summary>
        Protected Overrides Function GetTicketItem(ByVal ticketItem As TmpTicketItem) As TicketItem
            Dim ti As New TicketItem
            With ti
                .ContactId = GetString(contactId)
                .Identifications = ticketItem.GetIdentification()
                .IsBookingWithoutIdentification = False
                .PermissionId = ticketItem.permissionId
                .Attributes = ticketItem.GetAttributes()
            End With
            Return ti
        End Function

#End Region

        ''' <summary>
        ''' Reads index-0 records with no code filter and appends those with an attribute key to the
        ''' field; the local list of the same name only receives the lookup result.
        ''' </summary>
        Private Sub LoadMoreInfos(ByVal operation As GSOperation)

            Dim res As Boolean
            Dim moreInfos As List(Of GSSaleMoreInfo) = Nothing
            res = operation.FindAllSSaleMoreInfos(moreInfos, False, Nothing, 0)
            If res And Not moreInfos Is Nothing Then
                For Each mi As GSSaleMoreInfo In moreInfos
                    ' filter out the moreinfo good to display but not needed in SMO
                    If Not String.IsNullOrEmpty(GetAttributeKey(mi)) Then
                        Me.moreInfos.Add(mi)
                    End If
                Next
            End If
        End Sub

    End Class

    ''' <summary>
    ''' One physical ticket: its more-info index, carrier string, permission id, identification type
    ''' and the attributes stored under that index.
    ''' </summary>
    Private Class TmpTicketItem

        Enum IdentificationTypeEnum
            DataCarrier
            Barcode
        End Enum

        Friend index As Short
        Friend ctnum As String
        Friend permissionId As String
        Friend identificationType As IdentificationTypeEnum = IdentificationTypeEnum.DataCarrier
        Private moreInfos As List(Of GSSaleMoreInfo)

        Public Sub New(ByVal ctnum As String, ByVal index As Short, ByVal operation As GSOperation)
            Me.moreInfos = New List(Of GSSaleMoreInfo)
            Me.index = index
            Me.ctnum = ctnum
            LoadMoreInfos(operation)
        End Sub

        ''' <summary>
        ''' For barcodes, a leading "12-" is stripped and the rest is sent as CODE_39, so "12-ABC"
        ''' becomes "ABC". Otherwise, in read-only coder mode a generic identification is sent: from
        ''' the serial number when the string contains a dash, or the whole string as Keycard when
        ''' it does not. Outside that mode a DataCarrierDescriptor is built from chip type, serial
        ''' number and Luhn number.
        ''' </summary>
        Public Function GetIdentification() As Identification()
            Select Case identificationType
                Case IdentificationTypeEnum.Barcode
                    Dim weaderID As String = ctnum
                    If weaderID.StartsWith("12-") Then
                        weaderID = weaderID.Substring(3)
                    End If
                    Return New BarcodeIdentification() {New BarcodeIdentification(weaderID, BarcodeSymbologyEnum.CODE_39)}

                Case Else
                    If GGlobal.MyGSDControl.CommonConfig.ReadOnlyModeForCoder Then
                        Dim tmpgencarrid As New GWSDTACommon.GenericIdentification
                        If ctnum.Contains("-") Then
                            Dim previousDci As New GSDControl.DataCarrierIdView(ctnum)
                            Dim pcidentifier As New GSDControl.GenericIdentification(previousDci.SerialNumber)
                            tmpgencarrid.Identificator = pcidentifier.Identificator
                            tmpgencarrid.Type = pcidentifier.Type
                        Else 'no more  dc-luhnnumber, only pc or cc
                            tmpgencarrid.Identificator = ctnum
                            tmpgencarrid.Type = "Keycard"
                        End If
                        Return New GWSDTACommon.GenericIdentification() {tmpgencarrid}
                    Else
                        Dim dci As New GSDControl.DataCarrierIdView(ctnum)
                        ' The chip type is sent as the string of its integer value;
                        ' IsSameDataCarrier compares it the same way.
                        Return New DataCarrierDescriptor() {New DataCarrierDescriptor(CInt(dci.ChipType).ToString, dci.SerialNumber, CShort(dci.LuhnNumber))}
                    End If

            End Select
        End Function

        Public Function GetAttributes() As Attribute()
            Return MapperModule.GetAttributes(moreInfos)
        End Function

        ''' <summary>
        ''' Reads only the records stored under this item's index and keeps those with an attribute
        ''' key.
        ''' </summary>
        Private Sub LoadMoreInfos(ByVal operation As GSOperation)
            Dim moreInfos As List(Of GSSaleMoreInfo) = Nothing
            With operation
                If .FindAllSSaleMoreInfos(moreInfos, False, Nothing, index) And Not moreInfos Is Nothing Then
                    For Each mi As GSSaleMoreInfo In moreInfos
                        If Not String.IsNullOrEmpty(GetAttributeKey(mi)) Then
                            Me.moreInfos.Add(mi)
                        End If
                    Next
                End If
            End With
        End Sub

    End Class

    ''' <summary>
    ''' Wrapper for paper tickets: one ticket item per unit, each with an empty carrier string and
    ''' booked without identification.
    ''' </summary>
    Private Class TmpPaperOperation
        Inherits TmpTicketOperation

        Public Sub New(ByVal operation As GSOperation)
            MyBase.New(operation)
        End Sub

        Protected Overrides Sub LoadTicketItems()
            ' Indexes run 1 to Quantity, so StoreSaleMoreInfo later writes the same numbering as
            ' the merchandise wrapper.
            For index As Short = 1 To operation.Quantity
                ticketItems.Add(New TmpTicketItem(String.Empty, index, operation))
            Next
        End Sub

        ''' <summary>
        ''' No attributes at order-item level for paper tickets; per-ticket attributes still come
        ''' from each item's more-infos.
        ''' </summary>
        Protected Overrides Function GetAttributes() As Attribute()
            Return Nothing
        End Function

        ''' <summary>
        ''' Identification and permission are left out, and GetIdentification is never called, so
        ''' the empty carrier string is never parsed.
        ''' </summary>
        Protected Overrides Function GetTicketItem(ByVal ticketItem As TmpTicketItem) As TicketItem
            Dim ti As New TicketItem
            With ti
                .ContactId = GetString(contactId)
                .Identifications = Nothing
                .IsBookingWithoutIdentification = True
                .PermissionId = Nothing
                .Attributes = ticketItem.GetAttributes()
            End With
            Return ti
        End Function
    End Class

#End Region

    ''' <summary>
    ''' Private so that instances come only from MyInstance.
    ''' </summary>
    Private Sub New()

    End Sub

#Region " Methods "

    Private Shared Function FindMessage(ByVal localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    ''' <summary> Cette methode cree un cle pour des memoires temporaires en vue de la cration des contact  
    '''   on utilise aussi un nom de variable statique superflue mais pour se rappeler </summary>
    Friend Shared Function MakeKeyForAttribFromPrice(ByVal AttribKey As String, ByVal prod As ProductOperationView) As String

        Dim keyPrice As String = AttribKey & "##"

        Dim dsplay As String = GetProductId(prod)
        If Not String.IsNullOrEmpty(dsplay) Then keyPrice += dsplay
        keyPrice += "##"

        dsplay = GetPriceCategoryId(prod)
        If Not String.IsNullOrEmpty(dsplay) Then keyPrice += dsplay
        keyPrice += "##"

        dsplay = GetConsumerCategoryId(prod)
        If Not String.IsNullOrEmpty(dsplay) Then keyPrice += dsplay
        keyPrice += "##" & prod.ValidityStartDate.ToShortDateString & prod.ValidityStartDate.ToShortTimeString & "##"

        Return keyPrice
    End Function

    ''' <summary>we have a dictionnary of attributes of price used during the selection of transactionTicket
    '''   we take this value depending on the fact that they are relative to the same product and at the same date </summary>
    Friend Shared Sub storeAttrib(ByVal att As GWSDTACommon.Attribute, ByVal prod As ProductOperationView)
        If AttribFromPrice Is Nothing Then AttribFromPrice = New Dictionary(Of String, Attribute)
        If att Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(att.Key) Then Exit Sub
        If prod Is Nothing Then Exit Sub
        Dim keyPrice As String = MakeKeyForAttribFromPrice(att.Key, prod)
        If AttribFromPrice.ContainsKey(keyPrice) Then Exit Sub
        Dim attrib As Attribute = transferAttribute(att)
        If attrib IsNot Nothing Then
            AttribFromPrice.Add(keyPrice, attrib)
        End If
    End Sub


    ''' <summary>
    ''' Created on first access and reused afterwards.
    ''' </summary>
    Public Shared ReadOnly Property MyInstance() As GTransactionService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GTransactionService
            End If
            Return _myInstance
        End Get
    End Property

    ''' <summary>
    ''' Delegates with an empty card issuer, so the order carries no order-level attributes.
    ''' </summary>
    Public Overloads Overrides Function CloseTransaction(ByVal login As Torvozo.CashDeskServices.LoginView, _
                                                         ByVal shift As ShiftView, _
                                                         ByVal transaction As TransactionView) As Torvozo.Services.ValidationView

        Return CloseTransactionWithAttributes(login, shift, transaction, String.Empty)
    End Function

    ''' <summary>
    ''' Builds the tree for sale-type operations and contacts the services only when at least one
    ''' main operation was kept; a transaction with none still returns success. It then resolves
    ''' contact ids, sends the order and tags every operation with the returned ids. Any exception
    ''' is logged and returned as a failed ValidationView carrying its message, after earlier remote
    ''' calls may already have happened.
    ''' </summary>
    Public Overloads Function CloseTransactionWithAttributes(ByVal login As Torvozo.CashDeskServices.LoginView, _
                                                             ByVal shift As ShiftView, _
                                                             ByVal transaction As TransactionView, _
                                                             ByVal CardIssuer As String) As Torvozo.Services.ValidationView
        Try
            GGlobal.logFile.LogSection("CloseTransaction: Start")
            Dim tmpTrans As TmpTransaction = GetTmpTransaction(transaction, TypeFilterEnum.Sale)
            If tmpTrans.tmpOperations.Count > 0 Then
                PrepareAllContactIds(tmpTrans)
                Dim response As CreateOrderResponse = CreateOrder(tmpTrans, CardIssuer)
                ' Writes to main and linked operations, each producing as many records as its
                ' StoreSaleMoreInfo numbering gives.
                tmpTrans.StoreSaleMoreInfo("ORDID", response.OrderId)
                tmpTrans.StoreSaleMoreInfo("CNFNR", response.ConfirmationNumber)
            End If
        Catch ex As Exception
            GGlobal.logFile.Log(SelraLia.TraceLevel.Error, ex.ToString)
            GGlobal.logFile.LogSection("CloseTransaction: End")
            Return New Torvozo.Services.ValidationView(False, ex.Message)
        End Try
        GGlobal.logFile.LogSection("CloseTransaction: End")
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary> Add SSale_moreinfo to keep all the possibilities </summary>
    Public Overrides Function AddProductOperation(ByVal login As Torvozo.CashDeskServices.LoginView, _
                                                  ByVal shift As Torvozo.CashDeskServices.ShiftView, _
                                                  ByVal transaction As Torvozo.CashDeskServices.TransactionView, _
                                                  ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView _
                                                  ) As Torvozo.Services.ValidationView

        Dim op As New GSOperation
        ' AndAlso keeps FindNextOperation from being called at all when no price rule is set.
        If Not lastPriceRule Is Nothing AndAlso MyGSale.FindNextOperation(op) AndAlso MyGSale.IsSaleOperation(op.OperationType) Then
            For art As Short = 1 To op.Quantity
                AddNewSSaleMoreInfo(op, "PRULE", lastPriceRule.Name, art)
            Next
        End If

        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' Only raises the shared flag that AddNewSSaleMoreInfo reads; nothing is opened here.
    ''' </summary>
    Public Overrides Function BeginPersistence(ByVal login As Torvozo.CashDeskServices.LoginView, _
                                               ByVal shift As Torvozo.CashDeskServices.ShiftView, _
                                               ByVal transaction As Torvozo.CashDeskServices.TransactionView) _
                                        As Torvozo.Services.ValidationView

        _BeginPersistenceWasCalled = True
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' Clears the flag whatever the commit value.
    ''' </summary>
    Public Overrides Function EndPersistence(ByVal commit As Boolean) As Torvozo.Services.ValidationView
        _BeginPersistenceWasCalled = False
        Return New Torvozo.Services.ValidationView(True)
    End Function

#Region " Private "

    ''' <summary>
    ''' Sends the order and logs request and response with the start time for timing. It then
    ''' replaces the price-attribute dictionary with an empty one so attributes do not carry over to
    ''' the next order; if the service call throws, that reset is skipped.
    ''' </summary>
    Private Function CreateOrder(ByVal tmpTrans As TmpTransaction, ByVal CardIssuer As String) As CreateOrderResponse
        GGlobal.logFile.LogChapter("CreateOrder Request")
        Dim req As CreateOrderRequest = GetCreateOrderRequest(tmpTrans, CardIssuer)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, req)
        GGlobal.logFile.LogChapter("CreateOrder Response")
        Dim dtStart As Date = Now
        Dim response As CreateOrderResponse = GetSalesService.CreateOrder(req)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, response, dtStart)
        AttribFromPrice = New Dictionary(Of String, Attribute)
        Return response
    End Function

    ''' <summary>
    ''' Takes the voucher from the first main operation, which the caller guarantees exists. The
    ''' total is computed after the order items are built because GetTotalPrice may set package unit
    ''' prices on them.
    ''' </summary>
    Private Function GetCreateOrderRequest(ByVal tmpTrans As TmpTransaction, ByVal CardIssuer As String) As CreateOrderRequest
        Dim req As New CreateOrderRequest
        req.Order = New Order
        With req.Order
            '--------- add attributes for the complete order
            If Not String.IsNullOrEmpty(CardIssuer) Then
                .Attributes = GetCardIssuerAttributes(tmpTrans, CardIssuer)
            End If
            .Date = Now.ToUniversalTime
            .VoucherNumber = GetString(tmpTrans.tmpOperations(0).operation.Voucher.Value)
            .ContactId = GetString(tmpTrans.contactId)
            .OrderItems = GetOrderItems(tmpTrans.tmpOperations)
            .TotalPrice = GetTotalPrice(.OrderItems)
        End With
        Return req
    End Function

    ''' <summary>
    ''' Returns a single ETC_CARDISSUER string attribute whose type comes from the catalog of the
    ''' first main operation, or Nothing when there are no operations.
    ''' </summary>
    Private Function GetCardIssuerAttributes(ByVal tmpTrans As TmpTransaction, ByVal value As String) As Attribute()
        Dim lst As New List(Of Attribute)
        Dim attr As New Attribute
        If tmpTrans.tmpOperations.Count = 0 Then
            Return Nothing
        End If
        Dim attrType As GWSDTACommon.AttributeType = GetSystemStringAttributeType(GetCatalogId(tmpTrans.tmpOperations(0).operation))
        attr.Key = "ETC_CARDISSUER"
        attr.Value = New StringAttributeValue(value)
        attr.IsVariable = False
        attr.AttributeTypeId = attrType.Id
        lst.Add(attr)
        Return lst.ToArray
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty list, so an item without linked operations sends no child
    ''' array.
    ''' </summary>
    Private Shared Function GetOrderItems(ByVal list As List(Of TmpOperation)) As OrderItem()
        Dim lst As New List(Of OrderItem)
        For Each tmpOp As TmpOperation In list
            lst.Add(tmpOp.GetOrderItem)
        Next
        If lst.Count = 0 Then Return Nothing Else Return lst.ToArray
    End Function

    ''' <summary>
    ''' The order contact comes from the payment operation, or else from the first main operation.
    ''' Each main operation gets its own contact, and its linked operations reuse it rather than
    ''' resolving their own.
    ''' </summary>
    Private Sub PrepareAllContactIds(ByVal tmpTrans As TmpTransaction)
        If Not tmpTrans.paymentOperation Is Nothing Then
            tmpTrans.contactId = PrepareContactId(tmpTrans.paymentOperation)
        ElseIf tmpTrans.tmpOperations.Count > 0 Then
            tmpTrans.contactId = PrepareContactId(tmpTrans.tmpOperations(0).operation)
        End If
        For Each tmpOp As TmpOperation In tmpTrans.tmpOperations
            tmpOp.contactId = PrepareContactId(tmpOp.operation)
            For Each linkedOp As TmpOperation In tmpOp.linkedOperations
                linkedOp.contactId = tmpOp.contactId
            Next
        Next
    End Sub

    ''' <summary>
    ''' A contract customer code wins over a client code. For a contract customer the stored
    ''' external reference is used only if it is a GUID, else "" is returned. For a client, a GUID
    ''' reference means the remote contact is updated; otherwise a contact and address are created
    ''' and the new id is saved on the client. An operation with neither code, or Nothing, gives "".
    ''' </summary>
    Private Function PrepareContactId(ByVal op As GSOperation) As String
        If Not op Is Nothing Then
            Dim res As Boolean
            If op.ContractCustomerCode.Value <> "" Then ' no need to create a contact for a contractCustomer
                ' we obtain a contact entity with the ExternalRef  as assignated entity in our  SIBO
                Dim contractCustomer As GContractCustomer = GData.GDataProxy.GetContractCustomer(FormatId(op.CompanyCode, op.ContractCustomerCode))
                If Not contractCustomer Is Nothing AndAlso IsGuid(contractCustomer.ExternalRef.Value) Then
                    Return contractCustomer.ExternalRef.Value
                End If
            ElseIf op.ClientCode.Value <> "" Then
                Dim client As New GClient
                res = MyGClient.FindClient(op.ClientCompanyCode, op.ClientCode, client)
                ' A client code that cannot be found aborts the close through the exception
                ' handler in CloseTransactionWithAttributes.
                If Not res Then Throw New Exception("Client not found")
                If IsGuid(client.CExternalRef.Value) Then
                    res = UpdateContact(client)
                    ' we should have updated or throw an exception 
                Else
                    ' CreateAddress runs first so its id can be put on the new contact; it returns
                    ' "" when the client has no usable address.
                    client.CExternalRef.Value = CreateContact(client, CreateAddress(client)).ContactId
                    res = client.Update(True)
                    If Not res Then Throw New Exception("Client update failed")
                End If
                Return client.CExternalRef.Value
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Payment operations are remembered and other operations of the wanted types are wrapped by
    ''' product object type; an unknown type throws. A kept operation with MainInternalRef 0 becomes
    ''' the current main; a kept linked operation joins the current main or, if there is none, is
    ''' logged and dropped. Any operation that is not kept, main or linked, clears the current main.
    ''' Example: kept main A, linked B, linked C not kept, linked D gives A with B, and D is logged.
    ''' </summary>
    Private Function GetTmpTransaction(ByVal transaction As TransactionView, ByVal TypeFilter As TypeFilterEnum) As TmpTransaction
        Dim tmpTrans As New TmpTransaction
        Dim op As New GSOperation
        Dim tmpMainOp As TmpOperation = Nothing
        Dim res As Boolean = MyGSale.SCashState.FindFirstSOperationFromTransactionEx(transaction.Id, 0, op)

        While res
            If MyGSale.IsPaymentOperation(op.OperationType) Then
                tmpTrans.paymentOperation = op
            ElseIf IsRequiredType(op.OperationType, TypeFilter) Then
                Dim tmpOp As TmpOperation
                '-------- Select TmpOperation type
                Select Case GetProductObjectType(op)
                    Case ProductObjectTypeEnum.Merchandize
                        tmpOp = New TmpMerchandizeOperation(op)
                    Case ProductObjectTypeEnum.Controlled
                        tmpOp = New TmpControlledOperation(op)
                    Case ProductObjectTypeEnum.Paper
                        tmpOp = New TmpPaperOperation(op)
                    Case ProductObjectTypeEnum.Package
                        tmpOp = New tmpPackageOperation(op)
                    Case Else
                        Throw New Exception("Unknown ProductObject type")
                End Select
                '----------- Analyze if we keep the tmpoperation linked or not linked 
                If tmpOp.KeepOperation() Then
                    If op.MainInternalRef = 0 Then
                        tmpMainOp = tmpOp
                        tmpTrans.tmpOperations.Add(tmpOp)
                    ElseIf tmpTrans.tmpOperations.Count = 0 Or tmpMainOp Is Nothing Then
                        GGlobal.logFile.Log(SelraLia.TraceLevel.Error, FindMessage(LocalizationEnum.CanNotBookLinkedProductAlone))
                    Else
                        tmpOp.mainTmpOperation = tmpMainOp
                        tmpMainOp.linkedOperations.Add(tmpOp)
                    End If
                Else
                    tmpMainOp = Nothing
                End If
            End If
            ' A new object is needed for each FindNext because the wrapper just built holds a
            ' reference to the previous one.
            op = New GSOperation
            res = MyGSale.FindNextSOperationFromTransaction(op)
        End While
        Return tmpTrans
    End Function

    ''' <summary>
    ''' Returns False when there is no main. Otherwise it walks the link tickets of the main's
    ''' ticket within the operation's price group and returns False as soon as one matches the
    ''' operation's ticket by company, code and minimum unit. If none matches, it logs and returns
    ''' True.
    ''' </summary>
    Private Shared Function IsDepositOperation(ByVal tmpOp As TmpOperation, ByVal tmpOpMain As TmpOperation) As Boolean
        If (tmpOpMain Is Nothing) Then
            Return False
        End If
        '--- tmpOp = script ticket cashdesk, tmpOpMain = ticket operator
        '------------- Get product ticket
        Dim productTicketMain As GTicket = GetProduct(tmpOpMain.operation)
        Dim productTicket As GTicket = GetProduct(tmpOp.operation)
        '------------- Get pricegroup
        Dim priceGroup As GPriceGroup = GData.GDataProxy.GetPriceGroup(tmpOp.operation.TicketCompanyCode, tmpOp.operation.PriceGroupCode)

        '-------------- Get associated Ticket in pricegroup
        Dim linkedTicket As New GTicket
        Dim isDiscount As New GBBoolean
        Dim isInclusion As New GBBoolean
        Dim isMultiLinePrice As New GBBoolean
        Dim linkType As ELinkTicketType
        Dim unit As Short
        Dim isPrimaryLinked As New GBBoolean
        Dim isSelectAllowed As New GBBoolean
        Dim retVal As Boolean = productTicketMain.FindFirstLinkTicketInPG(priceGroup, linkedTicket, linkType, isInclusion, isDiscount, isMultiLinePrice, unit, isSelectAllowed, isPrimaryLinked)
        While retVal

            If (productTicket.CompanyCode.Value = linkedTicket.CompanyCode.Value And productTicket.Code.Value = linkedTicket.Code.Value And productTicket.MinUnit = linkedTicket.MinUnit) Then
                'product pricegroup have not the same ticket as seen in the Ts select() in the codelist TablesLinks
                Return False
            End If
            retVal = productTicket.FindNextLinkTicketInPG(linkedTicket, linkType, isInclusion, isDiscount, isMultiLinePrice, unit, isSelectAllowed, isPrimaryLinked)
        End While

        GGlobal.logFile.Log(SelraLia.TraceLevel.Verbose, String.Format("Deposit (guarantee) product found ({0})", productTicket.Label))
        Return True

    End Function

    ''' <summary>
    ''' Writes one record with quantity 1 and Store set, passing the inverse of the persistence flag
    ''' as the second argument.
    ''' </summary>
    Private Shared Sub AddNewSSaleMoreInfo(ByVal operation As GSOperation, ByVal smiCode As String, ByVal smiValue As String, ByVal smiNumOrder As Short)
        Dim moreInfo As New GSSaleMoreInfo
        With moreInfo
            .Code.Value = smiCode
            .Info.Value = smiValue
            .NumOrder = smiNumOrder
            .Store.Value = True
            .Quantity = 1
        End With
        operation.AddNewSSaleMoreInfo(moreInfo, Not _beginPersistenceWasCalled)
    End Sub

    ''' <summary>
    ''' Sale accepts place reservations and ticket sales, Cancelation accepts sale cancellations and
    ''' self allocations, and every other combination is False.
    ''' </summary>
    Private Function IsRequiredType(ByVal operationType As EOperation, ByVal TypeFilter As TypeFilterEnum) As Boolean
        Select Case TypeFilter
            Case TypeFilterEnum.Sale
                Select Case operationType
                    Case EOperation.ACCESS_CONTROL_PLACE_RESERVATION, EOperation.TICKET_SALE
                        Return True
                End Select
            Case TypeFilterEnum.Cancelation
                Select Case operationType
                    Case EOperation.TICKET_SALE_CANCELATION, EOperation.SELF_ALLOCATION
                        Return True
                End Select
        End Select
        Return False
    End Function

    ''' <summary>
    ''' A package whose unit price is 0 gets the sum of its sub-items' price times quantity written
    ''' into its own unit price, which is also what the request sends. A package with a non-zero
    ''' price keeps it, and its sub-item prices are ignored. Each item then adds price times
    ''' quantity, plus each OrderItems child times its quantity times the parent quantity. Example:
    ''' sub-items 2 at 10 and 1 at 5 give a unit price of 25; a ticket 2 at 20 with a child 1 at 3
    ''' gives 40 + 6.
    ''' </summary>
    Private Function GetTotalPrice(ByVal list As OrderItem()) As Money
        Dim mon As New Money
        Dim tot As Decimal = 0
        '----------- modify unit price for packages----------------------------------
        ' attention un package ne comporte pas de qty supplementaire
        '     (2 adults + 2 seniors in the consumer package
        '  means that 2 adults + 2 seniors is a definition of the person referred in the  PaxQty
        For Each item As OrderItem In list
            If TypeOf item Is PackageOrderItem Then
                Dim pack As PackageOrderItem = CType(item, PackageOrderItem)
                If pack.UnitPrice.Amount = 0 Then
                    Dim tmpMountPackage As Decimal = 0
                    If Not pack.PackageOrderSubItems Is Nothing Then
                        For Each oi As OrderItem In pack.PackageOrderSubItems
                            tmpMountPackage += (oi.UnitPrice.Amount * oi.Quantity)
                        Next
                    End If
                    pack.UnitPrice.Amount = tmpMountPackage
                End If
            End If

            '----------- calculate price with modified unit price in package-----------
            tot += (item.UnitPrice.Amount * item.Quantity)
            If Not item.OrderItems Is Nothing Then
                '----------- modify unit price for ticket of the package -------------
                For Each subItem As OrderItem In item.OrderItems
                    ' Only one level of children is counted, which matches the depth
                    ' GetTmpTransaction builds.
                    tot += subItem.UnitPrice.Amount * subItem.Quantity * item.Quantity
                Next
            End If
        Next
        With mon
            .Amount = tot
            .CurrencyCode = GetMainCurrencyCode()
        End With
        Return mon
    End Function

    ''' <summary>
    ''' In VB, Nothing compares equal to "", so both give Nothing.
    ''' </summary>
    Private Shared Function GetString(ByVal s As String) As String
        If s = "" Then Return Nothing Else Return s
    End Function

    ''' <summary>
    ''' Fetches an order by id from the sales service, logging request and response with the start
    ''' time.
    ''' </summary>
    Private Function GetOrder(ByVal OrderId As String) As GetOrderResponse
        Dim ss As TorvozoSalesService = GetSalesService(-1)
        Dim req As GetOrderRequest
        Dim response As GetOrderResponse
        GGlobal.logFile.LogChapter("GetOrder Request")
        req = GetOrderRequest(OrderId)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, req)
        GGlobal.logFile.LogChapter("GetOrder Response")
        Dim dtStart As Date = Now
        response = ss.GetOrder(req)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, response, dtStart)
        Return response
    End Function

    Private Function GetOrderRequest(ByVal OrderId As String) As GetOrderRequest
        Dim req As New GetOrderRequest
        With req
            .OrderId = OrderId
        End With
        Return req
    End Function

    ''' <summary>
    ''' Returns the first ticket order item with the given product that has a ticket whose first
    ''' identification is a data carrier equal to the given one. Only the first identification of
    ''' each ticket is examined, and Nothing comes back when nothing matches.
    ''' </summary>
    Private Function FindTicketOrderItem(ByVal order As Order, ByVal productId As String, ByVal dciv As DataCarrierIdView) As TicketOrderItem
        Dim dcd As DataCarrierDescriptor
        For Each oi As OrderItem In order.OrderItems
            If TypeOf oi Is TicketOrderItem AndAlso oi.ProductId = productId Then
                For Each t As TicketItem In CType(oi, TicketOrderItem).TicketItems
                    If TypeOf t.Identifications(0) Is DataCarrierDescriptor Then
                        dcd = CType(t.Identifications(0), DataCarrierDescriptor)
                        If IsSameDataCarrier(dcd, dciv) Then
                            Return CType(oi, TicketOrderItem)
                        End If
                    End If
                Next
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Chip ids are compared as the string of the integer chip type, the same form
    ''' GetIdentification sends.
    ''' </summary>
    Private Function IsSameDataCarrier(ByVal dcd As DataCarrierDescriptor, ByVal dciv As DataCarrierIdView) As Boolean
        Return dcd.ChipId = CInt(dciv.ChipType).ToString And _
               dcd.SerialNumber = dciv.SerialNumber And _
               dcd.LuhnNumber = dciv.LuhnNumber
    End Function

#End Region

#Region " Contact "

    ''' <summary>
    ''' The photo is saved only when the contact is a B2CContact, which GetB2CContact always builds,
    ''' and the service returned a contact id.
    ''' </summary>
    Private Function CreateContact(ByVal client As GClient, ByVal addressId As String) As GACDTA.ContactService.CreateContactResponse
        GGlobal.logFile.LogChapter("CreateContact Request")
        Dim req As GACDTA.ContactService.CreateContactRequest = GetCreateContactRequest(client, addressId)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, req)
        GGlobal.logFile.LogChapter("CreateContact Response")
        Dim dtStart As Date = Now
        Dim response As GACDTA.ContactService.CreateContactResponse = GetContactService.CreateContact(req)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, response, dtStart)
        If TypeOf req.Contact Is GWSDTACommon.B2CContact AndAlso Not response Is Nothing AndAlso Not String.IsNullOrEmpty(response.ContactId) Then
            savePhoto(client, response.ContactId)
        End If
        Return response

    End Function

    ''' <summary>
    ''' Skips a missing image or one with zero-length data. Service failures are logged and
    ''' swallowed, so a photo problem never fails the contact or the order.
    ''' </summary>
    Private Sub savePhoto(ByVal client As GClient, ByVal contactId As String)
        '-------- save photo of client ------------
        Dim ci As GWSDTACommon.Image = GetPhoto(client)
        If Not ci Is Nothing Then
            If (ci.Data.Length = 0) Then
                Exit Sub
            End If
            GGlobal.logFile.LogChapter("SavePhoto Request")
            Dim photoReq As New GACDTA.ContactService.SaveContactImageRequest
            photoReq.B2CContactId = contactId
            photoReq.Image = ci
            Try
                Dim photoResp As GACDTA.ContactService.SaveContactImageResponse = GetContactService.SaveContactImage(photoReq)
                GGlobal.logFile.LogChapter("SavePhoto OK")
            Catch ex As Exception
                GGlobal.logFile.LogChapter("SavePhoto Failure")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the client has a photo; failures are logged and swallowed.
    ''' </summary>
    Private Sub deletePhoto(ByVal client As GClient, ByVal contactId As String)
        If client.IsPhotoExist = False Then
            Exit Sub
        End If
        GGlobal.logFile.LogChapter("deletePhoto Request")
        Dim photoReq As New GACDTA.ContactService.DeleteContactImageRequest
        photoReq.B2CContactId = contactId
        Try
            Dim photoResp As GACDTA.ContactService.DeleteContactImageResponse = GetContactService.DeleteContactImage(photoReq)
            GGlobal.logFile.LogChapter("deletePhoto OK")
        Catch ex As Exception
            GGlobal.logFile.LogChapter("deletePhoto Failure")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the new address id, or "" when IsAddressSpecified is False; GetAddressIds applies
    ''' the same test, so that "" is never sent.
    ''' </summary>
    Private Function CreateAddress(ByVal client As GClient) As String
        If IsAddressSpecified(client) Then
            Dim cs As GACDTA.ContactService.TorvozoContactService = GetContactService()
            GGlobal.logFile.LogChapter("CreateAddress Request")
            Dim req As GACDTA.ContactService.CreateContactAddressRequest = GetCreateContactAddressRequest(client)
            GGlobal.logFile.Log(SelraLia.TraceLevel.Info, req)
            GGlobal.logFile.LogChapter("CreateAddress Response")
            Dim dtStart As Date = Now
            Dim response As GACDTA.ContactService.CreateContactAddressResponse = cs.CreateContactAddress(req)
            GGlobal.logFile.Log(SelraLia.TraceLevel.Info, response, dtStart)
            Return response.AddressId
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Updates the address first to get its id, sets the contact id to the stored external
    ''' reference and sends the update. On success a B2C contact's photo is deleted and saved again.
    ''' True means the response carried a contact id.
    ''' </summary>
    Private Function UpdateContact(ByVal client As GClient) As Boolean
        Dim res As Boolean = False
        Dim addressId As String = String.Empty
        If IsAddressSpecified(client) Then
            addressId = UpdateAddress(client)
        End If
        GGlobal.logFile.LogChapter("UpdateContact Request")
        Dim req As GACDTA.ContactService.UpdateContactRequest = GetUpdateContactRequest(client, addressId)
        req.Contact.Id = client.CExternalRef.Value
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, req)
        GGlobal.logFile.LogChapter("UpdateContact Response")
        Dim dtStart As Date = Now
        Dim response As GACDTA.ContactService.UpdateContactResponse = GetContactService.UpdateContact(req)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, response, dtStart)
        If Not response Is Nothing AndAlso Not String.IsNullOrEmpty(response.ContactId) Then
            If TypeOf req.Contact Is GWSDTACommon.B2CContact Then
                deletePhoto(client, response.ContactId) 'necessary because without it, if a gif image is replace by a jpg image, the SavePhoto is refused
                savePhoto(client, response.ContactId)
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends the client's current address and returns the id the service reports.
    ''' </summary>
    Private Function UpdateAddress(ByVal client As GClient) As String
        Dim cs As GACDTA.ContactService.TorvozoContactService = GetContactService()
        GGlobal.logFile.LogChapter("UpdateAddress Request")
        Dim req As GACDTA.ContactService.UpdateContactAddressRequest = GetUpdateContactAddressRequest(client)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, req)
        GGlobal.logFile.LogChapter("UpdateAddress Response")
        Dim dtStart As Date = Now
        Dim response As GACDTA.ContactService.UpdateContactAddressResponse = cs.UpdateContactAddress(req)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Info, response, dtStart)
        Return response.AddressId
    End Function

    Private Function GetUpdateContactAddressRequest(ByVal client As GClient) As GACDTA.ContactService.UpdateContactAddressRequest
        Dim req As New GACDTA.ContactService.UpdateContactAddressRequest
        req.Address = GetAddress(client)
        Return req
    End Function

    Private Function GetUpdateContactRequest(ByVal client As GClient, ByVal addressId As String) As GACDTA.ContactService.UpdateContactRequest
        Dim req As New GACDTA.ContactService.UpdateContactRequest
        req.Contact = GetB2CContact(client, addressId)
        Return req
    End Function

    Private Function GetCreateContactRequest( _
               ByVal client As GClient, _
               ByVal addressId As String) As GACDTA.ContactService.CreateContactRequest

        Dim req As New GACDTA.ContactService.CreateContactRequest
        req.Contact = GetB2CContact(client, addressId)
        Return req
    End Function

    Private Function GetCreateContactAddressRequest(ByVal client As GClient) As GACDTA.ContactService.CreateContactAddressRequest
        Dim req As New GACDTA.ContactService.CreateContactAddressRequest
        req.Address = GetAddress(client)
        Return req
    End Function

    ''' <summary>
    ''' Builds the contact from the client record. The Specified flags keep birth date and gender
    ''' out of the request when the birth date is null or the sex is empty, even though GetGender
    ''' would still give Male.
    ''' </summary>
    Private Function GetB2CContact(ByVal client As GClient, ByVal addressId As String) As GWSDTACommon.B2CContact
        Dim b2c As New GWSDTACommon.B2CContact
        With b2c
            .AcceptsMailing = client.Mailing.Value
            .AddressIds = GetAddressIds(client, addressId)
            .BirthDate = client.BirthDate.Value
            .BirthDateSpecified = Not client.BirthDate.DateIsNull
            .Email = GetString(client.Mail.Value)
            .Fax = GetString(client.FaxNumber.Value)
            .FirstName = GetFirstName(client)
            .Gender = GetGender(client.Sex.Value)
            .GenderSpecified = client.Sex.Value <> ""
            .LastName = GetString(client.Name.Value)
            .MobilePhone = GetString(client.MobilNumber.Value)
            .Phone = GetString(client.TelephonNumber.Value)
        End With
        Return b2c
    End Function

    Private Function GetFirstName(ByVal client As GClient) As String
        ' A "." stands in for an empty surname so the first name is never empty.
        If String.IsNullOrEmpty(client.SurName.Value) Then Return "." Else Return GetString(client.SurName.Value)
    End Function

    ''' <summary>
    ''' Loads the image only when the client reports a photo; otherwise Nothing.
    ''' </summary>
    Private Function GetPhoto(ByVal client As GClient) As GWSDTACommon.Image
        Dim ci As GWSDTACommon.Image = Nothing
        If client.IsPhotoExist Then
            Return MapperModule.GetContactImage(client.PhotoPath)
        End If
        Return ci
    End Function

    ''' <summary>
    ''' A one-element array holding the given id when an address is specified, else Nothing; ReDim
    ''' Preserve on Nothing simply creates the array.
    ''' </summary>
    Private Function GetAddressIds(ByVal client As GClient, ByVal addressId As String) As String()
        Dim ids As String() = Nothing
        If IsAddressSpecified(client) Then
            ReDim Preserve ids(0)
            ids(0) = addressId
        End If
        Return ids
    End Function

    ''' <summary>
    ''' An empty first line becomes "." and the rest go through GetString. The country code is the
    ''' translated list code parsed as an enum name; when it is not found or does not parse,
    ''' CountryCode is silently left unset.
    ''' </summary>
    Private Function GetAddress(ByVal client As GClient) As GWSDTACommon.Address
        Dim address As New GWSDTACommon.Address
        With address
            .Address1stLine = CStr(IIf(client.Address1.Value = "", ".", client.Address1.Value))
            .Address2ndLine = GetString(client.Address2.Value)
            .Address3rdLine = GetString(client.Address3.Value)
            .Address4thLine = GetString(client.Address4.Value)
            .City = GetString(client.Town.Value)
            .Position = 1
            If Not String.IsNullOrEmpty(client.Country_ListCode.Value) Then
                Dim dta As New GDTATranslater
                If dta.Find(MyGClient.CConfig.ILCountry_CompanyCode, MyGClient.CConfig.InfoListCountry, client.Country_ListCode) Then
                    Try
                        .CountryCode = CType([Enum].Parse(GetType(GWSDTACommon.CountryCodeEnum), dta.DCode.Value), GWSDTACommon.CountryCodeEnum)
                    Catch ex As Exception
                    End Try
                End If
            End If
            .ZipCode = GetString(client.PostCode.Value)
        End With
        Return address
    End Function

    Private Function IsAddressSpecified(ByVal client As GClient) As Boolean
        With client
            ' A set NPAI flag suppresses the address; otherwise any non-empty line, town or post
            ' code counts.
            Return Not .NPAI.Value And _
                   (.Address1.Value <> "" Or _
                   .Address2.Value <> "" Or _
                   .Address3.Value <> "" Or _
                   .Address4.Value <> "" Or _
                   .Town.Value <> "" Or _
                   .PostCode.Value <> "")
        End With
    End Function

    Private Function GetGender(ByVal sex As String) As GWSDTACommon.GenderTypeEnum
        ' Only "F" gives Female; every other value, empty included, gives Male.
        If sex = "F" Then Return GWSDTACommon.GenderTypeEnum.Female Else Return GWSDTACommon.GenderTypeEnum.Male
    End Function

#End Region

#End Region

#Region " Fields "

    ''' <summary>
    ''' Backing field for MyInstance.
    ''' </summary>
    Private Shared _myInstance As GTransactionService
    ''' <summary>
    ''' Raised by BeginPersistence, cleared by EndPersistence and read by AddNewSSaleMoreInfo; VB
    ''' matches the differently cased use there to this field.
    ''' </summary>
    Private Shared _BeginPersistenceWasCalled As Boolean = False
    ''' <summary>
    ''' Keyed by MakeKeyForAttribFromPrice, filled by storeAttrib, read by GetAttributeOfProductView
    ''' and replaced with an empty dictionary after each order.
    ''' </summary>
    Private Shared AttribFromPrice As New Dictionary(Of String, Attribute)

#End Region


End Class
