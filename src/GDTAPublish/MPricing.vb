' Builds, for one ticket and price group, the start-ordered list of dated prices covering the
' configured publishing window. The public GetPrices fixes the window and calls the private
' overload. That overload loads rows per price group with GetPricePeriodList, an SQL read padded
' to the window by MakeDefaultPeriod. It applies a discount group's percentages to its base group
' and folds in the company group when the group in play is not exclusive, through Merge,
' MergeLists and CalculatePrice. The list then passes, in order, through ExtandPrice, Compact and
' the minute-58 end step. All steps share GPricePeriodList objects passed ByRef, and any failed
' lookup or query returns False at once.
Imports GBasic
Imports GData
Imports GDta
Imports GSDControl
Imports SelraLia

''' <summary>
''' The module holds no fields of its own, so every intermediate result travels between the helpers
''' in GPricePeriodList instances passed as arguments.
''' </summary>
Friend Module MPricing

#Region "Define dans le fichier, usage interne"

    ''' <summary>
    ''' Keyed by each period's start date, so iteration always runs in chronological order, and two
    ''' periods may not share a start because SortedList.Add throws on a duplicate key. DefaultPrice
    ''' and DefaultMoreUnitPrice hold the prices of the calendar's default period. Type tells
    ''' whether Price holds an amount or a discount percentage.
    ''' </summary>
    Friend Class GPricePeriodList
        Inherits SortedList(Of DateTime, GPricePeriod)

        Public DefaultPrice As New GBDouble
        Public DefaultMoreUnitPrice As New GBDouble
        ''' <summary>
        ''' Stays EPGDescribed unless GetPricePeriodList stamps a discount group's type; Merge
        ''' always sets its result back to EPGDescribed because the percentages have by then become
        ''' amounts.
        ''' </summary>
        Public Type As GData.GDeclaration.EPriceGroupType = GData.GDeclaration.EPriceGroupType.EPGDescribed

        ''' <summary>
        ''' Both defaults start null; filler periods built from them then carry null prices, and
        ''' Compact drops periods whose two prices are both null.
        ''' </summary>
        Sub New()
            MyBase.New()
            DefaultPrice.SetNull()
            DefaultMoreUnitPrice.SetNull()
        End Sub

        Sub New(ByVal Type As GData.GDeclaration.EPriceGroupType)
            Me.New()
            Me.Type = Type
        End Sub

    End Class

    ''' <summary>
    ''' One priced interval with inclusive bounds; the cuts made in this module end one second
    ''' before the next start, for example at 23:59:59.
    ''' </summary>
    Friend Class GPricePeriod
        Public StartDate As New GBDate
        Public EndDate As New GBDate
        Public Price As New GBDouble
        Public MoreUnitPrice As New GBDouble

        ''' <summary>
        ''' Prices start null, so a period that is never assigned a price counts as unpriced in
        ''' CalculateExtension and Compact.
        ''' </summary>
        Sub New()
            Me.Price.SetNull()
            Me.MoreUnitPrice.SetNull()
        End Sub

        ''' <summary>
        ''' Joins both dates in the RevDB text format with a dash, so two periods with the same
        ''' start but different ends give different keys.
        ''' </summary>
        Public Function GetKey() As String
            Return StartDate.DateFormatStringRevDB & "-" & EndDate.DateFormatStringRevDB
        End Function

    End Class

#End Region

#Region "Declaration PUb"
    ''' <summary>
    ''' Etablit la liste des périodes et des prix pour un couple ticket/pricegroup pendant les deux mois d'utilisation possibles
    ''' </summary>
    ''' <param name="company">Pour avoir le pricegroup de la société</param>
    ''' <param name="tpg">Couple ticket proxy Pricegroup</param>
    ''' <param name="proxy">proxy</param>
    ''' <param name="validity">Pour connaître le type de validité</param>
    ''' <param name="list">PricePeriodList</param>
    '''<RefParam> list</RefParam>
    '''<RefUpdated> list</RefUpdated>
    Public Function GetPrices(ByVal company As GData.GCompany, ByVal tpg As GTmpTicketPriceGroup, ByVal proxy As GTmpProxy, ByVal Validity As GTmpKeyValidityCategory, ByRef list As GPricePeriodList) As Boolean
        ' The window is the configured GDConfig start and end; list is filled or replaced through
        ' ByRef, and False means a lookup or query failed or the ticket uses a manual price mode.
        MLog.Log(TraceLevel.Info, "PrepareProduct: GetPrices")
        Return GetPrices(company, tpg, GGlobal.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value, GGlobal.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value, proxy, Validity, list)
    End Function
#End Region

#Region "Declaration Private"
    ''' <summary>
    ''' Returns False as soon as any step fails, leaving list partly built; only when every step
    ''' succeeds has list been merged, extended, compacted and end-adjusted.
    ''' </summary>
    Private Function GetPrices(ByVal company As GData.GCompany, ByVal tpg As GTmpTicketPriceGroup, ByVal StartDate As Date, ByVal EndDate As Date, ByVal proxy As GTmpProxy, ByVal Validity As GTmpKeyValidityCategory, ByRef list As GPricePeriodList) As Boolean
        Dim Calendar As GData.GCalendar
        Dim rc As Boolean
        Dim BPriceGroup As GTmpPriceGroup = tpg.PriceGroup
        'Recherche de la période normale pour le ticket dans le PriceGroup

        Select Case tpg.Ticket.PriceMode
            ' Manual price modes are refused: an error naming the pair's key and this method is
            ' recorded and False returned before any query runs.
            Case GData.GDeclaration.ETicketPriceMode.ETPMManualPrice, GData.GDeclaration.ETicketPriceMode.ETPMManualUnit
                InitError(GGlobal.EPublishMessages.EManualPriceModeNotManaged, tpg.GetKey, System.Reflection.MethodBase.GetCurrentMethod.Name)
                Return False
        End Select
        Calendar = Nothing
        ' The calendar's PeriodType_Code becomes the default period code handed to
        ' GetPricePeriodList; Calendar starts as Nothing and is filled by the proxy.
        rc = proxy.GetCalendar(New GTmpKey(tpg.PriceGroup.Calendar_CompanyCode, tpg.PriceGroup.Calendar_Code), Calendar)
        If Not rc Then Return False
        ' Only the discount and described types fill list here; for any other type list keeps
        ' whatever the caller passed in.
        Select Case tpg.PriceGroup.PGType
            Case GData.GDeclaration.EPriceGroupType.EPGDiscount

                ' Discount rows are percentages, so they are loaded into a separate list and later
                ' applied to the base group's amounts.
                Dim LocalList As New GPricePeriodList
                rc = GetPricePeriodList(tpg.Ticket, tpg.PriceGroup, Calendar.PeriodType_Code, StartDate, EndDate, False, LocalList)
                If Not rc Then Return False
                MLog.Log(TraceLevel.Verbose, "   Initial discounts for " & tpg.Ticket.GetKey)
                MLog.Log(TraceLevel.Verbose, LocalList)

                'récupérer la time list du pricegroup de base
                Calendar = New GData.GCalendar
                ' BPriceGroup is swapped from the ticket's own group to the base group, so the
                ' Exclusive test below reads the base group's flag for a discount and the own
                ' group's flag otherwise.
                BPriceGroup = New GTmpPriceGroup
                rc = GetPriceGroupAndCalendar(proxy, tpg.PriceGroup.BPriceGroup_CompanyCode.Value, tpg.PriceGroup.BPriceGroup_Code.Value, BPriceGroup, Calendar)
                If Not rc Then Return False
                Dim list2 As New GPricePeriodList
                ' LinkedTicket is False here, so the base group only yields default prices when
                ' the ticket's DefaultPrice flag is set.
                rc = GetPricePeriodList(tpg.Ticket, BPriceGroup, Calendar.PeriodType_Code, StartDate, EndDate, False, list2)
                If Not rc Then Return False
                MLog.Log(TraceLevel.Verbose, "   Basic prices for " & tpg.Ticket.GetKey)
                MLog.Log(TraceLevel.Verbose, list2)

                'fusionner les listes en appliquant les réductions
                list = Merge(LocalList, list2)
                MLog.Log(TraceLevel.Verbose, "   Prices after merging for " & tpg.Ticket.GetKey)
                MLog.Log(TraceLevel.Verbose, list)

            Case GData.GDeclaration.EPriceGroupType.EPGDescribed

                'Recherche de la première période des prix normaux
                rc = GetPricePeriodList(tpg.Ticket, tpg.PriceGroup, Calendar.PeriodType_Code, StartDate, EndDate, False, list)
                If Not rc Then Return False
                MLog.Log(TraceLevel.Verbose, "   Initial prices for " & tpg.Ticket.GetKey)
                MLog.Log(TraceLevel.Verbose, list)

        End Select
        'Vérifier si ce Pricegroup est exclusif ou pas
        'Déterminer si c'est un linked ticket
        'Faire l'appel s'il ne rencontre aucune condition
        '       si c'est un ticket lié qui déclare un ticket sans préciser son prix
        '       si le pricegroup courant n'est pas le pricegroup tout public
        If (list.Count = 0 AndAlso tpg.Ticket.IsLinkedTicket) Or Not BPriceGroup.Exclusive.Value Then
            'Get the company price group
            Dim CPriceGroup As New GTmpPriceGroup
            ' Reached when a linked ticket found no rows, or when the group in BPriceGroup is not
            ' exclusive; the Or evaluates both sides. The company group's calendar replaces
            ' Calendar, so its period code supplies the default period for this load.
            rc = GetPriceGroupAndCalendar(proxy, company.PriceGroup_CompanyCode.Value, company.PriceGroup_Code.Value, CPriceGroup, Calendar)
            If Not rc Then Return False

            Dim list2 As New GPricePeriodList
            ' LinkedTicket True lets the default period apply even when the ticket's DefaultPrice
            ' flag is off.
            rc = GetPricePeriodList(tpg.Ticket, CPriceGroup, Calendar.PeriodType_Code, StartDate, EndDate, True, list2)
            If Not rc Then Return False
            MLog.Log(TraceLevel.Verbose, "   Basic prices for " & tpg.Ticket.GetKey)
            MLog.Log(TraceLevel.Verbose, list2)
            'Merge des deux pricegroup
            If list.Count > 0 Then
                Dim list3 As GPricePeriodList = list
                ' list stays the first argument, so under the sale rule its prices above zero win
                ' over the company group's; list3 only keeps the reference while list is
                ' reassigned.
                list = Merge(list3, list2)
                MLog.Log(TraceLevel.Verbose, "   Prices after merging for " & tpg.Ticket.GetKey)
                MLog.Log(TraceLevel.Verbose, list)
            Else 'Pas de ticket dans le PriceGroup, donc on prend tout public
                ' With no rows of its own, the pair takes the company list object directly,
                ' defaults included.
                list = list2
            End If
        End If

        'étendre la gamme de prestation
        Call ExtandPrice(tpg.Ticket, list)
        ' ExtandPrice has now turned each unit price into the price for the ticket's full usage;
        ' Compact then joins equal neighbours and removes unpriced periods, so the minute step
        ' below sees the final set of periods.
        MLog.Log(TraceLevel.Verbose, "   Prices after extension for " & tpg.Ticket.GetKey)
        MLog.Log(TraceLevel.Verbose, list)

        'Fusionner les périodes contiguës
        Call Compact(Validity.DurationType, tpg.Ticket, list)
        MLog.Log(TraceLevel.Verbose, "   Prices after compacting for " & tpg.Ticket.GetKey)
        MLog.Log(TraceLevel.Verbose, list)

        'Let's use our pathetic solution
        GrosseMerde(list)
        MLog.Log(TraceLevel.Verbose, "   Addition of minutes for " & tpg.Ticket.GetKey)
        MLog.Log(TraceLevel.Verbose, list)

        ' Reaching here means every lookup and query succeeded and list holds the finished
        ' periods.
        Return True
    End Function

    ''' <summary>
    ''' Moves any end time whose minute is 58 one minute later, for example 23:58:59 becomes
    ''' 23:59:59, and leaves every other end alone. Only period values change, not keys, so editing
    ''' inside the For Each does not disturb the enumeration.
    ''' </summary>
    Private Sub GrosseMerde(ByRef list As GPricePeriodList)
        For Each kvp As KeyValuePair(Of DateTime, GPricePeriod) In list
            Dim d As DateTime = kvp.Value.EndDate.Value
            If d.Minute = 58 Then
                kvp.Value.EndDate.Value = kvp.Value.EndDate.Value.AddMinutes(1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Loads the group, then the calendar named by that group's calendar keys; the calendar is not
    ''' looked up when the group fails, and either failure gives False.
    ''' </summary>
    Private Function GetPriceGroupAndCalendar(ByVal proxy As GTmpProxy, ByVal pgCompanyCode As String, ByVal pgCode As String, ByRef pg As GTmpPriceGroup, ByRef calendar As GCalendar) As Boolean
        Dim rc As Boolean
        rc = proxy.GetPriceGroup(New GTmpKey(pgCompanyCode, pgCode), pg)
        If rc Then
            rc = proxy.GetCalendar(New GTmpKey(pg.Calendar_CompanyCode, pg.Calendar_Code), calendar)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Reads every period of the group's calendar that overlaps StartDate..EndDate and adds one
    ''' GPricePeriod per row keyed by its start. It records the default period's prices, then pads
    ''' the list to the window with MakeDefaultPeriod and stamps the group type. Rows are appended
    ''' to whatever list already holds.
    ''' </summary>
    Private Function GetPricePeriodList(ByVal Ticket As GTmpTicket, ByVal PriceGroup As GTmpPriceGroup, ByVal DefaultPeriod As GBString, ByVal StartDate As Date, ByVal EndDate As Date, ByVal LinkedTicket As Boolean, ByRef list As GPricePeriodList) As Boolean
        Dim rc As Boolean
        Dim Resultset As GBasic.GMDBResultSet = Nothing
        Dim req As String = ""
        Dim PeriodCode As New GBString
        Dim periodPrice As New GBDouble
        Dim Info As String
        Dim priceperiod As GPricePeriod
        '15/10/2012 Modif bug pour les prix selon périodes
        Dim bDefaultFound As Boolean = False

        ' periodPrice is never given a value; it only supplies the SQL text of a null price for
        ' the price filters of both queries.
        periodPrice.SetNull()
        bDefaultFound = False
        '23/03/2012
        Dim IsDefaultPeriod As Boolean = DefaultPeriod.Value <> "" And (Ticket.DefaultPrice.Value Or LinkedTicket)

        ' IsDefaultPeriod needs a non-empty default code and either the ticket's DefaultPrice flag
        ' or LinkedTicket, with And evaluating both operands; Info only feeds the verbose log.
        Info = "   Ticket : " & Ticket.Code.Value & Ticket.MinUnit.ToString
        Info = Info & "  PriceGroup : " & PriceGroup.Code.Value
        Info = Info & "  Period par défaut : " & DefaultPeriod.Value
        Info = Info & "  Ticket DefaultPrice : " & Ticket.DefaultPrice.Value.ToString

        MLog.Log(TraceLevel.Verbose, Info)

        ' Joins the group to its calendar's period types, their dated periods and the ticket's
        ' prices per period type; the Code column returned is the period type code later compared
        ' with DefaultPeriod.
        req = "SELECT PriceGroup.CompanyCode, PriceGroup.Code as PGCode, PriceGroup.Calendar_Type, PriceGroup.Calendar_Code,"
        req = req & "PriceGroup.Calendar_CompanyCode,PeriodType.Code, Period.StartDate, Period.EndDate,"
        ' Discount groups read their discount columns under the aliases Price and MoreUnitPrice,
        ' so the row reading below uses the same column names for both group types.
        Select Case PriceGroup.PGType
            Case GData.GDeclaration.EPriceGroupType.EPGDiscount

                req = req & "Price.DiscountPrice as Price, Price.DiscountMoreUnitPrice as MoreUnitPrice"

            Case GData.GDeclaration.EPriceGroupType.EPGDescribed

                req = req & "Price.Price, Price.MoreUnitPrice"

        End Select

        req = req & " FROM (((PriceGroup INNER JOIN PeriodType ON"
        req = req & " (PriceGroup.Calendar_CompanyCode = PeriodType.CompanyCode) AND (PriceGroup.Calendar_Code = PeriodType.Calendar_Code)"
        req = req & " AND (PriceGroup.Calendar_Type = PeriodType.Calendar_Type)) INNER JOIN Period ON (PeriodType.Code = Period.PeriodType_Code)"
        req = req & " AND (PeriodType.Calendar_Code = Period.Calendar_Code) AND (PeriodType.Calendar_Type = Period.Calendar_Type)"
        req = req & " AND (PeriodType.CompanyCode = Period.CompanyCode)) INNER JOIN Price ON (PeriodType.Code = Price.PeriodType_Code)"
        req = req & " AND (PeriodType.Calendar_Code = Price.PeriodType_Cal) AND (PeriodType.Calendar_Type = Price.PeriodType_CalType)"
        req = req & " AND (PeriodType.CompanyCode = Price.PeriodType_CompanyCode) AND (PriceGroup.Code = Price.PriceGroup_Code)"
        req = req & " AND (PriceGroup.CompanyCode = Price.PriceGroup_CompanyCode))"

        ' When the group names a ticket group, the extra join keeps only prices whose ticket
        ' belongs to that group.
        If PriceGroup.Group_Code.Value <> "" Then
            req = req & " INNER JOIN GroupTicket ON (PriceGroup.Group_CompanyCode = GroupTicket.Group_CompanyCode)"
            req = req & " AND (Price.Ticket_CompanyCode = GroupTicket.Ticket_CompanyCode) "
            req = req & " AND (Price.Ticket_MinUnit = GroupTicket.Ticket_MinUnit) "
            req = req & " AND (Price.Ticket_Code = GroupTicket.Ticket_Code) "
            req = req & " AND (PriceGroup.Group_Code = GroupTicket.Group_Code) "
            req = req & " AND (PriceGroup.Group_Type = GroupTicket.Group_Type)"
        End If

        ' Filters pin the group, the ticket by code, company and minimum unit, and the group type;
        ' text values go through VBtoSQLEgal, numbers are appended directly.
        req = req & " WHERE PriceGroup.Code" & PriceGroup.Code.VBtoSQLEgal
        req = req & " AND PriceGroup.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
        req = req & " AND Price.Ticket_Code" & Ticket.Code.VBtoSQLEgal
        req = req & " AND Price.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
        req = req & " AND Price.Ticket_MinUnit=" & Ticket.MinUnit
        req = req & " AND PriceGroup.Type=" & PriceGroup.PGType

        Select Case PriceGroup.PGType
            Case GData.GDeclaration.EPriceGroupType.EPGDiscount

                req = req & " AND Price.DiscountPrice<>" & periodPrice.VBtoSQL

            Case GData.GDeclaration.EPriceGroupType.EPGDescribed

                req = req & " AND Price.Price<>" & periodPrice.VBtoSQL

        End Select

        ' Keeps every period overlapping the window: it starts no later than EndDate and ends no
        ' earlier than StartDate. For a window of 1 Dec to 31 Jan, a period from 20 Nov to 5 Dec
        ' is kept even though it starts early; MakeDefaultPeriod trims it.
        req = req & " AND Period.StartDate<=" & New GBDate(EndDate).DateVBtoSQL(GGlobal.GDataGDGlobal_definst.GD.BaseType)
        req = req & " AND Period.EndDate>=" & New GBDate(StartDate).DateVBtoSQL(GGlobal.GDataGDGlobal_definst.GD.BaseType)

        rc = GGlobal.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(req, Resultset)
        MLog.Log(TraceLevel.Verbose, "   " & req & "=====> " & rc.ToString)

        ' On a failed first query list is left untouched, and no padding or type stamp is applied.
        If rc Then
            While Not Resultset.EOF
                '23/03/2012
                If IsDefaultPeriod And Not bDefaultFound Then
                    'On passe ici qu'une fois, concrètement, pour le ticket par défaut
                    PeriodCode.SQLToVB(Resultset.rdoColumns("Code").Value)
                    ' Only the first row of the default period type sets the defaults; once
                    ' bDefaultFound is set, later matches are ignored.
                    If PeriodCode.Value = DefaultPeriod.Value Then
                        list.DefaultPrice.SQLToVB(Resultset.rdoColumns("Price").Value)
                        list.DefaultMoreUnitPrice.SQLToVB(Resultset.rdoColumns("MoreUnitPrice").Value)
                        bDefaultFound = True
                    End If
                End If
                priceperiod = New GPricePeriod
                priceperiod.StartDate.SQLToVB(Resultset.rdoColumns("StartDate").Value)
                priceperiod.EndDate.SQLToVB(Resultset.rdoColumns("EndDate").Value)
                priceperiod.Price.SQLToVB(Resultset.rdoColumns("Price").Value)
                priceperiod.MoreUnitPrice.SQLToVB(Resultset.rdoColumns("MoreUnitPrice").Value)
                ' Keyed by the period start, so two rows with the same start date make
                ' SortedList.Add throw.
                list.Add(priceperiod.StartDate.Value, priceperiod)
                Resultset.MoveNext()

            End While
            MLog.Log(TraceLevel.Verbose, "   List after request")
            MLog.Log(TraceLevel.Verbose, list)
            If Not Resultset Is Nothing Then
                Resultset.Close()
            End If

            '23/03/2012 On n'a pas trouvé le prix par défaut dans la requête (c'est fréquent) => On cherche alors dans tout le calendrier
            '15/10/2012 Modif bug pour les prix selon périodes
            If IsDefaultPeriod And Not bDefaultFound Then
                ' When no period of the default type overlaps the window, the same joins without
                ' Period and without a date filter list the prices of every period type. The
                ' default price is then found even if that period lies outside the window.
                req = "SELECT PeriodType.Code,"

                Select Case PriceGroup.PGType
                    Case GData.GDeclaration.EPriceGroupType.EPGDiscount

                        req = req & "Price.DiscountPrice as Price, Price.DiscountMoreUnitPrice as MoreUnitPrice"

                    Case GData.GDeclaration.EPriceGroupType.EPGDescribed

                        req = req & "Price.Price, Price.MoreUnitPrice"

                End Select

                req = req & " FROM ((PriceGroup INNER JOIN PeriodType ON"
                req = req & " (PriceGroup.Calendar_CompanyCode = PeriodType.CompanyCode) AND (PriceGroup.Calendar_Code = PeriodType.Calendar_Code)"
                req = req & " AND (PriceGroup.Calendar_Type = PeriodType.Calendar_Type)) INNER JOIN Price ON (PeriodType.Code = Price.PeriodType_Code)"
                req = req & " AND (PeriodType.Calendar_Code = Price.PeriodType_Cal) AND (PeriodType.Calendar_Type = Price.PeriodType_CalType)"
                req = req & " AND (PeriodType.CompanyCode = Price.PeriodType_CompanyCode) AND (PriceGroup.Code = Price.PriceGroup_Code)"
                req = req & " AND (PriceGroup.CompanyCode = Price.PriceGroup_CompanyCode))"

                If PriceGroup.Group_Code.Value <> "" Then
                    req = req & " INNER JOIN GroupTicket ON (PriceGroup.Group_CompanyCode = GroupTicket.Group_CompanyCode)"
                    req = req & " AND (Price.Ticket_CompanyCode = GroupTicket.Ticket_CompanyCode) "
                    req = req & " AND (Price.Ticket_MinUnit = GroupTicket.Ticket_MinUnit) "
                    req = req & " AND (Price.Ticket_Code = GroupTicket.Ticket_Code) "
                    req = req & " AND (PriceGroup.Group_Code = GroupTicket.Group_Code) "
                    req = req & " AND (PriceGroup.Group_Type = GroupTicket.Group_Type)"
                End If

                req = req & " WHERE PriceGroup.Code" & PriceGroup.Code.VBtoSQLEgal
                req = req & " AND PriceGroup.CompanyCode" & PriceGroup.CompanyCode.VBtoSQLEgal
                req = req & " AND Price.Ticket_Code" & Ticket.Code.VBtoSQLEgal
                req = req & " AND Price.Ticket_CompanyCode" & Ticket.CompanyCode.VBtoSQLEgal
                req = req & " AND Price.Ticket_MinUnit=" & Ticket.MinUnit
                req = req & " AND PriceGroup.Type=" & PriceGroup.PGType

                Select Case PriceGroup.PGType
                    Case GData.GDeclaration.EPriceGroupType.EPGDiscount

                        req = req & " AND Price.DiscountPrice<>" & periodPrice.VBtoSQL

                    Case GData.GDeclaration.EPriceGroupType.EPGDescribed

                        req = req & " AND Price.Price<>" & periodPrice.VBtoSQL

                End Select

                rc = GGlobal.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(req, Resultset)

                MLog.Log(TraceLevel.Verbose, "   Search default price")
                MLog.Log(TraceLevel.Verbose, "         " & req & "=====> " & rc.ToString)

                ' Here every matching row overwrites the defaults, so the last match wins; if none
                ' matches, the defaults stay null.
                While Not Resultset.EOF
                    PeriodCode.SQLToVB(Resultset.rdoColumns("Code").Value)
                    If PeriodCode.Value = DefaultPeriod.Value Then
                        list.DefaultPrice.SQLToVB(Resultset.rdoColumns("Price").Value)
                        list.DefaultMoreUnitPrice.SQLToVB(Resultset.rdoColumns("MoreUnitPrice").Value)
                    End If
                    Resultset.MoveNext()
                End While
                Info = "         Default price ["
                If list.DefaultPrice.DoubleIsNull Then
                    Info &= "NULL"
                Else
                    Info &= list.DefaultPrice.Value.ToString
                End If
                Info &= "]  More Unit["
                If list.DefaultMoreUnitPrice.DoubleIsNull Then
                    Info &= "NULL"
                Else
                    Info &= list.DefaultMoreUnitPrice.Value.ToString
                End If
                Info &= "]"
                MLog.Log(TraceLevel.Verbose, Info)
                If Not Resultset Is Nothing Then
                    Resultset.Close()
                End If

            End If

            ' Pads the start, the end and the inner gaps of the window with the default prices,
            ' then stamps the group type so Merge knows whether the prices are percentages.
            MakeDefaultPeriod(StartDate, EndDate, list)
            list.Type = PriceGroup.PGType
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Combines an own or discount list with a base list and returns the result, which may be one
    ''' of the inputs itself. The first list's type picks the combination rule in CalculatePrice.
    ''' </summary>
    Private Function Merge(ByVal list As GPricePeriodList, ByVal listBase As GPricePeriodList) As GPricePeriodList
        Dim rc As Boolean = True
        Dim ResultList As GPricePeriodList
        Dim key As Date
        Dim I As Integer

        ' An empty own list returns the base list object as is, with its own defaults and type.
        If list.Count = 0 Then Return listBase
        ' With an empty base, a discount has nothing to reduce, so an empty list comes back; a
        ' sale list is returned unchanged.
        If listBase.Count = 0 Then
            If list.Type = GData.GDeclaration.EPriceGroupType.EPGDiscount Then Return New GPricePeriodList
            Return list
        End If

        'Vérifier si la période sont équivalente
        If list.Count = listBase.Count Then
            For I = 0 To list.Count - 1
                If list.Keys(I) <> listBase.Keys(I) Then
                    rc = False
                    Exit For
                Else
                    If list(list.Keys(I)).EndDate.Value <> listBase(list.Keys(I)).EndDate.Value Then
                        rc = False
                        Exit For
                    End If
                End If
            Next
        Else
            rc = False
        End If

        If rc Then
            'Construire une list de PricePeriod
            ResultList = New GPricePeriodList
            For Each key In list.Keys
                ' For a sale list, a null price is first taken from the base before CalculatePrice
                ' combines the two. A null discount stays null.
                If list(key).MoreUnitPrice.DoubleIsNull AndAlso list.Type <> GData.GDeclaration.EPriceGroupType.EPGDiscount Then
                    list(key).MoreUnitPrice.Value = listBase(key).MoreUnitPrice.Value
                End If
                If list(key).Price.DoubleIsNull AndAlso list.Type <> GData.GDeclaration.EPriceGroupType.EPGDiscount Then
                    list(key).Price.Value = listBase(key).Price.Value
                End If
                ' Discount: base times (100 minus percent) divided by 100, rounded by the main
                ' currency, so 20 off 50.00 gives 40.00, and null if either side is null. Sale:
                ' the own price if above zero, otherwise the base price.
                list(key).Price.Value = CalculatePrice(list(key).Price.Value, listBase(key).Price.Value, False, list.Type = GData.GDeclaration.EPriceGroupType.EPGDiscount)
                list(key).MoreUnitPrice.Value = CalculatePrice(list(key).MoreUnitPrice.Value, listBase(key).MoreUnitPrice.Value, False, list.Type = GData.GDeclaration.EPriceGroupType.EPGDiscount)

                ' ResultList receives the same period objects that list holds, now carrying
                ' combined prices.
                ResultList.Add(key, list(key))
            Next
        Else
            ' MergeLists expects its second list to start no later than its first, so the list
            ' that starts earlier goes second. BaseOn1 then tells which side holds the base
            ' amounts, so percentages are applied to base amounts either way.
            If list.Keys(0) >= listBase.Keys(0) Then
                ' Déterminer la table de base (qui viens de remiser)
                ResultList = MergeLists(list, listBase, False, list.Type = GData.GDeclaration.EPriceGroupType.EPGDiscount)
            Else
                ResultList = MergeLists(listBase, list, True, list.Type = GData.GDeclaration.EPriceGroupType.EPGDiscount)
            End If
        End If
        ' Percentages have been turned into amounts, so the result is always typed as described
        ' prices.
        ResultList.Type = GData.GDeclaration.EPriceGroupType.EPGDescribed

        ' The defaults combine by the same rule, with list on the own or discount side.
        ResultList.DefaultPrice.Value = CalculatePrice(list.DefaultPrice.Value, listBase.DefaultPrice.Value, False, list.Type = GData.GDeclaration.EPriceGroupType.EPGDiscount)
        ResultList.DefaultMoreUnitPrice.Value = CalculatePrice(list.DefaultMoreUnitPrice.Value, listBase.DefaultMoreUnitPrice.Value, False, list.Type = GData.GDeclaration.EPriceGroupType.EPGDiscount)

        Return ResultList

    End Function

    ''' <summary>
    ''' For each list2 period p2, every list1 period overlapping it produces pieces cut at their
    ''' start days, each priced with CalculatePrice(list1 value, p2 value). DateCourante tracks
    ''' midnight after the last piece added. reducedPrice carries a list1 percentage into the
    ''' fallback at the end of each p2.
    ''' </summary>
    Private Function MergeLists(ByVal list1 As GPricePeriodList, ByVal list2 As GPricePeriodList, ByVal BaseOn1 As Boolean, ByVal discount As Boolean) As GPricePeriodList
        '**************************************** *********************************
        ' Déterminer le premier tarif de tous public qui a une période supérieure
        ' ou égale au premier tarif de la table de références des prix.
        ' Les tables traités ne sont pas modifiées
        ' BaseOn1 permet d'identifier la sourche des prix de références
        '**************************************** *********************************
        Dim reducedPrice As New GBasic.GBDouble
        ' Only meaningful while reducedPrice is not null; both are set together.
        Dim reducedMUPrice As Double
        Dim ResultList As New GPricePeriodList
        Dim Period As GPricePeriod
        Dim key As Date
        ' Starts at the current time and is set to midnight of the day after each added piece.
        Dim DateCourante As Date = Now
        ' startnumeric stays null and stands in for the list1 price before list1's first period.
        Dim startnumeric As New GBasic.GBDouble
        startnumeric.SetNull()

        ' Debug.Assert only checks in debug builds; Merge passes the lists in the order that
        ' satisfies it.
        System.Diagnostics.Debug.Assert(list2.Keys(0) <= list1.Keys(0), "Pas normal merge")

        For Each kvp2 As KeyValuePair(Of Date, GPricePeriod) In list2
            'Si la période de fin du premier enregistrement est inférieure
            For Each key In list1.Keys
                ' reducedPrice is cleared for every list1 period, so a value reaches the fallback
                ' only if set in the last inner pass or just before Exit For.
                reducedPrice.SetNull()
                If System.DateTime.Compare(list1(key).EndDate.Value, kvp2.Value.StartDate.Value) < 0 Then
                    'Trop tôt, on passe
                ElseIf System.DateTime.Compare(key, kvp2.Value.EndDate.Value) > 0 Then
                    'Trop tard on arrete
                    If Not discount Then
                        Exit For
                    Else
                        If Not BaseOn1 Then
                            ' For a discount based on list2, the list1 period just before the
                            ' first one past p2 supplies the percentage, looked up by index.
                            reducedPrice.Value = list1(list1.Keys(list1.Keys.IndexOf(key) - 1)).Price.Value
                            reducedMUPrice = list1(list1.Keys(list1.Keys.IndexOf(key) - 1)).MoreUnitPrice.Value
                        End If

                        'Gerer la fin
                        Exit For
                    End If

                Else
                    ' A piece already starts at key, so nothing is added; for a discount based on
                    ' list2 its percentage is kept for the fallback.
                    If ResultList.ContainsKey(key) Then
                        If discount Then
                            If Not BaseOn1 And reducedPrice.DoubleIsNull Then
                                reducedPrice.Value = list1(key).Price.Value
                                reducedMUPrice = list1(key).MoreUnitPrice.Value
                            End If
                        End If
                    ElseIf DateTime.Compare(DateCourante, key) = 0 And DateTime.Compare(DateCourante, kvp2.Key) > 0 Then
                        Dim periodtemp As New GPricePeriod
                        periodtemp.StartDate.Value = key
                        periodtemp.EndDate.Value = list1(key).EndDate.Value
                        periodtemp.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                        periodtemp.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                        ResultList.Add(periodtemp.StartDate.Value, periodtemp)
                        ' Assigning the date text back to a Date drops the time, so an end of 14
                        ' Dec 23:59:59 gives 14 Dec 00:00 and then 15 Dec 00:00.
                        DateCourante = periodtemp.EndDate.Value.ToShortDateString
                        DateCourante = DateCourante.AddDays(1)

                    ElseIf key >= kvp2.Value.StartDate.Value Then
                        ' list1 period starts and ends inside p2. If no piece starts at p2's start
                        ' yet, the part of p2 before key is added first, then the list1 period
                        ' itself.
                        If list1(key).EndDate.Value < kvp2.Value.EndDate.Value Then
                            Period = New GPricePeriod
                            If ResultList.ContainsKey(kvp2.Key) Then
                                Period.StartDate.Value = key
                            Else
                                Period.StartDate.Value = kvp2.Key
                                If System.DateTime.Compare(key, kvp2.Value.StartDate.Value) > 0 Then
                                    ' Midnight of key's day minus one second, so key 15 Dec 10:00
                                    ' gives 14 Dec 23:59:59; this leading piece also takes
                                    ' list1(key)'s price.
                                    Period.EndDate.Value = CType(key.ToShortDateString, Date).AddSeconds(-1)
                                    Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                                    Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                                    ResultList.Add(Period.StartDate.Value, Period)
                                    Period = New GPricePeriod
                                    Period.StartDate.Value = key
                                End If
                            End If
                            Period.EndDate.Value = list1(key).EndDate.Value
                            Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                            Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                            ResultList.Add(Period.StartDate.Value, Period)

                        Else
                            'Couper en deux et créer deux périodes en cas de disconuité
                            Period = New GPricePeriod
                            ' list1 period starts inside p2 and runs to or past its end: the
                            ' result is cut at key's day, and the part from key on ends with p2
                            ' rather than with list1.
                            Period.StartDate.Value = kvp2.Value.StartDate.Value
                            If System.DateTime.Compare(key, kvp2.Value.StartDate.Value) > 0 Then
                                Period.EndDate.Value = CType(key.ToShortDateString, Date).AddSeconds(-1)
                                '///////////////////////
                                ' Début
                                ' Cas où le pricegroup de base démarre plus tard que le pricegroup remiseur ou exclu
                                If list1.IndexOfKey(key) > 0 Then
                                    Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                                    Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                                Else
                                    ' key is list1's first entry, so nothing in list1 covers the
                                    ' start of p2; the null startnumeric is combined with p2
                                    ' instead, which under the discount rule gives null.
                                    Period.Price.Value = CalculatePrice(startnumeric.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                                    Period.MoreUnitPrice.Value = CalculatePrice(startnumeric.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                                End If
                                'Fin
                                '///////////////////////
                                ResultList.Add(Period.StartDate.Value, Period)
                                Period = New GPricePeriod
                                Period.StartDate.Value = key
                            End If
                            Period.EndDate.Value = kvp2.Value.EndDate.Value
                            Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                            Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                            ResultList.Add(Period.StartDate.Value, Period)

                        End If
                        ' Next expected start: midnight after the last piece's end day.
                        DateCourante = CType(Period.EndDate.Value.ToShortDateString, Date)
                        DateCourante = DateCourante.AddDays(1)
                    Else
                        ' list1 period starts before p2 and overlaps it. It is cut at midnight of
                        ' p2's start day, and both the piece before and the piece from p2's start
                        ' to list1's end take the price combined with p2.
                        If list1(key).EndDate.Value < kvp2.Value.EndDate.Value Then
                            Period = New GPricePeriod
                            Period.StartDate.Value = key
                            Period.EndDate.Value = CType(kvp2.Value.StartDate.Value.ToShortDateString, Date).AddSeconds(-1)
                            Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                            Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                            ResultList.Add(Period.StartDate.Value, Period)
                            Period = New GPricePeriod
                            Period.StartDate.Value = kvp2.Value.StartDate.Value
                            Period.EndDate.Value = list1(key).EndDate.Value
                            Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                            Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                            ResultList.Add(Period.StartDate.Value, Period)
                        Else
                            Period = New GPricePeriod
                            Period.StartDate.Value = key
                            Period.EndDate.Value = CType(kvp2.Value.StartDate.Value.ToShortDateString, Date).AddSeconds(-1)
                            Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                            Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                            ResultList.Add(Period.StartDate.Value, Period)
                            Period = New GPricePeriod
                            Period.StartDate.Value = kvp2.Value.StartDate.Value
                            Period.EndDate.Value = list1(key).EndDate.Value
                            Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                            Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                            ResultList.Add(Period.StartDate.Value, Period)
                        End If
                        DateCourante = CType(Period.EndDate.Value.ToShortDateString, Date)
                        DateCourante = DateCourante.AddDays(1)
                    End If

                End If
            Next

            ' Fallback for a list2 period with no piece starting at its start. Sale prices are
            ' copied as they are, unless a list1 period starting earlier covers that start. A
            ' discount is applied only if reducedPrice was set, and otherwise both prices stay null.
            If Not ResultList.ContainsKey(kvp2.Value.StartDate.Value) Then
                Period = New GPricePeriod
                Period.StartDate.Value = kvp2.Value.StartDate.Value
                Period.EndDate.Value = kvp2.Value.EndDate.Value
                If Not discount Then
                    Period.Price.Value = kvp2.Value.Price.Value
                    Period.MoreUnitPrice.Value = kvp2.Value.MoreUnitPrice.Value
                    If Not BaseOn1 Then
                        For Each key In list1.Keys
                            ' Only list1 periods starting before p2 and still running at its start
                            ' count. Each match overwrites the price, so the last one in key order
                            ' wins, and the piece is shortened to that period's end when it ends
                            ' inside p2.
                            If key < kvp2.Value.StartDate.Value AndAlso list1(key).EndDate.Value >= kvp2.Value.StartDate.Value Then
                                If list1(key).EndDate.Value < kvp2.Value.EndDate.Value Then
                                    Period.EndDate.Value = list1(key).EndDate.Value
                                End If
                                Period.Price.Value = CalculatePrice(list1(key).Price.Value, kvp2.Value.Price.Value, BaseOn1, discount)
                                Period.MoreUnitPrice.Value = CalculatePrice(list1(key).MoreUnitPrice.Value, kvp2.Value.MoreUnitPrice.Value, BaseOn1, discount)
                            End If
                        Next
                    End If
                Else
                    If Not reducedPrice.DoubleIsNull Then
                        ' reducedPrice is a list1 percentage and p2 holds the base amount here, so
                        ' BaseOn1 True reduces p2: 40.00 with 25 gives 30.00 after currency
                        ' rounding.
                        Period.Price.Value = CalculatePrice(kvp2.Value.Price.Value, reducedPrice.Value, True, True)
                        Period.MoreUnitPrice.Value = CalculatePrice(kvp2.Value.MoreUnitPrice.Value, reducedMUPrice, True, True)
                    End If
                End If
                ResultList.Add(Period.StartDate.Value, Period)
                ' When the piece was shortened to a list1 end, the rest of p2 is added from one
                ' second later with p2's own prices, and DateCourante follows that tail.
                If Period.EndDate.Value < kvp2.Value.EndDate.Value Then
                    Dim tail As New GPricePeriod
                    tail.StartDate.Value = Period.EndDate.Value.AddSeconds(1)
                    tail.EndDate.Value = kvp2.Value.EndDate.Value
                    tail.Price.Value = kvp2.Value.Price.Value
                    tail.MoreUnitPrice.Value = kvp2.Value.MoreUnitPrice.Value
                    ResultList.Add(tail.StartDate.Value, tail)
                    Period = tail
                End If
                DateCourante = CType(Period.EndDate.Value.ToShortDateString, Date)
                DateCourante = DateCourante.AddDays(1)
            End If
        Next
        MergeLists = ResultList
    End Function

    ''' <summary>
    ''' d1 comes from list1 and d2 from list2, and BaseOn1 says which side is the base. Discount: a
    ''' null side gives null, otherwise the base is reduced by the other side as a percentage and
    ''' rounded symmetrically by the main currency. Sale: the non-base side wins when above zero,
    ''' otherwise the base value is returned as it is.
    ''' </summary>
    Private Function CalculatePrice(ByVal d1 As Double, ByVal d2 As Double, ByVal BaseOn1 As Boolean, ByVal discount As Boolean) As Double
        Dim numeric As New GBasic.GBDouble
        numeric.SetNull()

        If discount Then
            If d1 = numeric.Value Or d2 = numeric.Value Then
                Return numeric.Value
            Else
                If BaseOn1 Then
                    ' Base on d1: d1 = 80.00 and d2 = 10 give 80 times 90 divided by 100, which is
                    ' 72.00.
                    Return GGlobal.GDataGDGlobal_definst.GD.MainCurrency.CalculateBusinessAmount(d1 * (100 - d2) / 100, GData.GDeclaration.ERoundMode.ERMSymetric)
                Else
                    Return GGlobal.GDataGDGlobal_definst.GD.MainCurrency.CalculateBusinessAmount(d2 * (100 - d1) / 100, GData.GDeclaration.ERoundMode.ERMSymetric)
                End If
            End If
        Else
            If BaseOn1 Then
                If d2 > 0 Then
                    Return d2
                End If
                Return d1
            Else
                If d1 > 0 Then
                    Return d1
                End If
                Return d2
            End If

        End If

    End Function

    Private Sub ExtandPrice(ByVal Ticket As GTmpTicket, ByRef list As GPricePeriodList)
        '  Cette methode calcul le prix de la durée d'utilisation
        '  Le prix propre au ticket doit être fixé et non nul.
        '  Pour les ticket ne donnant pas la gamme tarifaire
        '  Pas de calcul si Usage = MinUnit
        If Ticket.MinUnit = Ticket.Usage Then Exit Sub

        ' Each period is updated in place through CalculateExtension; only values change, so the
        ' sorted keys stay valid during the For Each.
        For Each kvp As KeyValuePair(Of Date, GPricePeriod) In list
            CalculateExtension(Ticket, kvp.Value)
        Next
    End Sub

    ''' <summary>
    ''' Unpriced periods are skipped. Without a per-unit price the price scales proportionally, so
    ''' 30.00 with MinUnit 1 and Usage 3 gives 90.00 rounded by the main currency. With one, each
    ''' unit beyond MinUnit adds it unrounded: 30.00 plus (3 minus 1) times 12.00 gives 54.00.
    ''' </summary>
    Private Sub CalculateExtension(ByVal Ticket As GTmpTicket, ByRef Priceperiod As GPricePeriod)
        If Priceperiod.Price.DoubleIsNull Then Exit Sub
        If Priceperiod.MoreUnitPrice.DoubleIsNull Then
            Priceperiod.Price.Value = GGlobal.GDataGDGlobal_definst.GD.MainCurrency.CalculateBusinessAmount(Priceperiod.Price.Value * Ticket.Usage / Ticket.MinUnit, GData.GDeclaration.ERoundMode.ERMSymetric)
        Else
            Priceperiod.Price.Value += (Ticket.Usage - Ticket.MinUnit) * Priceperiod.MoreUnitPrice.Value
        End If
    End Sub


    ''' <summary>
    ''' Three passes over the start-ordered list: join neighbours with equal prices, drop unpriced
    ''' periods (stretching the one before for certain controlled passes), then end each period one
    ''' second before a next start that touches or overlaps it. Removals are gathered in a
    ''' Collection and applied after each pass, because a SortedList cannot change while it is
    ''' enumerated.
    ''' </summary>
    Private Sub Compact(ByVal ValidityType As GSDControl.GDeclaration.ELawControl, ByVal Ticket As GTmpTicket, ByRef list As GPricePeriodList)
        Dim keypp, key As Date
        Dim copypp As GPricePeriod = Nothing
        Dim retreivecopy As Boolean
        Dim col As New Collection

        ' With fewer than two periods nothing is joined or removed, so a lone unpriced period is
        ' kept.
        If list.Count < 2 Then Exit Sub
        '
        'ETAPE 1 : fusionner
        For Each kvp As KeyValuePair(Of Date, GPricePeriod) In list
            keypp = kvp.Key
            retreivecopy = False
            If Not copypp Is Nothing Then
                ' copypp is the head of the current run. A following period with the same two
                ' prices that starts less than one hour after the head's end, or before it, is
                ' absorbed by stretching the head's end and is marked for removal, so an end at 14
                ' Dec 23:59:59 and a start at 15 Dec 00:00 join.
                If copypp.Price.Value = kvp.Value.Price.Value _
                    AndAlso copypp.MoreUnitPrice.Value = kvp.Value.MoreUnitPrice.Value _
                    AndAlso kvp.Value.StartDate.Value.Subtract(copypp.EndDate.Value) < New TimeSpan(0, 1, 0, 0, 0) Then
                    list(copypp.StartDate.Value).EndDate.Value = kvp.Value.EndDate.Value
                    col.Add(keypp)
                    retreivecopy = True
                End If
            End If
            ' The head only moves on when a period is not absorbed, so a run of equal periods
            ' collapses into its first one.
            If retreivecopy = False Then
                copypp = list(keypp)
            End If
        Next

        For Each key In col
            list.Remove(key)
        Next

        'On vide Copypp pour la prochaine étape
        copypp = Nothing
        col = New Collection
        ' ETAPE 2 : supprimer les périodes sans prix
        For Each kvp As KeyValuePair(Of Date, GPricePeriod) In list
            keypp = kvp.Key
            If Not copypp Is Nothing Then
                ' A period with neither price is removed. If the ticket is controlled, the
                ' validity is one of the two listed pass types and prorata pricing is off, the
                ' period before it first runs Usage minus 1 days longer, so Usage 6 turns an end
                ' of 20 Dec 23:59:59 into 25 Dec 23:59:59.
                If kvp.Value.Price.DoubleIsNull AndAlso kvp.Value.MoreUnitPrice.DoubleIsNull Then
                    If Ticket.IsControlled And _
                       (ValidityType = GSDControl.GDeclaration.ELawControl.PASSEIZEDEBUTANT Or _
                        ValidityType = GSDControl.GDeclaration.ELawControl.PASSEIZEJEUNE) And _
                       Not Ticket.ProrataPrice.Value Then
                        list(copypp.StartDate.Value).EndDate.Value = list(copypp.StartDate.Value).EndDate.Value.AddDays(Ticket.Usage - 1)
                        Dim index As Integer = list.Keys.IndexOf(keypp)
                        If index < list.Keys.Count - 1 Then
                            ' If the stretched end passes the start of the period after the
                            ' removed one, it is pulled back to one second before the removed
                            ' period's start.
                            If list(copypp.StartDate.Value).EndDate.Value > list(list.Keys(index + 1)).StartDate.Value Then
                                list(copypp.StartDate.Value).EndDate.Value = kvp.Value.StartDate.Value.AddSeconds(-1)
                            End If
                        End If

                    End If
                    col.Add(keypp)
                End If
            Else
                ' The first period has no predecessor to stretch, so it is only removed when
                ' unpriced.
                If kvp.Value.Price.DoubleIsNull AndAlso kvp.Value.MoreUnitPrice.DoubleIsNull Then
                    col.Add(keypp)
                End If
            End If
            ' copypp follows every entry, including ones already marked for removal.
            copypp = list(keypp)
        Next
        For Each key In col
            list.Remove(key)
        Next

        'ETAPE 3 : Traiter les chevauchements ?
        copypp = Nothing
        For Each kvp As KeyValuePair(Of Date, GPricePeriod) In list
            keypp = kvp.Key
            If Not copypp Is Nothing Then
                ' The next start is less than one hour after the previous end, or before it, so
                ' the previous end moves to one second before that start. A previous end of 25 Dec
                ' 23:59:59 and a next start of 22 Dec 00:00 give 21 Dec 23:59:59.
                If kvp.Value.StartDate.Value.Subtract(copypp.EndDate.Value) < New TimeSpan(0, 1, 0, 0, 0) Then
                    list(copypp.StartDate.Value).EndDate.Value = kvp.Value.StartDate.Value.AddSeconds(-1)
                End If
            End If
            copypp = list(keypp)
        Next

    End Sub

    ''' <summary>
    ''' Fits the list to exactly StartDate..EndDate. It builds a whole-window period from the
    ''' defaults when the list is empty, prepends one before the first start, clips or drops periods
    ''' sticking out of either end, appends one after the last end and fills gaps over six hours.
    ''' Fillers take the default prices, or stay null when no default was found.
    ''' </summary>
    Private Sub MakeDefaultPeriod(ByVal StartDate As Date, ByVal EndDate As Date, ByRef list As GPricePeriodList)
        Dim pp1 As GPricePeriod
        Dim ppprec As GPricePeriod = Nothing
        Dim keypp As Date
        Dim listtoadd As New GPricePeriodList

        ' With no rows and no default there is nothing to build from, so the list stays empty.
        If list.Count = 0 And list.DefaultPrice.DoubleIsNull And list.DefaultMoreUnitPrice.DoubleIsNull Then Exit Sub

        If list.Count = 0 Then
            pp1 = New GPricePeriod
            pp1.StartDate.Value = StartDate
            pp1.EndDate.Value = EndDate
            If Not list.DefaultPrice.DoubleIsNull Then
                pp1.Price.Value = list.DefaultPrice.Value
            End If
            If Not list.DefaultMoreUnitPrice.DoubleIsNull Then
                pp1.MoreUnitPrice.Value = list.DefaultMoreUnitPrice.Value
            End If
            list.Add(StartDate, pp1)
        End If

        ''Ajouter une période avec la période par défaut au début de la gestion du prix
        If list.Keys(0) > StartDate Then
            ' The leading filler ends one second before the first period, so a first start of 5
            ' Dec 00:00 gives an end of 4 Dec 23:59:59.
            pp1 = New GPricePeriod
            pp1.StartDate.Value = StartDate
            pp1.EndDate.Value = list(list.Keys(0)).StartDate.Value.AddSeconds(-1)
            If Not list.DefaultPrice.DoubleIsNull Then
                pp1.Price.Value = list.DefaultPrice.Value
            End If
            If Not list.DefaultMoreUnitPrice.DoubleIsNull Then
                pp1.MoreUnitPrice.Value = list.DefaultMoreUnitPrice.Value
            End If
            list.Add(StartDate, pp1)
        End If

        ' Periods starting before the window are removed, and one still running after StartDate is
        ' re-added as a copy starting at StartDate. A window opening 1 Dec and a period from 20
        ' Nov to 5 Dec 23:59:59 leave 1 Dec to 5 Dec 23:59:59.
        keypp = list.Keys(0)
        Do While keypp < StartDate
            If DateTime.Compare(list(keypp).EndDate.Value, StartDate) > 0 Then
                pp1 = New GPricePeriod
                pp1.StartDate.Value = StartDate
                pp1.EndDate.Value = list(keypp).EndDate.Value
                pp1.Price.Value = list(keypp).Price.Value
                pp1.MoreUnitPrice.Value = list(keypp).MoreUnitPrice.Value
                list.Add(StartDate, pp1)
            End If
            list.Remove(keypp)
            keypp = list.Keys(0)
        Loop

        'Ajouter une période au délà de la gestion du prix
        ppprec = list(list.Keys(list.Keys.Count - 1))
        If System.DateTime.Compare(ppprec.EndDate.Value, EndDate) < 0 Then
            pp1 = New GPricePeriod
            ' The trailing filler starts at midnight after the last end's day, so an end of 20 Jan
            ' 23:59:59 gives 21 Jan 00:00, and runs to EndDate.
            pp1.StartDate.Value = CType(ppprec.EndDate.Value.ToShortDateString, Date).AddDays(1)
            pp1.EndDate.Value = EndDate
            If Not list.DefaultPrice.DoubleIsNull Then
                pp1.Price.Value = list.DefaultPrice.Value
            End If
            If Not list.DefaultMoreUnitPrice.DoubleIsNull Then
                pp1.MoreUnitPrice.Value = list.DefaultMoreUnitPrice.Value
            End If
            list.Add(pp1.StartDate.Value, pp1)
        End If
        ' Periods ending after EndDate are clipped to it when they start before it and removed
        ' when they start at or after it; the loop then rechecks the new last entry.
        keypp = list.Keys(list.Keys.Count - 1)
        Do While System.DateTime.Compare(list(keypp).EndDate.Value, EndDate) > 0
            If DateTime.Compare(keypp, EndDate) < 0 Then
                pp1 = New GPricePeriod
                pp1.StartDate.Value = keypp
                pp1.EndDate.Value = EndDate
                pp1.Price.Value = list(keypp).Price.Value
                pp1.MoreUnitPrice.Value = list(keypp).MoreUnitPrice.Value
                list.Remove(keypp)
                list.Add(keypp, pp1)
            Else
                list.Remove(keypp)
            End If
            keypp = list.Keys(list.Keys.Count - 1)
        Loop

        'Vérifier s'il y a des disconuités
        If list.Count < 2 Then Exit Sub

        For Each kvp As KeyValuePair(Of Date, GPricePeriod) In list
            keypp = kvp.Key
            If Not ppprec Is Nothing Then
                ' A gap over six hours between neighbours gets a default filler from midnight
                ' after the previous end's day to one second before the next start. Ends of 10 Jan
                ' 23:59:59 and a start of 15 Jan 00:00 give 11 Jan 00:00 to 14 Jan 23:59:59;
                ' fillers wait in listtoadd because the list cannot change while enumerated.
                If kvp.Value.StartDate.Value.Subtract(ppprec.EndDate.Value) > New TimeSpan(0, 6, 0, 0, 0) Then
                    pp1 = New GPricePeriod
                    pp1.StartDate.Value = CType(ppprec.EndDate.Value.ToShortDateString, Date)
                    pp1.StartDate.Value = pp1.StartDate.Value.AddDays(1)
                    pp1.EndDate.Value = kvp.Value.StartDate.Value.AddSeconds(-1)
                    If Not list.DefaultPrice.DoubleIsNull Then
                        pp1.Price.Value = list.DefaultPrice.Value
                    End If
                    If Not list.DefaultMoreUnitPrice.DoubleIsNull Then
                        pp1.MoreUnitPrice.Value = list.DefaultMoreUnitPrice.Value
                    End If
                    listtoadd.Add(pp1.StartDate.Value, pp1)
                End If
            End If
            ppprec = list(keypp)
        Next

        ' Fresh copies of the collected fillers are inserted, keyed by their start dates.
        For Each kvp As KeyValuePair(Of Date, GPricePeriod) In listtoadd
            pp1 = New GPricePeriod
            pp1.StartDate.Value = kvp.Value.StartDate.Value
            pp1.EndDate.Value = kvp.Value.EndDate.Value
            pp1.Price.Value = kvp.Value.Price.Value
            pp1.MoreUnitPrice.Value = kvp.Value.MoreUnitPrice.Value
            list.Add(pp1.StartDate.Value, pp1)
        Next

    End Sub

    ''' <summary>
    ''' Records the error with this module's name, so the message names MPricing and the calling
    ''' method.
    ''' </summary>
    Private Sub InitError(ByVal errNum As GGlobal.EPublishMessages, ByVal Info As String, ByVal methodName As String)
        GGlobal.InitError(errNum, Info, "MPricing", methodName)
    End Sub
#End Region

End Module
