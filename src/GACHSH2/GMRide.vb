' Queries the HSH2 handshake service for a card's ride transactions and for counters, and turns
' the answers into view objects. GetRideHistory and GetRideForInvoicing each build a GHS2Request
' with transaction inquiries and send it with a shared timeout. They then walk the answer's nested
' inquiry, ticket, permission and transaction lists. Each transaction they pick goes through
' AddView, which applies the ride filter and inserts the view in ride-date order. GetCounters
' sends its own counter inquiry and keeps the counters whose type is in the requested flags. A
' failed send or a null answer gives Nothing rather than an empty result.
Option Strict On
Option Explicit On
Imports GSDControl
Imports GBasic
Imports GData
Imports GHandShake

Friend Class GMRide
    Dim m_AC As GAccessControlHSH2

    ''' <summary>
    ''' Message indexes used with message group 2 to label a ride as entry (1) or exit (2).
    ''' </summary>
    Private Enum ELabel
        EEntry = 1
        EExit
    End Enum

    Public Sub New(ByVal AccessControl As GAccessControlHSH2)
        m_AC = AccessControl
    End Sub

    Private Perm_Credit As Hashtable
    ''' <summary>
    ''' Timeout passed to Send by both ride queries: 60 * 1000 = 60000. GetCounters uses Send's
    ''' default instead.
    ''' </summary>
    Private Const GET_RIDE_TIME_OUT As Integer = 60 * 1000
    ''' <summary>
    ''' Returns all rides of one card between the two dates, oldest first, or Nothing when the send
    ''' fails or no answer comes back. The inquiry asks for not-invoiced transactions with
    ''' permission details, and IncludeErroneous adds the erroneous-transactions flag to these
    ''' options.
    ''' </summary>
    Public Function GetRideHistory(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal RideFilter As GSDControl.GRideFilter, ByVal IncludeErroneous As Boolean) As GCollectionGRideView
        Dim Coding As GHandShake.GGlobal.EACHS2Coding
        Dim HSH2Request As New GHS2Request(CompanyCode)
        Dim RideViews As New GCollectionGRideView
        Dim TransactionData As GHandShake.GHSHData
        Dim RequestSuccess As Boolean
        Dim Upid As String
        Perm_Credit = New Hashtable
        Dim UTID As String = GHandShake.GGlobal.MakeUTID(RideFilter.CardSerialNumber)
        Coding = GHandShake.GGlobal.MakeCoding(RideFilter.CardSerialNumber)

        ' An empty permission id is sent as Nothing rather than as an empty string; a filled id
        ' limits the inquiry to that permission.
        If RideFilter.PermissionId = "" Then
            Upid = Nothing
        Else
            Upid = RideFilter.PermissionId
        End If

        Dim inquiryOption As GHandShake.GGlobal.EACHS2InquiryOption = GHandShake.GGlobal.EACHS2InquiryOption.EIO_NOT_INVOICED Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_INQUIRY_PERMISSIONS Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_TEST_PERMISSIONS Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_INQUIRY_TRANSACTIONS
        If IncludeErroneous Then inquiryOption = inquiryOption Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_ERRONEOUS_TRANSACTIONS
        HSH2Request.AddInquiryTransactions(Coding, UTID, inquiryOption, New GBDate(StartDate), New GBDate(EndDate), Upid)
        RequestSuccess = HSH2Request.Send(GET_RIDE_TIME_OUT)
        TransactionData = HSH2Request.GetAnswer()
        ' Success needs both a sent request and a non-null answer; if either is missing, the
        ' function returns Nothing below.
        RequestSuccess = RequestSuccess AndAlso TransactionData IsNot Nothing

        ' GetAllRides always returns True, so the result depends only on the request.
        If RequestSuccess AndAlso GetAllRides(CompanyCode, RideFilter, TransactionData, RideViews) Then
            Return RideViews
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Selects invoicing rides in the case where each permission's UPId must first be mapped
    ''' through Upids to its filter's key in FilterIndex. In Entry mode only the first transaction
    ''' flagged FirstEntry is kept for each permission; in the other mode every transaction flagged
    ''' FirstDayEntry is kept.
    ''' </summary>
    Private Function GetRides(ByVal CompanyCode As String, ByVal FilterIndex As Hashtable, ByVal Upids As GCollectionString, ByVal TransactionData As GHandShake.GHSHData, ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, ByRef RideViews As GCollectionGRideView) As Boolean
        Dim Inquiry As GHandShake.GInquiry
        Dim Ticket As GHandShake.GTicket
        Dim Perm As GHandShake.GPermission
        Dim Transac As GHandShake.GTransaction
        Inquiry = TransactionData.GetFirstInquiry()
        Do While Not Inquiry Is Nothing
            Ticket = Inquiry.GetFirstTicket()
            Do While Not Ticket Is Nothing
                Perm = Ticket.GetFirstPermission()
                Do While Not Perm Is Nothing
                    Transac = Perm.GetFirstTransaction()
                    Do While Not Transac Is Nothing
                        If Mode = IRide.RideForInvoicingModeEnum.Entry Then
                            If Not Transac.Venue.FirstEntry Then
                                Transac = Perm.GetNextTransaction()
                                Continue Do
                            End If
                            AddView(CompanyCode, Transac, CType(FilterIndex.Item(Upids.Item(Perm.UPId)), GSDControl.GRideFilter), Perm, RideViews)
                            ' Exit Do leaves only the transaction loop, so the walk goes on with
                            ' the next permission.
                            Exit Do 'for first entry we add only the entry info
                        Else
                            If Transac.Venue.FirstDayEntry Then
                                AddView(CompanyCode, Transac, CType(FilterIndex.Item(Upids.Item(Perm.UPId)), GSDControl.GRideFilter), Perm, RideViews)
                            End If
                        End If
                        Transac = Perm.GetNextTransaction()
                    Loop
                    Perm = Ticket.GetNextPermission()
                Loop
                Ticket = Inquiry.GetNextTicket()
            Loop
            Inquiry = TransactionData.GetNextInquiry()
        Loop
    End Function

    ''' <summary>
    ''' Builds one GRideView for a transaction and inserts it into RideViews, or silently drops it.
    ''' A view is dropped when the filter's permission id differs from the UPId, or when a
    ''' Price_Group or Product property conflicts with a non-empty filter value. It is also dropped
    ''' when reading the properties throws, or when a non-zero status has no message text.
    ''' </summary>
    Private Sub AddView(ByVal CompanyCode As String, ByVal Transac As GHandShake.GTransaction, ByVal Filter As GSDControl.GRideFilter, ByVal Perm As GHandShake.GPermission, ByVal RideViews As GCollectionGRideView)
        Dim View As New GRideView
        Dim PermData As New GACHS2G7Data
        Dim i As Integer
        Dim j As Integer = -1

        Dim ShortProduct As Short

        ' These filter values are defaults; the property loop below replaces them with the
        ' permission's own values when they are present.
        View.PriceGroupCode = Filter.PriceGroupCode
        View.TicketCode = Filter.TicketCode
        View.Usage = Filter.Usage
        View.Voucher = Filter.Voucher

        View.PermissionId = Filter.PermissionId

        If Filter.PermissionId <> Perm.UPId Then Exit Sub

        Try
            Dim propertyType As String
            Dim prop As GHandShake.GTSProperty
            Dim code As String
            prop = Perm.GetFirstTSProperty()
            Do While Not prop Is Nothing
                propertyType = prop.TType
                If propertyType = "Price_Group" Then
                    If Not Filter.PriceGroupCode Is Nothing AndAlso Filter.PriceGroupCode <> "" Then
                        If Filter.PriceGroupCode <> prop.Id Then Exit Sub
                    End If
                    View.PriceGroupCode = prop.Id
                ElseIf propertyType = "Product" Then
                    ' A Product id is a three-character ticket code followed by the usage number,
                    ' so "ABC12" gives code "ABC" and usage 12. An id of three characters or
                    ' fewer, or one with a non-numeric tail, throws, and the Catch drops the view.
                    ShortProduct = CShort(prop.Id.Substring(3))
                    code = prop.Id.Substring(0, 3)
                    If Not String.IsNullOrEmpty(Filter.TicketCode) AndAlso Filter.TicketCode <> code Then Exit Sub
                    ' A filter usage of 0 matches any usage.
                    If Filter.Usage <> 0 AndAlso Filter.Usage <> ShortProduct Then Exit Sub
                    View.TicketCode = code
                    View.Usage = ShortProduct
                End If
                prop = Perm.GetNextTSProperty()
            Loop
        Catch ex As Exception
            ' Any exception while reading the properties drops the view instead of passing the
            ' error to the caller.
            Return
        End Try

        View.CardSerialNumber = Filter.CardSerialNumber
        View.CompanyCode = CompanyCode
        View.PriceGroupCompanyCode = Filter.PriceGroupCompanyCode
        View.RideDate = Transac.DDate.Value
        View.TicketCompanyCode = Filter.TicketCompanyCode
        View.Location = Transac.Area.Name & ":" & Transac.Gate.Name & ":" & Transac.Checkpoint.Name

        If Transac.Venue.Entry Then
            View.Operation = GGlobal.MMessage.FindMessage(2, ELabel.EEntry)
        Else
            View.Operation = GGlobal.MMessage.FindMessage(2, ELabel.EExit)
        End If

        ' Negative used or current values are shown as "--".
        If Transac.UsedValue >= 0 Then
            View.DebitCredit = Transac.UsedValue.ToString
        Else
            View.DebitCredit = "--"
        End If

        ' A non-zero status is turned into text through message group 3; a status with no text
        ' there removes the transaction from the result.
        If Transac.Status <> 0 Then
            View.ErrorStatus = GGlobal.MMessage.FindMessage(3, CInt(Transac.Status))
            If String.IsNullOrEmpty(View.ErrorStatus) Then Exit Sub
        Else
            View.ErrorStatus = String.Empty
        End If

        If Transac.CurrentValue >= 0 Then
            View.Remaining = Transac.CurrentValue.ToString
        Else
            View.Remaining = "--"
        End If

        ' Inserting by date keeps RideViews sorted oldest first. A new view goes before the first
        ' view with a later date, so equal dates keep their arrival order. With rides at 10:00 and
        ' 12:00, a new 11:00 ride lands at index 2, and a new 12:00 ride is appended after the
        ' existing one. The collection index starts at 1.
        For i = 1 To RideViews.Count
            'Look at the date
            If View.RideDate < RideViews.Item(i).RideDate Then
                RideViews.Add(View, , i)
                Exit Sub
            End If
        Next

        RideViews.Add(View)

    End Sub

    ''' <summary>
    ''' Collects invoicing rides for several cards in a single request and returns Nothing when the
    ''' send fails or no answer arrives. Filters are indexed by PermissionId so that each permission
    ''' in the answer can find its filter. Hashtable.Add throws on a duplicate key, so every filter
    ''' needs a distinct id.
    ''' </summary>
    Public Function GetRideForInvoicing(ByVal CompanyCode As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, ByVal RideFilters As GCollectionGRideFilter) As GCollectionGRideView
        Dim RideView As New GCollectionGRideView
        Dim FilterIndexUpid As New Hashtable
        Dim RideFilter As GRideFilter
        Dim TransactionData As GHandShake.GHSHData
        Dim RequestSuccess As Boolean
        For Each RideFilter In RideFilters
            FilterIndexUpid.Add(RideFilter.PermissionId, RideFilter)
        Next
        Dim HSH2Request As GHS2Request = MakePermissionUsageRequest(CompanyCode, RideFilters, StartDate, EndDate)
        RequestSuccess = HSH2Request.Send(GET_RIDE_TIME_OUT)
        TransactionData = HSH2Request.GetAnswer()
        RequestSuccess = RequestSuccess AndAlso TransactionData IsNot Nothing

        If RequestSuccess Then
            ' The Boolean returned by GetRidesWithUpid is ignored; the collected views are
            ' returned as they are.
            GetRidesWithUpid(CompanyCode, FilterIndexUpid, TransactionData, Mode, RideView)
        Else
            GetRideForInvoicing = Nothing
            Exit Function
        End If

        If RequestSuccess Then
            GetRideForInvoicing = RideView
        Else
            GetRideForInvoicing = Nothing
        End If

    End Function

    ''' <summary>
    ''' Adds one transaction inquiry per filter to a single request, each limited to that filter's
    ''' card and permission id. The options are those of GetRideHistory without erroneous
    ''' transactions.
    ''' </summary>
    Private Function MakePermissionUsageRequest(ByVal CompanyCode As String, ByVal RideFilters As GCollectionGRideFilter, ByVal StartDate As Date, ByVal EndDate As Date) As GHS2Request
        Dim HSH2Request As New GHS2Request(CompanyCode)
        Dim RideFilter As GSDControl.GRideFilter
        Dim UTID As String
        Dim Coding As GHandShake.GGlobal.EACHS2Coding
        For Each RideFilter In RideFilters
            UTID = GHandShake.GGlobal.MakeUTID(RideFilter.CardSerialNumber)
            Coding = GHandShake.GGlobal.MakeCoding(RideFilter.CardSerialNumber)
            HSH2Request.AddInquiryTransactions(Coding, UTID, GHandShake.GGlobal.EACHS2InquiryOption.EIO_NOT_INVOICED Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_INQUIRY_PERMISSIONS Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_TEST_PERMISSIONS Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_INQUIRY_TRANSACTIONS, New GBDate(StartDate), New GBDate(EndDate), RideFilter.PermissionId)
        Next
        Return HSH2Request
    End Function

    ''' <summary>
    ''' Works like GetRides, but finds the filter directly by the permission's UPId.
    ''' </summary>
    Private Function GetRidesWithUpid(ByVal CompanyCode As String, ByVal FilterIndex As Hashtable, ByVal TransactionData As GHandShake.GHSHData, ByVal Mode As GSDControl.IRide.RideForInvoicingModeEnum, ByRef RideViews As GCollectionGRideView) As Boolean
        Dim Inquiry As GHandShake.GInquiry
        Dim Ticket As GHandShake.GTicket
        Dim Perm As GHandShake.GPermission
        Dim Transac As GHandShake.GTransaction
        Inquiry = TransactionData.GetFirstInquiry()
        Do While Not Inquiry Is Nothing
            Ticket = Inquiry.GetFirstTicket()
            Do While Not Ticket Is Nothing
                Perm = Ticket.GetFirstPermission()
                Do While Not Perm Is Nothing
                    Transac = Perm.GetFirstTransaction()
                    Do While Not Transac Is Nothing
                        If Mode = IRide.RideForInvoicingModeEnum.Entry Then
                            If Not Transac.Venue.FirstEntry Then
                                Transac = Perm.GetNextTransaction()
                                Continue Do
                            End If
                            AddView(CompanyCode, Transac, CType(FilterIndex.Item(Perm.UPId), GSDControl.GRideFilter), Perm, RideViews)
                            Exit Do 'for first entry we add only the entry info
                        Else
                            If Transac.Venue.FirstDayEntry Then
                                AddView(CompanyCode, Transac, CType(FilterIndex.Item(Perm.UPId), GSDControl.GRideFilter), Perm, RideViews)
                            End If
                        End If
                        Transac = Perm.GetNextTransaction()
                    Loop
                    Perm = Ticket.GetNextPermission()
                Loop
                Ticket = Inquiry.GetNextTicket()
            Loop
            Inquiry = TransactionData.GetNextInquiry()
        Loop
    End Function

    ''' <summary>
    ''' Adds every transaction of every permission in the answer. Before each call it sets the
    ''' filter's PermissionId to the current UPId so that AddView's permission check passes. This
    ''' changes the caller's filter object, which afterwards holds the last UPId seen.
    ''' </summary>
    Private Function GetAllRides(ByVal CompanyCode As String, ByVal RideFilter As GSDControl.GRideFilter, ByVal TransactionData As GHandShake.GHSHData, ByRef RideViews As GCollectionGRideView) As Boolean
        Dim Inquiry As GHandShake.GInquiry
        Dim Ticket As GHandShake.GTicket
        Dim Perm As GHandShake.GPermission
        Dim Transac As GHandShake.GTransaction
        Inquiry = TransactionData.GetFirstInquiry()
        Do While Not Inquiry Is Nothing
            Ticket = Inquiry.GetFirstTicket()
            Do While Not Ticket Is Nothing
                Perm = Ticket.GetFirstPermission()
                Do While Not Perm Is Nothing
                    Transac = Perm.GetFirstTransaction()
                    Do While Not Transac Is Nothing
                        RideFilter.PermissionId = Perm.UPId
                        AddView(CompanyCode, Transac, RideFilter, Perm, RideViews)
                        Transac = Perm.GetNextTransaction()
                    Loop
                    Perm = Ticket.GetNextPermission()
                Loop
                Ticket = Inquiry.GetNextTicket()
            Loop
            Inquiry = TransactionData.GetNextInquiry()
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Returns the counters whose type is among the flags, or Nothing when the send fails or the
    ''' answer is null. Requesting CASH also asks for counter details.
    ''' </summary>
    Public Function GetCounters(ByVal CompanyCode As String, ByVal flags As CounterTypeEnum) As CounterView()
        Dim request As New GHS2Request(CompanyCode)
        Dim inquiryOption As GHandShake.GGlobal.EACHS2InquiryOption = GHandShake.GGlobal.EACHS2InquiryOption.EIO_COUNTERS
        If (flags And CounterTypeEnum.CASH) = CounterTypeEnum.CASH Then
            inquiryOption = inquiryOption Or GHandShake.GGlobal.EACHS2InquiryOption.EIO_INQUIRY_COUNTERS_DETAILS
        End If
        request.AddInquiryCounter(inquiryOption)
        If Not request.Send() Then
            Return Nothing
        End If
        Dim res As GHandShake.GHSHData = request.GetAnswer()
        If res Is Nothing Then
            Return Nothing
        End If

        Dim views As New Dictionary(Of Integer, CounterView)
        Dim view As CounterView
        For Each counter As GHandShake.GCounter In res.GetCounters()
            ' Only the first accepted counter for each Id is kept; later counters with an Id
            ' already stored are skipped.
            If views.ContainsKey(counter.Id) Then Continue For
            view = New CounterView
            With view
                .Id = counter.Id.ToString()
                .Name = counter.Name
                .Entries = counter.Entries
                .Exits = counter.Exits
                .IsCurrentlyLocked = counter.Locked
                .LowerLimit = counter.LowerLimit
                .UpperLimit = counter.UpperLimit
                ' Route counters take their type from the location's type name, matched
                ' case-insensitively; those with no location or an unknown type name are skipped.
                ' All other counters count as CASH and get empty location fields.
                If counter.TType = GHandShake.GGlobal.EACHS2CounterType.Route Then
                    If counter.Location Is Nothing Then Continue For
                    Select Case counter.Location.TType.ToLower
                        Case "venue" : .Type = CounterTypeEnum.VENUE
                        Case "layout" : .Type = CounterTypeEnum.LAYOUT
                        Case "area" : .Type = CounterTypeEnum.AREA
                        Case "gate" : .Type = CounterTypeEnum.GATE
                        Case "checkpoint" : .Type = CounterTypeEnum.CHECKPOINT
                        Case Else : Continue For
                    End Select
                    .LocationId = counter.Location.Id.ToString()
                    .LocationName = counter.Location.Name
                Else
                    .Type = CounterTypeEnum.CASH
                    .LocationId = String.Empty
                    .LocationName = String.Empty
                End If
            End With
            ' A view is kept when its type bit is set in flags: with GATE Or AREA, a GATE counter
            ' is kept and a CHECKPOINT counter is dropped.
            If (view.Type And flags) = view.Type Then
                views.Add(counter.Id, view)
            End If
        Next

        ' The upper bound Count - 1 gives a zero-length array, not Nothing, when no counter was
        ' kept.
        Dim ret(views.Values.Count - 1) As CounterView

        views.Values.CopyTo(ret, 0)

        Return ret
    End Function
End Class
