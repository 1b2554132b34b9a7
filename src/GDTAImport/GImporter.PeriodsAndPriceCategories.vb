' Turns the time periods and price categories of an imported catalogue into local data.
' MakePeriodsFromTimeSeries expands a series day by day, skipping the weekdays that GetForbidenDay
' returns. MergePeriodAnd intersects two lists of TmpPeriod, and MergePeriodOr, reached through
' MakePeriodsFromOrNode, unites them. GetTimePeriod resolves period ids against the catalogue for
' the other helpers. ImportPriceCategories creates or updates a tariff group and a price group for
' each price category in use, and finds earlier imports by an external reference built from the
' catalogue id and the category id; it falls back to CreateDummyPriceCategory when the catalogue
' has no price categories or a product has none.
Imports GACDTA
Imports GBasic
Imports SelraLia
Imports GData

Partial Public Class GImporter

#Region "Merge"
    ''' <summary>
    ''' Intersects two period lists pair by pair. For every pair that overlaps, the result gets one
    ''' period from the later start to the earlier end, so n and m inputs give at most n*m outputs,
    ''' ordered by lst and then by lst2. Example: 08:00-12:00 with 10:00-14:00 gives 10:00-12:00.
    ''' </summary>
    Private Function MergePeriodAnd(ByVal lst As List(Of TmpPeriod), ByVal lst2 As List(Of TmpPeriod)) As List(Of TmpPeriod)
        Dim Lst3 As New List(Of TmpPeriod)
        For Each pd1 As TmpPeriod In lst
            For Each pd2 As TmpPeriod In lst2
                ' Periods that only touch, where one ends exactly when the other starts, share no
                ' time and are skipped, as are disjoint ones. Both tests must pass before an
                ' intersection is built.
                If DateTime.Compare(pd1.EndDate.Value, pd2.StartDate.Value) <= 0 Then
                    Continue For
                End If
                If DateTime.Compare(pd1.StartDate.Value, pd2.EndDate.Value) >= 0 Then
                    Continue For
                End If
                Dim pd3 As New TmpPeriod
                ' The later of the two starts becomes the start of the intersection.
                If DateTime.Compare(pd2.StartDate.Value, pd1.StartDate.Value) >= 0 Then
                    pd3.StartDate.Value = pd2.StartDate.Value
                Else
                    pd3.StartDate.Value = pd1.StartDate.Value
                End If
                ' The earlier of the two ends becomes its end.
                If DateTime.Compare(pd2.EndDate.Value, pd1.EndDate.Value) <= 0 Then
                    pd3.EndDate.Value = pd2.EndDate.Value
                Else
                    pd3.EndDate.Value = pd1.EndDate.Value
                End If
                Lst3.Add(pd3)
            Next
        Next
        Return Lst3
    End Function

    ''' <summary>
    ''' Unites the periods of the two time periods named by the node. Nothing is returned if either
    ''' id is absent from the catalogue or if MakeFlexiblePeriods gives Nothing for either one, so
    ''' callers must check for Nothing as well as for an empty list.
    ''' </summary>
    Private Function MakePeriodsFromOrNode(ByVal atn As GWSDTACommon.OrTimePeriodNode, ByVal Cat As GWSDTACommon.Catalog) As List(Of TmpPeriod)
        Dim tp1 As GWSDTACommon.TimePeriod = Me.GetTimePeriod(Cat, atn.TimePeriod1Id)
        If tp1 Is Nothing Then
            Return Nothing
        End If
        Dim lst1 As List(Of TmpPeriod) = Me.MakeFlexiblePeriods(tp1, Cat)
        If lst1 Is Nothing Then
            Return Nothing
        End If
        Dim tp2 As GWSDTACommon.TimePeriod = Me.GetTimePeriod(Cat, atn.TimePeriod2Id)
        If tp2 Is Nothing Then
            Return Nothing
        End If
        Dim lst2 As List(Of TmpPeriod) = Me.MakeFlexiblePeriods(tp2, Cat)
        If lst2 Is Nothing Then
            Return Nothing
        End If
        Return MergePeriodOr(lst1, lst2)
    End Function

    ''' <summary>
    ''' Returns the union of two period lists, sorted by start, with overlapping or touching periods
    ''' joined. Example: lst 08:00-10:00 and 09:00-12:00 with lst2 14:00-15:00 gives 08:00-12:00 and
    ''' 14:00-15:00. New TmpPeriod objects are built for the result, so the periods passed in are
    ''' not changed.
    ''' </summary>
    Private Function MergePeriodOr(ByVal lst As List(Of TmpPeriod), ByVal lst2 As List(Of TmpPeriod)) As List(Of TmpPeriod)
        ' Keyed by start date, so walking the keys later visits the periods in chronological
        ' order.
        Dim SortDic As New Generic.SortedDictionary(Of DateTime, TmpPeriod)()
        For Each p As TmpPeriod In lst
            Dim pc As New TmpPeriod
            pc.StartDate.Value = p.StartDate.Value
            pc.EndDate.Value = p.EndDate.Value
            ' Add throws if two periods of the first list share a start date; lst2 is guarded by
            ' the ContainsKey test below.
            SortDic.Add(pc.StartDate.Value, pc)
        Next
        For Each p2 As TmpPeriod In lst2
            ' When a period with the same start is already held, only the longer end is kept,
            ' since the shorter period lies inside it.
            If SortDic.ContainsKey(p2.StartDate.Value) Then
                If DateTime.Compare(p2.EndDate.Value, SortDic(p2.StartDate.Value).EndDate.Value) > 0 Then
                    SortDic(p2.StartDate.Value).EndDate.Value = p2.EndDate.Value
                End If
            Else
                Dim pd As New TmpPeriod
                pd.StartDate.Value = p2.StartDate.Value
                pd.EndDate.Value = p2.EndDate.Value
                SortDic.Add(pd.StartDate.Value, pd)
            End If
        Next
        Dim lstres As New List(Of TmpPeriod)()
        Dim ResP As TmpPeriod = Nothing
        ' Sweeps the periods in start order, with ResP as the running merged period.
        For Each sd As DateTime In SortDic.Keys
            ' On the first key this seeds ResP from that period.
            If ResP Is Nothing Then
                ResP = New TmpPeriod
                ResP.StartDate.Value = sd
                ResP.EndDate.Value = SortDic(sd).EndDate.Value
            End If
            ' This is a gap: the running period ends strictly before the next start, so it is
            ' closed and a new one begins. An end equal to the next start is not a gap, so
            ' touching periods are joined.
            If (DateTime.Compare(ResP.EndDate.Value, sd) < 0) Then
                lstres.Add(ResP)
                ResP = New TmpPeriod
                ResP.StartDate.Value = sd
                ResP.EndDate.Value = SortDic(sd).EndDate.Value
            ElseIf (DateTime.Compare(ResP.EndDate.Value, SortDic(sd).EndDate.Value) < 0) Then
                ResP.EndDate.Value = SortDic(sd).EndDate.Value
            End If
        Next
        ' Emits the last running period. With both lists empty, ResP stays Nothing and the result
        ' is empty.
        If ResP IsNot Nothing Then
            lstres.Add(ResP)
        End If
        Return lstres
    End Function

