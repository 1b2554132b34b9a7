' Maps cash-desk sale operations and product operation views onto access-control identifiers and
' attribute objects. Ticket, price group, customer type and more-info lookups go through
' GData.GDataProxy, and a missing result throws, so most public getters raise exceptions rather
' than return Nothing. Variable attributes come from a list of sale more-info entries:
' GetAttribute combines GetAttributeValue, GetAttributeTypeId and GetAttributeKey for each entry.
' Fixed attributes come from GTicketAttributes and are typed with attribute types fetched from the
' inventory service. Two module-level fields cache those types for the life of the process, and
' photo and contact images are read from disk as JPEG bytes with measured width and height.
Imports GSale.GDeclaration
Imports GSale.GDeclaration.GRefund
Imports GData.GDeclaration
Imports GSale
Imports GDevice
Imports System.Math
Imports System.IO
Imports GData.GDeclaration.GCredenceDeclaration
Imports System.Xml.Serialization
Imports GACDTA

Module MapperModule
  ''' <summary>
  ''' Cache of attribute types keyed by type id, filled lazily by GetAttributeType. A failed service
  ''' call stores Nothing under the id, so that id is not requested again and its fixed attributes
  ''' then convert to Nothing.
  ''' </summary>
  Private _attributeType As New Dictionary(Of String, InventoryService.AttributeType)
  ''' <summary>
  ''' Holds the first attribute type tagged "DTA_String_Attribute_Type". Once it is set,
  ''' GetSystemStringAttributeType returns it for any CatalogId passed later.
  ''' </summary>
  Private systemAttributeType As GWSDTACommon.AttributeType = Nothing

  ''' <summary>
  ''' Resolves the ticket through GetProduct, which throws on a missing operation or ticket, and
  ''' lets the proxy classify it.
  ''' </summary>
  Function GetProductObjectType(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As GACDTA.GAccessControlDTA.ProductObjectTypeEnum
    Return GACDTA.GDataProxy.GetProductObjectType(GetProduct(productOperation))
  End Function

  Function GetProductObjectType(ByVal saleOperation As GSale.GSOperation) As GACDTA.GAccessControlDTA.ProductObjectTypeEnum
    Return GACDTA.GDataProxy.GetProductObjectType(GetProduct(saleOperation))
  End Function

  ''' <summary>
  ''' The ticket's ExternalRef text is parsed by GetIdFromExternalRef into the access-control
  ''' product id.
  ''' </summary>
  Public Function GetProductId(ByVal saleOperation As GSale.GSOperation) As String
    Return GACDTA.GAccessControlDTA.GetIdFromExternalRef(GetProduct(saleOperation).ExternalRef.Value)
  End Function

  ''' <summary>
  ''' Reads the contractor catalogue id from the same ExternalRef that GetProductId parses.
  ''' </summary>
  Public Function GetCatalogId(ByVal saleOperation As GSale.GSOperation) As String
    Return GACDTA.GAccessControlDTA.GetContractorCatalogueIdFromExternalRef(GetProduct(saleOperation).ExternalRef.Value)
  End Function

  Public Function GetProductId(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As String
    Return GAccessControlDTA.GetIdFromExternalRef(GetProduct(productOperation).ExternalRef.Value)
  End Function

  ''' <summary>
  ''' Splits the view's ProductId into parent company code, parent code and parent validity unit,
  ''' and reformats them as an id. That parent ticket is then looked up under the same price
  ''' category, so this throws when the parent is not in that category.
  ''' </summary>
  Public Function GetParentProductId(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As String
    Dim parentProductId As String = GBasic.GGBasic.FormatId(GBasic.GGBasic.GetParentCompanyCodeFromId(productOperation.ProductId), _
                                                                  GBasic.GGBasic.GetParentCodeFromId(productOperation.ProductId), _
                                                                  GBasic.GGBasic.GetParentValidityUnitFromId(productOperation.ProductId))
    Return GAccessControlDTA.GetIdFromExternalRef(GetProduct(productOperation.PriceCategoryId, parentProductId).ExternalRef.Value)
  End Function


  ''' <summary>
  ''' Returns the ticket's DepositAllowed flag. A missing ticket throws instead of returning False.
  ''' </summary>
  Public Function IsDepotAllowed(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As Boolean
    Return GetProduct(productOperation).DepositAllowed.Value
  End Function

  Public Function IsDepotAllowed(ByVal saleOperation As GSale.GSOperation) As Boolean
    Return GetProduct(saleOperation).DepositAllowed.Value
  End Function

  ''' <summary>
  ''' Follows product, then its customer type, then that type's ExternalRef; each lookup throws if
  ''' nothing is found.
  ''' </summary>
  Public Function GetConsumerCategoryId(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As String
    Return GACDTA.GAccessControlDTA.GetIdFromExternalRef(GetCustomerType(GetProduct(productOperation)).ExternalRef.Value)
  End Function

  Public Function GetConsumerCategoryId(ByVal saleOperation As GSale.GSOperation) As String
    Return GACDTA.GAccessControlDTA.GetIdFromExternalRef(GetCustomerType(GetProduct(saleOperation)).ExternalRef.Value)
  End Function

  ''' <summary>
  ''' Returns Nothing when the price group does not link the sold ticket (see the private
  ''' GetPriceGroup for sale operations). A price group that does not exist throws instead.
  ''' </summary>
  Public Function GetPriceCategoryId(ByVal saleOperation As GSale.GSOperation) As String
    Dim pricegroup As GData.GPriceGroup = GetPriceGroup(saleOperation)
    If pricegroup Is Nothing Then Return Nothing
    Return GACDTA.GAccessControlDTA.GetIdFromExternalRef(pricegroup.ExternalRef.Value)
  End Function

  ''' <summary>
  ''' No ticket-link check applies here; the view's PriceCategoryId is used as given.
  ''' </summary>
  Public Function GetPriceCategoryId(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As String
    Dim pricegroup As GData.GPriceGroup = GetPriceGroup(productOperation)
    If pricegroup Is Nothing Then Return Nothing
    Return GACDTA.GAccessControlDTA.GetIdFromExternalRef(pricegroup.ExternalRef.Value)
  End Function

  ''' <summary>
  ''' Enum.Parse matches the ISO code text against the enum member names. A code with no matching
  ''' member throws ArgumentException.
  ''' </summary>
  Function GetMainCurrencyCode() As GWSDTACommon.CurrencyCodeEnum
    If GGlobal.MyGData.MainCurrency Is Nothing Then Throw New Exception("MainCurrency is nothing")
    Return [Enum].Parse(GetType(GWSDTACommon.CurrencyCodeEnum), GGlobal.MyGData.MainCurrency.CodeIso.Value)
  End Function

  ''' <summary>
  ''' The currency comes from the view's CurrencyId, not from the main currency used by
  ''' GetMainCurrencyCode.
  ''' </summary>
  Function GetCurrencyCode(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As GWSDTACommon.CurrencyCodeEnum
    If productOperation Is Nothing Then Throw New Exception("ProductOperation is nothing")
    Dim gcurrency As GData.GCurrency = GData.GDataProxy.GetCurrency(productOperation.CurrencyId)
    If gcurrency Is Nothing Then Throw New Exception("Currency is nothing")
    Return [Enum].Parse(GetType(GWSDTACommon.CurrencyCodeEnum), gcurrency.CodeIso.Value)
  End Function

  ''' <summary>
  ''' The ticket id has three parts (ticket company, code, minimum unit) and the price category id
  ''' has two (operation company, price group code). The ticket's company can therefore differ from
  ''' the price group's company.
  ''' </summary>
  Function GetProduct(ByVal saleOperation As GSale.GSOperation) As GData.GTicket
    If saleOperation Is Nothing Then Throw New Exception("SaleOperation is nothing")
    Dim ProductId As String = GBasic.GGBasic.FormatId(saleOperation.TicketCompanyCode, _
                                               saleOperation.TicketCode, _
                                               saleOperation.TicketMinUnit)
    Dim PriceCategoryId As String = GBasic.GGBasic.FormatId(saleOperation.CompanyCode, saleOperation.PriceGroupCode)
    Return GetProduct(PriceCategoryId, ProductId)
  End Function

  ''' <summary>
  ''' Returns Nothing for a missing file and for a file that GetImageData cannot read or decode. The
  ''' type is always marked JPEG whatever the file holds.
  ''' </summary>
  Function GetContactImage(ByVal path As String) As GWSDTACommon.Image
    If Not File.Exists(path) Then Return Nothing
    Dim contactImage As New GWSDTACommon.Image
    contactImage.ImageType = GWSDTACommon.ImageTypeEnum.JPEG
    ' The image members are passed ByRef so GetImageData can fill data, length, width and height
    ' in one call.
    GetImageData(path, contactImage.Data, contactImage.Length, contactImage.Width, contactImage.Height)
    If contactImage.Data Is Nothing Or contactImage.Length = 0 Then
      Return Nothing
    Else
      Return contactImage
    End If
  End Function

  ''' <summary>
  ''' Decodes the more-info ExternalRef into a type id and a key and keeps only the type id. Unlike
  ''' GetAttributeKey, this applies no Store or photo condition.
  ''' </summary>
  Function GetAttributeTypeId(ByVal smi As GSale.GSSaleMoreInfo) As String
    Dim mi As GData.GMoreInfo = GetMoreInfo(smi)
    Dim key, typeid As String
    typeid = ""
    GAccessControlDTA.DecodeMoreInfoExternalRef(mi.ExternalRef, Nothing, typeid, key)
    Return typeid
  End Function


  ''' <summary>
  ''' The key is returned only when the sale entry is marked Store or the more-info is a photo;
  ''' otherwise the result is an empty string.
  ''' </summary>
  Function GetAttributeKey(ByVal smi As GSale.GSSaleMoreInfo) As String
    Dim mi As GData.GMoreInfo = GetMoreInfo(smi)
    Dim key, typeid As String
    key = ""
    If Not mi Is Nothing Then
      If smi.Store.Value Or mi.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto Then
        GAccessControlDTA.DecodeMoreInfoExternalRef(mi.ExternalRef, Nothing, typeid, key)
      End If
    End If
    Return key
  End Function

  ''' <summary>
  ''' Chooses the value class from the more-info type. In each parsing branch a failed parse falls
  ''' through to Nothing at the end, and GetAttribute then drops the entry.
  ''' </summary>
  Function GetAttributeValue(ByVal smi As GSale.GSSaleMoreInfo) As GWSDTACommon.AttributeValue
    Dim mi As GData.GMoreInfo = GetMoreInfo(smi)
    If mi Is Nothing Then Return Nothing
    Select Case mi.MIType
      Case EMoreInfoType.EMITText
        Return New GWSDTACommon.StringAttributeValue(smi.Info.Value)
      ' For list entries, Info holds the list item code. The value sent is the matching item's
      ' ExternalRef, and an unknown code yields Nothing.
      Case EMoreInfoType.EMITList
        Dim infolistitem As GData.GInfoListItem = New GData.GInfoListItem
        If GGlobal.MyGData.FindInfoListItem(mi.InfoList_CompanyCode, mi.InfoListCode, smi.Info, infolistitem) Then
          Return New GWSDTACommon.StringAttributeValue(infolistitem.ExternalRef.Value)
        End If
      Case EMoreInfoType.EMITDate
        Dim tmp As Date
        If GData.GMoreInfo.GetValue(smi.Info.Value, EMoreInfoType.EMITDate, tmp) Then
          Return New GWSDTACommon.DateAttributeValue(tmp)
        End If
      Case EMoreInfoType.EMITDateTime
        Dim tmp As Date
        If GData.GMoreInfo.GetValue(smi.Info.Value, EMoreInfoType.EMITDateTime, tmp) Then
          Return New GWSDTACommon.DateTimeAttributeValue(tmp)
        End If
      Case EMoreInfoType.EMITInteger
        Dim tmp As Integer
        If GData.GMoreInfo.GetValue(smi.Info.Value, tmp) Then
          Return New GWSDTACommon.IntAttributeValue(tmp)
        End If
      Case EMoreInfoType.EMITLong
        Dim tmp As Long
        If GData.GMoreInfo.GetValue(smi.Info.Value, tmp) Then
          Return New GWSDTACommon.LongAttributeValue(tmp)
        End If
      Case EMoreInfoType.EMITUlong
        Dim tmp As ULong
        If GData.GMoreInfo.GetValue(smi.Info.Value, tmp) Then
          Return New GWSDTACommon.UnsignedLongAttributeValue(tmp)
        End If
      Case EMoreInfoType.EMITBoolean
        Dim tmp As Boolean
        If GData.GMoreInfo.GetValue(smi.Info.Value, tmp) Then
          Return New GWSDTACommon.BooleanAttributeValue(tmp)
        End If
      Case EMoreInfoType.EMITPhoto
        ' Photos are read from a temp folder under the local path. With GLocalPath "C:\G" and Info
        ' "123", the file is C:\G\TempPhoto\123.jpg; a missing file yields Nothing.
        Return GetImageAttributeValue(Path.Combine(GGlobal.MyGBasic.GLocalPath, "TempPhoto") + "\" + smi.Info.Value & ".jpg")
    End Select
    Return Nothing
  End Function

  ''' <summary>
  ''' A Nothing list and a list that yields no attributes both return Nothing, never an empty array.
  ''' </summary>
  Public Function GetAttributes(ByVal smiList As List(Of GSale.GSSaleMoreInfo)) As GWSDTACommon.Attribute()
    If smiList Is Nothing Then Return Nothing
    Dim attList As New List(Of GWSDTACommon.Attribute)
    Dim att As GWSDTACommon.Attribute
    For Each smi As GSale.GSSaleMoreInfo In smiList
      att = GetAttribute(smi)
      If Not att Is Nothing Then attList.Add(att)
    Next
    If attList.Count = 0 Then Return Nothing
    Return attList.ToArray
  End Function

  ''' <summary>
  ''' Collects fixed attributes keyed by Key, so a later entry with the same key replaces an earlier
  ''' one. For example, keys A="1" then A="2" leave only "2".
  ''' </summary>
  Public Function GetFixedAttributes(ByVal CatalogId As String, ByVal ProductId As String, ByVal ConsumerId As String, ByVal PriceCatId As String) As GWSDTACommon.Attribute()
    Dim attDic As New Dictionary(Of String, GWSDTACommon.Attribute)
    Dim attList As List(Of GTicketAttributes) = GTicketAttributes.GetAllAttributes(CatalogId, ProductId, ConsumerId, PriceCatId)
    Dim att As GWSDTACommon.Attribute
    For Each fixedatt As GTicketAttributes In attList
      att = New GWSDTACommon.Attribute
      att.AttributeTypeId = fixedatt.AttributeTypeId.Value
      att.IsVariable = False
      att.Key = fixedatt.Key.Value
      ' Converts the stored text using the attribute type from the cache. A conversion that cannot
      ' parse the text throws out of this method rather than skipping the entry.
      att.Value = GetAttributeValue(fixedatt.StrValue.Value, GetAttributeType(fixedatt.AttributeTypeId.Value))
      ' Entries whose type is unknown or Nothing convert to Nothing and are left out.
      If Not att.Value Is Nothing Then attDic(fixedatt.Key.Value) = att
    Next
    If attDic.Count = 0 Then Return Nothing

    ' The array is sized to the dictionary count so CopyTo fills it exactly, in the dictionary's
    ' enumeration order.
    Dim retVal(attDic.Count - 1) As GWSDTACommon.Attribute
    attDic.Values.CopyTo(retVal, 0)
    Return retVal
  End Function

  ''' <summary>
  ''' The class of the type object decides the value class. Enum types are sent as plain string
  ''' values, and a Nothing or unlisted type gives Nothing.
  ''' </summary>
  Private Function GetAttributeValue(ByVal strval As String, ByVal type As InventoryService.AttributeType) As GWSDTACommon.AttributeValue

    If TypeOf type Is GWSDTACommon.BooleanAttributeType Then
      Dim value As New GWSDTACommon.BooleanAttributeValue
      ' VB string-to-Boolean conversion accepts "True"/"False" or numeric text, with "0" meaning
      ' False. Unparsable text throws InvalidCastException.
      value.Value = CType(strval, Boolean)
      Return value
    ElseIf TypeOf type Is GWSDTACommon.DateAttributeType Then
      Dim value As New GWSDTACommon.DateAttributeValue
      ' String-to-Date conversion follows the current culture, so the same stored text can parse
      ' differently on other locales.
      value.Value = CType(strval, Date)
      Return value
    ElseIf TypeOf type Is GWSDTACommon.DateTimeAttributeType Then
      Dim value As New GWSDTACommon.DateTimeAttributeValue
      value.Value = CType(strval, Date)
      Return value
    ElseIf TypeOf type Is GWSDTACommon.IntAttributeType Then
      Dim value As New GWSDTACommon.IntAttributeValue
      value.Value = CType(strval, Integer)
      Return value
    ElseIf TypeOf type Is GWSDTACommon.StringAttributeType Then
      Dim value As New GWSDTACommon.StringAttributeValue
      value.Value = strval
      Return value

    ElseIf TypeOf type Is GWSDTACommon.EnumAttributeType Then
      Dim value As New GWSDTACommon.StringAttributeValue
      value.Value = strval
      Return value

    ElseIf TypeOf type Is GWSDTACommon.UnsignedLongAttributeType Then
      Dim value As New GWSDTACommon.UnsignedLongAttributeValue
      value.Value = CType(strval, ULong)
      Return value

    ElseIf TypeOf type Is GWSDTACommon.LongAttributeType Then
      Dim value As New GWSDTACommon.LongAttributeValue
      value.Value = CType(strval, Long)
      Return value

    ElseIf TypeOf type Is GWSDTACommon.DecimalAttributeType Then
      Dim value As New GWSDTACommon.DecimalAttributeValue
      value.Value = CType(strval, Decimal)
      Return value
    Else
      Return Nothing
    End If
  End Function


  ''' <summary>
  ''' Builds a fresh value object of the same class with the same Value. Value classes not listed
  ''' here, and Nothing, give Nothing, which leaves the transferred attribute without a value.
  ''' </summary>
  Private Function GetAttributeValue(ByVal InvAtt As InventoryService.AttributeValue) As GWSDTACommon.AttributeValue

    If TypeOf InvAtt Is GWSDTACommon.BooleanAttributeValue Then
      Dim boolattval As GWSDTACommon.BooleanAttributeValue = CType(InvAtt, GWSDTACommon.BooleanAttributeValue)
      Dim value As New GWSDTACommon.BooleanAttributeValue
      value.Value = boolattval.Value
      Return value
    ElseIf TypeOf InvAtt Is GWSDTACommon.DateAttributeValue Then
      Dim dateattval As GWSDTACommon.DateAttributeValue = CType(InvAtt, GWSDTACommon.DateAttributeValue)
      Dim value As New GWSDTACommon.DateAttributeValue
      value.Value = dateattval.Value
      Return value

    ElseIf TypeOf InvAtt Is GWSDTACommon.DateTimeAttributeValue Then
      Dim dateattval As GWSDTACommon.DateTimeAttributeValue = CType(InvAtt, GWSDTACommon.DateTimeAttributeValue)
      Dim value As New GWSDTACommon.DateTimeAttributeValue
      value.Value = dateattval.Value
      Return value
    ElseIf TypeOf InvAtt Is GWSDTACommon.IntAttributeValue Then
      Dim intattval As GWSDTACommon.IntAttributeValue = CType(InvAtt, GWSDTACommon.IntAttributeValue)
      Dim value As New GWSDTACommon.IntAttributeValue
      value.Value = intattval.Value
      Return value

    ElseIf TypeOf InvAtt Is GWSDTACommon.StringAttributeValue Then
      Dim stringattval As GWSDTACommon.StringAttributeValue = CType(InvAtt, GWSDTACommon.StringAttributeValue)
      Dim value As New GWSDTACommon.StringAttributeValue
      value.Value = stringattval.Value
      Return value

    ElseIf TypeOf InvAtt Is GWSDTACommon.UnsignedLongAttributeValue Then
      Dim ulattval As GWSDTACommon.UnsignedLongAttributeValue = CType(InvAtt, GWSDTACommon.UnsignedLongAttributeValue)
      Dim value As New GWSDTACommon.UnsignedLongAttributeValue
      value.Value = ulattval.Value
      Return value

    ElseIf TypeOf InvAtt Is GWSDTACommon.LongAttributeValue Then
      Dim lattval As GWSDTACommon.LongAttributeValue = CType(InvAtt, GWSDTACommon.LongAttributeValue)
      Dim value As New GWSDTACommon.LongAttributeValue
      value.Value = lattval.Value
      Return value

    ElseIf TypeOf InvAtt Is GWSDTACommon.DecimalAttributeValue Then
      Dim lattval As GWSDTACommon.DecimalAttributeValue = CType(InvAtt, GWSDTACommon.DecimalAttributeValue)
      Dim value As New GWSDTACommon.DecimalAttributeValue
      value.Value = lattval.Value
      Return value
    Else
      Return Nothing
    End If
  End Function


  ''' <summary>
  ''' Copies each language code and text pair in order. Nothing gives Nothing and an empty array
  ''' gives an empty array.
  ''' </summary>
  Private Function tranferLocalisedText(ByVal invName() As InventoryService.LocalizedText) As GWSDTACommon.LocalizedText()
    If invName Is Nothing Then Return Nothing
    Dim locTexts As New List(Of GWSDTACommon.LocalizedText)
    Dim locTextSales As GWSDTACommon.LocalizedText
    For Each locTextInv As InventoryService.LocalizedText In invName
      locTextSales = New GWSDTACommon.LocalizedText
      locTextSales.LanguageCode = locTextInv.LanguageCode
      locTextSales.Text = locTextInv.Text
      locTexts.Add(locTextSales)
    Next
    Return locTexts.ToArray
  End Function

  ''' <summary>
  ''' Copies type id, variability, key and meta info directly; the name and value go through the
  ''' copy helpers above.
  ''' </summary>
  Friend Function transferAttribute(ByVal invatt As InventoryService.Attribute) As GWSDTACommon.Attribute
    If invatt Is Nothing Then Return Nothing
    Dim satt As New GWSDTACommon.Attribute
    satt.AttributeTypeId = invatt.AttributeTypeId
    satt.IsVariable = invatt.IsVariable
    satt.Key = invatt.Key
    satt.MetaInfo = invatt.MetaInfo
    satt.Name = tranferLocalisedText(invatt.Name())
    satt.Value = GetAttributeValue(invatt.Value)
    Return satt
  End Function

  ''' <summary>
  ''' The first request for an id calls the inventory service; later requests read the cache,
  ''' including a cached Nothing.
  ''' </summary>
  Private Function GetAttributeType(ByVal attributeTypeId As String) As GWSDTACommon.AttributeType
    If Not _attributeType.ContainsKey(attributeTypeId) Then
      Dim at As InventoryService.AttributeType = GetAttributeTypeForProxy(attributeTypeId)
      _attributeType.Add(attributeTypeId, at)
    End If
    Return _attributeType.Item(attributeTypeId)
  End Function

  ''' <summary>
  ''' Logs the request, then the response together with the start time st taken just before the
  ''' call. Any exception from the service is swallowed and yields Nothing.
  ''' </summary>
  Private Function GetAttributeTypeForProxy(ByVal attributeTypeId As String) As GWSDTACommon.AttributeType
    GGlobal.logFile.LogChapter("GetAttributeType Request")
    Dim req As New InventoryService.GetAttributeTypeRequest
    req.AttributeTypeId = attributeTypeId
    GGlobal.logFile.Log(SelraLia.TraceLevel.Verbose, req)

    GGlobal.logFile.LogChapter("GetAttibuteType Response")
    Dim res As InventoryService.GetAttributeTypeResponse
    Try
      Dim st As Date = Now
      res = GAccessControlDTA.GetInventoryService.GetAttributeType(req)
      GGlobal.logFile.Log(SelraLia.TraceLevel.Verbose, res, st)
      Return res.AttributeType
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Loads all attribute types for CatalogId only while the cached type is still Nothing. If no
  ''' type carries the tag, nothing is cached and the next call queries the service again.
  ''' </summary>
  Friend Function GetSystemStringAttributeType(ByVal CatalogId As String) As GWSDTACommon.AttributeType
    If systemAttributeType Is Nothing Then
      GGlobal.logFile.LogChapter("GetAttributeTypes Request")
      Dim req As New InventoryService.GetAttributeTypesRequest
      req.CatalogId = CatalogId

      GGlobal.logFile.LogChapter("GetAttibuteTypes Response")
      Dim res As InventoryService.GetAttributeTypesResponse
      Try
        Dim st As Date = Now
        res = GAccessControlDTA.GetInventoryService.GetAttributeTypes(req)
        GGlobal.logFile.Log(SelraLia.TraceLevel.Verbose, res, st)
        If Not res Is Nothing AndAlso Not res.AttributeTypes Is Nothing Then

          For Each at As GWSDTACommon.AttributeType In res.AttributeTypes
            If Not String.IsNullOrEmpty(at.Tag) AndAlso at.Tag = "DTA_String_Attribute_Type" Then
              systemAttributeType = at
              Exit For
            End If
          Next
        End If
      Catch ex As Exception
        ' A failed call returns Nothing without caching, so later calls retry.
        Return Nothing
      End Try
    End If
    Return systemAttributeType
  End Function

  ''' <summary>
  ''' The price group id uses the operation's company code and price group code, and a missing group
  ''' throws.
  ''' </summary>
  Private Function GetPriceGroup(ByVal saleOperation As GSale.GSOperation) As GData.GPriceGroup
    Dim PriceGroupId As String = GBasic.GGBasic.FormatId(saleOperation.CompanyCode, saleOperation.PriceGroupCode)
    Dim pricegroup As GData.GPriceGroup = GetPriceGroup(PriceGroupId)
    ' Refund and departure-tax refund operations return the price group without checking that it
    ' links the ticket.
    If saleOperation.OperationType = GSale.GDeclaration.EOperation.PREFUND Or saleOperation.OperationType = GSale.GDeclaration.EOperation.DEPARTURETAXPREFUND Then Return pricegroup
    Dim ticket As New GData.GTicket
    ' For other operations the group is returned only if it links the ticket code and minimum
    ' unit; otherwise the result is Nothing.
    If pricegroup.IsLinkTicketGroup(saleOperation.TicketCode, saleOperation.TicketMinUnit) Then Return pricegroup
    Return Nothing
  End Function

  Private Function GetPriceGroup(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As GData.GPriceGroup
    Return GetPriceGroup(productOperation.PriceCategoryId)
  End Function

  ''' <summary>
  ''' Throws rather than return Nothing, so callers always get a price group.
  ''' </summary>
  Private Function GetPriceGroup(ByVal PriceCategoryId As String) As GData.GPriceGroup
    Dim pricegroup As GData.GPriceGroup = GData.GDataProxy.GetPriceGroup(PriceCategoryId)
    If pricegroup Is Nothing Then Throw New Exception("PriceGroup is nothing")
    Return pricegroup
  End Function

  ''' <summary>
  ''' The customer type id is built from the ticket's customer type company code and code.
  ''' </summary>
  Friend Function GetCustomerType(ByVal product As GData.GTicket) As GData.GCustomerType
    Dim CustomerType As GData.GCustomerType = GData.GDataProxy.GetCustomerType(GBasic.GGBasic.FormatId(product.CustomerType_CompanyCode, product.CustomerType_Code))
    If CustomerType Is Nothing Then Throw New Exception("CustomerType is nothing")
    Return CustomerType
  End Function

  Friend Function GetProduct(ByVal productOperation As Torvozo.CashDeskServices.ProductOperationView) As GData.GTicket
    If productOperation Is Nothing Then Throw New Exception("ProductOperation is nothing")
    Return GetProduct(productOperation.PriceCategoryId, productOperation.ProductId)
  End Function

  ''' <summary>
  ''' Tickets are looked up per price category, so a product id known under one category can still
  ''' fail under another.
  ''' </summary>
  Private Function GetProduct(ByVal PriceCategoryId As String, ByVal ProductId As String) As GData.GTicket
    Dim product As GData.GTicket = GData.GDataProxy.GetTicket(PriceCategoryId, ProductId)
    If product Is Nothing Then Throw New Exception("Ticket is nothing")
    Return product
  End Function

  ''' <summary>
  ''' Works like GetContactImage but wraps the image in an ImageAttributeValue for attribute lists.
  ''' </summary>
  Private Function GetImageAttributeValue(ByVal path As String) As GWSDTACommon.ImageAttributeValue
    If Not File.Exists(path) Then Return Nothing
    Dim returnVal As GWSDTACommon.ImageAttributeValue = Nothing
    Dim img As New GWSDTACommon.Image
    img.ImageType = GWSDTACommon.ImageTypeEnum.JPEG
    GetImageData(path, img.Data, img.Length, img.Width, img.Height)
    If img.Data Is Nothing Or img.Length = 0 Then
      Return Nothing
    Else
      returnVal = New GWSDTACommon.ImageAttributeValue
      returnVal.Value = img
      Return returnVal
    End If
  End Function

  ''' <summary>
  ''' Reads the whole file into a buffer, then decodes it with System.Drawing to get width and
  ''' height. Any failure, including a file that is not an image, resets all outputs to Nothing or
  ''' zero.
  ''' </summary>
  Private Sub GetImageData(ByVal path As String, ByRef Data As Byte(), ByRef Length As ULong, ByRef Width As ULong, ByRef Height As ULong)
    Dim f As FileStream = Nothing
    Try
      f = New FileStream(path, FileMode.Open, FileAccess.Read)
      ' Casting the file length to Integer throws OverflowException for files over
      ' Integer.MaxValue bytes; the Catch treats that like an unreadable file.
      Dim buf(CType(f.Length, Integer) - 1) As Byte
      f.Read(buf, 0, CType(f.Length, Integer))
      ' Rewinds the stream because Read left it at the end, and Image.FromStream must decode from
      ' the start.
      f.Position = 0
      ' The image is disposed inside Using before Finally closes the stream, because the decoder
      ' may need the stream while the image is alive.
      Using MyImage As System.Drawing.Image = System.Drawing.Image.FromStream(f)
        Length = CType(f.Length, ULong)
        Data = buf
        Width = CType(MyImage.Width, ULong)
        Height = CType(MyImage.Height, ULong)
      End Using
    Catch ex As Exception
      Data = Nothing
      Length = 0
      Width = 0
      Height = 0
    Finally
      If Not f Is Nothing Then
        f.Close()
        f.Dispose()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Looks up the more-info definition by code and company code and throws if it is not found.
  ''' </summary>
  Private Function GetMoreInfo(ByVal smi As GSale.GSSaleMoreInfo) As GData.GMoreInfo
    Dim gcodeandcompany As GBasic.GCodeAndCompany = New GBasic.GCodeAndCompany(smi.Code.Value, smi.CompanyCode.Value)
    Dim MoreInfo As GData.GMoreInfo = GData.GDataProxy.GetMoreInfo(New GBasic.GCodeAndCompany(smi.Code.Value, smi.CompanyCode.Value))
    If MoreInfo Is Nothing Then Throw New Exception("MoreInfo is nothing")
    Return MoreInfo
  End Function

  ''' <summary>
  ''' The value is computed first, so entries without a usable value are dropped before decoding the
  ''' type id and key. IsVariable is True here, while GetFixedAttributes sets it to False.
  ''' </summary>
  Private Function GetAttribute(ByVal smi As GSale.GSSaleMoreInfo) As GWSDTACommon.Attribute
    Dim att As New GWSDTACommon.Attribute
    Dim attval As GWSDTACommon.AttributeValue = GetAttributeValue(smi)
    If attval Is Nothing Then Return Nothing
    With att
      .AttributeTypeId = GetAttributeTypeId(smi)
      .IsVariable = True
      .Key = GetAttributeKey(smi)
      .Value = attval
    End With
    Return att
  End Function

End Module
