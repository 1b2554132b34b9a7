Imports System.Globalization
Imports System.IO

Namespace ACHandShake

    ''' <summary>Where the company's HS2 server is, who sends, and the time at which its day changes.</summary>
    Public Class AccessControlCommunicationView
        Public ServerName As String = ""
        Public ServerPort As Integer
        Public IssuerID As Integer
        Public ReceiverID As Integer
        Public DayChange As Date
    End Class

    ''' <summary>
    ''' The partner sales on the HS2 server: each call is one HS2 session, answered by a ValidationView.
    ''' A booking turns the published "HS2-..." product properties into one whitelisted permission.
    ''' </summary>
    Public Class SaleManager
        Private Shared ReadOnly ProductProperties() As String = {"Product", "Price_Group", "Product_Category", "Validity_Type", "Validity_Category", "Person_Category", "Product_Type"}
        Private Shared ReadOnly QuantityProperties() As String = {"DAYS", "POINTS", "TIMETICKETPERIOD"}

        Public Function BookOrderItem(ByVal ComView As AccessControlCommunicationView, ByVal OrderItem As OrderItemView) As ValidationView
            Dim perm As GPermission = MakePermission(ComView, OrderItem)
            Dim record As New GWhiteListRecord
            record.Action = EACHS2Action.INCREASE_PERMISSION
            record.SetCodingAndUTID(OrderItem.DatacarrierId.Coding, OrderItem.DatacarrierId.UTID)
            record.AddPermission(perm)
            ' The server keeps the record a year and a day, or longer when the permission lasts longer.
            Dim expire As Date = Date.Today.AddYears(1).AddDays(1)
            Dim validity As GTSProperty = perm.TSPropertyList.Find(Function(p) p.TType = "VALIDITY")
            If validity IsNot Nothing AndAlso validity.TTo.Value > expire Then expire = validity.TTo.Value
            record.Expire.Value = expire
            Dim req As GRequest = NewRequest(ComView)
            req.AddWhitelistRecord(record)
            Dim result As ValidationView = Send(req, ComView)
            If result.Value Then result.ValidationId = CStr(OrderItem.G7PermissionId.SerialNumber)
            Return result
        End Function

        ''' <summary>Ends the permission now.</summary>
        Public Function CancelOrderItem(ByVal ComView As AccessControlCommunicationView, ByVal OrderItem As OrderItemView) As ValidationView
            Dim found As ValidationView = Nothing
            Dim perm As GPermission = FindOrderItemPermission(ComView, OrderItem, found)
            If perm Is Nothing Then Return found
            Dim req As GRequest = NewRequest(ComView)
            req.AddCancel(OrderItem.DatacarrierId.Coding, OrderItem.DatacarrierId.UTID, perm.UPId, Now)
            Return Send(req, ComView)
        End Function

        ''' <summary>True while the permission can still be cancelled: it exists and was never used.</summary>
        Public Function ValidateCancelOrderItem(ByVal ComView As AccessControlCommunicationView, ByVal OrderItem As OrderItemView) As ValidationView
            Dim result As ValidationView = Nothing
            Dim perm As GPermission = FindOrderItemPermission(ComView, OrderItem, result)
            If perm IsNot Nothing AndAlso perm.PermissionUsed Then
                result.Value = False
                result.ErrorMessage = "Permission " & perm.UPId & " already used"
            End If
            Return result
        End Function

        ''' <summary>One location, the HS2 server, online when it answers.</summary>
        Public Function CheckOnlineDTALocations(ByVal ComView As AccessControlCommunicationView) As List(Of LocationStatusView)
            Dim resp As GResponseView = IsAlive(ComView.ServerName, ComView.ServerPort)
            Dim list As New List(Of LocationStatusView)
            list.Add(New LocationStatusView With {.Name = ComView.ServerName, .Status = resp.Status = GResponseView.StatusEnum.eOk})
            Return list
        End Function

        Public Function GetPermission(ByVal ComView As AccessControlCommunicationView, ByVal DataCarrier As DataCarrierIdView, ByVal UPId As String, ByRef Permission As PermissionView) As ValidationView
            Permission = Nothing
            Dim req As GRequest = NewRequest(ComView)
            req.AddInquiryPermissions(DataCarrier.Coding, DataCarrier.UTID, EACHS2InquiryOption.EIO_INQUIRY_PERMISSIONS, EACHS2InquiryPermissionStatus.eAll)
            req.AddInquiryTransactions(DataCarrier.Coding, DataCarrier.UTID, EACHS2InquiryOption.EIO_INQUIRY_TRANSACTIONS Or EACHS2InquiryOption.eSkipGoodTransactions_, Nothing, Nothing, UPId)
            Dim resp As GResponseView = Nothing
            Dim result As ValidationView = Send(req, ComView, resp)
            If Not result.Value Then Return result
            Dim perm As GPermission = FindPermission(resp, EACHS2InquiryType.eInquiryPermission, Function(p) p.UPId = UPId)
            If perm Is Nothing Then Return NotFound(result, UPId)
            Permission = MakeView(perm, FindPermission(resp, EACHS2InquiryType.eInquiryTransaction, Function(p) p.UPId = UPId))
            Return result
        End Function

        ''' <summary>The permissions of a carrier whose validity meets the period (an open end when a
        ''' date is Nothing); only the valid ones (not blocked nor cancelled) when OnlyValidOnes.</summary>
        Public Function GetPermissions(ByVal ComView As AccessControlCommunicationView, ByVal DataCarrier As DataCarrierIdView, ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByVal OnlyValidOnes As Boolean, ByRef Permissions As List(Of PermissionView)) As ValidationView
            Permissions = New List(Of PermissionView)
            Dim req As GRequest = NewRequest(ComView)
            Dim status As EACHS2InquiryPermissionStatus = If(OnlyValidOnes, EACHS2InquiryPermissionStatus.eValid, EACHS2InquiryPermissionStatus.eAll)
            req.AddInquiryPermissions(DataCarrier.Coding, DataCarrier.UTID, EACHS2InquiryOption.EIO_INQUIRY_PERMISSIONS, status)
            req.AddInquiryTransactions(DataCarrier.Coding, DataCarrier.UTID, EACHS2InquiryOption.EIO_INQUIRY_TRANSACTIONS Or EACHS2InquiryOption.eSkipGoodTransactions_, StartDate, EndDate, Nothing)
            Dim resp As GResponseView = Nothing
            Dim result As ValidationView = Send(req, ComView, resp)
            If Not result.Value Then Return result
            Dim inquiry As GInquiry = resp.HSHAnswer.GetInquiry(EACHS2InquiryType.eInquiryPermission)
            Dim ticket As GTicket = If(inquiry Is Nothing, Nothing, inquiry.GetFirstTicket())
            If ticket Is Nothing Then Return result
            Dim perm As GPermission = ticket.GetFirstPermission()
            Do While perm IsNot Nothing
                Dim upid As String = perm.UPId
                Dim view As PermissionView = MakeView(perm, FindPermission(resp, EACHS2InquiryType.eInquiryTransaction, Function(p) p.UPId = upid))
                If (StartDate Is Nothing OrElse view.ValidTo = Date.MinValue OrElse view.ValidTo >= StartDate.Value) AndAlso
                   (EndDate Is Nothing OrElse view.ValidFrom <= EndDate.Value) Then
                    Permissions.Add(view)
                End If
                perm = ticket.GetNextPermission()
            Loop
            Return result
        End Function

        Public Function BlockPermission(ByVal ComView As AccessControlCommunicationView, ByVal DataCarrier As DataCarrierIdView, ByVal UPId As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Message As String) As ValidationView
            Dim req As GRequest = NewRequest(ComView)
            req.AddBlock(DataCarrier.Coding, DataCarrier.UTID, UPId, EACHS2BlockingReason.UNDEFINED, Message, StartDate, EndDate)
            Return Send(req, ComView)
        End Function

        Public Function UnblockPermission(ByVal ComView As AccessControlCommunicationView, ByVal DataCarrier As DataCarrierIdView, ByVal UPId As String) As ValidationView
            Dim req As GRequest = NewRequest(ComView)
            req.AddUnblock(DataCarrier.Coding, DataCarrier.UTID, UPId)
            Return Send(req, ComView)
        End Function

        Public Function BlockDataCarrier(ByVal ComView As AccessControlCommunicationView, ByVal DataCarrier As DataCarrierIdView, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Message As String) As ValidationView
            Return BlockPermission(ComView, DataCarrier, Nothing, StartDate, EndDate, Message)
        End Function

        Public Function UnblockDataCarrier(ByVal ComView As AccessControlCommunicationView, ByVal DataCarrier As DataCarrierIdView) As ValidationView
            Return UnblockPermission(ComView, DataCarrier, Nothing)
        End Function