#End Region

    ''' <summary>
    ''' Returns the weekdays a series does not allow. All seven days go in, and each weekday listed
    ''' in wp.Weekdays is removed. An empty Weekdays leaves all seven, so MakePeriodsFromTimeSeries
    ''' yields no periods. A weekday listed twice does no harm, because the second Remove finds
    ''' nothing. MakePeriodsFromTimeSeries tests only the keys; every value is True.
    ''' </summary>
    Private Function GetForbidenDay(ByVal wp As GWSDTACommon.WeekdayTimePeriodSeries) As Generic.Dictionary(Of DayOfWeek, Boolean)
        Dim dctRes As New Generic.Dictionary(Of DayOfWeek, Boolean)
        dctRes.Add(DayOfWeek.Friday, True)
        dctRes.Add(DayOfWeek.Monday, True)
        dctRes.Add(DayOfWeek.Saturday, True)
        dctRes.Add(DayOfWeek.Sunday, True)
        dctRes.Add(DayOfWeek.Thursday, True)
        dctRes.Add(DayOfWeek.Tuesday, True)
        dctRes.Add(DayOfWeek.Wednesday, True)
        For Each ds As GWSDTACommon.DayOfWeekEnum In wp.Weekdays
            Select Case ds
                Case GWSDTACommon.DayOfWeekEnum.Friday
                    dctRes.Remove(DayOfWeek.Friday)
                Case GWSDTACommon.DayOfWeekEnum.Monday
                    dctRes.Remove(DayOfWeek.Monday)
                Case GWSDTACommon.DayOfWeekEnum.Saturday
                    dctRes.Remove(DayOfWeek.Saturday)
                Case GWSDTACommon.DayOfWeekEnum.Sunday
                    dctRes.Remove(DayOfWeek.Sunday)
                Case GWSDTACommon.DayOfWeekEnum.Thursday
                    dctRes.Remove(DayOfWeek.Thursday)
                Case GWSDTACommon.DayOfWeekEnum.Tuesday
                    dctRes.Remove(DayOfWeek.Tuesday)
                Case GWSDTACommon.DayOfWeekEnum.Wednesday
                    dctRes.Remove(DayOfWeek.Wednesday)
            End Select
        Next
        Return dctRes
    End Function

    ''' <summary>
    ''' One period a day from the series' ValidFrom to its ValidTo, from StartTime to EndTime of
    ''' that day; the days found in ForbidenDays are left out. An unset window runs from today
    ''' to the configured end date, as for a plain range.
    ''' </summary>
    Private Function MakePeriodsFromTimeSeries(ByVal ts As GWSDTACommon.TimePeriodSeriesBase, ByVal ForbidenDays As Generic.Dictionary(Of DayOfWeek, Boolean)) As List(Of TmpPeriod)
        Dim lstres As New List(Of TmpPeriod)()
        ' Today has a midnight time, and .Date below strips the time from the series bounds, so d
        ' always steps over whole days.
        Dim vfrom As Date = Today
        Dim vto As Date = GGlobal.MyGdata.GD.GDConfig.EndDate.Value
        If ts.ValidFromSpecified Then vfrom = ts.ValidFrom.Date
        If ts.ValidToSpecified Then vto = ts.ValidTo.Date
        Dim d As Date = vfrom
        ' ValidTo is inclusive. Example: ValidFrom Monday 1st, ValidTo Wednesday 3rd, Tuesday
        ' forbidden and 09:00-17:00 give two periods, Monday and Wednesday, each from 09:00 to
        ' 17:00. A ValidFrom after ValidTo gives an empty list.
        While DateTime.Compare(d, vto) <= 0
            If Not ForbidenDays.ContainsKey(d.DayOfWeek) Then
                Dim p As New TmpPeriod
                ' Every period carries the whole window of the series, not just its own day.
                p.ValidFrom = vfrom
                p.ValidTo = vto
                ' Only the time of day of StartTime and EndTime is used; their date parts are
                ' ignored.
                p.StartDate.Value = d.Add(ts.StartTime.TimeOfDay)
                p.EndDate.Value = d.Add(ts.EndTime.TimeOfDay)
                lstres.Add(p)
            End If
            d = d.AddDays(1)
        End While
        Return lstres
    End Function

    ''' <summary>
    ''' Maps each distinct IssueValidityPeriodId of the merchandize products to its catalogue time
    ''' period; other product types are ignored. Returns Nothing when there are no products or no
    ''' such id. The dictionary is created when the first id is found, so it can also come back
    ''' empty when none of the ids resolve.
    ''' </summary>
    Private Function GetValidityPeriodList(ByVal cat As GWSDTACommon.Catalog) As Generic.Dictionary(Of String, GWSDTACommon.TimePeriod)
        Dim Dct As Generic.Dictionary(Of String, GWSDTACommon.TimePeriod) = Nothing
        If cat.Products IsNot Nothing AndAlso cat.Products.Length > 0 Then
            Dim Lst As New List(Of String)
            For Each prd As GWSDTACommon.Product In cat.Products
                If TypeOf prd Is GWSDTACommon.MerchandizeProduct Then
                    Dim mcp As GWSDTACommon.MerchandizeProduct = DirectCast(prd, GWSDTACommon.MerchandizeProduct)
                    If Not String.IsNullOrEmpty(mcp.IssueValidityPeriodId) Then
                        If Dct Is Nothing Then
                            Dct = New Generic.Dictionary(Of String, GWSDTACommon.TimePeriod)
                        End If
                        ' Skips ids already resolved, so a period shared by several products is
                        ' looked up once. An id that did not resolve is looked up again for every
                        ' product that names it.
                        If Not Dct.ContainsKey(mcp.IssueValidityPeriodId) Then
                            Dim tp As GWSDTACommon.TimePeriod = Me.GetTimePeriod(cat, mcp.IssueValidityPeriodId)
                            If tp IsNot Nothing Then
                                Dct.Add(mcp.IssueValidityPeriodId, tp)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return Dct
    End Function

    ''' <summary>
    ''' Searches the list for an exact id match, and the first match wins. Nothing is returned when
    ''' the catalogue has no time periods or none matches.
    ''' </summary>
    Private Function GetTimePeriod(ByVal cat As GWSDTACommon.Catalog, ByVal Id As String) As GWSDTACommon.TimePeriod
        Dim tp As GWSDTACommon.TimePeriod = Nothing
        If cat.TimePeriods IsNot Nothing AndAlso cat.TimePeriods.Length > 0 Then
            For Each tpf As GWSDTACommon.TimePeriod In cat.TimePeriods
                If tpf.Id = Id Then
                    Return tpf
                End If
            Next
        End If
        Return tp
    End Function

    ''' <summary>
    ''' For every price category that some product uses, makes sure a tariff group and a price group
    ''' exist, both found again on later imports by the same external reference. Returns False when
    ''' a lookup or code generation fails, after tracing the error and raising ErrorEvent; a failed
    ''' AddNew or Update is only traced, and the loop goes on. With no price categories, the default
    ''' price group is the only one made. When any product lists none, the default group is made as
    ''' well.
    ''' </summary>
    Private Function ImportPriceCategories(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog) As Boolean
        Dim Result As Boolean
        Dim pg As New GData.GPriceGroup
        Dim grp As New GData.GGroup
        Dim colg As New GBasic.GGenericCollection(Of GData.GGroup)
        Dim colpg As GBasic.GGenericCollection(Of GData.GPriceGroup)
        Dim Sp As New GCashDeskModel
        If (Cat.PriceCategories IsNot Nothing) AndAlso (Cat.PriceCategories.Length > 0) Then
            ' Loads the price-category presentation. It is switched to custom sort order below
            ' once a category brings its own sort order.
            Dim dtp As New GDataPresentation
            If dtp.Find(GGlobal.GDTAI.Company.Code.Value, GData.GDeclaration.EDataType.EDTPriceCategory) = False Then 'we init the dta instance of presentation 
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                Return False
            End If
            If Cat.PriceCategories.Length > 0 Then
                Me.MultiplePriceCategories = True
            End If
            For Each cp As GWSDTACommon.Category In Cat.PriceCategories
                ' Categories that no product refers to are not imported.
                If Not Me.IsPriceCategoryUsed(Cat, cp.Id) Then
                    Continue For
                End If
                ' This external reference is shared by the group and the price group of this
                ' category. TransfertPriceCategory writes the same value, which is how a rerun
                ' finds them.
                Dim ExtRefTmp As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(cp.Id)))
                ' Nothing means the lookup itself failed; an empty collection means the category
                ' has not been imported yet.
                colg = GGroup.FindByExternalRef(ExtRefTmp)
                If colg Is Nothing Then
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return False
                End If
                ' For a new category, a tariff group code is generated first; if none can be had,
                ' the method returns False.
                If colg.Count = 0 Then
                    If GCodeGenerator.GetNextGroupCode(GGlobal.GDTAI.Company, GData.GDeclaration.EGroupTypeCode.EGTCTARIF, grp.Code.Value) = True Then
                        grp.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                        grp.ExternalRef.Value = ExtRefTmp.Value
                        grp.GroupType_Code = GGlobal.MyGdata.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTARIF)
                        ' The label is the localised category name. When NumberOfContractors is
                        ' above one, the braced catalogue name is appended, so the same category
                        ' name stays distinguishable.
                        If Me.MultiplePriceCategories Then
                            grp.Label.Value = GetLocText(cp.Name)
                            If Me.NumberOfContractors > 1 Then
                                grp.Label.Value &= GetBracedText(ContCat.Name)
                            End If
                        Else
                            grp.Label.Value = ContCat.Name
                        End If
                        Result = grp.AddNew(True)
                        GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MSG_USAGE.PRODUCT_MANAGEMENT, 24) + " " + grp.Label.Value + " ==> " + Result.ToString)
                    Else
                        GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        Return False
                    End If
                ElseIf colg.Count = 1 Then
                    ' For an existing group, only the label is refreshed. These collections are
                    ' indexed from 1.
                    grp = colg(1)
                    If Me.MultiplePriceCategories Then
                        grp.Label.Value = GetLocText(cp.Name)
                        If Me.NumberOfContractors > 1 Then
                            grp.Label.Value &= GetBracedText(ContCat.Name)
                        End If
                    Else
                        grp.Label.Value = ContCat.Name
                    End If
                    Result = grp.Update(True)
                    GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MSG_USAGE.PRODUCT_MANAGEMENT, 25) + " " + grp.Label.Value + " ==> " + Result.ToString)
                End If
                ' The price group is looked up with the same reference as the group.
                colpg = GPriceGroup.FindByExternalRef(ExtRefTmp)
                If colpg Is Nothing Then
                    GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
                    RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
                    Return False
                End If
                If colpg.Count = 0 Then
                    pg = New GPriceGroup
                    pg.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    If GCodeGenerator.GetNextPriceGroupCode(GGlobal.GDTAI.Company, pg.Code.Value) = False Then
                        GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                        RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                        Return False
                    End If
                    ' Links the new price group to the group created or found above for this
                    ' category.
                    pg.Group_Code.Value = grp.Code.Value
                    pg.Group_CompanyCode.Value = grp.CompanyCode.Value
                    pg.Group_Type.Value = grp.GroupType_Code.Value
                    pg.Calendar_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
                    pg.Calendar_Code.Value = "STAND"
                    If Me.MultiplePriceCategories Then
                        pg.Label.Value = GetLocText(cp.Name)
                        If Me.NumberOfContractors > 1 Then
                            pg.Label.Value &= GetBracedText(ContCat.Name)
                        End If
                    Else
                        pg.Label.Value = ContCat.Name
                    End If
                    pg.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
                    pg.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed
                    pg.SortOrder = 0
                    ' Integer.MaxValue is treated as no sort order. Any other specified value
                    ' switches the presentation to custom sort, saved once, and becomes the sort
                    ' order of the group; otherwise the sort order stays 0.
                    If cp.SortOrderSpecified AndAlso cp.SortOrder < Integer.MaxValue Then
                        If dtp.SortOrder <> GData.GDeclaration.ESortOrder.ESOCustom Then
                            dtp.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                            dtp.Update(True)
                        End If
                        pg.SortOrder = cp.SortOrder
                    End If
                    ' AddNew runs before TransfertPriceCategory sets the external reference, so
                    ' the Update after it is needed to store that reference. Without it, the next
                    ' import would not find this price group and would add another.
                    Result = pg.AddNew(True)
                    GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MSG_USAGE.PRODUCT_MANAGEMENT, 42) + " " + pg.Label.Value + " [" + cp.Id + "] ==> " + Result.ToString)
                    LabelPriceCategory(pg, cp.Name, ContCat.contractor.Name)
                    Me.TransfertPriceCategory(ContCat, cp, pg)
                    pg.Update(True)
                    ' The price group is linked to the default sale profile when one is found;
                    ' otherwise nothing happens.
                    If Me.GetDefaultSaleProfile(Sp) = True Then
                        Sp.LinkPriceGroup(pg, True)
                    End If
                ElseIf colpg.Count = 1 Then
                    ' For an existing price group, the reference, label and sort order are
                    ' refreshed, and the Update below saves them.
                    pg = colpg(1)
                    Me.TransfertPriceCategory(ContCat, cp, pg)
                    If Me.MultiplePriceCategories Then
                        pg.Label.Value = GetLocText(cp.Name)
                        If Me.NumberOfContractors > 1 Then
                            pg.Label.Value &= GetBracedText(ContCat.Name)
                        End If
                    Else
                        pg.Label.Value = ContCat.Name
                    End If
                    pg.SortOrder = 0
                    If cp.SortOrderSpecified AndAlso cp.SortOrder < Integer.MaxValue Then
                        If dtp.SortOrder <> GData.GDeclaration.ESortOrder.ESOCustom Then
                            dtp.SortOrder = GData.GDeclaration.ESortOrder.ESOCustom
                            dtp.Update(True)
                        End If
                        pg.SortOrder = cp.SortOrder
                    End If
                    Result = pg.Update(True)
                    LabelPriceCategory(pg, cp.Name, ContCat.contractor.Name)
                    If Me.GetDefaultSaleProfile(Sp) = True Then
                        Sp.LinkPriceGroup(pg, True)
                    End If
                    GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MSG_USAGE.PRODUCT_MANAGEMENT, 43) + " " + pg.Label.Value + " ==> " + Result.ToString)
                End If
            Next
        Else
            Return CreateDummyPriceCategory(ContCat, Cat)
        End If
        Dim bDum As Boolean = False
        ' Products with no price category need the default group to carry their prices.
        If Cat.Products IsNot Nothing AndAlso Cat.Products.Length > 0 Then
            For Each pd As GWSDTACommon.Product In Cat.Products
                If pd.PriceCategoryIds Is Nothing OrElse pd.PriceCategoryIds.Length = 0 Then
                    bDum = True
                    Exit For
                End If
            Next
        End If
        If bDum = False Then
            Return True
        End If
        Return CreateDummyPriceCategory(ContCat, Cat)
    End Function

    ''' <summary>
    ''' True when any product lists PriCatId among its price categories; a catalogue without
    ''' products gives False.
    ''' </summary>
    Private Function IsPriceCategoryUsed(ByVal cat As GWSDTACommon.Catalog, ByVal PriCatId As String) As Boolean
        If cat.Products IsNot Nothing AndAlso cat.Products.Length > 0 Then
            For Each prd As GWSDTACommon.Product In cat.Products
                If prd.PriceCategoryIds IsNot Nothing AndAlso prd.PriceCategoryIds.Length > 0 Then
                    For Each CatId As String In prd.PriceCategoryIds
                        If CatId = PriCatId Then
                            Return True
                        End If
                    Next
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Creates or finds the single default price group of a catalogue, keyed by the catalogue
    ''' id and DEFPRICAT. Returns False only when the lookup fails or no price group code can be
    ''' generated. With more than one match it does nothing and still returns True.
    ''' </summary>
    Private Function CreateDummyPriceCategory(ByVal ContCat As ContractorCatalogue, ByVal Cat As GWSDTACommon.Catalog) As Boolean
        Dim Result As Boolean
        Dim pg As New GData.GPriceGroup
        Dim colpg As GBasic.GGenericCollection(Of GData.GPriceGroup)
        Dim Sp As New GCashDeskModel
        ' The default price group's reference is the catalogue id with DEFPRICAT in place of a
        ' category id. The same value is stored as ExternalRef below, so a rerun finds this group.
        Dim DumId As New GBasic.GBString(GBasic.GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(DEFPRICAT)))
        Dim grpMain As New GData.GGroup
        colpg = GPriceGroup.FindByExternalRef(DumId)
        If colpg Is Nothing Then
            GGlobal.Trace.Print(TraceLevel.Error, GGlobal.MyGdata.GD.Error.message.Message)
            RaiseEvent ErrorEvent(GGlobal.MyGdata.GD.Error)
            Return False
        End If
        If colpg.Count = 0 Then
            pg = New GPriceGroup
            pg.CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
            If GCodeGenerator.GetNextPriceGroupCode(GGlobal.GDTAI.Company, pg.Code.Value) = False Then
                GGlobal.Trace.Print(TraceLevel.Error, GGlobal.GDTAI.Error.message.Message)
                RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                Return False
            End If
            ' The main product group is used when GetMainProductGroup finds one; otherwise the
            ' price group is added with no group link.
            If Me.GetMainProductGroup(ContCat, grpMain) Then
                pg.Group_Code.Value = grpMain.Code.Value
                pg.Group_CompanyCode.Value = grpMain.CompanyCode.Value
                pg.Group_Type.Value = grpMain.GroupType_Code.Value
            End If
            pg.Calendar_CompanyCode.Value = GGlobal.GDTAI.Company.Code.Value
            pg.Calendar_Code.Value = "STAND"
            pg.Label.Value = ContCat.Name
            pg.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
            pg.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed
            ' Unlike the per-category path, the reference is set before AddNew, so no second
            ' Update is needed.
            pg.ExternalRef.Value = GBasic.GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(DEFPRICAT))
            pg.SortOrder = 0
            Result = pg.AddNew(True)
            LabelPriceCategory(pg, ContCat.contractor.Name)
            ' The group is linked to the default sale profile only when MultiplePriceCategories is
            ' False. ImportPriceCategories sets it True once the catalogue lists any price
            ' category, and in that case it links the per-category groups instead.
            If Me.MultiplePriceCategories = False Then
                If GetDefaultSaleProfile(Sp) = True Then
                    Sp.LinkPriceGroup(pg, True)
                End If
            End If
            GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MSG_USAGE.PRODUCT_MANAGEMENT, 42) + " " + pg.Label.Value + " ==> " + Result.ToString)
        ElseIf colpg.Count = 1 Then
            pg = colpg(1)
            ' For an existing default group, only LabelPriceCategory runs; the stored label and
            ' group link are left as they are.
            LabelPriceCategory(pg, ContCat.contractor.Name)
            If Me.MultiplePriceCategories = False Then
                If Me.GetDefaultSaleProfile(Sp) = True Then
                    Sp.LinkPriceGroup(pg, True)
                End If
            End If
            GGlobal.Trace.Print(TraceLevel.Info, GGlobal.MMessage.FindMessage(MSG_USAGE.PRODUCT_MANAGEMENT, 43) + " " + pg.Label.Value + " ==> " + Result.ToString)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stamps pg with the reference built from the catalogue id and the category id, the same one
    ''' ImportPriceCategories searches on. The change is not saved here, so callers must call Update
    ''' afterwards. A Nothing category leaves pg untouched.
    ''' </summary>
    Private Sub TransfertPriceCategory(ByVal ContCat As ContractorCatalogue, ByVal Categ As GWSDTACommon.Category, ByRef pg As GData.GPriceGroup)
        If Categ Is Nothing Then
            Exit Sub
        End If
        pg.ExternalRef.Value = GBasic.GGBasic.FormatId(New GBString(ContCat.CatalogId), New GBString(Categ.Id))
    End Sub

    ''' <summary>
    ''' Fills the category-id slot of the default price group's reference. Changing it would stop
    ''' later imports from finding the existing default groups, and they would add new ones.
    ''' </summary>
    Private Const DEFPRICAT As String = "Artificial Price category"
End Class
