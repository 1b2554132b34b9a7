' Wraps one ticket of a price group, at a given usage, for sale on an automat. Init (regular sale)
' or InitReservation (order item) loads the customer type, sort orders, access-control product
' view, print support, caution and additional products, and returns False as soon as one rule
' fails. After that, GetPriceWithLinkTickets must succeed before PrepareSale, because only a
' successful price calculation sets _bTicketValid; it stores the quantity and start date that
' every price lookup reads and sums the main, caution and mandatory additional prices into
' _PriceWithLT. The label functions look up localized labels with coded fallbacks, while the
' printing members read the supports chosen during initialization.
Imports GDevice
Imports GData
Imports GD = GData
Imports GACDTA
Imports GSDClient
Imports GBasic
Imports UpgradeSupport
Imports GSDControl

''' <summary>
''' State is filled in stages: the constructor stores the identity, an Init method loads data and
''' links, and pricing sets prices and validity, so members that read later-stage fields need the
''' earlier stages first.
''' </summary>
Public Class GTicketInfo

    Friend _priceCategory As GPriceCategory

    Friend _Ticket As New GD.GTicket
    Friend _CustomerType As GD.GCustomerType
    Friend _Usage As Short
    Friend _PriceWithLT As Decimal           'Ticket Price + Caution + LT
    ''' <summary>
    ''' Reset to _TicketPrice on every CheckPrice and then increased by the caution and by each
    ''' mandatory additional product's price times its link quantity; in a reservation it is the
    ''' order's ticket price plus each linked unit price times link quantity.
    ''' </summary>
    Friend _TicketPrice As Decimal
    ''' <summary>
    ''' Becomes True after the first successful CheckPrice; from then on an optional additional
    ''' product that loses its price makes CheckPrice fail instead of being silently dropped.
    ''' </summary>
    Friend _bLinkTicketPriceChecked As Boolean
    ''' <summary>
    ''' Code of the photo more-info picked by FindMoreInfoPhoto; an empty or Nothing value means the
    ''' ticket has no photo (see HasPhoto).
    ''' </summary>
    Friend _CodeMIPhoto As String
    Private _PhotoMandatory As Boolean
    Friend _SSupport As GD.GPrintSupport         'None if not printable
    ''' <summary>
    ''' Only set in the EContextMagn context (customer pays unless MagCard reports a cash ticket);
    ''' elsewhere it stays False, so any non-zero total then needs bUseTPE to pass CheckPrice.
    ''' </summary>
    Friend _bCustomerPay As Boolean
    ''' <summary>
    ''' Date passed to every price lookup and to the stop-validity calculation; written by
    ''' GetPriceWithLinkTickets, or by InitReservation from the order.
    ''' </summary>
    Friend _StartValidityDate As New GBDate
    ''' <summary>
    ''' Cleared at the start of each GetPriceWithLinkTickets and set only when pricing succeeds, so
    ''' PrepareSale refuses a ticket whose last pricing failed or never ran.
    ''' </summary>
    Friend _bTicketValid As Boolean
    Friend _PriceGroup As GD.GPriceGroup

    Friend _LinkTickets As New List(Of GLinkTicketInfo)

    ''' <summary>
    ''' Quantity of the most recent price calculation, or the order quantity for a reservation.
    ''' </summary>
    Friend _LastQuantityCalculatePrice As Short

    ''' <summary>
    ''' Access-control product for this ticket and usage; stays Nothing when no access control is
    ''' current, and GetValidityLabel then falls back to the usage as the duration.
    ''' </summary>
    Friend _ACProductView As GSDControl.GProductView

    ''' <summary>
    ''' Both sort orders stay 0 when InitCommon finds no matching validity or product type.
    ''' </summary>
    Private _validitySortOrder As Long
    Private _productCategorySortOrder As Long

    ''' <summary>
    ''' Taken from the cash desk's AutomatForceDeposit flag in Init, or from the order operation in
    ''' InitReservation.
    ''' </summary>
    Private _Deposit As Boolean

    ''' <summary>
    ''' Caution ticket of the main print support; its presence alone makes bWithCaution True and
    ''' triggers the caution price lookup in CheckPrice.
    ''' </summary>
    Friend _Caution As GD.GTicket
    Friend _CautionPrice As Decimal
    Friend _CautionTaxRate As Double
    Friend _bCautionCustomerPay As Boolean

    ''' <summary>
    ''' Stores arguments only. _CustomerType stays Nothing until InitCommon runs, so AgeMin, AgeMax
    ''' and ConsumerCategorySortOrder need Init or InitReservation first.
    ''' </summary>
    Public Sub New(ByVal priceCategory As GPriceCategory, ByVal PriceGroup As GD.GPriceGroup, ByVal Ticket As GD.GTicket, ByVal vUsage As Short)
        _priceCategory = priceCategory
        _PriceGroup = PriceGroup

        _Ticket = Ticket
        _Usage = vUsage
    End Sub

    Friend ReadOnly Property Deposit As Boolean
        Get
            Deposit = _Deposit
        End Get
    End Property

    ''' <summary>
    ''' Delegated to the price category; it selects Magn payment checks, pay-later pricing and the
    ''' reservation exceptions for photos.
    ''' </summary>
    Public ReadOnly Property Context() As GDeclaration.EContext
        Get
            Context = _priceCategory.Context
        End Get
    End Property
    Public ReadOnly Property PriceCategory() As GPriceCategory
        Get
            PriceCategory = _priceCategory
        End Get
    End Property

    Public ReadOnly Property TicketCode() As String
        Get
            TicketCode = _Ticket.Code.Value
        End Get
    End Property

    Public ReadOnly Property Usage() As Short
        Get
            Usage = _Usage
        End Get
    End Property

    Public ReadOnly Property ProductCategoryCode() As String
        Get
            ProductCategoryCode = _Ticket.ProductType_Code.Value
        End Get
    End Property

    Public ReadOnly Property ConsumerCategoryCode() As String
        Get
            ConsumerCategoryCode = _Ticket.CustomerType_Code.Value
        End Get
    End Property

    Public ReadOnly Property ValidityCategoryCode() As String
        Get
            ValidityCategoryCode = _Ticket.Unit_Code.Value
        End Get
    End Property

    Public ReadOnly Property AgeMin() As Integer
        Get
            AgeMin = _CustomerType.AgeMin
        End Get
    End Property

    Public ReadOnly Property AgeMax() As Integer
        Get
            AgeMax = _CustomerType.AgeMax
        End Get
    End Property

    Public ReadOnly Property bWithCaution() As Boolean
        Get
            bWithCaution = Not _Caution Is Nothing
        End Get
    End Property

    Public ReadOnly Property bCustomerPay() As Boolean
        Get
            bCustomerPay = _bCustomerPay
        End Get
    End Property

    Public ReadOnly Property bCautionCustomerPay() As Boolean
        Get
            bCautionCustomerPay = _bCautionCustomerPay
        End Get
    End Property

    Public ReadOnly Property CautionPrice() As Decimal
        Get
            CautionPrice = _CautionPrice
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            Label = _Ticket.Label.Value
        End Get
    End Property

    Public ReadOnly Property IsPrintable() As Boolean
        Get
            IsPrintable = _Ticket.Printable.Value
        End Get
    End Property

    Public ReadOnly Property TomorrowSaleAllowed() As Boolean
        Get
            TomorrowSaleAllowed = _Ticket.TomorrowSaleAllowed.Value
        End Get
    End Property

    ''' <summary>
    ''' Fails when the last GetPriceWithLinkTickets failed or was never called; otherwise builds a
    ''' GSaleInfo over this object and returns Nothing if that object's own preparation fails.
    ''' </summary>
    Public Function PrepareSale() As GSaleInfo
        If Not _bTicketValid Then
            LogError("PrepareSale Error - Invalid product (no price) " & Me.PriceGroupTicketId)
            Return Nothing
        End If

        Dim saleInfo As New GSaleInfo(Me)
        If Not saleInfo.PrepareSale Then Return Nothing

        ' In the pay-later context, ContractCustomer is taken from the price category's pay-later
        ' contract customer only when SaleInfos is empty at this point and such a customer exists.
        If _priceCategory.Context = GDeclaration.EContext.EContextPayLater AndAlso _
            SaleInfos.Count = 0 AndAlso Not _priceCategory.KCView.PayLaterContractCustomer Is Nothing Then
            ContractCustomer = _priceCategory.KCView.PayLaterContractCustomer
        End If
        Return saleInfo
    End Function

    ''' <summary>
    ''' ToArray returns a new array, so callers cannot add or remove entries in the internal list
    ''' through it.
    ''' </summary>
    Public Function GetAdditionalProducts() As GLinkTicketInfo()
        GetAdditionalProducts = _LinkTickets.ToArray
    End Function
    ''' <summary>
    ''' True when at least one additional product prints on its own support; Init uses this to
    ''' reject reload-extension pay-later products that come as packages.
    ''' </summary>
    Public ReadOnly Property HasPrintableAdditionalProducts() As Boolean
        Get
            For Each tkti As GLinkTicketInfo In _LinkTickets
                If tkti.bPrintApart Then Return True
            Next
            Return False
        End Get
    End Property
    Public Function IsTicketOKForSale(ByVal CurrentDateHour As Date, ByVal DateVal As Date) As Boolean
        Return CheckValidateSale(CurrentDateHour, DateVal)
    End Function

    ''' <summary>
    ''' Fills a temporary collection only to prove that every printable item has a sale printing
    ''' format; the formats themselves are discarded.
    ''' </summary>
    Public Function CheckPrintingFormat() As Boolean
        Dim collPrintingFormats As New GBasic.GGenericCollection(Of GD.GPrintingFormat)
        If Not GetPrintingFormats(collPrintingFormats) Then
            LogGError("CheckPrintingFormat failed")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The three flags are cleared first, then the main support and each additional product's
    ''' support are passed in turn to SetFeederUsed with the same ByRef flags, so the outcome
    ''' reflects all of them together.
    ''' </summary>
    Public Sub GetFeederUsed(ByRef bFeeder1 As Boolean, ByRef bFeeder2 As Boolean, ByRef bFeederBoth As Boolean)
        Dim slink As GLinkTicketInfo

        bFeeder1 = False
        bFeeder2 = False
        bFeederBoth = False

        SetFeederUsed(_SSupport, bFeeder1, bFeeder2, bFeederBoth)
        For Each slink In _LinkTickets
            SetFeederUsed(slink._SSupport, bFeeder1, bFeeder2, bFeederBoth)
        Next
    End Sub
    ''' <summary>
    ''' A non-printable ticket has no support and reports EPSNone.
    ''' </summary>
    Public ReadOnly Property PaperSource() As GDeclaration.EAutPaperSource
        Get
            If Not _SSupport Is Nothing Then
                PaperSource = _SSupport.PrinterSource.Value
            Else
                PaperSource = GDeclaration.EAutPaperSource.EPSNone
            End If
        End Get
    End Property

    ''' <summary>
    ''' Looks up a sale printing format for the main ticket (if printable) and for each additional
    ''' product printed apart, keyed by ticket code followed by usage, e.g. code ABC with usage 3
    ''' gives key ABC3. Exit Function leaves the result at its default False, so one missing format
    ''' fails the whole call after the earlier formats were already added.
    ''' </summary>
    Friend Function GetPrintingFormats(ByVal collPrintingFormats As GBasic.GGenericCollection(Of GData.GPrintingFormat)) As Boolean
        Dim tkti As GLinkTicketInfo
        Dim PrintingFormat As GD.GPrintingFormat
        Dim pfApart As GD.GPrintingFormat
        Dim Type As GData.GDeclaration.EPFType = GData.GDeclaration.EPFType.EPFTSale

        If _Ticket.Printable.Value Then
            PrintingFormat = New GD.GPrintingFormat
            ' Reads _SSupport, which Init and InitReservation set for every printable main ticket
            ' before this can run.
            If Not _Ticket.FindPrintingFormatInPG(_PriceGroup, _PriceGroup.CompanyCode, _SSupport.Support.Code, _SSupport.Printer.PrinterTypeCode, Type, PrintingFormat) Then
                Exit Function
            End If
            collPrintingFormats.Add(PrintingFormat, _Ticket.Code.Value & CShort(_Usage), Nothing, Nothing)
        End If

        For Each tkti In _LinkTickets
            If tkti._bPrintApart Then
                pfApart = New GD.GPrintingFormat
                If Not tkti._Ticket.FindPrintingFormatInPG(_PriceGroup, _PriceGroup.CompanyCode, tkti._SSupport.Support.Code, tkti._SSupport.Printer.PrinterTypeCode, Type, pfApart) Then
                    Exit Function
                End If
                ' An error raised by Add for an additional product is ignored and the loop
                ' continues; the main ticket's Add above has no such guard.
                On Error Resume Next
                collPrintingFormats.Add(pfApart, tkti._Ticket.Code.Value & CShort(tkti._Usage), Nothing, Nothing)
                On Error GoTo 0
            End If
        Next

        GetPrintingFormats = True
    End Function

    ''' <summary>
    ''' Reservations never take a photo, even when a photo more-info exists.
    ''' </summary>
    Public Function IsWithPhoto() As Boolean
        IsWithPhoto = HasPhoto And Context <> GDeclaration.EContext.EContextReservation
    End Function
    Public ReadOnly Property IsPhotoMandatory() As Boolean
        Get
            ' Same reservation exception as IsWithPhoto; the flag comes from FindMoreInfoPhoto.
            IsPhotoMandatory = _PhotoMandatory And Context <> GDeclaration.EContext.EContextReservation
        End Get
    End Property

    Friend ReadOnly Property HasPhoto() As Boolean
        Get
            HasPhoto = Not String.IsNullOrEmpty(_CodeMIPhoto)
        End Get
    End Property

    Public ReadOnly Property ProductSortOrder() As Long
        Get
            Return _Ticket.SortOrder
        End Get
    End Property

    Public ReadOnly Property ValiditySortOrder() As Long
        Get
            Return _validitySortOrder
        End Get
    End Property

    Public ReadOnly Property ProductCategorySortOrder() As Long
        Get
            Return _productCategorySortOrder
        End Get
    End Property

    Public ReadOnly Property ConsumerCategorySortOrder() As Long
        Get
            Return _CustomerType.SortOrder
        End Get
    End Property

    Public Function GetProductLabel(ByVal language As GDeclaration.ELanguageAutomat) As String
        Return MTicket.FindILabel(language, _Ticket)
    End Function

    ''' <summary>
    ''' First tries the validity label for this unit code and usage; unless in DTA mode, each "|"
    ''' becomes a line break. If there is no non-blank label, builds duration plus unit label, e.g.
    ''' duration 3 and unit label "days" gives "3 days", where duration is the access-control
    ''' product's Duration when known, else the usage. This one uses UI.CompanyCode while the other
    ''' label lookups use MyCompany.Code.
    ''' </summary>
    Public Function GetValidityLabel(ByVal language As GDeclaration.ELanguageAutomat) As String
        Dim val As New GData.GLabelView

        If GValidity.FindBestLabel(UI.CompanyCode, New GBasic.GBString(Me.ValidityCategoryCode), _
              Me.Usage, GGlobal.ConvertLanguageToGData(language), val) AndAlso _
            Trim(val.Label) <> "" Then

            If Not bDTAMode Then
                val.Label = val.Label.Replace("|", vbCrLf)
            End If
            Return val.Label
        End If

        Dim duration As Integer

        If Not _ACProductView Is Nothing Then
            duration = _ACProductView.Duration
        Else
            duration = Me.Usage
        End If

        Return duration.ToString & " " & GetValidityCategoryLabel(language)
    End Function

    Public Function GetProductCategoryLabel(ByVal language As GDeclaration.ELanguageAutomat) As String
        Dim val As New GData.GLabelView

        ' And does not short-circuit, so val.Label is read even when the lookup fails; val is
        ' freshly created, so the label check then decides alone.
        If GProductType.FindBestLabel(MyCompany.Code, New GBasic.GBString(Me.ProductCategoryCode), _
            GGlobal.ConvertLanguageToGData(language), val) And val.Label <> "" Then

            If Not bDTAMode Then
                val.Label = val.Label.Replace("|", vbCrLf)
            End If
            Return val.Label
        End If

        ' Fallback text wraps the code, e.g. code SKI gives "ProductCategory <SKI>"; the consumer
        ' and validity label functions below follow the same pattern.
        Return "ProductCategory <" & Me.ProductCategoryCode & ">"
    End Function

    Public Function GetConsumerCategoryLabel(ByVal language As GDeclaration.ELanguageAutomat) As String
        Dim val As New GData.GLabelView

        If GCustomerType.FindBestLabel(MyCompany.Code, New GBasic.GBString(Me.ConsumerCategoryCode), _
            GGlobal.ConvertLanguageToGData(language), val) And val.Label <> "" Then

            If Not bDTAMode Then
                val.Label = val.Label.Replace("|", vbCrLf)
            End If
            Return val.Label
        End If

        Return "ConsumerCategory <" & ConsumerCategoryCode & ">"
    End Function

    Public Function GetValidityCategoryLabel(ByVal Language As GDeclaration.ELanguageAutomat) As String
        Dim val As New GData.GLabelView

        If GUnit.FindBestLabel(MyCompany.Code, New GBasic.GBString(Me.ValidityCategoryCode), _
            GGlobal.ConvertLanguageToGData(Language), val) And val.Label <> "" Then

            If Not bDTAMode Then
                val.Label = val.Label.Replace("|", vbCrLf)
            End If
            Return val.Label
        End If

        Return "ValidityCategory <" & Me.ValidityCategoryCode & ">"
    End Function