#Region "Private"

        Private Shared Function NewRequest(ByVal ComView As AccessControlCommunicationView) As GRequest
            Return New GRequest(ComView.IssuerID, ComView.ReceiverID)
        End Function

        Private Shared Function Send(ByVal Req As GRequest, ByVal ComView As AccessControlCommunicationView, Optional ByRef Response As GResponseView = Nothing) As ValidationView
            Dim config As New GConfig
            config.HS2ServerName.Value = ComView.ServerName
            config.HS2ServerPort = ComView.ServerPort
            config.HS2IssuerID = ComView.IssuerID
            config.HS2ReceiverID = ComView.ReceiverID
            Response = Req.Send(config)
            Dim result As New ValidationView
            result.TraceSend = Response.StrSend
            result.TraceReceive = Response.StrResponse
            result.Value = Response.Status = GResponseView.StatusEnum.eOk
            If Not result.Value Then
                If Response.Status = GResponseView.StatusEnum.eErrorCommunication AndAlso Response.SocketErrorCode <> 0 Then
                    result.ErrorCode = Response.SocketErrorCode
                Else
                    result.ErrorCode = CInt(Response.Status)
                End If
                result.ErrorMessage = Response.GBError.message.Message
            End If
            Return result
        End Function

        Private Shared Function NotFound(ByVal Result As ValidationView, ByVal Id As String) As ValidationView
            Result.Value = False
            Result.ErrorMessage = "Permission " & Id & " not found"
            Return Result
        End Function

        Private Shared Function FindPermission(ByVal Response As GResponseView, ByVal InquiryType As EACHS2InquiryType, ByVal Match As Predicate(Of GPermission)) As GPermission
            Dim inquiry As GInquiry = Response.HSHAnswer.GetInquiry(InquiryType)
            If inquiry Is Nothing Then Return Nothing
            Dim ticket As GTicket = inquiry.GetFirstTicket()
            Do While ticket IsNot Nothing
                Dim perm As GPermission = ticket.GetFirstPermission()
                Do While perm IsNot Nothing
                    If Match(perm) Then Return perm
                    perm = ticket.GetNextPermission()
                Loop
                ticket = inquiry.GetNextTicket()
            Loop
            Return Nothing
        End Function

        ''' <summary>The order item's permission on its carrier: by UPId, else by cash desk and serial
        ''' (fields 3 and 4 of the UPId), else the one of the item's product that no cash desk and serial
        ''' name (named by the partner's own serial, or by none), whose keys the booking gave it from the
        ''' published properties. Nothing, with Result telling why, when there is none.</summary>
        Private Shared Function FindOrderItemPermission(ByVal ComView As AccessControlCommunicationView, ByVal OrderItem As OrderItemView, ByRef Result As ValidationView) As GPermission
            Dim dc As DataCarrierIdView = OrderItem.DatacarrierId
            Dim id As G7PermissionIdView = OrderItem.G7PermissionId
            Dim req As GRequest = NewRequest(ComView)
            req.AddInquiryPermissions(dc.Coding, dc.UTID, EACHS2InquiryOption.EIO_INQUIRY_PERMISSIONS, EACHS2InquiryPermissionStatus.eAll)
            Dim resp As GResponseView = Nothing
            Result = Send(req, ComView, resp)
            If Not Result.Value Then Return Nothing
            Dim perm As GPermission
            If id.Upid <> "" Then
                perm = FindPermission(resp, EACHS2InquiryType.eInquiryPermission, Function(p) p.UPId = id.Upid)
            Else
                perm = FindPermission(resp, EACHS2InquiryType.eInquiryPermission, Function(p) CStr(p.GetG7CashDeskCode()) = CStr(Val(id.CashDeskCode)) AndAlso p.GetG7TicketId() = id.SerialNumber)
                If perm Is Nothing Then perm = FindPermission(resp, EACHS2InquiryType.eInquiryPermission, Function(p) p.GetG7TicketId() = 0 AndAlso IsOfProduct(p, OrderItem.DTAProperties))
            End If
            If perm Is Nothing Then NotFound(Result, If(id.Upid <> "", id.Upid, id.CashDeskCode & "-" & id.SerialNumber))
            Return perm
        End Function

        ''' <summary>The permission has each product key of the published properties (HS2-Product, ...)
        ''' as MakePermission wrote it; properties with none of them name no product.</summary>
        Private Shared Function IsOfProduct(ByVal Perm As GPermission, ByVal Props As GCollectionStringPropertyView) As Boolean
            Dim found As Boolean = False
            For Each name As String In ProductProperties
                If Not Props.ExistItem("HS2-" & name) Then Continue For
                Dim key As GTSProperty = Perm.TSPropertyList.Find(Function(p) p.TType = name)
                If key Is Nothing OrElse key.Id <> Props.Item("HS2-" & name).Value Then Return False
                found = True
            Next
            Return found
        End Function

        Private Shared Function MakeView(ByVal Perm As GPermission, ByVal WithTransactions As GPermission) As PermissionView
            Dim view As New PermissionView
            view.UPId = Perm.UPId
            view.IsBlocked = Perm.IsBlocked
            view.PermissionUsed = Perm.PermissionUsed
            Perm.GetG7Validity(view.ValidFrom, view.ValidTo)
            If WithTransactions Is Nothing Then WithTransactions = Perm
            ' What remains is the current value of the last passage, the purchased quantity before any.
            Dim remaining As Integer = -1
            Dim t As GTransaction = WithTransactions.GetFirstTransaction()
            Do While t IsNot Nothing
                view.colTransactions.Add(New TransactionView With {.TransactionId = t.Id, .TransactionDate = t.DDate.Value})
                remaining = t.CurrentValue
                view.PermissionUsed = True
                t = WithTransactions.GetNextTransaction()
            Loop
            For Each p As GTSProperty In Perm.TSPropertyList
                Dim purchased As Integer
                If Array.IndexOf(QuantityProperties, p.TType) < 0 OrElse Not Integer.TryParse(p.Id, purchased) Then Continue For
                Dim left As Integer = If(remaining >= 0, remaining, purchased)
                Select Case p.TType
                    Case "DAYS" : view.PurchasedDays = purchased : view.RemainingDays = left
                    Case "POINTS" : view.PurchasedPoints = purchased : view.RemainingPoints = left
                    Case "TIMETICKETPERIOD" : view.PurchasedTime = purchased : view.RemainingTime = left
                End Select
            Next
            Return view
        End Function

        ''' <summary>
        ''' The permission of a booking from the published properties: the product keys and the
        ''' quantity as they are, the B2B customer when the product lists it (or "*"), the attributes
        ''' whose code or value the product lists, the validity from the start date and the end rule,
        ''' and the photo.
        ''' </summary>
        Private Shared Function MakePermission(ByVal ComView As AccessControlCommunicationView, ByVal OrderItem As OrderItemView) As GPermission
            Dim props As GCollectionStringPropertyView = OrderItem.DTAProperties
            Dim company As String = OrderItem.G7PermissionId.CompanyCode
            Dim perm As New GPermission
            perm.UPId = OrderItem.G7PermissionId.Upid
            For Each name As String In ProductProperties
                If props.ExistItem("HS2-" & name) Then perm.AddTSProperty(New GTSProperty(name, props.Item("HS2-" & name).Value))
            Next
            Dim customer As String = If(OrderItem.G7B2BCustomerId, "")
            If props.ExistItem("HS2-B2B_Customer") OrElse props.ExistItem("HS2-B2B_Customer-" & customer) Then
                perm.AddTSProperty(New GTSProperty("B2B_Customer", If(customer = "", "_NONE_", customer)))
            End If
            For Each att As StringPropertyView In OrderItem.Attributes
                If props.ExistItem("HS2-Additional_Attribute-" & company & "-" & att.Key) OrElse
                   props.ExistItem("HS2-Additional_Attribute-" & att.Key & "-" & company & "-" & att.Value) Then
                    perm.AddTSProperty(New GTSProperty("Additional_Attribute-" & att.Key, att.Value))
                End If
            Next
            For Each name As String In QuantityProperties
                If props.ExistItem("HS2-" & name) Then perm.AddTSProperty(New GTSProperty(name, props.Item("HS2-" & name).Value))
            Next
            Dim validity As New GTSProperty With {.TType = "VALIDITY"}
            validity.From.Value = StartOfValidity(OrderItem.ValidityStartDate, ComView.DayChange)
            validity.TTo.Value = EndOfValidity(props, OrderItem, validity.From.Value, ComView.DayChange)
            perm.AddTSProperty(validity)
            If OrderItem.Photo IsNot Nothing AndAlso OrderItem.Photo.Length > 0 Then
                Dim folder As String = New GBasic.GBGlobal().GB.GLocalPath & "\PRINT\PHOTO"
                Directory.CreateDirectory(folder)
                Dim fileName As String = folder & "\" & perm.UPId & ".JPG"
                File.WriteAllBytes(fileName, OrderItem.Photo)
                perm.AddTSPropertyPhoto(perm.UPId, fileName)
            End If
            Return perm
        End Function

        ''' <summary>A start at midnight is the whole day from the day change: before noon on the same
        ''' day (05:00), from noon on the day before (22:00 of the previous day).</summary>
        Private Shared Function StartOfValidity(ByVal Start As Date, ByVal DayChange As Date) As Date
            If Start <> Start.Date Then Return Start
            Dim result As Date = Start.Date.Add(DayChange.TimeOfDay)
            If DayChange.TimeOfDay >= TimeSpan.FromHours(12) Then result = result.AddDays(-1)
            Return result
        End Function

        ''' <summary>The last second of a validity day: just before the next day change.</summary>
        Private Shared Function EndOfValidityDay(ByVal Day As Date, ByVal DayChange As Date) As Date
            Dim result As Date = Day.Date.Add(DayChange.TimeOfDay).AddSeconds(-1)
            If DayChange.TimeOfDay < TimeSpan.FromHours(12) Then result = result.AddDays(1)
            Return result
        End Function

        ''' <summary>
        ''' Deposits end at HS2-EndDate-Deposit-Value. A fixed end (HS2-EndDate-Type-Fixed) is the day
        ''' HS2-EndDate-Value. A composed end counts HS2-EndDate-UnitNumber units of HS2-EndDate-Unit
        ''' (n minutes, h hours, d days, w weeks, m months, y years) from the start: 2 days from
        ''' 10 January end on 11 January.
        ''' </summary>
        Private Shared Function EndOfValidity(ByVal Props As GCollectionStringPropertyView, ByVal OrderItem As OrderItemView, ByVal From As Date, ByVal DayChange As Date) As Date
            If OrderItem.DepositTicket AndAlso Props.ExistItem("HS2-EndDate-Deposit-Value") Then
                Return EndOfValidityDay(ParseIsoDate(Props.Item("HS2-EndDate-Deposit-Value").Value), DayChange)
            End If
            If Not Props.ExistItem("HS2-EndDate-Type") Then Return Date.MinValue
            If Props.Item("HS2-EndDate-Type").Value = "HS2-EndDate-Type-Fixed" Then
                Return EndOfValidityDay(ParseIsoDate(Props.Item("HS2-EndDate-Value").Value), DayChange)
            End If
            Dim n As Integer = CInt(Props.Item("HS2-EndDate-UnitNumber").Value)
            Dim startDay As Date = OrderItem.ValidityStartDate.Date
            Select Case Props.Item("HS2-EndDate-Unit").Value
                Case "HS2-EndDate-Unit-n" : Return From.AddMinutes(n).AddSeconds(-1)
                Case "HS2-EndDate-Unit-h" : Return From.AddHours(n).AddSeconds(-1)
                Case "HS2-EndDate-Unit-w" : Return EndOfValidityDay(startDay.AddDays(7 * n - 1), DayChange)
                Case "HS2-EndDate-Unit-m" : Return EndOfValidityDay(startDay.AddMonths(n).AddDays(-1), DayChange)
                Case "HS2-EndDate-Unit-y" : Return EndOfValidityDay(startDay.AddYears(n).AddDays(-1), DayChange)
                Case Else : Return EndOfValidityDay(startDay.AddDays(n - 1), DayChange)
            End Select
        End Function

        Private Shared Function ParseIsoDate(ByVal Value As String) As Date
            Return Date.Parse(Value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
        End Function

#End Region

    End Class

End Namespace
