' Creates or refreshes the company's import-side master data: the sale profile (a cash desk
' model), the company and cash desk names, the product groups and the validity calendars built
' from a catalog's time-period trees. Records are looked up by an external reference that FormatId
' builds from the company code or a catalog id plus a fixed tag, so a rerun finds the existing
' record instead of adding a duplicate. Sales channel and point-of-sale names come from the
' configuration web service in GGlobal.ConfigServ, which is connected the first time it is needed.
' Database and code-generator failures are traced, raised as ErrorEvent and end the method with
' False. The firstShot field is shared state between runs of CreateSaleProfile.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GACDTA

Imports GBasic.GGBasic
Imports GData.GDeclaration
Imports SelraLia

Imports GWSDTACommon

Partial Public Class GImporter


#Region "    Events   "

#End Region


#Region "    Const   "

    ''' <summary>
    ''' Tag that FormatId joins to the company code to form the external reference of the company's
    ''' single sale profile.
    ''' </summary>
    Private Const DEFSALPROF As String = "Artificial Sale Profile"
    ''' <summary>
    ''' Tag that FormatId joins to a catalog id, so each catalog gets its own main-products group
    ''' reference.
    ''' </summary>
    Private Const MAINPROD As String = "Artificial MainProducts"

#End Region


#Region "    Properties  / concerning the sale channel  "

    ''' <summary>
    ''' Ensures the sale profile exists for the company, creating and linking it on first import;
    ''' when it already exists, on the first call only, it unlinks the price groups that came from
    ''' this catalog. Returns False only on a lookup or code-generation failure.
    ''' </summary>
    Private Function CreateSaleProfile(ByVal ContCat As ContractorCatalogue) As Boolean

        Dim extref As New GBString(FormatId(GGlobal.GDTAI.Company.Code, New GBString(DEFSALPROF)))
        Dim csm As New GCashDeskModel
        Dim mylist As New GGenericCollection(Of GCashDeskModel)()

        ' FindByExternalRef gives Nothing on a lookup error, with the details in GD.Error, and an
        ' empty collection when no profile carries this reference.
        mylist = GData.GCashDeskModel.FindByExternalRef(extref)
        If mylist Is Nothing Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent [ErrorEvent](GGlobal.MyGdata.GD.Error)
            Return False
        End If

        If mylist.Count = 0 Then
            ' The generator writes the next free code into csm.Code.Value; False means it failed
            ' and the reason is in GDTAI.Error.
            If GData.GCodeGenerator.GetNextCashDeskModelCode(GGlobal.GDTAI.Company, csm.Code.Value) Then
                csm.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                csm.ExternalRef.Value = extref.Value
                ' GetSaleChanelName asks the configuration service and yields an empty string when
                ' the channel can't be resolved, which is why the message text is used as a
                ' fallback.
                csm.Label.Value = GetSaleChanelName

                If String.IsNullOrEmpty(csm.Label.Value) Then csm.Label.Value = GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.DefSaleProfileName)
                csm.Geographic.Value = False
                csm.LockContractCustomer.Value = False
                csm.Valid.Value = True

                ' The AddNew result is only traced; the company link below is made whatever it
                ' returns.
                Dim ret As Boolean = csm.AddNew(True)
                GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.DefSaleProfile) & " " & csm.Label.Value & " ==> " & ret.ToString)

                csm.LinkCompany(GGlobal.GDTAI.Company, New GBBoolean(True), True)
            Else
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                Return False
            End If


        ElseIf mylist.Count = 1 AndAlso firstShot Then
            ' Reached only when exactly one profile matches and firstShot is still set; two or
            ' more matches, or any later call, leave the profile untouched.
            csm = mylist.Item(1)
            Dim allowedPGList As New GBasic.GCollectionGCodeAndCompany()
            Dim ret As Boolean = csm.GetAllowedPGList(allowedPGList)
            If ret Then
                Dim pg As GData.GPriceGroup
                For Each codec As GBasic.GCodeAndCompany In allowedPGList
                    pg = New GData.GPriceGroup
                    ret = pg.Find(New GBString(codec.CompanyCode), New GBString(codec.Code))
                    ' Only price groups whose external reference contains this catalog's id are
                    ' unlinked; other allowed groups stay linked, and a group that can't be found
                    ' is skipped.
                    If ret AndAlso pg.ExternalRef.Value.Contains(ContCat.CatalogId) Then
                        ret = csm.UnLinkPriceGroup(pg, False)
                        GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.UnLinkPrGrSaleProfile) & " " & csm.Label.Value & " Unlink " & pg.Label.Value & " ==> " & ret.ToString)

                    End If

                Next
            End If

        End If

        ' Cleared on every path that gets here, creation included, so the unlink pass runs at most
        ' once while the field stays False.
        firstShot = False
        Return True
    End Function

    ''' <summary>
    ''' Renames the current company and returns the result of Update; an empty label returns False
    ''' without changing anything.
    ''' </summary>
    Private Function UpdateCompany(ByVal CompanyLabel As String) As Boolean

        If String.IsNullOrEmpty(CompanyLabel) Then Return False

        GGlobal.GDTAI.Company.Name.Value = CompanyLabel
        Return GGlobal.GDTAI.Company.Update(True)

    End Function

    ''' <summary>
    ''' Relabels the cash desk registered for this computer; returns False for an empty name or when
    ''' no cash desk is found.
    ''' </summary>
    Private Function UpdateCashDesk(ByVal POS_Name As String) As Boolean

        If String.IsNullOrEmpty(POS_Name) Then Return False

        Dim cad As GData.GCashDesk = GACDTA.GDataProxy.GetThisComputerCashDesk()
        If cad IsNot Nothing Then
            cad.Label.Value = POS_Name
            Return cad.Update(True)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Chooses the cash desk label: the sales channel name when no point of sale is configured;
    ''' otherwise the point of sale's "description" property from the service, falling back to the
    ''' configured point-of-sale name.
    ''' </summary>
    Private Function ImportCashDeskName() As Boolean
        If String.IsNullOrEmpty(GGlobal.GDTAI.Connector.PointOfSale) Then
            Return UpdateCashDesk(GetSaleChanelName)
        Else

            ' Short-circuit: a connection is tried only when no service object exists yet, and a
            ' failed connection ends with False.
            If GGlobal.ConfigServ Is Nothing AndAlso Not GGlobal.GDTAI.ConnectConfig() Then Return False
            Dim id As String = GetSaleChanelId()
            ' Without a channel id the search can't be narrowed, so the configured name is used as
            ' it stands.
            If String.IsNullOrEmpty(id) Then Return UpdateCashDesk(GGlobal.GDTAI.Connector.PointOfSale)
            Dim criterea As New ConfigurationService.PointOfSaleSearchCriteria With {.Name = GGlobal.GDTAI.Connector.PointOfSale, .SalesChannelIds = {id}}

            Dim pos() As ConfigurationService.PointOfSale
            Try
                ' A service exception returns False at once, with no fallback to the configured
                ' name as in the other failure paths.
                pos = GGlobal.ConfigServ.GetPointOfSales(criterea)
            Catch ex As Exception
                GGlobal.Trace.Print(TraceLevel.Error, ex.Message)
                Return False
            End Try
            ' Only a single match that has properties is read; zero or several matches fall
            ' through to the configured name.
            If pos IsNot Nothing AndAlso pos.Length = 1 AndAlso pos(0).Properties IsNot Nothing Then
                Dim obname As String = String.Empty
                For Each prop As ConfigurationService.Property In pos(0).Properties
                    ' The key is compared case-insensitively, and if several keys match, the last
                    ' one wins.
                    If prop.Key.ToLower = "description" Then obname = prop.Value
                Next
                If Not String.IsNullOrEmpty(obname) Then
                    Return UpdateCashDesk(obname)
                End If
            End If
            Return UpdateCashDesk(GGlobal.GDTAI.Connector.PointOfSale)

        End If
    End Function

    ''' <summary>
    ''' Returns the one active sales channel with the configured name, or Nothing when there are
    ''' zero or several matches or the service fails. GetSaleChanelId and GetSaleChanelName each
    ''' call this, so each makes its own service request.
    ''' </summary>
    Private Function GetSaleChanel() As ConfigurationService.SalesChannel
        If GGlobal.ConfigServ Is Nothing AndAlso Not GGlobal.GDTAI.ConnectConfig() Then Return Nothing

        ' ActiveSpecified flags the Active filter as set; without it the serialized criteria would
        ' leave Active out.
        Dim criterea As New ConfigurationService.SalesChannelSearchCriteria With {.Active = True, .ActiveSpecified = True, .Name = GGlobal.GDTAI.Connector.SaleChannel()}

        Dim sc() As ConfigurationService.SalesChannel
        Try
            sc = GGlobal.ConfigServ.GetSalesChannels(criterea)
        Catch ex As Exception
            GGlobal.Trace.Print(TraceLevel.Error, ex.Message)
            Return Nothing
        End Try
        If sc IsNot Nothing AndAlso sc.Length = 1 Then
            Return sc(0)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gives an empty string instead of Nothing so callers can test it with String.IsNullOrEmpty.
    ''' </summary>
    Private Function GetSaleChanelId() As String
        Dim b As ConfigurationService.SalesChannel = GetSaleChanel()
        If b IsNot Nothing Then Return b.Id Else Return String.Empty
    End Function

    Private Function GetSaleChanelName() As String
        Dim b As ConfigurationService.SalesChannel = GetSaleChanel()
        If b IsNot Nothing Then Return b.Name Else Return String.Empty
    End Function

    ''' <summary>
    ''' Ensures the catalog's main-products group and four company-wide product-info groups exist.
    ''' Returns False on the first lookup or code-generation failure, skipping the groups after it.
    ''' </summary>
    Private Function CreateGroup(ByVal ContCat As ContractorCatalogue, ByVal Cat As Catalog) As Boolean

        '##############################################################
        'Gestruppe
        'Artificial MainProducts
        Dim ggr As New GGroup
        Dim gcol As New GGenericCollection(Of GGroup)
        Dim extref As New GBString(FormatId(New GBString(ContCat.CatalogId), New GBString(MAINPROD)))

        ' Skipped only when PriceCategories is a non-null empty array; a Nothing array or one with
        ' entries both go on to the main-products group.
        If Not (Cat.PriceCategories IsNot Nothing AndAlso Cat.PriceCategories.Length = 0) Then
            gcol = GData.GGroup.FindByExternalRef(extref)
            If gcol Is Nothing Then
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent [ErrorEvent](GGlobal.MyGdata.GD.Error)
                Return False
            End If

            If gcol.Count = 0 Then
                ' The generator fills ggr.Code.Value with the next code for the EGTCTYPE group
                ' type.
                If GData.GCodeGenerator.GetNextGroupCode(GGlobal.GDTAI.Company, GData.GDeclaration.EGroupTypeCode.EGTCTYPE, ggr.Code.Value) Then
                    ggr.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    ggr.ExternalRef.Value = extref.Value
                    ggr.GroupType_Code = GGlobal.MyGdata.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTYPE)
                    ggr.Label.Value = GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.MainProductsGrLabel)
                    ' The contractor name is appended only when there is more than one contractor,
                    ' so the groups of different catalogs get different labels.
                    If NumberOfContractors > 1 Then
                        ggr.Label.Value &= GetBracedText(ContCat.Name)
                    End If
                    Dim res As Boolean = ggr.AddNew(True)
                    GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.MainProductsGr) & " " & ggr.Label.Value & " ==> " & res.ToString)

                Else
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                    Return False
                End If

            ElseIf gcol.Count = 1 Then
                ' An existing group is relabelled on every run, so its label follows the current
                ' message text and contractor count; with more than one match nothing is changed.
                ggr = gcol.Item(1)
                ggr.Label.Value = GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.MainProductsGrLabel)
                If NumberOfContractors > 1 Then
                    ggr.Label.Value &= GetBracedText(ContCat.Name)
                End If
                Dim res As Boolean = ggr.Update(True)
                GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.UpdMainProductsGr) & " " & ggr.Label.Value & " ==> " & res.ToString)

            End If
        End If


        ' The next four groups are keyed by the company code rather than the catalog, so all
        ' catalogs share them; each is created only if absent and is never updated. The same ggr
        ' object is reused, and GetNextGroupCode overwrites its code before each AddNew.
        extref = New GBString(FormatId(GGlobal.GDTAI.Company.Code, New GBString(GAccessControlDTA.Merchandize_Group)))
        gcol = GData.GGroup.FindByExternalRef(extref)
        If gcol Is Nothing Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent [ErrorEvent](GGlobal.MyGdata.GD.Error)
            Return False
        End If
        If gcol.Count = 0 Then
            If GData.GCodeGenerator.GetNextGroupCode(GGlobal.GDTAI.Company, GData.GDeclaration.EGroupTypeCode.ProductInfo, ggr.Code.Value) Then
                ggr.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                ggr.ExternalRef.Value = extref.Value
                ggr.GroupType_Code = GGlobal.MyGdata.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.ProductInfo)
                ggr.Label.Value = GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.ProductsInfoGrLabel)
                Dim res As Boolean = ggr.AddNew(True)
                GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.MainProductsGr) & " " & ggr.Label.Value & " ==> " & res.ToString)

            Else
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                Return False
            End If
        End If

        ' Same pattern as above, for the paper-ticket group.
        extref = New GBString(FormatId(GGlobal.GDTAI.Company.Code, New GBString(GAccessControlDTA.PaperTicket_Group)))
        gcol = GData.GGroup.FindByExternalRef(extref)
        If gcol Is Nothing Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent [ErrorEvent](GGlobal.MyGdata.GD.Error)
            Return False
        End If
        If gcol.Count = 0 Then
            If GData.GCodeGenerator.GetNextGroupCode(GGlobal.GDTAI.Company, GData.GDeclaration.EGroupTypeCode.ProductInfo, ggr.Code.Value) Then
                ggr.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                ggr.ExternalRef.Value = extref.Value
                ggr.GroupType_Code = GGlobal.MyGdata.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.ProductInfo)
                ggr.Label.Value = GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.PaperTicketsGrLabel)
                Dim res As Boolean = ggr.AddNew(True)
                GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.MainProductsGr) & " " & ggr.Label.Value & " ==> " & res.ToString)

            Else
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                Return False
            End If
        End If


        ' Same pattern, for the controlled group.
        extref = New GBString(FormatId(GGlobal.GDTAI.Company.Code, New GBString(GAccessControlDTA.Controlled_Group)))
        gcol = GData.GGroup.FindByExternalRef(extref)
        If gcol Is Nothing Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent [ErrorEvent](GGlobal.MyGdata.GD.Error)
            Return False
        End If
        If gcol.Count = 0 Then
            If GData.GCodeGenerator.GetNextGroupCode(GGlobal.GDTAI.Company, GData.GDeclaration.EGroupTypeCode.ProductInfo, ggr.Code.Value) Then
                ggr.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                ggr.ExternalRef.Value = extref.Value
                ggr.GroupType_Code = GGlobal.MyGdata.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.ProductInfo)
                ggr.Label.Value = GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.ControlledGrLabel)
                Dim res As Boolean = ggr.AddNew(True)
                GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.MainProductsGr) & " " & ggr.Label.Value & " ==> " & res.ToString)

            Else
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                Return False
            End If
        End If

        ' Same pattern, for the package group.
        extref = New GBString(FormatId(GGlobal.GDTAI.Company.Code, New GBString(GAccessControlDTA.Package_Group)))
        gcol = GData.GGroup.FindByExternalRef(extref)
        If gcol Is Nothing Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent [ErrorEvent](GGlobal.MyGdata.GD.Error)
            Return False
        End If
        If gcol.Count = 0 Then
            If GData.GCodeGenerator.GetNextGroupCode(GGlobal.GDTAI.Company, GData.GDeclaration.EGroupTypeCode.ProductInfo, ggr.Code.Value) Then
                ggr.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                ggr.ExternalRef.Value = extref.Value
                ggr.GroupType_Code = GGlobal.MyGdata.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.ProductInfo)
                ggr.Label.Value = GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.PackageGrLabel)
                Dim res As Boolean = ggr.AddNew(True)
                GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.MainProductsGr) & " " & ggr.Label.Value & " ==> " & res.ToString)

            Else
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                Return False
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Creates one validity calendar for each catalog time period that yields at least one period.
    ''' Each calendar gets a period type and the derived periods. The first failed save ends with
    ''' False, and records already saved stay.
    ''' </summary>
    Private Function ImportValidityCalendar(ByVal Contcat As ContractorCatalogue, ByVal cat As GWSDTACommon.Catalog) As Boolean
        Dim ret As Boolean

        Dim mlist As Dictionary(Of String, InventoryService.TimePeriod) = GetValidityPeriodList(cat)
        ' A catalog with no validity periods counts as success.
        If mlist Is Nothing OrElse mlist.Count = 0 Then Return True
        ret = True
        For Each kvp As KeyValuePair(Of String, InventoryService.TimePeriod) In mlist
            Dim tp As InventoryService.TimePeriod = kvp.Value
            Dim periods As List(Of TmpPeriod) = MakeFlexiblePeriods(tp, cat)

            ' Time periods that give Nothing or no periods, such as monthly series or unresolved
            ' references, get no calendar.
            If periods IsNot Nothing AndAlso periods.Count > 0 Then

                Dim gcal As New GCalendar
                If Not GCodeGenerator.GetNextCalendarCode(GGlobal.GDTAI.Company, gcal.Code.Value) Then
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                    Return False
                End If

                gcal.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                gcal.CType = ECalendarType.Validity
                ' The reference joins the catalog id and the time period id, so each calendar is
                ' tied to one period of one catalog.
                Dim extref As New GBString(FormatId(New GBString(Contcat.CatalogId), New GBString(tp.Id)))

                gcal.ExternalRef.Value = extref.Value
                gcal.Label.Value = GetLocText(tp.Name)
                If String.IsNullOrEmpty(gcal.Label.Value) Then gcal.Label.Value = "Validity Calendar"
                ret = gcal.AddNew(True)
                If Not ret Then
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                    Return False

                End If

                ' Each calendar gets one period type with the fixed code and label "IXNOREL", and
                ' it copies the calendar's external reference. All the periods below point to it.
                Dim pt As New GPeriodType
                pt.Calendar_Code.Value = gcal.Code.Value
                pt.Calendar_Type = gcal.CType
                pt.Code.Value = "IXNOREL"
                pt.CompanyCode.Value = gcal.CompanyCode.Value
                pt.ExternalRef.Value = gcal.ExternalRef.Value
                pt.Label.Value = "IXNOREL"
                ret = pt.AddNew(True)
                If Not ret Then
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                    RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                    Return False
                End If

                ' Each TmpPeriod is saved as a GPeriod after it is bound to the new calendar, its
                ' type, the company and the period type.
                For Each period As GPeriod In periods
                    period.Calendar_Code.Value = gcal.Code.Value
                    period.Calendar_Type = gcal.CType
                    period.CompanyCode.Value = gcal.CompanyCode.Value
                    period.PeriodType_Code.Value = pt.Code.Value
                    ret = period.AddNew(True)
                    If Not ret Then
                        GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent [ErrorEvent](GGlobal.GDTAI.Error)
                        Return False

                    End If
                Next

            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Turns a catalog time period into TmpPeriod entries by its runtime type. And, Or and Not
    ''' nodes recurse through the helpers down to ranges and series. Monthly, yearly and unknown
    ''' types give Nothing.
    ''' </summary>
    Private Function MakeFlexiblePeriods(ByVal tp As GWSDTACommon.TimePeriod, ByVal Cat As Catalog) As List(Of TmpPeriod)

        Dim periodList As List(Of TmpPeriod) = Nothing

        If tp Is Nothing Then Return periodList

        If TypeOf tp Is TimeRange Then
            periodList = New List(Of TmpPeriod)
            Dim range As TimeRange = CType(tp, TimeRange)
            Dim Newp As TmpPeriod = New TmpPeriod()
            ' A plain range is valid from today to the configured end date; MakePeriodsFromNotNode
            ' reads these ValidFrom and ValidTo values to bound its gaps.
            Newp.ValidFrom = Today
            Newp.ValidTo = GGlobal.MyGdata.GD.GDConfig.EndDate.Value
            Newp.EndDate.Value = range.End
            Newp.StartDate.Value = range.Start
            periodList.Add(Newp)
            Return periodList

        ElseIf TypeOf tp Is AndTimePeriodNode Then
            ' The fresh list is replaced by the helper's result, which can be Nothing.
            periodList = New List(Of TmpPeriod)()
            Dim atn As AndTimePeriodNode = CType(tp, AndTimePeriodNode)
            periodList = MakePeriodsFromAndNode(atn, Cat)
            Return periodList

        ElseIf TypeOf tp Is OrTimePeriodNode Then
            periodList = New List(Of TmpPeriod)()
            Dim otn As OrTimePeriodNode = CType(tp, OrTimePeriodNode)
            periodList = MakePeriodsFromOrNode(otn, Cat)
            Return periodList

        ElseIf TypeOf tp Is NotTimePeriodNode Then
            periodList = New List(Of TmpPeriod)()
            Dim ntn As NotTimePeriodNode = CType(tp, NotTimePeriodNode)
            periodList = MakePeriodsFromNotNode(ntn, Cat)
            Return periodList
        ElseIf TypeOf tp Is TimePeriodSeriesBase Then
            If TypeOf tp Is DailyTimePeriodSeries Then
                Dim tsb As DailyTimePeriodSeries = CType(tp, DailyTimePeriodSeries)
                ' A daily series is passed an empty day dictionary, while a weekday series gets
                ' the one built by GetForbidenDay.
                Dim daylist As Dictionary(Of DayOfWeek, Boolean) = New Dictionary(Of DayOfWeek, Boolean)()
                periodList = MakePeriodsFromTimeSeries(tsb, daylist)
                Return periodList
            ElseIf TypeOf tp Is WeekdayTimePeriodSeries Then
                Dim wtp As WeekdayTimePeriodSeries = CType(tp, WeekdayTimePeriodSeries)
                Dim daylist As Dictionary(Of DayOfWeek, Boolean) = GetForbidenDay(wtp)
                periodList = MakePeriodsFromTimeSeries(wtp, daylist)
                Return periodList
            ElseIf TypeOf tp Is MonthlyTimePeriodSeries Then
                Dim mtp As MonthlyTimePeriodSeries = CType(tp, MonthlyTimePeriodSeries)
                ' Monthly and yearly series are only reported through MessageEvent; periodList
                ' stays Nothing, so no calendar is made for them.
                RaiseEvent [MessageEvent](GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.NotImplemented) & " (" & mtp.GetType().FullName & ") : " & GetLocText(mtp.Name))
            ElseIf TypeOf tp Is YearlyTimePeriodSeries Then
                Dim ytp As YearlyTimePeriodSeries = CType(tp, YearlyTimePeriodSeries)
                RaiseEvent [MessageEvent](GGlobal.MMessage.FindMessage(MsgSet.Common, Common.EntitiesBase.MsgNr.NotImplemented) & " (" & ytp.GetType().FullName & ") : " & GetLocText(ytp.Name))
            End If

        End If
        ' Also reached for any other type, giving Nothing.
        Return periodList

    End Function

    ''' <summary>
    ''' Builds the complement of the referenced period: the gaps before, between and after its
    ''' explicit periods, within their validity window.
    ''' </summary>
    Private Function MakePeriodsFromNotNode(ByVal atn As InventoryService.NotTimePeriodNode, ByVal Cat As Catalog) As List(Of TmpPeriod)

        ' The operand is found by id in the catalog and expanded recursively; an unresolved id or
        ' expansion gives Nothing.
        Dim expl As InventoryService.TimePeriod = GetTimePeriod(Cat, atn.TimePeriodId)
        If expl Is Nothing Then Return Nothing
        Dim explicitPeriods As List(Of TmpPeriod) = MakeFlexiblePeriods(expl, Cat)
        If explicitPeriods Is Nothing Then Return Nothing
        Dim Periods As New List(Of TmpPeriod)
        Dim nextp As TmpPeriod = Nothing
        For Each p As TmpPeriod In explicitPeriods
            ' The first gap opens at the first explicit period's ValidFrom. The loop does not
            ' sort, so the result is right only for periods in ascending, non-overlapping order.
            If Periods.Count = 0 Then
                nextp = New TmpPeriod
                nextp.StartDate.Value = p.ValidFrom
            End If
            ' Each explicit period closes the open gap at its start and opens the next gap at its
            ' end. For example, with periods 10–12 and 15–18, ValidFrom 1 and ValidTo 100, this
            ' gives 1–10, then 12–15, and after the loop 18–100.
            nextp.EndDate.Value = p.StartDate.Value
            Periods.Add(nextp)
            nextp = New TmpPeriod()
            nextp.StartDate.Value = p.EndDate.Value
            nextp.EndDate.Value = p.ValidTo
        Next

        ' With no explicit periods, nextp stays Nothing and an empty list is returned, which the
        ' calendar import skips.
        If nextp IsNot Nothing Then Periods.Add(nextp)

        Return Periods
    End Function
    ''' <summary>
    ''' Resolves and expands both operands of an And node, returns Nothing if either fails, and
    ''' combines the two lists with MergePeriodAnd.
    ''' </summary>
    Private Function MakePeriodsFromAndNode(ByVal atn As AndTimePeriodNode, ByVal Cat As Catalog) As List(Of TmpPeriod)

        Dim expl As InventoryService.TimePeriod = GetTimePeriod(Cat, atn.TimePeriod1Id)
        If expl Is Nothing Then Return Nothing
        Dim explicitPeriods1 As List(Of TmpPeriod) = MakeFlexiblePeriods(expl, Cat)
        If explicitPeriods1 Is Nothing Then Return Nothing

        expl = GetTimePeriod(Cat, atn.TimePeriod2Id)
        If expl Is Nothing Then Return Nothing
        Dim explicitPeriods2 As List(Of TmpPeriod) = MakeFlexiblePeriods(expl, Cat)
        If explicitPeriods2 Is Nothing Then Return Nothing

        Return MergePeriodAnd(explicitPeriods1, explicitPeriods2)

    End Function

#End Region

End Class