#Region "Internal Section"
    ''' <summary>
    ''' Identifier used in log and trace messages, e.g. price group P1 'Main' and ticket T9 at usage
    ''' 2 labelled 'Day' give "&lt;P1 'Main'&gt; &lt;T92 'Day'&gt;".
    ''' </summary>
    Friend ReadOnly Property PriceGroupTicketId() As String
        Get
            Return "<" & _PriceGroup.Code.Value & " '" & _PriceGroup.Label.Value & "'> <" & _Ticket.Code.Value & Me._Usage.ToString & " '" & _Ticket.Label.Value & "'>"
        End Get
    End Property

    ''' <summary>
    ''' Sets up a ticket from an existing order instead of from catalogue rules: prices, quantity,
    ''' start date, deposit and linked products all come from the order item, so no price mode, B2C
    ''' or validity checks run and no caution is loaded. _OrderItem must be assigned first because
    ''' LoadLinkTicketsReservation and the photo check read it.
    ''' </summary>
    Friend Function InitReservation(ByVal orderItem As GACDTA.GOrderItem) As Boolean
        _OrderItem = orderItem

        If Not InitCommon() Then Return False

        _Deposit = orderItem.Operation.Deposit.Value
        ' A printable reservation ticket needs both a support code and a valid print support for
        ' it, otherwise initialization fails.
        If _Ticket.Printable.Value Then
            If Not _Ticket.Support_Code.Value = "" Then
                Me._SSupport = GData.GPrintSupport.FindValidPrintSupport(CStr(_Ticket.CompanyCode.Value), CStr(_Ticket.Support_Code.Value), 0)
                If _SSupport Is Nothing Then
                    LogError("No media link defined for support " & PriceGroupTicketId)
                    Return False
                End If
            Else
                LogError("Ticket is printable but it doesn't have any support " & PriceGroupTicketId)
                Return False
            End If
        End If


        _TicketPrice = orderItem.Operation.TicketPrice.Value
        ' Starting point of the total; LoadLinkTicketsReservation then adds each linked unit price
        ' times its link quantity.
        _PriceWithLT = _TicketPrice
        _LastQuantityCalculatePrice = orderItem.Operation.Quantity

        _StartValidityDate.Value = orderItem.Operation.StartValidityDate.Value

        If Not LoadLinkTicketsReservation() Then Return False

        ' The photo more-info is only searched when the order item carries a photo path.
        If Not String.IsNullOrEmpty(_OrderItem.PhotoPath) Then _CodeMIPhoto = FindMoreInfoPhoto(_Ticket, _PhotoMandatory)

        InitReservation = True
    End Function

    ''' <summary>
    ''' Rebuilds the additional-product list from the order's linked operations; when there are
    ''' none, the list stays empty and the call succeeds. Each link is marked mandatory, so a
    ''' print-apart link without a print support fails the whole reservation. Prices accumulate as
    ''' unit price times link quantity, e.g. 4.50 with link quantity 2 adds 9.00 to _PriceWithLT.
    ''' </summary>
    Private Function LoadLinkTicketsReservation() As Boolean
        Dim tkTicket As GD.GTicket
        Dim tkView As GD.GLinkTicket()

        Dim bPrintApart As Boolean
        Dim tkti As GLinkTicketInfo
        Dim ltStr As String

        _LinkTickets = New List(Of GLinkTicketInfo)

        If _OrderItem.LinkedOperations Is Nothing Then
            Return True
        End If

        tkView = _Ticket.FindAllLinkTicketsInPG(_PriceGroup)

        For Each tkItem As GOrderItem In _OrderItem.LinkedOperations
            tkTicket = tkItem.Ticket

            ' Default is to print apart whenever the linked ticket is printable; outside DTA mode
            ' the price group's link definition can override this.
            bPrintApart = tkTicket.Printable.Value

            If Not bDTAMode AndAlso Not tkView Is Nothing Then
                For Each tkL As GLinkTicket In tkView
                    ' A definition matches on ticket code, company and MinUnit; the first match
                    ' decides whether the link is printed on the main ticket instead of apart.
                    If tkTicket.Code.Value = tkL.Ticket.Code.Value And _
                            tkTicket.CompanyCode.Value = tkL.Ticket.CompanyCode.Value AndAlso tkTicket.MinUnit = tkL.Ticket.MinUnit Then
                        bPrintApart = Not tkL.PrintedOnMainTicket And tkTicket.Printable.Value
                        Exit For
                    End If
                Next
            End If

            tkti = New GLinkTicketInfo
            With tkti
                ._OrderItem = tkItem
                ._Ticket = tkTicket

                ._LinkOptional = False
                ._bPrintApart = bPrintApart
                ._FreeLink = False
                ._LinkQuantity = tkItem.Operation.LinkQuantity
                ._Usage = tkItem.TicketUsage
                ._Deposit = tkItem.Operation.Deposit.Value

                ltStr = "<" & tkTicket.Code.Value & ._Usage.ToString & " '" & tkTicket.Label.Value & "'>"

                ._UnitPrice = tkItem.Operation.TicketPrice.Value
                _PriceWithLT += (._UnitPrice * ._LinkQuantity)

                If Not String.IsNullOrEmpty(tkItem.PhotoPath) Then
                    ._CodeMIPhoto = FindMoreInfoPhoto(._Ticket, ._PhotoMandatory)
                End If

                If ._bPrintApart Then
                    If Not tkTicket.Support_Code.Value = "" Then
                        ._SSupport = GData.GPrintSupport.FindValidPrintSupport(CStr(tkTicket.CompanyCode.Value), CStr(tkTicket.Support_Code.Value), 0)
                    End If
                    If ._SSupport Is Nothing Then
                        LogWarningOrError(Not ._LinkOptional, "Additional product cannot be printed (no media link defined for support) " & PriceGroupTicketId & " " & ltStr)
                        Return False
                    End If
                End If

                _LinkTickets.Add(tkti)
            End With
        Next

        Return True
    End Function

    ''' <summary>
    ''' Shared setup for both Init paths: a missing customer type is fatal, while the product type
    ''' and validity are optional and only supply sort orders. It also loads the access-control
    ''' product view.
    ''' </summary>
    Private Function InitCommon() As Boolean

        _CustomerType = GData.GDataProxy.GetCustomerType(_Ticket.CustomerType_CompanyCode, _Ticket.CustomerType_Code)
        If _CustomerType Is Nothing Then
            LogGError("Error GetCustomerType " & PriceGroupTicketId)
            Return False
        End If

        FindACProductView()

        Dim pt As GData.GProductType = GData.GDataProxy.GetProductType(_Ticket.ProductType_CompanyCode, _Ticket.ProductType_Code)
        If Not pt Is Nothing Then
            _productCategorySortOrder = pt.SortOrder
        End If

        Dim validity As GData.GValidity = GData.GDataProxy.GetValidity(_Ticket.Unit_CompanyCode, _Ticket.Unit_Code, _Usage)
        If Not validity Is Nothing Then
            _validitySortOrder = validity.SortOrder
        End If

        Return True
    End Function

    Friend _OrderItem As GACDTA.GOrderItem
    ''' <summary>
    ''' Regular-sale setup. Rejects tickets whose price mode is not automatic, that need a B2C, or
    ''' that are not valid, then loads the photo and additional products. LoadLinkTickets must run
    ''' before the printable checks, because HasPrintableAdditionalProducts and
    ''' CheckLinkTicketsPrintable read the list it builds.
    ''' </summary>
    Friend Function Init() As Boolean

        If Not InitCommon() Then Return False

        _Deposit = UI.CashDesk.AutomatForceDeposit.Value

        If _Ticket.PriceMode <> GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice Then
            LogError("Ticket price mode is not automatic " & PriceGroupTicketId)
            Return False
        End If

        If _Ticket.B2CRequired.Value Then
            LogError("A B2C is required for this ticket " & PriceGroupTicketId)
            Return False
        End If

        If Not _Ticket.Valid.Value Then
            LogError("Ticket is not valid (check Sale Authorization in Inventory) " & PriceGroupTicketId)
            Return False
        End If

        ' In the EContextMagn context the customer pays for the ticket unless MagCard reports it
        ' as a cash ticket.
        If Context = GDeclaration.EContext.EContextMagn Then
            _bCustomerPay = Not MagCard.IsCashTicket(_Ticket.Code.Value, _Ticket.MinUnit)
        End If

        ' Load Picture
        _CodeMIPhoto = FindMoreInfoPhoto(_Ticket, _PhotoMandatory)

        If Not LoadLinkTickets() Then Return False

        ' Reload-extension pay-later products cannot come with printable additional products.
        If _priceCategory.IsReloadExtensionPayLater AndAlso HasPrintableAdditionalProducts Then
            LogError("Product is not valid on external antenna because it has printable additional products (package): " & PriceGroupTicketId)
            Return False
        End If

        If _Ticket.Printable.Value Then
            ' On the reload extension the external print support is used, and the product must be
            ' controlled by the current access control and have a contactless default support.
            If _priceCategory.IsReloadExtensionPayLater Then
                _SSupport = PrintSupportForExternal

                If Not IsProductControlled(_PriceGroup, _Ticket, _Usage) Then
                    LogError("Product is not valid on external antenna because it is not a controlled product " & PriceGroupTicketId)
                    Return False
                End If

                If Not IsDefaultSupportKeycard(_Ticket) Then
                    LogError("Product is not valid on external antenna because it is a paper/barcode ticket " & PriceGroupTicketId)
                    Return False
                End If
            Else
                If Not _Ticket.Support_Code.Value = "" Then
                    _SSupport = GData.GPrintSupport.FindValidPrintSupport(CStr(_Ticket.CompanyCode.Value), CStr(_Ticket.Support_Code.Value), 0)
                    If _SSupport Is Nothing Then
                        LogError("No media link defined for support " & PriceGroupTicketId)
                        Return False
                    End If
                Else
                    LogError("Ticket is printable but it doesn't have any support " & PriceGroupTicketId)
                    Return False
                End If
            End If

            ' Caution: no caution for dispensers
            If Not _SSupport.Support.Ticket_Code.Value = "" Then
                ' A caution is only looked up when the chosen support names a caution ticket; it
                ' is keyed by the support code, and its customer-pay flag follows the same Magn
                ' rule as the ticket.
                _Caution = MTicket.GetCaution(_SSupport.Support.Code.Value)
                If Not _Caution Is Nothing Then
                    If Context = GDeclaration.EContext.EContextMagn Then
                        _bCautionCustomerPay = Not MagCard.IsCashTicket(_Caution.Code.Value, _Caution.MinUnit)
                    End If
                End If
            End If
        Else
            ' A non-printable main ticket is only accepted when at least one mandatory additional
            ' product prints on its own support.
            If Not CheckLinkTicketsPrintable() Then
                LogError("Ticket is not printable " & PriceGroupTicketId)
                Return False
            End If
        End If
        Init = True
    End Function

    ''' <summary>
    ''' Without a current access control every product counts as not controlled, so printable
    ''' reload-extension products are then rejected.
    ''' </summary>
    Private Function IsProductControlled(ByVal priceGroup As GD.GPriceGroup, ByVal ticket As GD.GTicket, ByVal usage As Short) As Boolean
        Dim pf As New GProductFilter
        If GAccessControl.CurrentAccessControl Is Nothing Then
            Return False
        End If

        With pf
            .PriceGroup = priceGroup
            .Ticket = ticket
            .TicketUsage = usage
        End With
        Return GAccessControl.CurrentAccessControl.IsProductControlled(pf)
    End Function

    ''' <summary>
    ''' No support code gives False, an unknown support gives True, and otherwise the answer is
    ''' whether the support's printer source is contactless.
    ''' </summary>
    Private Function IsDefaultSupportKeycard(ByVal ticket As GD.GTicket) As Boolean
        Dim defaultSupport As GD.GPrintSupport

        If String.IsNullOrEmpty(ticket.Support_Code.Value) Then
            Return False
        End If

        defaultSupport = GData.GPrintSupport.FindValidPrintSupport(ticket.Support_CompanyCode.Value, ticket.Support_Code.Value, 0)

        If defaultSupport Is Nothing Then
            ' can occur that 1 ticket is printable without support
            ' this code must be improved for example to check that at least one support is still valid
            Return True
        End If

        Return defaultSupport.PrinterSource.IsContactless
    End Function

    ''' <summary>
    ''' Only mandatory additional products count; an optional one printed apart does not make the
    ''' ticket sellable.
    ''' </summary>
    Private Function CheckLinkTicketsPrintable() As Boolean
        For Each tkti As GLinkTicketInfo In _LinkTickets
            If Not tkti._LinkOptional And tkti._bPrintApart Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Leaves _ACProductView unchanged when no access control is current.
    ''' </summary>
    Private Sub FindACProductView()
        Dim pf As GProductFilter

        If GAccessControl.CurrentAccessControl Is Nothing Then
            Exit Sub
        End If

        pf = New GProductFilter
        With pf
            .PriceGroup = _PriceGroup
            .Ticket = _Ticket
            .TicketUsage = _Usage

            _ACProductView = GAccessControl.CurrentAccessControl.GetAccessControlProduct(pf)
        End With

    End Sub
    ''' <summary>
    ''' Truncates the date to whole seconds and marks it Local, e.g. 10:15:30.750 becomes 10:15:30,
    ''' then stores the date and quantity before CheckPrice because the price lookups read them from
    ''' the fields. The ByRef results are only written when pricing succeeds.
    ''' </summary>
    Public Function GetPriceWithLinkTickets(ByVal DateVal As Date, ByVal quantity As Short, _
            ByRef pPriceWithLT As Decimal, ByRef pTicketprice As Decimal) As Boolean
        DateVal = New DateTime(DateVal.Year, DateVal.Month, DateVal.Day, DateVal.Hour, DateVal.Minute, DateVal.Second)
        DateVal = DateTime.SpecifyKind(DateVal, DateTimeKind.Local)

        _LastQuantityCalculatePrice = quantity
        _StartValidityDate.Value = DateVal

        _bTicketValid = False

        If Not CheckPrice(quantity) Then Return False

        pPriceWithLT = _PriceWithLT
        pTicketprice = _TicketPrice
        _bTicketValid = True

        Trace(SelraLia.TraceLevel.Verbose, "GetPriceWithLinkTickets {0} Date={1} Qty={2} : {3} ({4})", PriceGroupTicketId, DateVal, quantity, pPriceWithLT, _TicketPrice)
        Return True
    End Function

    ''' <summary>
    ''' Builds the unit price and the total with additional products. Pay-later uses the amount from
    ''' the price category's pay-later data and needs no price lookup; every other context fails
    ''' without a price for the main ticket.
    ''' </summary>
    Private Function CheckPrice(ByVal quantity As Short) As Boolean
        Dim ticketPrice As Double

        If _priceCategory.Context = GDeclaration.EContext.EContextPayLater Then
            ticketPrice = _priceCategory.KCView.PayLaterData.Amount
        Else
            If Not GDTA.FindPriceMainTicket(_PriceGroup, _Ticket, _Usage, _StartValidityDate, quantity, ticketPrice) Then
                LogError("Ticket cannot be sold: no price " & PriceGroupTicketId)
                Return False
            End If
        End If

        _TicketPrice = ticketPrice

        ' tkt.TicketPrice()value stores the unit Price
        If SimulateDynamicPricing And quantity > 1 Then
            ' With simulated dynamic pricing the looked-up price is divided by the quantity, e.g.
            ' 30 for quantity 3 gives a unit price of 10.
            _TicketPrice /= quantity
        End If
        _PriceWithLT = _TicketPrice

        ' bWithCaution reflects the caution loaded by Init, but the caution ticket is looked up
        ' again by support code; its price, with quantity passed to the lookup, is added once to
        ' the total, and its tax rate is taken at the current time.
        If bWithCaution Then
            Dim caution As GD.GTicket = MTicket.GetCaution(_SSupport.Support.Code.Value)

            If Not caution Is Nothing Then
                Dim CautionPrice As Double
                If Not GDTA.FindPriceLinkTicket(_PriceGroup, Nothing, 0, caution, caution.MinUnit, _StartValidityDate, quantity, 1, CautionPrice) Then
                    LogError("Ticket cannot be sold (caution has no price)" & PriceGroupTicketId)
                    Return False
                End If

                Dim TauxTVA As New GBDouble
                UpgradeSupport.GD.FindTaxRate(caution.Tax_CompanyCode, caution.TaxCode, New GBDate(Now), TauxTVA)
                _CautionPrice = CautionPrice
                _CautionTaxRate = TauxTVA.Value
                _PriceWithLT += _CautionPrice
            End If
        End If

        ' Calculate and add Additional Products Price to Price with Link Tickets
        If Not CalculatePriceLinkTickets(quantity) Then Return False

        ' A non-zero total needs either customer payment on the card or a payment terminal
        ' (bUseTPE).
        If _PriceWithLT > 0 And Not _bCustomerPay And Not bUseTPE Then
            LogError("Ticket cannot be sold: not free and no payment available " & PriceGroupTicketId)
            Return False
        End If

        ' Iterates over a copy so entries can be removed inside the loop. On the first check,
        ' optional additional products without a price are dropped; on later checks, such a
        ' product means the set of offered products would change, so pricing fails.
        For Each tkti As GLinkTicketInfo In _LinkTickets.ToArray()
            If tkti._bNoPrice And tkti._LinkOptional Then
                ' Optional additional product has no price: remove it
                If _bLinkTicketPriceChecked = True Then
                    LogError("Error optional additional product: no price but had a price before " & PriceGroupTicketId & " " & tkti.Id)

                    Return False
                Else
                    _LinkTickets.Remove(tkti)
                End If
            End If
        Next
        _bLinkTicketPriceChecked = True   ' to check in AnalyzeTicket for each Ticket we call GetPriceWithLinkTickets

        CheckPrice = True
    End Function

    ''' <summary>
    ''' Builds the additional-product list from the price group's link definitions; pay-later sales
    ''' have none. Optional and recommended links that cannot be printed are skipped with Continue
    ''' Do, while the same failure on a mandatory link fails Init.
    ''' </summary>
    Private Function LoadLinkTickets() As Boolean
        Dim tkTicket As GD.GTicket
        Dim tkType As GD.GDeclaration.ELinkTicketType
        Dim bFree As GBBoolean, bPrintApart As GBBoolean
        Dim bIncluded As GBBoolean, bWithPhoto As GBBoolean, ltMIkey As GBBoolean
        Dim linkQuantity As Short

        Dim tkti As GLinkTicketInfo
        Dim ltStr As String

        _LinkTickets = New List(Of GLinkTicketInfo)

        If _priceCategory.Context = GDeclaration.EContext.EContextPayLater Then
            Return True
        End If

        ' Load Link Tickets After Main Ticket
        Dim AtLeastOneRecord As Boolean

        ' Out-parameter objects are recreated on each pass so values from the previous link cannot
        ' carry over.
        Do
            tkTicket = New GD.GTicket
            tkType = 0
            bPrintApart = New GBBoolean
            bFree = New GBBoolean
            bIncluded = New GBBoolean
            bWithPhoto = New GBBoolean
            ltMIkey = New GBBoolean

            ' Only the first lookup takes the price group; later passes continue from it with
            ' FindNextLinkTicketInPG.
            If AtLeastOneRecord Then
                If Not _Ticket.FindNextLinkTicketInPG(tkTicket, tkType, bPrintApart, bFree, bIncluded, linkQuantity, bWithPhoto, ltMIkey) Then
                    Exit Do
                End If
            Else
                AtLeastOneRecord = True
                If Not _Ticket.FindFirstLinkTicketInPG(_PriceGroup, tkTicket, tkType, bPrintApart, bFree, bIncluded, linkQuantity, bWithPhoto, ltMIkey) Then
                    Exit Do
                End If
            End If

            tkti = New GLinkTicketInfo
            With tkti
                ._Ticket = tkTicket
                ._LinkOptional = (tkType = GData.GDeclaration.ELinkTicketType.ELTTOptional Or tkType = GData.GDeclaration.ELinkTicketType.ELTTRecommended)
                ' The lookup's flag is inverted: a link prints apart only when that flag is False
                ' and the linked ticket itself is printable.
                ._bPrintApart = Not bPrintApart.Value And tkTicket.Printable.Value
                ._FreeLink = bFree.Value
                ._LinkQuantity = linkQuantity

                ._Deposit = UI.CashDesk.AutomatForceDeposit.Value

                ' An included link inherits the main usage when it fits within the link's MaxUnit;
                ' otherwise it uses MinUnit and multiplies the link quantity by the main usage,
                ' e.g. main usage 5, MaxUnit 3 and link quantity 1 give MinUnit with quantity 5.
                If bIncluded.Value Then
                    If _Usage <= tkTicket.MaxUnit Then
                        ._Usage = _Usage
                    Else
                        ._Usage = tkTicket.MinUnit
                        ._LinkQuantity = CShort(._LinkQuantity * _Usage)
                    End If
                Else
                    ._Usage = tkTicket.MinUnit
                End If

                ltStr = "<" & tkTicket.Code.Value & ._Usage.ToString & " '" & tkTicket.Label.Value & "'>"

                If Context = GDeclaration.EContext.EContextMagn Then
                    ._bCustomerPay = Not MagCard.IsCashTicket(tkTicket.Code.Value, tkTicket.MinUnit)
                End If

                If bWithPhoto.Value Then
                    ._CodeMIPhoto = FindMoreInfoPhoto(tkTicket, ._PhotoMandatory)
                End If

                If ._bPrintApart Then
                    If _priceCategory.IsReloadExtensionPayLater Then
                        ._SSupport = PrintSupportForExternal

                        If Not IsProductControlled(_PriceGroup, ._Ticket, ._Usage) Then
                            LogWarningOrError(Not ._LinkOptional, "Additional product is not valid on external antenna because it is not a controlled product " & PriceGroupTicketId & " " & ltStr)
                            If ._LinkOptional Then
                                Continue Do
                            Else
                                Return False
                            End If
                        End If

                        If Not IsDefaultSupportKeycard(._Ticket) Then
                            LogWarningOrError(Not ._LinkOptional, "Product is not valid on external antenna because it is a paper/barcode ticket " & PriceGroupTicketId & " " & ltStr)
                            If ._LinkOptional Then
                                Continue Do ' To check for other additional products (Some can be handled only on External Antenna)
                            Else
                                Return False
                            End If
                        End If
                    Else
                        If Not tkTicket.Support_Code.Value = "" Then
                            ._SSupport = GData.GPrintSupport.FindValidPrintSupport(CStr(tkTicket.CompanyCode.Value), CStr(tkTicket.Support_Code.Value), 0)
                        End If

                        If ._SSupport Is Nothing Then
                            LogWarningOrError(Not ._LinkOptional, "Additional product cannot be printed (no media link defined for support) " & PriceGroupTicketId & " " & ltStr)
                            If ._LinkOptional Then
                                Continue Do
                            Else
                                Return False
                            End If
                        End If
                    End If

                    ' Caution: no caution for dispensers
                    ._Caution = MTicket.GetCaution(._SSupport.Support.Code.Value)
                    ' Unlike the main ticket, the caution of a link is looked up without checking
                    ' the support's caution ticket code first.
                    If Not ._Caution Is Nothing Then
                        If Context = GDeclaration.EContext.EContextMagn Then
                            ._bCautionCustomerPay = Not MagCard.IsCashTicket(._Caution.Code.Value, ._Caution.MinUnit)
                        End If
                    End If
                End If

                _LinkTickets.Add(tkti)
            End With
        Loop

        LoadLinkTickets = True
    End Function

    ''' <summary>
    ''' Prices the caution and the ticket of each additional product. A failed lookup, or a positive
    ''' price that neither the card nor a payment terminal can collect, marks an optional link with
    ''' _bNoPrice and skips it, but fails the call for a mandatory link. Only mandatory links add to
    ''' _PriceWithLT, each amount times the link quantity, e.g. unit price 2.00 with link quantity 3
    ''' adds 6.00.
    ''' </summary>
    Private Function CalculatePriceLinkTickets(ByVal quantity As Short) As Boolean
        Dim bStatus As Boolean
        Dim ltPrice As Double

        For Each tkti As GLinkTicketInfo In _LinkTickets
            With tkti
                If .bWithCaution Then
                    Dim caution As GD.GTicket = MTicket.GetCaution(._SSupport.Support.Code.Value)
                    If Not caution Is Nothing Then
                        Dim CautionPrice As Double
                        bStatus = GDTA.FindPriceLinkTicket(_PriceGroup, Nothing, 0, caution, caution.MinUnit, _StartValidityDate, quantity, 1, CautionPrice)
                        ' And binds tighter than Or: the check fails when there is no price, or
                        ' when the price is positive with no customer payment and no payment
                        ' terminal.
                        If Not bStatus Or CautionPrice > 0 And Not ._bCautionCustomerPay And Not bUseTPE Then
                            LogWarningOrError(Not ._LinkOptional, "Mandatory additional product cannot be sold (caution has no price)" & PriceGroupTicketId & " " & tkti.Id)
                            If ._LinkOptional Then
                                ._bNoPrice = True
                                Continue For
                            Else
                                Return False
                            End If
                        End If

                        Dim TauxTVA As New GBDouble
                        UpgradeSupport.GD.FindTaxRate(caution.Tax_CompanyCode, caution.TaxCode, New GBDate(Now), TauxTVA)
                        ._CautionPrice = CautionPrice
                        ._CautionTaxRate = TauxTVA.Value
                        If Not ._LinkOptional Then
                            _PriceWithLT += ._CautionPrice * tkti._LinkQuantity
                        End If
                    End If
                End If

                ' Free links keep a unit price of 0 and skip the lookup.
                ._UnitPrice = 0
                If Not ._FreeLink Then
                    ' tkt.TicketPrice()value stores the unit Price
                    ' Get Price for Usage = 1
                    bStatus = GDTA.FindPriceLinkTicket(_PriceGroup, _Ticket, _Usage, ._Ticket, ._Usage, _StartValidityDate, quantity, .LinkQuantity, ltPrice)

                    If Not bStatus Or ltPrice > 0 And Not ._bCustomerPay And Not bUseTPE Then
                        If Not bStatus Then
                            LogWarningOrError(Not ._LinkOptional, "Mandatory additional product cannot be sold (no price)" & PriceGroupTicketId & " " & tkti.Id)
                        Else
                            LogWarningOrError(Not ._LinkOptional, "Mandatory additional product cannot be sold (no payment available)" & PriceGroupTicketId & " " & tkti.Id)
                        End If
                        If ._LinkOptional Then
                            ._bNoPrice = True
                            Continue For
                        Else
                            Return False
                        End If
                    End If
                    ._UnitPrice = ltPrice
                    If Not ._LinkOptional Then
                        _PriceWithLT += CDec(ltPrice) * tkti._LinkQuantity
                    End If
                End If
            End With
        Next

        CalculatePriceLinkTickets = True

    End Function

    ''' <summary>
    ''' Walks the ticket's more-info links in the price group. Each photo-type entry overwrites the
    ''' result until one whose code equals the photo-control code is found, after which the choice
    ''' is fixed; so the result is that entry if present, otherwise the last photo-type entry.
    ''' mandatory receives that entry's miOptional value. Reload-extension pay-later always returns
    ''' an empty code.
    ''' </summary>
    Friend Function FindMoreInfoPhoto(ByVal Ticket As GD.GTicket, ByRef mandatory As Boolean) As String
        Dim MoreInfo As New GD.GMoreInfo
        Dim miTitle As GBBoolean
        Dim miDisp As Short
        Dim miOptional As GBBoolean
        Dim miFromDate As GBDate
        Dim miToDate As GBDate
        Dim miPhoto As GBBoolean
        Dim bMIPhoto As Boolean
        Dim bFind As Boolean
        Dim result As String

        miTitle = New GBBoolean
        miOptional = New GBBoolean
        miPhoto = New GBBoolean

        miFromDate = New GBDate
        miToDate = New GBDate

        mandatory = False

        If _priceCategory.IsReloadExtensionPayLater Then
            Return ""
        End If

        result = ""
        Dim miParam As Short
        bFind = Ticket.FindFirstLinkMoreInfoInPG(_PriceGroup, MoreInfo, miTitle, miOptional, miFromDate, miToDate, _
                        miParam, miDisp, miPhoto)
        While bFind
            If Not bMIPhoto Then
                If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto Then
                    bMIPhoto = MoreInfo.Code.Value = GGSDC.MoreInfoPhotoControl
                    result = MoreInfo.Code.Value
                    mandatory = miOptional.Value
                End If
            End If

            bFind = Ticket.FindNextLinkMoreInfoInPG(MoreInfo, miTitle, miOptional, miFromDate, miToDate, _
                            miParam, miDisp, miPhoto)
        End While

        FindMoreInfoPhoto = result
    End Function

    ''' <summary>
    ''' The date validated depends on the ticket's sale validity rule: the requested date for
    ''' start-validity, the computed stop date for end-validity, otherwise the current date and
    ''' hour. When the stop date cannot be computed or is null, the result stays True.
    ''' </summary>
    Friend Function CheckValidateSale(ByVal CurrentDateHour As Date, ByVal DateVal As Date) As Boolean
        Dim result As Boolean
        Dim dateS As New GBDate
        Dim traceS As String
        Dim bStatus As Boolean

        Dim d As New GBDate
        d.Value = DateVal

        result = True
        traceS = ""

        Select Case _Ticket.SaleValidityRule
            Case GData.GDeclaration.ESaleValidityRule.ESVRStartValidityDate
                result = _Ticket.ValidateSale(d)
                traceS = "StartValidityDate=" & d.Value

            Case GData.GDeclaration.ESaleValidityRule.ESVREndValidityDate
                bStatus = _Ticket.CalculateStopValidityDateInPG(_PriceGroup, d, _Usage, dateS)
                If bStatus Then
                    If Not dateS.DateIsNull Then
                        result = _Ticket.ValidateSale(dateS)
                        traceS = "EndValidityDate=" & dateS.Value
                    End If
                End If

            Case Else ' SVRNone Or SVRUnknown
                dateS.Value = CurrentDateHour
                result = _Ticket.ValidateSale(dateS)
                traceS = "SaleDate=" & dateS.Value
        End Select

        Trace(SelraLia.TraceLevel.Verbose, "IsTicketOKForSale {0} - {1} : {2}", PriceGroupTicketId, traceS, result)

        Return result
    End Function
#End Region

End Class
