' Caches ticket prices per date, price group, ticket and usage, loads the ticket keys a price
' group offers on the current cash desk model, and keeps the ticket bound to each printer support.
' LoadTickets builds one of two queries and hands it to LoadTicketsWithReq, which fills a
' caller-owned collection with code-plus-usage keys. Price categories built for the sale-enabled
' price groups read those keys back later. The price cache lives until ResetCollPriceLinkTicket is
' called, and GetCaution finds nothing until LoadCautions has run.
Option Strict Off
Option Explicit On


Imports GData
Imports GBasic

Friend Class GMTicket

    Private collCautions As GCollectionGTicket
    ''' <summary>
    ''' Price cache keyed as in FindPriceLinkTicket; a stored -1 records a lookup that found no
    ''' price.
    ''' </summary>
    Private collPriceLinkTicket As GCollectionDouble

    Sub New()
        collCautions = New GCollectionGTicket
        collPriceLinkTicket = New GCollectionDouble
    End Sub

    Public Sub ResetCollPriceLinkTicket()
        collPriceLinkTicket = New GCollectionDouble
    End Sub

    ''' <summary>
    ''' Returns True, and sets price, only when a price is known. The first call for a key queries
    ''' the price group and caches the result, so later calls for the same date, group, ticket and
    ''' usage skip the query. A fresh miss sets price to -1, while a cached miss returns False and
    ''' leaves price unchanged.
    ''' </summary>
    Public Function FindPriceLinkTicket( _
            ByVal PriceGroup As GPriceGroup, _
            ByVal Ticket As GTicket, _
            ByVal Usage As Short, _
            ByVal DateVal As GBDate, _
            ByRef price As Double) _
            As Boolean

        Dim myGBDouble As New GBDouble
        Dim bPriceFound As Boolean
        Dim SKey As String

        ' The key is the date value, the group code, an underscore, the ticket code and the usage:
        ' group PG1, ticket T10 and usage 2 give the date value followed by PG1_T102.
        SKey = DateVal.Value & PriceGroup.Code.Value & "_" & Ticket.Code.Value & Usage

        ' A missing key makes Item raise, so the error number is the only hit test.
        On Error Resume Next
        myGBDouble.Value = collPriceLinkTicket.Item(SKey)
        bPriceFound = (Err.Number = 0)
        On Error GoTo 0
        If bPriceFound Then
            If myGBDouble.Value >= 0 Then
                price = myGBDouble.Value
                FindPriceLinkTicket = True
            End If
            Exit Function
        End If

        ' Looks the price up in the main currency and stores -1 when nothing is found, so a failed
        ' lookup is not repeated either.
        bPriceFound = PriceGroup.FindPriceWithDate(Ticket, Usage, GD.MainCurrency.Code, DateVal, myGBDouble, False)
        If Not bPriceFound Then
            myGBDouble.Value = -1
        End If

        collPriceLinkTicket.Add(myGBDouble.Value, SKey)
        price = myGBDouble.Value
        FindPriceLinkTicket = bPriceFound

        Exit Function


    End Function


    ''' <summary>
    ''' Fills collTickets with the group's tickets whose usage equals their minimum unit, limited to
    ''' the current cash desk model. With no group code it takes every such ticket of the group's
    ''' company; otherwise it joins GroupTicket on code, minimum unit and company. Both queries
    ''' order by code then usage, and the load time is traced in milliseconds.
    ''' </summary>
    Public Function LoadTickets(ByVal ThePriceGroup As GPriceGroup, _
    ByRef collTickets As GCollectionString) _
    As Boolean

        Dim ReqTicketCode As String
        Dim bRet As Boolean
        Dim nStartTime As Date
        Const LoadTraceLevel As SelraLia.TraceLevel = SelraLia.TraceLevel.Info
        Const TraceTemplate As String = "LoadTicketsWithReq <{0}> : {1:F0} ms"

        If ThePriceGroup.Group_Code.Value = "" Then
            ReqTicketCode = " SELECT Ticket_Code, Ticket_Usage"
            ReqTicketCode = ReqTicketCode & " FROM TmpCDMTicket "
            ' VBtoSQLEgal is appended right after the column name, so it supplies the comparison
            ' as well as the value, unlike the explicit '=' used with VBtoSQL for PriceGroup_Sale.
            ReqTicketCode = ReqTicketCode & " WHERE Ticket_CompanyCode" & ThePriceGroup.CompanyCode.VBtoSQLEgal
            ReqTicketCode = ReqTicketCode & " AND CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
            ReqTicketCode = ReqTicketCode & " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal

            ReqTicketCode = ReqTicketCode & " AND Ticket_Usage = Ticket_MinUnit"
            ReqTicketCode = ReqTicketCode & " ORDER BY Ticket_Code, Ticket_Usage"
        Else
            ReqTicketCode = " SELECT TmpCDMTicket.Ticket_Code , TmpCDMTicket.Ticket_CompanyCode, TmpCDMTicket.Ticket_MinUnit, TmpCDMTicket.Ticket_Usage"
            ReqTicketCode = ReqTicketCode & " FROM TmpCDMTicket,GroupTicket "
            ReqTicketCode = ReqTicketCode & " WHERE TmpCDMTicket.Ticket_CompanyCode" & ThePriceGroup.CompanyCode.VBtoSQLEgal
            ReqTicketCode = ReqTicketCode & " AND GroupTicket.Group_Type" & ThePriceGroup.Group_Type.VBtoSQLEgal
            ReqTicketCode = ReqTicketCode & " AND GroupTicket.Group_Code" & ThePriceGroup.Group_Code.VBtoSQLEgal
            ReqTicketCode = ReqTicketCode & " AND GroupTicket.Ticket_Code=TmpCDMTicket.Ticket_Code "
            ReqTicketCode = ReqTicketCode & " AND GroupTicket.Ticket_MinUnit=TmpCDMTicket.Ticket_MinUnit"
            ReqTicketCode = ReqTicketCode & " AND GroupTicket.CompanyCode=TmpCDMTicket.Ticket_CompanyCode"
            ReqTicketCode = ReqTicketCode & " AND TmpCDMTicket.CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
            ReqTicketCode = ReqTicketCode & " AND TmpCDMTicket.CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal

            ReqTicketCode = ReqTicketCode & " AND TmpCDMTicket.Ticket_Usage = TmpCDMTicket.Ticket_MinUnit"
            ReqTicketCode = ReqTicketCode & " ORDER BY TmpCDMTicket.Ticket_Code, TmpCDMTicket.Ticket_Usage"
        End If

        nStartTime = DateTime.Now
        bRet = LoadTicketsWithReq(ReqTicketCode, collTickets)
        Trace(LoadTraceLevel, TraceTemplate, ThePriceGroup.Code.Value, (Date.Now.Subtract(nStartTime)).TotalMilliseconds)
        Return bRet
    End Function


    ''' <summary>
    ''' collTickets is replaced before the query runs, so on failure the caller holds an empty
    ''' collection. Each row adds its ticket code followed by its usage as both key and value: T10
    ''' with usage 2 becomes T102.
    ''' </summary>
    Private Function LoadTicketsWithReq(ByVal req As String, ByRef collTickets As GCollectionString) As Boolean

        Dim Rs As GMDBResultSet

        Dim MyUsage As Short
        Dim MyTicketCode As GBString
        Dim TickKey As String

        Rs = Nothing

        MyTicketCode = New GBString
        collTickets = New GCollectionString


        If Not GD.ExecuteQueryWithResultNoNbr(req, Rs) Then
            LogGError("LoadTicketsWithReq")
            Return False
        End If

        Do While Not Rs.EOF

            MyTicketCode.SQLToVB(Rs.rdoColumns("Ticket_Code"))
            MyUsage = Rs.rdoColumns("Ticket_Usage").Value
            TickKey = MyTicketCode.Value & CStr(MyUsage)
            collTickets.Add(TickKey, TickKey)

            Rs.MoveNext()
        Loop

        Rs.Close()

        Return True

    End Function


    ''' <summary>
    ''' Takes the best label for the language; when bDTAMode is off, each '|' becomes a line break.
    ''' </summary>
    Public Function FindILabel(ByVal lang As ELanguageAutomat, ByVal Ticket As GTicket) As String
        Dim lv As GLabelView = GTicket.FindBestLabel(Ticket, GGlobal.ConvertLanguageToGData(lang))
        If Not bDTAMode Then
            lv.Label = lv.Label.Replace("|", vbNewLine)
        End If
        Return lv.Label
    End Function

    ''' <summary>
    ''' Rebuilds the table from printer ticket supports, skipping supports without a ticket code and
    ''' tickets that cannot be found; entries are keyed by support code.
    ''' </summary>
    Public Sub LoadCautions()
        collCautions = New GCollectionGTicket

        For Each myPrintSupport As GPrintSupport In GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.PrinterTicket)
            If myPrintSupport.Support.Ticket_Code.Value = "" Then Continue For
            Dim myTicket As GTicket = GDataProxy.GetTicket(myPrintSupport.Support.Ticket_CompanyCode, _
                        myPrintSupport.Support.Ticket_Code, myPrintSupport.Support.Ticket_MinUnit.Value)
            If myTicket Is Nothing Then Continue For
            collCautions.Add(myTicket, myPrintSupport.Support.Code.Value)
        Next

    End Sub

    ''' <summary>
    ''' Returns Nothing when no ticket is stored for the support code, because the lookup error is
    ''' swallowed.
    ''' </summary>
    Public Function GetCaution(ByVal SSupportCode As String) As GTicket
        On Error Resume Next
        Return collCautions.Item(SSupportCode)
    End Function

    ''' <summary>
    ''' Builds a category for each sale-enabled price group of the cash desk model, excluding the
    ''' reserved group and groups not flagged for sale; each new category loads its own tickets.
    ''' Returns Nothing, not an empty list, when the query fails or a listed group cannot be found,
    ''' and closes the result set first in the latter case.
    ''' </summary>
    Public Function LoadCashDeskModelPriceCategories(ByVal context As EContext) As List(Of GPriceCategory)
        Dim listPriceCategories As New List(Of GPriceCategory)
        Dim ReqPriceGroup As String = "SELECT PriceGroup_Code"
        ReqPriceGroup &= " FROM TmpCDMPriceGroup"
        ReqPriceGroup &= " WHERE PriceGroup_CompanyCode" & UI.CompanyCode.VBtoSQLEgal
        ReqPriceGroup &= " AND PriceGroup_Code" & GD.ReservedPriceGroup.VBtoSQLDiff
        ReqPriceGroup &= " AND PriceGroup_Sale=" & New GBBoolean(True).VBtoSQL(GD.BaseType)
        ReqPriceGroup &= " AND CashDeskModel_CompanyCode" & UI.CashDeskModel.CompanyCode.VBtoSQLEgal
        ReqPriceGroup &= " AND CashDeskModel_Code" & UI.CashDeskModel.Code.VBtoSQLEgal

        Dim RsPriceGroup As GMDBResultSet = Nothing
        If Not (GD.ExecuteQueryWithResultNoNbr(ReqPriceGroup, RsPriceGroup)) Then
            Return Nothing
        End If

        Do Until RsPriceGroup.EOF
            Dim priceGroupCode As New GBString(RsPriceGroup.rdoColumns("PriceGroup_Code").Value)
            Dim priceGroup As New GPriceGroup
            If Not (GD.FindPriceGroup(UI.CompanyCode, priceGroupCode, priceGroup)) Then
                RsPriceGroup.Close()
                Return Nothing
            End If
            If GDTA.IsPriceGroupSaleEnabled(priceGroup) Then
                Dim priceCategory As New GPriceCategory(context, Nothing, priceGroup)
                listPriceCategories.Add(priceCategory)
            End If
            RsPriceGroup.MoveNext()
        Loop
        RsPriceGroup.Close()

        Return listPriceCategories
    End Function

End Class
