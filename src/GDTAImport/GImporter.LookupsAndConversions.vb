' Translates references and codes found in an imported catalog into local objects, enum values and
' display text for the importer class. Three lookups resolve an external reference through
' FindByExternalRef and accept it only when exactly one local record matches. Two others search
' the catalog's own consumer and validity category arrays by Id. Printer codes, date formats and
' print placeholders are mapped through fixed string or enum tables, with EPTNone, EFDFNone or
' EICNone standing for no match. The helpers keep no fields of their own; they only read the
' global main currency, call GGlobal.GetText and write warnings to the global trace. The file also
' declares handler signatures for error, message and progress reporting, and the numbered list of
' translatable labels and error texts.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GSDControl
Imports SelraLia
Imports GACDTA
Partial Public Class GImporter

    ''' <summary>
    ''' Returns a period type only when the external reference resolves to exactly one record. A
    ''' Nothing collection, an empty one and one with two or more entries all give Nothing, so a
    ''' caller cannot tell an ambiguous reference from a missing one. When there is one entry, it is
    ''' read at index 1.
    ''' </summary>
    Private Function GetPeriodType(ByVal ExternalRef As GBasic.GBString) As GData.GPeriodType
        Dim periodType As New GData.GPeriodType()
        Dim periodTypes As GBasic.GGenericCollection(Of GData.GPeriodType) = GData.GPeriodType.FindByExternalRef(ExternalRef)
        If periodTypes Is Nothing Then
            Return Nothing
        End If
        If periodTypes.Count = 1 Then
            periodType = periodTypes(1)
            Return periodType
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same exactly-one rule as GetPeriodType, this time to calendars. For example, two
    ''' calendars that share one external reference give Nothing, exactly as no calendar would.
    ''' </summary>
    Private Function GetCalendar(ByVal ExternalRef As GBasic.GBString) As GData.GCalendar
        Dim calendar As New GData.GCalendar()
        Dim calendars As GBasic.GGenericCollection(Of GData.GCalendar) = GData.GCalendar.FindByExternalRef(ExternalRef)
        If calendars Is Nothing Then
            Return Nothing
        End If
        If calendars.Count = 1 Then
            calendar = calendars(1)
            Return calendar
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same exactly-one rule to price groups: any lookup result other than a single
    ''' match returns Nothing.
    ''' </summary>
    Private Function GetPriceGroup(ByVal ExternalRef As GBasic.GBString) As GData.GPriceGroup
        Dim priceGroup As New GData.GPriceGroup()
        Dim priceGroups As GBasic.GGenericCollection(Of GData.GPriceGroup) = GData.GPriceGroup.FindByExternalRef(ExternalRef)
        If priceGroups Is Nothing Then
            Return Nothing
        End If
        If priceGroups.Count = 1 Then
            priceGroup = priceGroups(1)
            Return priceGroup
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches the catalog's consumer categories one by one for an Id equal to ConsumerId, and the
    ''' first match wins, so a duplicated Id hides any later entry with that Id. A missing category
    ''' array or no match gives Nothing, and Catalog itself must not be Nothing because its member
    ''' is read first.
    ''' </summary>
    Private Function GetConsumer(ByVal Catalog As GWSDTACommon.Catalog, ByVal ConsumerId As String) As GWSDTACommon.Category
        If Catalog.ConsumerCategories IsNot Nothing Then
            For Each consumer As GWSDTACommon.Category In Catalog.ConsumerCategories
                If consumer.Id = ConsumerId Then
                    Return consumer
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same first-match search over ValidityCategories, except that each element is
    ''' converted to ValidityCategory before its Id is compared. A missing array or no match gives
    ''' Nothing.
    ''' </summary>
    Private Function GetValidity(ByVal Catalog As GWSDTACommon.Catalog, ByVal ValidityId As String) As GWSDTACommon.ValidityCategory
        If Catalog.ValidityCategories IsNot Nothing Then
            Dim validity As GWSDTACommon.ValidityCategory
            For Each category As GWSDTACommon.Category In Catalog.ValidityCategories
                ' CType throws InvalidCastException for an element that is not a ValidityCategory.
                ' Because this conversion comes before the Id test, one such element ahead of the
                ' wanted Id ends the search with that exception.
                validity = CType(CObj(category), GWSDTACommon.ValidityCategory)
                If validity.Id = ValidityId Then
                    Return validity
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Only these two printer codes have a local printer type. Any other string, including Nothing
    ''' or an empty string, maps to EPTNone.
    ''' </summary>
    Private Function GetPrinterType(ByVal DTAPrinterType As String) As GDevice.GDeclaration.EPrinterType
        ' This is a whole-string comparison against the two codes, so a code with extra spacing,
        ' such as " COX70", maps to EPTNone.
        If DTAPrinterType = "COX70" Then
            Return GDevice.GDeclaration.EPrinterType.coX70
        End If
        If DTAPrinterType = "CO460" Then
            Return GDevice.GDeclaration.EPrinterType.co460
        End If
        Return GDevice.GDeclaration.EPrinterType.EPTNone
    End Function

    ''' <summary>
    ''' Maps an external date/time format string to a local display format. Exact matches are tried
    ''' first, so "dd MMM yy" gives EFDFTextDate and "yyyy-MM-dd" gives EFDFISO8601Date rather than
    ''' the generic EFDFDateStd below.
    ''' Separator and 12/24-hour style are not kept: "dd.MM.yyyy" and "dd/MM/yyyy" both give
    ''' EFDFDateStd, and "HH:mm:ss" and "hh:mm:ss" both give EFDFHourStd.
    ''' </summary>
    Private Function GetDateFormat(ByVal DTAFormat As String) As GData.GDeclaration.EFieldDisplayFormat
        ' Select Case compares the whole string and stops at the first Case that matches. A format
        ' is therefore recognised only when it is spelled exactly as listed, and adding a string
        ' already listed in an earlier Case would have no effect.
        Select Case DTAFormat
            Case "ddd"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFDay
            Case "dd MMM"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFDayMonth
            Case "MMM"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFMonth
            Case "MMM yyyy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFMonthYear
            Case "ddd d MMM yyyy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFDayMonthYear
            Case "yyyy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFYear
            Case "dd.MM.yyyy", "dd/MM/yyyy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFDateStd
            Case "HH:mm:ss", "hh:mm:ss"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFHourStd
            ' Formats with a two-digit year or the %Y token give EFDFDate, which is kept apart
            ' from the four-digit-year pair above that gives EFDFDateStd.
            Case "dd.MM.%Y", "dd/MM/%Y", "dd/MM/yy", "dd.MM.yy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFDate
            Case "hh:mm:ss AMPM"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFHour
            Case "HH:mm", "hh:mm"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFHourMinutes
            Case "MMM yy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFMonthShortYear
            Case "yy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFShortYear
            Case "dddd d MMM yyyy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFFullDate
            Case "dddd"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFFullDay
            Case "MMMM"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFFullMonth
            Case "dd MMM yy", "dd.MMM.yy", "dd.MMM.20yy"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFTextDate
            Case "yyyy-MM-dd"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFISO8601Date
            ' The backslashes are part of the literal and must appear in the incoming string.
            ' "yyyy-MM-ddTHH:mm:ss" without them is not matched here and falls through to the
            ' check below, which gives EFDFDateStd because the string contains d, M and y.
            Case "yyyy-MM-ddTHH\:mm\:ss"
                Return GData.GDeclaration.EFieldDisplayFormat.EFDFISO8601DateTime
        End Select
        ' Fallback for unlisted formats that contain day, month and year letters, with a
        ' case-sensitive Contains. "d-M-yyyy" gives EFDFDateStd. "MM/yyyy" has no "d" and gives
        ' EFDFNone, and "DD/MM/YYYY" also gives EFDFNone. DTAFormat must not be Nothing: Select Case tolerates it, but
        ' Contains here would throw.
        If DTAFormat.Contains("d") And DTAFormat.Contains("M") And DTAFormat.Contains("y") Then
            Return GData.GDeclaration.EFieldDisplayFormat.EFDFDateStd
        End If
        Return GData.GDeclaration.EFieldDisplayFormat.EFDFNone
    End Function

    ''' <summary>
    ''' Supplies literal text for the two currency placeholders from the global main currency:
    ''' CurrencyCode is filled from CodeIso and CurrencySymbol from CodeAlpha. Every other
    ''' placeholder returns an empty string, not Nothing. DtaPlaceHolder must not be Nothing, since
    ''' its PlaceHolder member is read first.
    ''' </summary>
    Private Function GetPlaceHolderValue(ByVal DtaPlaceHolder As GWSDTACommon.TextPrintItemPlaceHolder) As String
        Select Case DtaPlaceHolder.PlaceHolder
            Case GWSDTACommon.TextPlaceHolderEnum.CurrencyCode
                Return GGlobal.MyGdata.GD.MainCurrency.CodeIso.Value
            Case GWSDTACommon.TextPlaceHolderEnum.CurrencySymbol
                Return GGlobal.MyGdata.GD.MainCurrency.CodeAlpha.Value
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Maps an external print placeholder to a local info code. A result of EICNone means the placeholder
    ''' gets no field, and callers cannot tell a traced unsupported value from an unknown one.
    ''' Isdate is True only for OrderDate, B2CBirthDate, PermissionValidFrom, PermissionValidTo,
    ''' PermissionExpiryDate and PermissionIssueTime.
    ''' </summary>
    Private Function GetPlaceHolder(ByVal DtaPlaceHolder As GWSDTACommon.TextPlaceHolderEnum, ByRef Isdate As Boolean) As GData.GDeclaration.EInfoCode
        ' Isdate is cleared first, so every path, including every EICNone return, leaves it False
        ' unless one of the date cases below sets it. A caller that reuses one variable across
        ' calls never sees a stale True.
        Isdate = False
        Select Case DtaPlaceHolder
            Case GWSDTACommon.TextPlaceHolderEnum.UserDefinedText, GWSDTACommon.TextPlaceHolderEnum.Barcode
                ' Known but unsupported placeholders are written to the trace at level Warning and
                ' produce EICNone. Values that reach Case Else produce EICNone without any trace.
                GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "PlaceHolder: " & DtaPlaceHolder.ToString() & " not inserted in printing layout")
                Return GData.GDeclaration.EInfoCode.EICNone
            Case GWSDTACommon.TextPlaceHolderEnum.PermissionSerialNumber
                Return GData.GDeclaration.EInfoCode.EICUpid
            ' Several external values share one local code: B2BIdentifier, B2BAbbreviation and B2BUID
            ' give EICContractCusTomerCode; B2BName and B2BAdditionalName give
            ' EICContractCustomerName; B2CIdentifier and B2CAbbreviation give EICClientCode;
            ' OrderItemPrice and OrderTotalPrice give EICAmountWithoutSymbol. The reverse mapping is
            ' therefore not unique.
            Case GWSDTACommon.TextPlaceHolderEnum.B2BAbbreviation
                Return GData.GDeclaration.EInfoCode.EICContractCusTomerCode
            Case GWSDTACommon.TextPlaceHolderEnum.B2BAdditionalName
                Return GData.GDeclaration.EInfoCode.EICContractCustomerName
            Case GWSDTACommon.TextPlaceHolderEnum.B2BIdentifier
                Return GData.GDeclaration.EInfoCode.EICContractCusTomerCode
            Case GWSDTACommon.TextPlaceHolderEnum.B2BName
                Return GData.GDeclaration.EInfoCode.EICContractCustomerName
            Case GWSDTACommon.TextPlaceHolderEnum.B2BUID
                Return GData.GDeclaration.EInfoCode.EICContractCusTomerCode
            Case GWSDTACommon.TextPlaceHolderEnum.B2BAddress1stLine
                Return GData.GDeclaration.EInfoCode.EICB2BAddress1
            Case GWSDTACommon.TextPlaceHolderEnum.B2BAddress2ndLine
                Return GData.GDeclaration.EInfoCode.EICB2BAddress2
            Case GWSDTACommon.TextPlaceHolderEnum.B2BAddress3rdLine
                Return GData.GDeclaration.EInfoCode.EICB2BAddress3
            Case GWSDTACommon.TextPlaceHolderEnum.B2BCity
                Return GData.GDeclaration.EInfoCode.EICB2BCity
            Case GWSDTACommon.TextPlaceHolderEnum.B2BZipCode
                Return GData.GDeclaration.EInfoCode.EICB2BZipCode
            Case GWSDTACommon.TextPlaceHolderEnum.B2BCountryCode
                Return GData.GDeclaration.EInfoCode.EICB2BCountry
            Case GWSDTACommon.TextPlaceHolderEnum.B2CAbbreviation
                Return GData.GDeclaration.EInfoCode.EICClientCode
            Case GWSDTACommon.TextPlaceHolderEnum.B2CFirstName
                Return GData.GDeclaration.EInfoCode.EICClientSurname
            Case GWSDTACommon.TextPlaceHolderEnum.B2CIdentifier
                Return GData.GDeclaration.EInfoCode.EICClientCode
            Case GWSDTACommon.TextPlaceHolderEnum.B2CLastName
                Return GData.GDeclaration.EInfoCode.EICClientName
            Case GWSDTACommon.TextPlaceHolderEnum.CashDeskName
                Return GData.GDeclaration.EInfoCode.EICCashDeskLabel
            Case GWSDTACommon.TextPlaceHolderEnum.CashDeskNumber
                Return GData.GDeclaration.EInfoCode.EICCashDeskCode
            Case GWSDTACommon.TextPlaceHolderEnum.CashierName
                Return GData.GDeclaration.EInfoCode.EICUserName
            Case GWSDTACommon.TextPlaceHolderEnum.CashierNumber
                Return GData.GDeclaration.EInfoCode.EICUserCode
            Case GWSDTACommon.TextPlaceHolderEnum.OrderConsumerCategory
                Return GData.GDeclaration.EInfoCode.EICCustomerTypeLabel
            ' OrderDate and PermissionIssueTime both give EICCurrentDate, and PermissionValidTo and
            ' PermissionExpiryDate both give EICStopValidityDate, always with Isdate set.
            Case GWSDTACommon.TextPlaceHolderEnum.OrderDate
                Isdate = True
                Return GData.GDeclaration.EInfoCode.EICCurrentDate
            Case GWSDTACommon.TextPlaceHolderEnum.OrderItemUnitPrice
                Return GData.GDeclaration.EInfoCode.EICProductUnitPriceWithoutSymbol
            Case GWSDTACommon.TextPlaceHolderEnum.OrderItemPrice
                Return GData.GDeclaration.EInfoCode.EICAmountWithoutSymbol
            Case GWSDTACommon.TextPlaceHolderEnum.OrderTotalPrice
                Return GData.GDeclaration.EInfoCode.EICAmountWithoutSymbol
            Case GWSDTACommon.TextPlaceHolderEnum.OrderPriceCategory
                Return GData.GDeclaration.EInfoCode.EICPriceGroupLabel
            Case GWSDTACommon.TextPlaceHolderEnum.OrderTransactionNumber
                Return GData.GDeclaration.EInfoCode.EICNumControlTicket
            Case GWSDTACommon.TextPlaceHolderEnum.PermissionExpiryDate
                Isdate = True
                Return GData.GDeclaration.EInfoCode.EICStopValidityDate
            Case GWSDTACommon.TextPlaceHolderEnum.PermissionIssueTime
                Isdate = True
                Return GData.GDeclaration.EInfoCode.EICCurrentDate
            Case GWSDTACommon.TextPlaceHolderEnum.PermissionValidFrom
                Isdate = True
                Return GData.GDeclaration.EInfoCode.EICStartValidityDate
            Case GWSDTACommon.TextPlaceHolderEnum.PermissionValidTo
                Isdate = True
                Return GData.GDeclaration.EInfoCode.EICStopValidityDate
            Case GWSDTACommon.TextPlaceHolderEnum.ProductCategory
                Return GData.GDeclaration.EInfoCode.EICProductTypeLabel
            Case GWSDTACommon.TextPlaceHolderEnum.ProductName
                Return GData.GDeclaration.EInfoCode.EICTicketLabel
            Case GWSDTACommon.TextPlaceHolderEnum.ProductTaxRate
                Return GData.GDeclaration.EInfoCode.EICTicketTaxRate
            Case GWSDTACommon.TextPlaceHolderEnum.ValidityCategory
                Return GData.GDeclaration.EInfoCode.EICValidityLabel
            Case GWSDTACommon.TextPlaceHolderEnum.TicketSellerName
                Return GData.GDeclaration.EInfoCode.EICCashDeskModelLabel
            Case GWSDTACommon.TextPlaceHolderEnum.B2CAddress1stLine
                Return GData.GDeclaration.EInfoCode.EICB2CAddress1
            Case GWSDTACommon.TextPlaceHolderEnum.B2CAddress2ndLine
                Return GData.GDeclaration.EInfoCode.EICB2CAddress2
            Case GWSDTACommon.TextPlaceHolderEnum.B2CAddress3rdLine
                Return GData.GDeclaration.EInfoCode.EICB2CAddress3
            Case GWSDTACommon.TextPlaceHolderEnum.B2CAddress4thLine
                Return GData.GDeclaration.EInfoCode.EICB2CAddress4
            Case GWSDTACommon.TextPlaceHolderEnum.B2CBirthDate
                Isdate = True
                Return GData.GDeclaration.EInfoCode.EICB2CBirthDate
            Case GWSDTACommon.TextPlaceHolderEnum.B2CCity
                Return GData.GDeclaration.EInfoCode.EICB2CCity
            Case GWSDTACommon.TextPlaceHolderEnum.B2CZipCode
                Return GData.GDeclaration.EInfoCode.EICB2CZipCode
            Case GWSDTACommon.TextPlaceHolderEnum.B2CTitle
                Return GData.GDeclaration.EInfoCode.EICB2CTitle
            Case GWSDTACommon.TextPlaceHolderEnum.B2CNationality
                Return GData.GDeclaration.EInfoCode.EICB2CNationality
            Case GWSDTACommon.TextPlaceHolderEnum.B2CCountryCode
                Return GData.GDeclaration.EInfoCode.EICB2CCountry
            Case GWSDTACommon.TextPlaceHolderEnum.PaymentType
                Return GData.GDeclaration.EInfoCode.EICPaymentType
            Case GWSDTACommon.TextPlaceHolderEnum.UnitPriceTaxAmount
                Return GData.GDeclaration.EInfoCode.EICProductUnitPriceTaxAmount
            ' This group and the traced groups after it are split over several Case lines but
            ' behave alike. Each writes the enum name into the warning, for example "PlaceHolder:
            ' B2CGender not inserted in printing layout", and returns EICNone.
            Case GWSDTACommon.TextPlaceHolderEnum.B2CAdditionalFirstName, GWSDTACommon.TextPlaceHolderEnum.B2CAdditionalLastName, GWSDTACommon.TextPlaceHolderEnum.B2CGender
                GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "PlaceHolder: " & DtaPlaceHolder.ToString() & " not inserted in printing layout")
                Return GData.GDeclaration.EInfoCode.EICNone
            Case GWSDTACommon.TextPlaceHolderEnum.B2CSalutation, GWSDTACommon.TextPlaceHolderEnum.B2CMiddleName, GWSDTACommon.TextPlaceHolderEnum.B2CRegionName
                GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "PlaceHolder: " & DtaPlaceHolder.ToString() & " not inserted in printing layout")
                Return GData.GDeclaration.EInfoCode.EICNone
            Case GWSDTACommon.TextPlaceHolderEnum.B2BSalutation, GWSDTACommon.TextPlaceHolderEnum.B2BRegionName, GWSDTACommon.TextPlaceHolderEnum.PermissionLocation
                GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "PlaceHolder: " & DtaPlaceHolder.ToString() & " not inserted in printing layout")
                Return GData.GDeclaration.EInfoCode.EICNone
            Case GWSDTACommon.TextPlaceHolderEnum.OrderLineDiscount, GWSDTACommon.TextPlaceHolderEnum.B2BAddress4thLine, GWSDTACommon.TextPlaceHolderEnum.CashDeskCardText
                GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "PlaceHolder: " & DtaPlaceHolder.ToString() & " not inserted in printing layout")
                Return GData.GDeclaration.EInfoCode.EICNone
            Case GWSDTACommon.TextPlaceHolderEnum.ForeignCurrency1, GWSDTACommon.TextPlaceHolderEnum.ForeignCurrency2, GWSDTACommon.TextPlaceHolderEnum.ExpiryYearMinus1
                GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "PlaceHolder: " & DtaPlaceHolder.ToString() & " not inserted in printing layout")
                Return GData.GDeclaration.EInfoCode.EICNone
            Case GWSDTACommon.TextPlaceHolderEnum.TicketProductionSerialNumber
                GGlobal.Trace.Print(SelraLia.TraceLevel.Warning, "PlaceHolder: " & DtaPlaceHolder.ToString() & " not inserted in printing layout")
                Return GData.GDeclaration.EInfoCode.EICNone
            Case Else
                Return GData.GDeclaration.EInfoCode.EICNone
        End Select
    End Function

    ''' <summary>
    ''' Passes the localized text array straight to GGlobal.GetText, so the choice of language and
    ''' the handling of an empty array are left to that method.
    ''' </summary>
    Private Function GetLocText(ByVal LocText As GWSDTACommon.LocalizedText()) As String
        Return GGlobal.GetText(LocText)
    End Function

    ''' <summary>
    ''' Wraps the localized text in a leading space and parentheses so it can be appended to a
    ''' label. For example, the text "Adult" yields " (Adult)", and an empty result from GetText
    ''' yields " ()".
    ''' </summary>
    Private Function GetLocBracedText(ByVal LocText As GWSDTACommon.LocalizedText()) As String
        Return " (" & GGlobal.GetText(LocText) & ")"
    End Function

    ''' <summary>
    ''' Wraps a plain string the same way. The &amp; operator treats Nothing as an empty string, so
    ''' a Nothing value gives " ()" instead of an exception.
    ''' </summary>
    Private Function GetBracedText(ByVal value As String) As String
        Return " (" & value & ")"
    End Function

    ''' <summary>
    ''' Finds the constant string value of the attribute named Key for a product, filtered by
    ''' consumer category and price category. An empty category id, on either the map entry or the
    ''' argument, acts as a wildcard. Matching entries that are variable or not string-valued set
    ''' VariableAttribute, and the search then continues. The first matching constant string is
    ''' returned; otherwise the result is an empty string.
    ''' </summary>
    Private Function getAttributeValue(ByVal Product As GWSDTACommon.Product, ByVal Key As String, ByVal ConsumerId As String, ByVal PriceCatId As String, ByRef VariableAttribute As Boolean) As String
        ' VariableAttribute is ByRef and is cleared only further down, so these two early returns
        ' leave the caller's value unchanged.
        If Product Is Nothing Then
            Return ""
        End If
        If Product.Attributes Is Nothing OrElse Product.Attributes.Length = 0 Then
            Return ""
        End If
        VariableAttribute = False
        Dim matches As Boolean
        For Each item As GWSDTACommon.AttributeMapItem In Product.Attributes
            If item.Value.Attribute.Key = Key Then
                ' matches is set again for each entry with the wanted key, so rejecting one entry
                ' does not carry over to the next.
                matches = True
                ' For example, an entry for consumer "A" is rejected when ConsumerId is "B". It is
                ' kept when ConsumerId is empty or when the entry has no consumer id, and the
                ' price category test below follows the same rule.
                If Not String.IsNullOrEmpty(item.Key.ConsumerCategoryId) AndAlso Not String.IsNullOrEmpty(ConsumerId) AndAlso item.Key.ConsumerCategoryId <> ConsumerId Then
                    matches = False
                End If
                If Not String.IsNullOrEmpty(item.Key.PriceCategoryId) AndAlso Not String.IsNullOrEmpty(PriceCatId) AndAlso item.Key.PriceCategoryId <> PriceCatId Then
                    matches = False
                End If
                If matches Then
                    ' Only a non-variable attribute whose value is a StringAttributeValue produces
                    ' a result. A constant of any other value type never returns here and only
                    ' raises the flag below.
                    If Not item.Value.Attribute.IsVariable And TypeOf item.Value.Attribute.Value Is GWSDTACommon.StringAttributeValue Then
                        Return CType(item.Value.Attribute.Value, GWSDTACommon.StringAttributeValue).Value
                    End If
                    ' The flag is never cleared inside the loop. If a first matching entry is
                    ' variable and a later one holds a constant string, that string is returned
                    ' with VariableAttribute still True.
                    VariableAttribute = True
                End If
            End If
        Next
        ' This line is reached when no entry both matches and holds a constant string.
        ' VariableAttribute then shows whether some matching entry existed but did not give a
        ' constant string.
        Return ""
    End Function

    'Event management
    Public Delegate Sub ErrorEventEventHandler(ByVal err As GBasic.GError)
    ''' <summary>
    ''' Handler signature for plain text messages; the error handler declared just above takes a
    ''' GError instead.
    ''' </summary>
    Public Delegate Sub MessageEventEventHandler(ByVal message As String)
    ''' <summary>
    ''' Handler signature for progress, carrying the total object count and the position reached.
    ''' Nothing here keeps CurrentObject within TotalObjects.
    ''' </summary>
    Public Delegate Sub ProgressEventEventHandler(ByVal TotalObjects As Integer, ByVal CurrentObject As Integer)

    ''' <summary>
    ''' Identifiers for the importer's translatable texts. Each member carries a GTranslation
    ''' attribute holding the English text with Usage.Data, and the trailing comments give the
    ''' Italian wording. Only the first member has an explicit value, so the rest count up from 1:
    ''' LblGroupOfSellableProduct is 2 and ErrBooleanAttribute is 3. Inserting a member therefore
    ''' shifts the value of every member after it.
    ''' </summary>
    Private Enum GImporter_Text As Integer
        <SelraLia.GTranslation("Cash Desk Model", SelraLia.GTranslation.Usage.Data)> LblCashDeskModel = 1 ' "Modello Cassetta",
        <SelraLia.GTranslation("Group of sellable product", SelraLia.GTranslation.Usage.Data)> LblGroupOfSellableProduct ' "Gruppo di prodotti collegati",

        <SelraLia.GTranslation("Too much boolean attributes of the same type for the same product", SelraLia.GTranslation.Usage.Data)> ErrBooleanAttribute
        ' "Presenza di piu' attributi boolean delle stesso tipo per uno stesso prodotto",
        <SelraLia.GTranslation("ProductType can't be found", SelraLia.GTranslation.Usage.Data)> ErrNotFountProductType ' "Tipo di prodotto non identificabile",
        <SelraLia.GTranslation("Consumer can't be found", SelraLia.GTranslation.Usage.Data)> ErrNotFountConsumer  ' "Consumo non identificabile",
        <SelraLia.GTranslation("Validity can't be found", SelraLia.GTranslation.Usage.Data)> ErrNotFountValidity ' "Validita' non identificabile",
        <SelraLia.GTranslation("PriceGroup can't be found", SelraLia.GTranslation.Usage.Data)> ErrNotFountPriceGroup ' "Gruppo tariffario non identificabile",
        <SelraLia.GTranslation("No time period defined", SelraLia.GTranslation.Usage.Data)> ErrNoTimePeriod ' "Non definito nessun periodo di tempo",
        <SelraLia.GTranslation("Empty catalog", SelraLia.GTranslation.Usage.Data)> ErrEmptyCatalog ' "Catalogo vuoto",
        <SelraLia.GTranslation("Too much product type", SelraLia.GTranslation.Usage.Data)> ErrTooMuchProductType ' "Troppi tipi di prodotto",
        <SelraLia.GTranslation("Too much consumers", SelraLia.GTranslation.Usage.Data)> ErrTooMuchConsumer ' "Troppi tipi di consumatore",
        <SelraLia.GTranslation("No currency defined", SelraLia.GTranslation.Usage.Data)> ErrNoCurrency ' "Currency non definita",
        <SelraLia.GTranslation("Too much currency defined", SelraLia.GTranslation.Usage.Data)> ErrTooMuchCurrency ' "Troppe currency definite",
        <SelraLia.GTranslation("Printing mask", SelraLia.GTranslation.Usage.Data)> LblPrintMask ' "Maschera di stampa",
        <SelraLia.GTranslation("Unit", SelraLia.GTranslation.Usage.Data)> LblUnit ' "Unita'",
        <SelraLia.GTranslation("Customer", SelraLia.GTranslation.Usage.Data)> LblCustomer ' "Cliente",
        <SelraLia.GTranslation("Product type", SelraLia.GTranslation.Usage.Data)> LblProductType ' "Tipo di prodotto",
        <SelraLia.GTranslation("Price category", SelraLia.GTranslation.Usage.Data)> LblPriceCategory ' "Categoria di prezzo",
        <SelraLia.GTranslation("Currency", SelraLia.GTranslation.Usage.Data)> LblCurrency ' "Valuta",
        <SelraLia.GTranslation("Importing contractor", SelraLia.GTranslation.Usage.Data)> LblImportContractor ' "Contraente di importazione",
        <SelraLia.GTranslation("Un-validated products", SelraLia.GTranslation.Usage.Data)> LblUnvalidProduct ' "Prodotti non validati",
        <SelraLia.GTranslation("Create sale profile", SelraLia.GTranslation.Usage.Data)> LblCreateSaleProfile ' "Crea sale profile",
        <SelraLia.GTranslation("Update sale profile", SelraLia.GTranslation.Usage.Data)> LblUpdateSaleProfile ' "Aggiorna sale profile",
        <SelraLia.GTranslation("Create product group", SelraLia.GTranslation.Usage.Data)> LblCreateProductGroup ' "Crea gruppi di prodotto",
        <SelraLia.GTranslation("Update", SelraLia.GTranslation.Usage.Data)> LblUpdateProductGroup ' "Aggiorna gruppi di prodotto",
        <SelraLia.GTranslation("Create product", SelraLia.GTranslation.Usage.Data)> LblCreateProduct ' "Crea prodotti",
        <SelraLia.GTranslation("Update product", SelraLia.GTranslation.Usage.Data)> LblUpdateProduct ' "Aggiorna prodotti",
        <SelraLia.GTranslation("Create attributes", SelraLia.GTranslation.Usage.Data)> LblCreateAttributes ' "Crea attributi",
        <SelraLia.GTranslation("Create reference list", SelraLia.GTranslation.Usage.Data)> LblCreateRefList ' "Crea reference list",
        <SelraLia.GTranslation("Update reference list", SelraLia.GTranslation.Usage.Data)> LblUpdateRefList ' "Aggiorna reference list",
        <SelraLia.GTranslation("Create media", SelraLia.GTranslation.Usage.Data)> LblCreateMedium ' "Crea media",
        <SelraLia.GTranslation("Create printmasks", SelraLia.GTranslation.Usage.Data)> LblCreatePrintMask ' "Crea printmask",
        <SelraLia.GTranslation("Create validity categories", SelraLia.GTranslation.Usage.Data)> LblCreateValCat ' "Crea categorie di validita'",
        <SelraLia.GTranslation("Create validity", SelraLia.GTranslation.Usage.Data)> LblCreateValidity ' "Crea validita'",
        <SelraLia.GTranslation("Create consumer categories", SelraLia.GTranslation.Usage.Data)> LblCreateConsumerCat ' "Crea categorie di consumo",
        <SelraLia.GTranslation("Create tax", SelraLia.GTranslation.Usage.Data)> LblCreateTax ' "Crea tasse",
        <SelraLia.GTranslation("Update tax", SelraLia.GTranslation.Usage.Data)> LblUpdateTax ' "Aggiorna tasse",
        <SelraLia.GTranslation("Create product categories", SelraLia.GTranslation.Usage.Data)> LblCreateProdCat ' "Crea categorie di prodotto",
        <SelraLia.GTranslation("Create calendar", SelraLia.GTranslation.Usage.Data)> LblCreateCalendar ' "Crea calendario",
        <SelraLia.GTranslation("Update calendar", SelraLia.GTranslation.Usage.Data)> LblUpdateCalendar ' "Aggiorna calendario",
        <SelraLia.GTranslation("Create price periods", SelraLia.GTranslation.Usage.Data)> LblCreatePricePeriod ' "Crea periodi di prezzo",
        <SelraLia.GTranslation("Create price categories", SelraLia.GTranslation.Usage.Data)> LblCreatePriceCat ' "Crea categorie di prezzo",
        <SelraLia.GTranslation("Update price category assignment", SelraLia.GTranslation.Usage.Data)> LblUpdatePriceCat ' "Aggiorna assegnamento categoria di prezzo",
        <SelraLia.GTranslation("Update validity", SelraLia.GTranslation.Usage.Data)> LblUpdateValidity ' "Aggiorna validity",
        <SelraLia.GTranslation("Update consumer categories", SelraLia.GTranslation.Usage.Data)> LblUpdateConsumerCat ' "Aggiorna categorie di consumatore",
        <SelraLia.GTranslation("Update product categories", SelraLia.GTranslation.Usage.Data)> LblUpdateProdCat ' "Aggiorna categorie di prodotto",
        <SelraLia.GTranslation("Check of contractor", SelraLia.GTranslation.Usage.Data)> LblCheckContractor ' "Controllo del contraente",
        <SelraLia.GTranslation("None", SelraLia.GTranslation.Usage.Data)> LblNone ' "Nessuno",
        <SelraLia.GTranslation("Version is Ok", SelraLia.GTranslation.Usage.Data)> LblVersionOK ' "Versione OK",
        <SelraLia.GTranslation("Ticket to be removed", SelraLia.GTranslation.Usage.Data)> LblMediumForCancel ' "Ticket da annullare",
        <SelraLia.GTranslation("No print mask defined", SelraLia.GTranslation.Usage.Data)> ErrNoPrintMask ' "Nessuna printmask disponibile per l'importazione",
        <SelraLia.GTranslation("Controlled ticket", SelraLia.GTranslation.Usage.Data)> LblControlledTicket ' "Ticket controllato",
        <SelraLia.GTranslation("Paper ticket", SelraLia.GTranslation.Usage.Data)> LblPaperTicket ' "Biglietto cartaceo",
        ''' <summary>
        ''' The attribute is written here without the SelraLia prefix and is resolved through the
        ''' file's Imports.
        ''' </summary>
        <GTranslation("Merchandize", GTranslation.Usage.Data)> LblMerchandize ' "Merchandize",
        <SelraLia.GTranslation("Ticket definition without any validity", SelraLia.GTranslation.Usage.Data)> ErrTicketWitoutValidity ' "Tessera definita senza validita",
        <SelraLia.GTranslation("Attribute type not supported", SelraLia.GTranslation.Usage.Data)> ErrNotSupportedAttributeType ' "Tipo di attributi non supportati",
        ''' <summary>
        ''' This text has two format slots, filled in order: {0} takes the data type and {1} the
        ''' attribute name, as the wording shows. The Italian comment keeps the same two slots.
        ''' </summary>
        <SelraLia.GTranslation("Unmanaged data type {0} for attribute '{1}'", SelraLia.GTranslation.Usage.Data)> ErrUnmanagedDataType ' "Tipo di dato '{0}' non gestito nella definizione attributo '{1}'",
        <SelraLia.GTranslation("Summary", SelraLia.GTranslation.Usage.Data)> LblSummary ' "Sommario",
        <SelraLia.GTranslation("During importing errors occurred!", SelraLia.GTranslation.Usage.Data)> LblErrorSummary ' "Attenzione, durante l'importazione sono stati rilevati degli errori da rivedere!",
        <GTranslation("During importing warnings occurred!", GTranslation.Usage.Data)> LblWarnSummary ' "Attenzione, durante l'importazione sono stati rilevati degli avvisi da rivedere!",
        <SelraLia.GTranslation("Package", SelraLia.GTranslation.Usage.Data)> LblPackage ' "Package"
    End Enum

End Class
