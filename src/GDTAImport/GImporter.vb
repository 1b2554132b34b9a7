' Imports catalogues from the inventory service into the local data store, one contractor
' catalogue at a time. ImportContractors walks the loaded catalogue list. For each entry it can
' skip an up-to-date catalogue (TestVersion), logs the contractor, fetches the catalogue and runs
' ImportCatalog, then stores the new version with SetVersion. ImportCatalog first invalidates
' whatever the catalogue imported before (UnvalidObjects) and then rebuilds media, profiles,
' categories, products, deposits and packages in a fixed order. Per-catalogue state such as
' MediaList and the medium ids lives in fields shared by these steps. The MessageEvent, ErrorEvent
' and ProgressEvent events report progress, messages and errors.
Imports GData
Imports GBasic
Imports System.Reflection
Imports GACDTA

Partial Public Class GImporter

	'EventS
	Public Event MessageEvent As MessageEventEventHandler
	Public Event ErrorEvent As ErrorEventEventHandler
	Public Event ProgressEvent As ProgressEventEventHandler

	''' <summary>
	''' Both ids are reset to empty at the start of every ImportCatalog, so they only hold values
	''' for the catalogue currently being imported.
	''' </summary>
	Private BarCodeMediumId As String = String.Empty
	Private KeycardMediumId As String = String.Empty
	Private DefaultSupport As New GSupport
	Private DefaultPrintingFormat As New GPrintingFormat

	Const VALCAT As String = "Artificial validity category "
	Const CANCELMEDIUM As String = "Medium for cancelation"
	Const DEFTAXCODE As String = "EXO"

	''' <summary>
	''' While True, ImportCatalog also imports the cash desk name and updates the company name
	''' before building the catalogue.
	''' </summary>
	Private firstShot As Boolean = True
	''' <summary>
	''' Error and warning counters summarised by EndProcess; ErrCpt is incremented when
	''' ImportCatalog fails.
	''' </summary>
	Private ErrCpt As Integer = 0
	Private WarnCpt As Integer = 0

	Private ACDTAConfig As GCConfig

	''' <summary>
	''' Keyed by support code; recreated empty by UnvalidObjects and filled by CreateTicketMedia, so
	''' that order must be kept.
	''' </summary>
	Private MediaList As Dictionary(Of String, MediaLink)
	''' <summary>
	''' UpdateSeasonBorder copies season dates into the configuration only when this equals 1.
	''' </summary>
	Private NumberOfContractors As Short = 0
	Private MultiplePriceCategories As Boolean
	Private IsReloadMedia As Boolean
	Private ProdsByVal As Dictionary(Of String, InventoryService.TicketProduct)
	Private TakenSize As Double
	Private OldStart As Double
	Private SupportCol As GGenericCollection(Of GData.GSupport)
	Private deposits As List(Of String) = Nothing
	Private NbProductCat As Integer = 0
	Private NbConsumerCat As Integer = 0
	Private NbValidityCat As Integer = 0
	Private DefaultCurrency As String = ""

#Region "Catalogue"
	''' <summary>
	''' Returns Nothing when no catalogue list is loaded; otherwise each entry becomes a new
	''' CatalogInfo carrying the catalogue id, contractor id and name, and an empty list gives an
	''' empty result.
	''' </summary>
	Public Function GetCatalogInfos() As List(Of InventoryService.CatalogInfo)
		If catalogInfoList Is Nothing Then Return Nothing
		Dim List As New List(Of InventoryService.CatalogInfo)
		Dim Catalog As InventoryService.CatalogInfo
		For Each contcat As ContractorCatalogue In catalogInfoList
			Catalog = New InventoryService.CatalogInfo
			Catalog.CatalogId = contcat.CatalogId
			Catalog.ContractorId = contcat.contractor.Id
			Catalog.Name = contcat.CatalogName
			List.Add(Catalog)
		Next
		Return List
	End Function
	''' <summary>
	''' Returns False when no list is loaded, or at the first catalogue that fails; in that case
	''' EndProcess and the season update are skipped. Returns True otherwise, even when every
	''' catalogue was skipped as up to date.
	''' </summary>
	Public Function ImportContractors(ByVal WithVersionCheck As Boolean) As Boolean
		' Each run starts with a fresh trace file, so the log only covers this import.
		Trace.DeleteTraceFile()

		ACDTAConfig = GACDTA.GDataProxy.GetConfig()

		If Not catalogInfoList Is Nothing Then
			Dim ContcatImp As ContractorCatalogue = Nothing
			Dim cat As InventoryService.Catalog
			For Each ContcatImp In catalogInfoList
				If Not ContcatImp.contractor Is Nothing Then
					ContractorLanguage = ContcatImp.contractor.DefaultLanguageCode
					' TestVersion is True when the stored version is at least the service version;
					' the catalogue is then only reported as skipped.
					If WithVersionCheck AndAlso TestVersion(ContcatImp.CatalogId) Then
						Trace.Print(SelraLia.TraceLevel.Info, MMessage.FindMessage(4, 49) + " " + ContcatImp.Name)
						RaiseEvent MessageEvent(MMessage.FindMessage(4, 49) + " " + ContcatImp.Name)
					Else
						If Not ImportContractor(ContcatImp.contractor) Then
							Return False
						End If
						RaiseEvent ProgressEvent(10000, 0)

						cat = GetCatalog(ContcatImp.CatalogId)
						' These early returns leave the summary unlogged, and the catalogues after
						' this one are not processed.
						If cat Is Nothing Then
							Return False
						End If


						If Not ImportCatalog(ContcatImp, cat) Then
							ErrCpt += 1
							Return False
						End If

                        ' Runs only after a successful import, so a failed import leaves the old
                        ' version and is retried next time; its result is ignored.
                        SetVersion(ContcatImp)
					End If
				End If
			Next
			' After the loop ContcatImp is the last list entry, so the season dates come from that
			' entry's contractor.
			If Not ContcatImp Is Nothing Then
				UpdateSeasonBorder(ContcatImp.contractor)
			End If

			EndProcess()
			Return True
		Else
			EndProcess()
			Return False
		End If
	End Function

	''' <summary>
	''' Only logs and announces the contractor, including a dump of the object, and always returns
	''' True.
	''' </summary>
	Private Function ImportContractor(ByVal Contractor As InventoryService.Contractor) As Boolean

		RaiseEvent MessageEvent(MMessage.FindMessage(4, 20) + " " + GetLocText(Contractor.Name))
		Trace.Print(SelraLia.TraceLevel.Info, "*********************************************************************")
		Trace.Print(SelraLia.TraceLevel.Info, "" + MMessage.FindMessage(4, 20) + " " + GetLocText(Contractor.Name) + " [" + Contractor.Id + "]")
		Trace.Print(SelraLia.TraceLevel.Info, "*********************************************************************")
		Trace.PrintObject(SelraLia.TraceLevel.Info, "Contractor detail: ", Contractor)
		Return True
	End Function

	''' <summary>
	''' With ErrCpt = 1 and WarnCpt = 2 the summary reads: message (4,58), " 1 ", message (4,59), ",
	''' 2 ", message (4,60). Nothing is summarised when both counters are zero.
	''' </summary>
	Private Sub EndProcess()
		If ErrCpt > 0 Or WarnCpt > 0 Then
			Dim Msg As String

			Msg = MMessage.FindMessage(4, 58) + " " + ErrCpt.ToString() + " " + MMessage.FindMessage(4, 59)
			Msg += ", " + WarnCpt.ToString() + " " + MMessage.FindMessage(4, 60)

			Trace.Print(SelraLia.TraceLevel.Info, Msg)
			RaiseEvent MessageEvent(Msg)
		End If

		Trace.Print(SelraLia.TraceLevel.Info, "*********************************************************************")
		Trace.Print(SelraLia.TraceLevel.Info, "End of import")
		Trace.Print(SelraLia.TraceLevel.Info, "*********************************************************************")
	End Sub

	''' <summary>
	''' Each date is copied only when the service marks it as specified. The configuration is
	''' written once, and only if at least one date changed.
	''' </summary>
	Private Sub UpdateSeasonBorder(ByVal contractor As InventoryService.Contractor)
		Dim needUpdateConfig As Boolean = False

		If NumberOfContractors = 1 Then
			If contractor.SeasonStartDateSpecified Then
				MyGdata.GD.GDConfig.StartDate.Value = contractor.SeasonStartDate
				needUpdateConfig = True
				Trace.Print(SelraLia.TraceLevel.Info, "Start Season date sets to " + contractor.SeasonStartDate.ToShortDateString())
			End If
			If (contractor.SeasonEndDateSpecified) Then
				MyGdata.GD.GDConfig.EndDate.Value = contractor.SeasonEndDate
				needUpdateConfig = True
				Trace.Print(SelraLia.TraceLevel.Info, "End Season date sets to " + contractor.SeasonEndDate.ToShortDateString())
			End If
		End If

		If needUpdateConfig Then MyGdata.GD.GDConfig.Update(False)
	End Sub

	''' <summary>
	''' Copies rounding, display format and symbol settings from a service currency into a local
	''' currency. ROUND_LOWER_PRECISION maps to lowest; the other listed rules map to nearest, and
	''' an unlisted rule keeps the previous value.
	''' </summary>
	Private Sub TransfertCurrency(ByVal DTACurrency As InventoryService.Currency, ByRef G7Currency As GCurrency)
		With G7Currency
			.BusinessRound.Value = CDbl(DTACurrency.RoundingPrecision)

			Select Case DTACurrency.RoundingRule
				Case InventoryService.RoundingRuleCodeEnum.ROUND_LOWER_PRECISION
					.BusinessRoundRule = GBasic.GDeclaration.ERoundDoubleMode.ERDMLowest
				Case InventoryService.RoundingRuleCodeEnum.ROUND_HIGHER_PRECISION
					.BusinessRoundRule = GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest
				Case InventoryService.RoundingRuleCodeEnum.ROUND_NEAREST_PRECISION_DOWN
					.BusinessRoundRule = GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest
				Case InventoryService.RoundingRuleCodeEnum.ROUND_NEAREST_PRECISION_UP
					.BusinessRoundRule = GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest
				Case InventoryService.RoundingRuleCodeEnum.NONE
					.BusinessRoundRule = GBasic.GDeclaration.ERoundDoubleMode.ERDMNearest
			End Select

			.CashPrecision.Value = CDbl(DTACurrency.RoundingPrecision)
			.CashRoundRule = .BusinessRoundRule
			.CFormat.Value = "###,###,##0"
			.CurrencyPrecision.Value = .BusinessRound.Value
			' With 2 digits after the point the format becomes "###,###,##0.00" and the precision
			' 0.01.
			If DTACurrency.DigitsAfterDecimalPointSpecified AndAlso DTACurrency.DigitsAfterDecimalPoint > 0 Then
				.CFormat.Value += "." + New String("0"c, DTACurrency.DigitsAfterDecimalPoint)
				.CurrencyPrecision.Value = Math.Pow(10, -DTACurrency.DigitsAfterDecimalPoint)
			Else
				' Without a digit count, the decimals come from the rounding precision written in
				' invariant culture. For 0.05 the text after "." is "05", giving "###,###,##0.00".
				Dim info As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
				Dim iStr As String = DTACurrency.RoundingPrecision.ToString(info)
				iStr = iStr.Substring(iStr.IndexOf(info.NumberFormat.NumberDecimalSeparator) + 1)
				.CFormat.Value += "." + New String("0"c, iStr.Length)
			End If
			.CodeIso.Value = DTACurrency.CurrencyCode.ToString()
			.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn
			' An existing label is kept; the default label is only set when none exists.
			If String.IsNullOrEmpty(.Label.Value) Then
				.Label.Value = MMessage.FindMessage(4, 19) + " " + DTACurrency.CurrencyCode.ToString()
			End If

			Dim nFi As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
			' A symbol that differs from the local currency symbol is kept, or set to the ISO code
			' when empty. When it equals the local symbol, a sample amount is formatted to detect
			' the symbol's position and spacing.
			If .CodeAlpha.Value <> nFi.CurrencySymbol Then
				If String.IsNullOrEmpty(.CodeAlpha.Value) Then
					.CodeAlpha.Value = DTACurrency.CurrencyCode.ToString()
				End If
			Else
				.CodeAlpha.Value = nFi.CurrencySymbol

				Dim i As Integer = 1212
				Dim Str As String = i.ToString("C", nFi)
				Dim CFormat As String = String.Empty
				' For example "1 212,00 €" does not start with "€", so SymbolFirst is False,
				' CFormat is " €", and WithBlank is True because the text contains it.
				If Str.StartsWith(nFi.CurrencySymbol) Then
					.SymbolFirst.Value = True
					CFormat = nFi.CurrencySymbol + " "
				Else
					.SymbolFirst.Value = False
					CFormat = " " + nFi.CurrencySymbol
				End If
				.WithBlank.Value = Str.Contains(CFormat)
			End If
		End With
	End Sub

	''' <summary>
	''' Clears the catalogue's previous data, then creates media, sale profile, attributes and
	''' groups before the categories, taxes, media types, masks and products. Deposits and packages
	''' come last. The first failing step stops the import with False.
	''' </summary>
	Private Function ImportCatalog(ByVal Contcat As ContractorCatalogue, ByVal Cat As InventoryService.Catalog) As Boolean

		Trace.PrintObject(SelraLia.TraceLevel.Info, "Catalogue: " + Contcat.Name, Cat)
		MultiplePriceCategories = False
		BarCodeMediumId = String.Empty
		KeycardMediumId = String.Empty

		If Not UnvalidObjects(Contcat) Then Return False

		If firstShot Then
			If Not ImportCashDeskName() Then Trace.Print(SelraLia.TraceLevel.Warning, "No point of sale in configuration")
			If Not UpdateCompany(GetLocText(Contcat.contractor.Name)) Then Trace.Print(SelraLia.TraceLevel.Warning, "No name for company")
		End If
		If Not CreateTicketMedia() Then Return False
		If Not CreateSaleProfile(Contcat) Then Return False
		If Not CreatePhotoAttribute() Then Return False

		If Not CreateGroup(Contcat, Cat) Then Return False

		If Not ImportValidityCalendar(Contcat, Cat) Then Return False
		If Not ImportPriceCategories(Contcat, Cat) Then Return False
		If Not ImportProductCategories(Contcat, Cat) Then Return False
		If Not ImportConsumerCategories(Contcat, Cat) Then Return False
		If Not ImportValidityCategories(Contcat, Cat) Then Return False
		If Not ImportTax(Contcat, Cat) Then Return False
		If Not ImportMediaTypes(Contcat, Cat) Then Return False
		If Not ImportTicketMedias(Contcat, Cat) Then Return False
		If Not ImportAttributes(Contcat, Cat) Then Return False
		If Not ImportPrintMasks(Contcat, Cat) Then Return False


		If Not ImportProducts(Contcat, Cat) Then Return False
		If Not ImportDeposits(Contcat, Cat) Then Return False
		If Not ImportPackages(Contcat, Cat) Then Return False

		' Both arguments are twice the product count, reporting the catalogue as complete.
		RaiseEvent ProgressEvent(Cat.Products.Length * 2, Cat.Products.Length * 2)

		GC.Collect()
		GC.WaitForPendingFinalizers()

		Return True

	End Function

	'Compare the catalog version with the stored version
	Private Function TestVersion(ByVal CatalogId As String) As Boolean
		' Returns False on a service error after raising ErrorEvent, and also when the version is
		' 0 or less, when there is no stored record, or when the stored version is lower. With a
		' stored "5" and a service 5 it returns True and the catalogue is skipped; with a service
		' 6 it returns False and the catalogue is imported.
		Dim Request As New InventoryService.GetCatalogVersionRequest()
		Dim Response As New InventoryService.GetCatalogVersionResponse()

		Request.CatalogId = CatalogId
		Try
			Response = InvServ.GetCatalogVersion(Request)
		Catch ex As Exception
			GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.FATAL, Me.GetType.Name, MethodBase.GetCurrentMethod.Name)
			Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
			RaiseEvent ErrorEvent(GDTAI.Error)
			Return False
		End Try

		If Response.Version > 0 Then
			'Comparayson
			Dim CCa As GContractorCatalogue = GContractorCatalogue.GetContractor(GDTAI.Company.Code, New GBString(CatalogId))
			If CCa Is Nothing Then Return False
			If CInt(CCa.CatalogVersion.Value) < Response.Version Then Return False
			Trace.Print(SelraLia.TraceLevel.Info, MMessage.FindMessage(4, 49) + " " + CCa.Name.Value + " (" + Response.Version.ToString() + " vs " + CCa.CatalogVersion.Value + ")")
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Queries the version again and either creates the stored record with it or overwrites the
	''' existing record's version, returning the result of the save.
	''' </summary>
	Private Function SetVersion(ByVal ContrCat As ContractorCatalogue) As Boolean
		Dim Request As New InventoryService.GetCatalogVersionRequest()
		Dim Response As New InventoryService.GetCatalogVersionResponse()
		Dim CCa As GContractorCatalogue

		Request.CatalogId = ContrCat.CatalogId
		Try
			Response = InvServ.GetCatalogVersion(Request)
		Catch ex As Exception
			GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.FATAL, Me.GetType.Name, MethodBase.GetCurrentMethod.Name)
			Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
			RaiseEvent ErrorEvent(GDTAI.Error)
			Return False
		End Try

		CCa = GContractorCatalogue.GetContractor(GDTAI.Company.Code, New GBString(ContrCat.CatalogId))
		If CCa Is Nothing Then
			CCa = New GContractorCatalogue(GDTAI.Company.Code.Value, ContrCat.contractor.Id, ContrCat.CatalogId, ContrCat.Name, True, Response.Version.ToString())
			Return CCa.AddNew()
		Else
			CCa.CatalogVersion.Value = Response.Version.ToString()
			Return CCa.Update()
		End If
	End Function

#End Region

	''' <summary>
	''' Returns True on success. Tickets whose external reference maps to this catalogue id are
	''' marked invalid, stripped of calendar, links, MI, print masks and media, then saved and
	''' unlinked from the four group kinds. After that it deletes the catalogue's free calendars,
	''' supports and ticket attributes.
	''' </summary>
	Private Function UnvalidObjects(ByVal ContCat As ContractorCatalogue) As Boolean
		MediaList = New Dictionary(Of String, MediaLink)

		Dim FpCN As GBString
		Dim TicketList As New GGenericCollection(Of GTicket)
		Dim MyTicket As New GTicket

		DefaultPrintingFormat = Nothing

		' The first/next pattern scans tickets with an external reference for the company.
		Dim Ret As Boolean = GGlobal.MyGdata.GD.FindFirstTicketWithExternalRef(GDTAI.Company, True, MyTicket)
		While Ret
			If Not String.IsNullOrEmpty(MyTicket.ExternalRef.Value) Then
				FpCN = GGBasic.GetCompanyCodeFromId(MyTicket.ExternalRef.Value)
			Else
				FpCN = New GBString
			End If
			If FpCN.Value = ContCat.CatalogId Then
				TicketList.Add(MyTicket)
			End If
			' A fresh object is passed each time, so the instance already added to TicketList is
			' not refilled by the next lookup.
			MyTicket = New GTicket
			Ret = GGlobal.MyGdata.GD.FindNextTicketWithExternalRef(MyTicket)
		End While
		'------------------------------------
		' Modify Deposit & package
		'------------------------------------
		Ret = True
		For Each MyTicket In TicketList
			If Not String.IsNullOrEmpty(MyTicket.ExternalRef.Value) Then
				FpCN = GGBasic.GetCodeFromId(MyTicket.ExternalRef.Value)
			Else
				FpCN = New GBString
			End If
			MyTicket.Valid.Value = False
			MyTicket.Calendar_Code.Value = ""
			MyTicket.Calendar_CompanyCode.Value = ""
			MyTicket.Calendar_Type.Value = 0
			Ret = MyTicket.DeleteAllLinkTicketsForTicket(True)
			If Ret Then Ret = MyTicket.DeleteAllMIForTicket(True)
			If Ret Then Ret = MyTicket.DeleteAllPrintMaskForTicket(True)
			If Ret Then Ret = MyTicket.DeleteAllMediaForTicket(True)
			If Ret Then Ret = MyTicket.Update(True)
			Trace.Print(SelraLia.TraceLevel.Info, MMessage.FindMessage(4, 21) + " " + MyTicket.Label.Value + " [" + FpCN.Value + "] ==> " + Ret.ToString())
		Next

		'-------------------------------
		' Unlink Deposit + Package
		'-------------------------------
		If Ret Then
			' Each unlink runs only if everything before it succeeded, and the first failure stops
			' the chain.
			Ret = UnlinkTicket(TicketList, GACDTA.GAccessControlDTA.Merchandize_Group)
			If Ret Then Ret = UnlinkTicket(TicketList, GACDTA.GAccessControlDTA.PaperTicket_Group)
			If Ret Then Ret = UnlinkTicket(TicketList, GACDTA.GAccessControlDTA.Controlled_Group)
			If Ret Then Ret = UnlinkTicket(TicketList, GACDTA.GAccessControlDTA.Package_Group)
		End If

		'------------------------------------
		' Delete validity calendar 1.0
		'------------------------------------
		If Ret Then
			Dim MyCal As GCalendar
			Dim CalCol As GGenericCollection(Of GCalendar)
			' Only free-type calendars are scanned; the ones belonging to this catalogue are
			' deleted.
			CalCol = GGlobal.MyGdata.GD.FindAllCalendar(GData.GDeclaration.ECalendarType.FREE)
			For Each MyCal In CalCol
				If Not String.IsNullOrEmpty(MyCal.ExternalRef.Value) Then
					FpCN = GGBasic.GetCompanyCodeFromId(MyCal.ExternalRef.Value)
				Else
					FpCN = New GBString
				End If
				If FpCN.Value = ContCat.CatalogId Then
					Ret = MyCal.Delete(True)
				End If
			Next
		End If

		'-----------------------------------
		' Delete all support
		'------------------------------------
		If Ret Then
			' The result of deleting supports does not affect Ret.
			DeleteAllSupport(ContCat)
		End If

		'------------------------------------------------------------
		'Delete all attribute linked to the target contractor catalog
		'------------------------------------------------------------
		If Ret Then
			GTicketAttributes.DeleteAll(ContCat.CatalogId)
		End If

		' The error comes from the data layer's error object, which is both traced and raised.
		If Not Ret Then
			Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
			RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
			Return False
		End If
		Return True
	End Function

	''' <summary>
	''' Selects supports whose external reference contains the catalogue id as a substring, not as
	''' an exact match. A new instance is created only after a match is stored, so non-matching rows
	''' reuse the same object. Deletion happens once the scan is complete, and each delete result is
	''' ignored.
	''' </summary>
	Private Sub DeleteAllSupport(ByVal contcat As ContractorCatalogue)
		Dim ret As Boolean
		Dim supp As New GSupport
		Dim suppCol As New List(Of GSupport)

		ret = GGlobal.MyGdata.GD.FindFirstSupport(GDTAI.Company.Code, supp)
		While ret
			If supp.ExternalRef.Value.Contains(contcat.CatalogId) Then
				suppCol.Add(supp)
				supp = New GSupport
			End If
			ret = GGlobal.MyGdata.GD.FindNextSupport(supp)
		End While

		For Each supp In suppCol
			supp.Delete(True)
		Next

	End Sub

	'-------------------------------
	' Unlink ticket
	'-------------------------------
	Private Function UnlinkTicket(ByVal tickCol As GGenericCollection(Of GTicket), ByVal GroupName As String) As Boolean
		' The group is looked up by an external reference built from the company code and the
		' group name. A Nothing result is reported as an error. Only when exactly one group
		' matches are the tickets unlinked; zero or several matches return True without changes.
		Dim ret As Boolean
		Dim eti As GBString = New GBString(GBasic.GGBasic.FormatId(GGlobal.GDTAI.Company.Code, New GBasic.GBString(GroupName)))
		Dim grpCol As GGenericCollection(Of GData.GGroup) = GData.GGroup.FindByExternalRef(eti)
		Dim grp As GData.GGroup
		Dim tick As GData.GTicket
		If grpCol Is Nothing Then
			Trace.Print(SelraLia.TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
			RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
			Return False
		End If
		If grpCol.Count = 1 Then
			grp = grpCol.Item(1)
			For Each tick In tickCol
				ret = grp.UnLinkTicket(tick, True)
				If Not ret Then Return False
			Next
		End If
		Return True
	End Function

#Region "Media"
	''' <summary>
	''' Builds one MediaLink per support from MakeSupportCol, using the support code as both Code
	''' and DTA_Id. Media kind and support type are filled in when the support has a type that can
	''' be found. IsReloadMedia becomes True when at least one support exists, and the function
	''' always returns True.
	''' </summary>
	Private Function CreateTicketMedia() As Boolean
		IsReloadMedia = False
		Dim suppCol As GGenericCollection(Of GData.GSupport) = MakeSupportCol()
		Dim ml As MediaLink
        For Each Supp As GData.GSupport In suppCol
            ml = New MediaLink
            ml.Code = Supp.Code.Value
            ml.CompanyCode = Supp.CompanyCode.Value
            ml.DTA_Id = Supp.Code.Value
            If Not String.IsNullOrEmpty(Supp.SupportType_Code.Value) Then
                Dim suppType As GSupportType = GSupportType.Find(Supp.SupportType_CompanyCode.Value, Supp.SupportType_Code.Value)
                If Not suppType Is Nothing Then
                    ml.MediaType = GetMediaKind(suppType.Kind.Value)
                    ml.SupportTypeCode = suppType.Code
                    ml.SupportTypeCompanyCode = suppType.CompanyCode
                End If
            End If

			' Dictionary.Add throws on a duplicate support code, so the codes are expected to be
			' unique within the collection.
			MediaList.Add(Supp.Code.Value, ml)
			IsReloadMedia = True
		Next
		Return True
	End Function

#End Region

End Class
