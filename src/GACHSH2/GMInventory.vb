' Builds product information for handshake-based access control: a fixed list of supported chip
' types, a product view checked by GMEncodeCancel.CheckControlData, and a keyed collection of
' "HS2-" properties describing a ticket product. GetProductView is the central check, and
' IsProductDeposit and IsProductControlled each call it again and read its result. A Nothing
' result therefore means both "not controlled" and "no deposit". GetDTAProductProperties fills its
' collection from the filter's ticket, global season and configuration values, unit lookups and
' GACHS2G7Data records. It uses TranslateUnit to turn interval strings into unit property values.
Imports GSDControl.GGlobal
Imports GSDControl.GDeclaration
Imports GBasic.GDeclaration
Imports GData.GDeclaration
Imports GDevice.GDeclaration
Imports GBasic.GGlobal
Imports GHandShake.GGlobal

Friend Class GMInventory

#Region "Private Members"

    ''' <summary>
    ''' Access-control object given to the constructor and held for the lifetime of this instance.
    ''' </summary>
    Private m_AC As GAccessControlHSH2

#End Region 'Private Members


#Region "Public Constructor"

    Public Sub New(ByVal AccessControl As GAccessControlHSH2)

        m_AC = AccessControl

    End Sub 'New

#End Region 'Public Constructor

#Region "Public methods"


    ''' <summary>
    ''' Returns the same nine chip types whatever the company code. A new collection is built on
    ''' each call, so a caller can change its copy without affecting later calls.
    ''' </summary>
    Public Function GetChipTypes(ByVal CompanyCode As String) As GBasic.GGenericCollection(Of EChipType)
        Dim ChipTypesCollection As New GBasic.GGenericCollection(Of EChipType)

        ChipTypesCollection.Add(EChipType.BARCODE)
        ChipTypesCollection.Add(EChipType.MIFARE_DESFIRE_EV1_4K)
        ChipTypesCollection.Add(EChipType.RESERVED_14)
        ChipTypesCollection.Add(EChipType.ULTRALIGHT)
        ChipTypesCollection.Add(EChipType.ULTRALIGHT_C)
        ChipTypesCollection.Add(EChipType.ULTRALIGHT_NANO)
        ChipTypesCollection.Add(EChipType.MIFARE_STD_4K)
        ChipTypesCollection.Add(EChipType.SMARTMX_2)
        ChipTypesCollection.Add(EChipType.SMARTMX_2_DF)

        Return ChipTypesCollection

    End Function

    ''' <summary>
    ''' Builds the request and ticket-code objects from the filter and fills a view from the
    ''' ticket's permission type. The view is returned only if the control-data check accepts the
    ''' request; otherwise the result is Nothing.
    ''' </summary>
    Public Function GetProductView(ByVal Filter As GSDControl.GProductFilter) As GSDControl.GProductView
        Dim AUTIDRequest As New GDevice.GRequest()

        AUTIDRequest.CompanyCode.Value = Filter.Ticket.CompanyCode.Value
        ' The handshake ticket code is the ticket code followed by the usage number. For example,
        ' code "ABC" with usage 2 gives "ABC2"; GMPermission later splits this back into a
        ' 3-character code and a numeric usage.
        AUTIDRequest.TicketCode.Value = Filter.Ticket.Code.Value + Filter.TicketUsage.ToString
        ' A missing contract customer or price group is sent as an empty code rather than left
        ' unset.
        If Filter.ContractCustomer Is Nothing Then
            AUTIDRequest.ContractCustomerCode.Value = ""
        Else
            AUTIDRequest.ContractCustomerCode.Value = Filter.ContractCustomer.Code.Value
        End If

        If Filter.PriceGroup Is Nothing Then
            AUTIDRequest.PriceGroupCode.Value = ""
        Else
            AUTIDRequest.PriceGroupCode.Value = Filter.PriceGroup.Code.Value
        End If

        ' Only the ticket code carries filter data. Both validity dates are set to the current
        ' time and the unit count is zero.
        Dim GTicketCode As New GDevice.GRTicketCode()

        With GTicketCode
            .TicketCode = AUTIDRequest.TicketCode.Value
            .StartValidity = Now
            .EndValidity = Now
            .NumberOfUnit = 0
        End With

        Dim Result As New GSDControl.GProductView

        Result.IsDepotAllowed = Filter.Ticket.DepositAllowed.Value

        ' Days, points and hour tickets take their duration from the ticket's permitted unit
        ' count. Every other permission type falls back to NUMBER_OF_UNITS, with the filter's
        ' usage as the duration.
        Select Case Filter.Ticket.PermissionType
            Case ETicketPermissionType.ETPTDays
                Result.DurationType = GSDControl.GDeclaration.ELawControl.UNITSTICKET_UNIT
                Result.Duration = Filter.Ticket.PermissionNumberOfUnits.Value
            Case ETicketPermissionType.ETPTPoints
                Result.DurationType = GSDControl.GDeclaration.ELawControl.POINTTICKET_POINT
                Result.Duration = Filter.Ticket.PermissionNumberOfUnits.Value
            Case ETicketPermissionType.ETPTHour
                Result.DurationType = GSDControl.GDeclaration.ELawControl.TIME_TICKET
                Result.Duration = Filter.Ticket.PermissionNumberOfUnits.Value
            Case Else
                Result.DurationType = GSDControl.GDeclaration.ELawControl.NUMBER_OF_UNITS
                Result.Duration = Filter.TicketUsage
        End Select

        ' The view is built before the check but handed out only when CheckControlData returns
        ' True.
        If GMEncodeCancel.CheckControlData(AUTIDRequest, _
                            GTicketCode) = True Then
            Return Result
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' True only when the product passes the control check and its ticket allows deposit.
    ''' </summary>
    Public Function IsProductDeposit(ByVal Filter As GSDControl.GProductFilter) As Boolean
        Dim prodView As GSDControl.GProductView

        prodView = GetProductView(Filter)

        Return (prodView IsNot Nothing) AndAlso (prodView.IsDepotAllowed)

    End Function

    ''' <summary>
    ''' A product counts as controlled exactly when GetProductView returns a view, that is, when the
    ''' control-data check succeeds.
    ''' </summary>
    Public Function IsProductControlled(ByVal Filter As GSDControl.GProductFilter) As Boolean
        Dim Result As GSDControl.GProductView

        Result = GetProductView(Filter)

        If (Result Is Nothing) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Replaces ProductProperties with a new collection and adds one property per ticket attribute,
    ''' each stored under its own key. Returns False only for an unrecognised ValidityDateType. In
    ''' that case the caller still receives the properties added up to that point.
    ''' </summary>
    Public Function GetDTAProductProperties(ByVal Filter As GSDControl.GProductFilter,
                                            ByRef ProductProperties As GSDControl.GCollectionDTAProperty) As Boolean
        Dim Line As String
        Dim tmpInt As Double = Nothing
        Dim ReadG7DA As GSDControl.GACHS2G7Data = Nothing
        Dim G7CompanyCode As GBasic.GBString
        Dim Readed As Boolean
        Dim DAList As List(Of GSDControl.GACHS2G7Data) = Nothing
        Dim oneData As GSDControl.GACHS2G7Data
        Dim property_key As String
        Dim splitTab() As String
        Dim oneProperty As GSDControl.GDTAProperty
        Dim newUnit As GData.GUnit

        ReadG7DA = New GSDControl.GACHS2G7Data()
        G7CompanyCode = New GBasic.GBString(Filter.Ticket.CompanyCode.Value)

        ProductProperties = New GSDControl.GCollectionDTAProperty()

        ' Ticket code and usage
        oneProperty = New GSDControl.GDTAProperty("HS2-Product", Filter.Ticket.Code.Value + CStr(Filter.TicketUsage))
        ProductProperties.Add(oneProperty, oneProperty.Key)

        'active season
        oneProperty = New GSDControl.GDTAProperty("HS2-ActiveSeasonCode", GGlobal.GB.ActiveSeasonCode)
        ProductProperties.Add(oneProperty, oneProperty.Key)

        'price group
        Dim PriceGroupCode As String = If(Filter.PriceGroup Is Nothing, "", Filter.PriceGroup.Code.Value)
        ' Looks for a price-group record with the exact code first, then for a wildcard "*"
        ' record. If either exists, the property carries the filter's own code, which is empty
        ' when there is no price group. For example, code "A1" with only a "*" record still yields
        ' HS2-Price_Group = "A1".
        Readed = ReadG7DA.Find(G7CompanyCode, "Price_Group", PriceGroupCode)
        If (Not Readed) Then
            Readed = ReadG7DA.Find(G7CompanyCode, "Price_Group", "*")
        End If
        If (Readed) Then
            oneProperty = New GSDControl.GDTAProperty("HS2-Price_Group", PriceGroupCode)
            ProductProperties.Add(oneProperty, oneProperty.Key)
        End If

        'product category
        oneProperty = New GSDControl.GDTAProperty("HS2-Product_Category", Filter.Ticket.ProductType_Code.Value)
        ProductProperties.Add(oneProperty, oneProperty.Key)

        'Validity_Type
        oneProperty = New GSDControl.GDTAProperty("HS2-Validity_Type", Filter.Ticket.Unit_Code.Value + CStr(Filter.TicketUsage))
        ProductProperties.Add(oneProperty, oneProperty.Key)

        'Validity_Category
        oneProperty = New GSDControl.GDTAProperty("HS2-Validity_Category", Filter.Ticket.Unit_Code.Value)
        ProductProperties.Add(oneProperty, oneProperty.Key)

        'Person_Category
        oneProperty = New GSDControl.GDTAProperty("HS2-Person_Category", Filter.Ticket.CustomerType_Code.Value)
        ProductProperties.Add(oneProperty, oneProperty.Key)

        'Product_Type
        oneProperty = New GSDControl.GDTAProperty("HS2-Product_Type", Filter.Ticket.ProductType_Code.Value + CStr(Filter.TicketUsage))
        ProductProperties.Add(oneProperty, oneProperty.Key)

        ' A unit-count property is added only when the count is not null and the type is days,
        ' points or hour. Other permission types add nothing here.
        If (Not Filter.Ticket.PermissionNumberOfUnits.LongIsNull()) Then
            Select Case Filter.Ticket.PermissionType
                Case GData.GDeclaration.ETicketPermissionType.ETPTDays
                    oneProperty = New GSDControl.GDTAProperty("HS2-DAYS", Filter.Ticket.PermissionNumberOfUnits.Value.ToString())
                    ProductProperties.Add(oneProperty, oneProperty.Key)
                Case GData.GDeclaration.ETicketPermissionType.ETPTPoints
                    oneProperty = New GSDControl.GDTAProperty("HS2-POINTS", Filter.Ticket.PermissionNumberOfUnits.Value.ToString())
                    ProductProperties.Add(oneProperty, oneProperty.Key)
                Case GData.GDeclaration.ETicketPermissionType.ETPTHour
                    oneProperty = New GSDControl.GDTAProperty("HS2-TIMETICKETPERIOD", Filter.Ticket.PermissionNumberOfUnits.Value.ToString())
                    ProductProperties.Add(oneProperty, oneProperty.Key)
            End Select
        End If

        '********************* Is it permanent ?

        Line = ""
        tmpInt = 0

        ' Each valid mode adds an HS2-EndDate-Type property plus either a number and unit
        ' (composed) or a fixed date value.
        Select Case Filter.Ticket.ValidityDateType
            Case EValidityDateMode.EVDMUnit
                'EndDate-Type-Composed
                newUnit = New GData.GUnit()
                oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-Type", "HS2-EndDate-Type-Composed")
                ProductProperties.Add(oneProperty, oneProperty.Key)
                GGlobal.GD.FindUnit(Filter.Ticket.Unit_CompanyCode,
                                    Filter.Ticket.Unit_Code,
                                    newUnit)
                ' Usage times the unit's reference-unit count. For example, usage 3 with a unit of
                ' 2 reference units gives "6".
                tmpInt = Filter.TicketUsage * newUnit.NumberOfRefUnit.Value

                'EndDate-UnitNumber
                oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-UnitNumber", tmpInt.ToString())
                ProductProperties.Add(oneProperty, oneProperty.Key)
                ' UnitRefInterval fills Line with the interval string for the unit's reference
                ' unit, which TranslateUnit then maps to an HS2 unit value.
                GGlobal.GD.UnitRefInterval(newUnit.RefUnit, Line)

                'EndDate-Unit
                oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-Unit", TranslateUnit(Line))
                ProductProperties.Add(oneProperty, oneProperty.Key)
            Case EValidityDateMode.EVDMTicket
                'EndDate-Type-Composed
                oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-Type", "HS2-EndDate-Type-Composed")
                ProductProperties.Add(oneProperty, oneProperty.Key)

                'EndDate-UnitNumber
                If (Filter.Ticket.WithoutUsage.Value) Then
                    oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-UnitNumber", Filter.Ticket.Duration.Value.ToString())
                Else
                    tmpInt = Filter.TicketUsage * Filter.Ticket.Duration.Value
                    oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-UnitNumber", tmpInt.ToString())
                End If
                ProductProperties.Add(oneProperty, oneProperty.Key)

                'EndDate-Unit
                GGlobal.GD.UnitRefInterval(Filter.Ticket.DurationUnit, Line)
                oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-Unit", TranslateUnit(Line))
                ProductProperties.Add(oneProperty, oneProperty.Key)
            Case EValidityDateMode.EVDMFixedDate
                oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-Type", "HS2-EndDate-Type-Fixed")
                ProductProperties.Add(oneProperty, oneProperty.Key)

                ' Season-end tickets use the configured end date and all others use the ticket's
                ' own validity date. Either date is written in ISO 8601 form.
                Dim dtEndDate As GBasic.GBDate = New GBasic.GBDate(CDate(IIf(Filter.Ticket.EndSeason.Value,
                                                                             GD.GDConfig.EndDate.Value,
                                                                             Filter.Ticket.ValidityDate.Value)))
                oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-Value", dtEndDate.ConvertToISO8601Date)
                ProductProperties.Add(oneProperty, oneProperty.Key)
            Case Else
                ' Records a small warning naming the company and ticket code, then stops before
                ' the deposit, B2B and attribute properties are added.
                GGlobal.GB.[Error].InitWithString("Invalid ValidityDateType",
                   GBasic.GDeclaration.EErrorLevel.EHSmallWarning,
                   Me.GetType.Name,
                   System.Reflection.MethodBase.GetCurrentMethod.Name,
                   Filter.Ticket.CompanyCode.Value + "-" + Filter.Ticket.Code.Value,
                   "",
                   0,
                   "")
                Return False
        End Select

        'Deposit end date
        oneProperty = New GSDControl.GDTAProperty("HS2-EndDate-Deposit-Value", GD.GDConfig.EndDate.ConvertToISO8601Date)
        ProductProperties.Add(oneProperty, oneProperty.Key)

        '*********************************** B2B customers
        Readed = GSDControl.GACHS2G7Data.FindAllData(G7CompanyCode, "B2B_Customer", DAList)
        If (Readed = True) And (DAList IsNot Nothing) AndAlso (DAList.Count > 0) Then
            For Each oneData In DAList
                If (oneData.G7Code.Value = "*") Then
                    oneProperty = New GSDControl.GDTAProperty("HS2-B2B_Customer", oneData.G7Code.Value)
                    ProductProperties.Add(oneProperty, oneProperty.Key)
                    Exit For
                Else
                    oneProperty = New GSDControl.GDTAProperty("HS2-B2B_Customer-" + oneData.G7Code.Value, oneData.G7Code.Value)
                    ProductProperties.Add(oneProperty, oneProperty.Key)
                End If
            Next
        End If

        '*********************************** Additional_Attribute
        Readed = GSDControl.GACHS2G7Data.FindAllData(G7CompanyCode, "Additional_Attribute", DAList)
        If (Readed = True) And (DAList IsNot Nothing) AndAlso (DAList.Count > 0) Then
            For Each oneData In DAList
                ' A two-part category "X-Y" gives the lookup key "HS2-X-<company>-Y". Any other
                ' category gives "HS2-<category>". For category "Color-Red" and company "C1", the
                ' key checked is "HS2-Color-C1-Red".
                splitTab = oneData.G7Category.Value.Split("-"c)
                If (splitTab.Length = 2) Then
                    property_key = "HS2-" + splitTab(0) + "-" + G7CompanyCode.Value + "-" + splitTab(1)
                Else
                    property_key = "HS2-" + oneData.G7Category.Value
                End If
                ' Records whose category is literally "Additional_Attribute" are always added,
                ' with company and code as the value. Other records are added only while their
                ' lookup key is absent from the collection.
                If (oneData.G7Category.Value = "Additional_Attribute") Then
                    oneProperty = New GSDControl.GDTAProperty("HS2-" + oneData.G7Category.Value + "-" + G7CompanyCode.Value + "-" + oneData.G7Code.Value, G7CompanyCode.Value + "-" + oneData.G7Code.Value)
                    ProductProperties.Add(oneProperty, oneProperty.Key)
                ElseIf (Not ProductProperties.ExistItem(property_key)) Then
                    oneProperty = New GSDControl.GDTAProperty("HS2-" + oneData.G7Category.Value + "-" + G7CompanyCode.Value + "-" + oneData.G7Code.Value, oneData.G7Code.Value)
                    ProductProperties.Add(oneProperty, oneProperty.Key)
                End If
            Next
        End If

        Return True

    End Function

#End Region 'Public Methods

#Region "Private Methods"

    ''' <summary>
    ''' Maps interval codes in the style of Visual Basic's DateAdd ("s", "n", "h", "d", "ww", "m",
    ''' "yyyy") to HS2 end-date units. Seconds fold into the minute unit, and any unrecognised code
    ''' becomes days.
    ''' </summary>
    Private Function TranslateUnit(ByVal DGUnit As String) As String
        Select Case DGUnit
            Case "s"
                Return "HS2-EndDate-Unit-n"
            Case "n"
                Return "HS2-EndDate-Unit-n"
            Case "h"
                Return "HS2-EndDate-Unit-h"
            Case "d"
                Return "HS2-EndDate-Unit-d"
            Case "ww"
                Return "HS2-EndDate-Unit-w"
            Case "m"
                Return "HS2-EndDate-Unit-m"
            Case "yyyy"
                Return "HS2-EndDate-Unit-y"
            Case Else
                Return "HS2-EndDate-Unit-d"
        End Select
    End Function

#End Region 'Private Methods

End Class 'GMInventory
