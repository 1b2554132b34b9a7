' Builds the list of permissions to show for a keycard. ReadPermissions takes the card's
' permissions from the current access control, records a serial key for each, and refreshes those
' issued by this company from the remote database. GetPermissionFromReservations then adds ticket
' shop reservations that are not already among those keys, not outdated and not yet produced.
' GetReservations reads the order rows, splits the product and price category codes into ticket
' and price group lookups, and computes each end date. Query failures while disconnected clear
' IsDtaConnected, which makes later reservation lookups return Nothing.
Imports GBasic
Imports GData
Imports GData.GDataProxy
Imports GKDLibCS
Imports GSDControl
Imports GACSki370

Class Read

    Public Shared Function ReadPermissions(ByVal dc As RFDataCarrier) As List(Of PermissionData)
        WriteTrace(SelraLia.TraceLevel.Verbose, "Keycard read: {0}", dc.Descriptor.ToStringWithLuhnNumber())
        ' Card permissions come first in the result and reservations are appended after them; the
        ' list is empty when there is no response and no reservation.
        Dim permissionList As New List(Of PermissionData)

        ' Get Psnr of Permission on chipCard
        Dim psnrs As New Dictionary(Of String, String)

        ' Get Permissions on Keycard
        Dim response As PermissionResponseView = GAccessControl.CurrentAccessControl.GetKeycardPermissions(GD.CompanyCode.Value, dc)
        If response IsNot Nothing AndAlso response.Permissions IsNot Nothing Then
            For Each permissionView In response.Permissions
                ' Check if UPIDs have already been read
                If TypeOf permissionView Is GPermissionSkiKC Then
                    Dim elt As GPermissionSkiKC = permissionView
                    ' Keycard permissions get the chip id as a prefix. For example, ChipId 456 and
                    ' Id "12_3_0" give "456-12-3-0", and an Id without three parts still yields
                    ' the non-empty key "456-".
                    Dim psnr As String = CStr(dc.Descriptor.ChipId) & "-" & MakePsnr(elt.Id)
                    If Not String.IsNullOrEmpty(psnr) Then
                        ' The dictionary acts as a set, so a repeated key simply overwrites
                        ' itself.
                        psnrs(psnr) = psnr
                    End If
                    ' The key is recorded before this skip, so a permission of unknown domain
                    ' still hides any reservation with the same serial.
                    If elt.DomainNumber = 0 Then
                        WriteTrace(SelraLia.TraceLevel.Verbose, "Skip unknown permission: {0}", elt.Id)
                        Continue For
                    End If
                ElseIf TypeOf permissionView Is GPermissionOcc Then
                    Dim elt As GPermissionOcc = permissionView
                    Dim psnr As String = MakePsnr(elt.Id)
                    If Not String.IsNullOrEmpty(psnr) Then
                        psnrs(psnr) = psnr
                    End If
                    If elt.DomainNumber = 0 Then
                        WriteTrace(SelraLia.TraceLevel.Verbose, "Skip unknown permission: {0}", elt.Id)
                        Continue For
                    End If
                End If

                ' Only permissions issued by this company that carry a ticket code or a list of
                ' codes are refreshed; both sides of Or are always evaluated.
                If permissionView.IssuerG7CompanyCode = GD.CompanyCode.Value AndAlso (permissionView.TicketCode <> "" Or permissionView.TicketCodes IsNot Nothing) Then
                    GACPermission.GGACPermission.UpdatePermissionWithRemoteDatabase(permissionView, New DataCarrierIdView(dc.Descriptor))
                End If

                WriteTrace(SelraLia.TraceLevel.Verbose, "Found permission: {0} <{1}> Status:{2} EndValidity:{3:d}", permissionView.Id, permissionView.Label, permissionView.StatusCode, permissionView.EndValidityDate)
                ' Permissions of any type other than the two tested above reach this line without
                ' a key being recorded.
                permissionList.Add(PermissionData.PrepareData(dc, permissionView))
            Next
        End If

        ' Get Permissions from ticketshop: it is the permission on chipcard or from reservation not yet read
        Dim psnrList As List(Of PermissionData) = GetPermissionFromReservations(dc, psnrs)
        If psnrList IsNot Nothing AndAlso psnrList.Count > 0 Then
            permissionList.AddRange(psnrList)
        End If

        Return permissionList
    End Function

    ''' <summary>
    ''' Splits an id such as "0012_3_01" on underscores and rebuilds it as "12-3-1", dropping
    ''' leading zeros. A non-numeric part makes Integer.Parse throw to the caller.
    ''' </summary>
    Private Shared Function MakePsnr(upid As String) As String
        Dim tArray() As String = upid.Split(New Char() {"_"c})
        If tArray.Length <> 3 Then
            ' Permission is not the Chipcard
            Return Nothing
        End If
        Dim number As Integer = Integer.Parse(tArray(0))
        Dim item As Integer = Integer.Parse(tArray(1))
        Dim secondaryNumber As Integer = Integer.Parse(tArray(2))
        Return number.ToString() & "-" & item.ToString() & "-" & secondaryNumber.ToString()
    End Function

    ''' <summary>
    ''' Look for reservation in ACC and return the corresponding permission data
    ''' </summary>
    Private Shared Function GetPermissionFromReservations(ByVal dc As RFDataCarrier, ByVal psnrs As Dictionary(Of String, String)) As List(Of PermissionData)
        ' Returning Nothing rather than an empty list is fine here because ReadPermissions checks
        ' for Nothing.
        If GAccessControl.CurrentAccessControlType <> GAccessControl.AccessControlTypeEnum.CentralizedAccessControl Or Not IsDtaConnected Then
            Return Nothing
        End If

        ' Get reservations
        Dim reservationList As New List(Of Reservation)
        ' Only reservation rows whose MainOrderItemID equals "0" are requested for this card.
        Dim reservationArray As Reservation() = GetReservations(dc.Descriptor.ToStringWithLuhnNumber(), "0")
        For Each reservation As Reservation In reservationArray
            ' Check if Reservation corresponds to a permission inside the Chipcard or the ones already read
            If psnrs.ContainsKey(reservation.ACPermissionSerialNumber) Then
                Continue For
            End If

            ' Skip outdated reservation
            If Not reservation.IsDepotTicket And reservation.ValidityEndDate < Date.Today Then
                WriteTrace(SelraLia.TraceLevel.Verbose, "Skip outdated reservation {0}", reservation)
                Continue For
            End If

            ' Skip already produced reservation
            If reservation.IsDepotTicket Or (reservation.ValidityStartDate <= Date.Today) Then
                ' IsReservationProduced returns True when its query fails, so a database error
                ' drops the reservation instead of showing it.
                If IsReservationProduced(dc, reservation.ACPermissionSerialNumber) Then
                    WriteTrace(SelraLia.TraceLevel.Verbose, "Skip already produced reservation {0}", reservation)
                    Continue For
                End If
            End If

            WriteTrace(SelraLia.TraceLevel.Verbose, "Found reservation {0}", reservation)

            reservationList.Add(reservation)
        Next

        ' Prepare permission to show
        Dim permissionList As New List(Of PermissionData)
        For Each reservation As Reservation In reservationList
            permissionList.Add(PermissionData.PrepareResa(dc, reservation))
        Next

        Return permissionList
    End Function

    ''' <summary>
    ''' Check if data has been already added to DTA or not
    ''' </summary>
    Private Shared Function IsReservationProduced(ByVal dc As RFDataCarrier, ByVal psnr As String) As Boolean
        ' The helper output follows "psnr" directly, so it must supply the comparison operator as
        ' well as the quoted value.
        Dim query As String = "SELECT ktja FROM WDL WHERE kcnr=" & CStr(dc.Descriptor.SerialNumber) & " AND psnr" & GBString.VBtoSQLEgal(psnr) & " AND prdt IS NOT NULL"
        Dim result As GMDBResultSet = Nothing

        ' Failure is reported as "produced". IsDtaConnected is cleared only when the failure came
        ' from a lost connection.
        If Not GGSD370.ExecuteQueryWithResultNoNbr(query, result) Then
            If Not GGSD370.IsConnected Then IsDtaConnected = False
            WriteTrace(SelraLia.TraceLevel.Error, GB.Error.ToString())
            Return True
        End If

        ' Any matching row with a production date counts as produced.
        Dim found As Boolean = Not result.EOF
        result.Close()
        Return found
    End Function


    ''' <summary>
    ''' Returns the reservations which concerns the Id formatted with Luhn of the card (Category  1=Electronic card)
    ''' </summary>
    Public Shared Function GetReservations(ByVal identification As String, ByVal mainOrderItemID As String) As Reservation()
        Dim reservationList As New List(Of Reservation)
        Dim query As String = "Select OrderItem.OrderItemID, ACPermissionSerialNumber, PriceCategoryID, ProductID, ValidityStartDate, IsDepotTicket" & _
                            " FROM OrderItem, TicketItem WHERE OrderItem.OrderItemID = TicketItem.OrderItemID AND IdentificationType = 1 AND IsCanceled = 0 " & _
                            "AND Identification" & GBasic.GBString.VBtoSQLEgal(identification) & " AND MainOrderItemID" & GBasic.GBString.VBtoSQLEgal(mainOrderItemID)
        Dim result As GMDBResultSet = Nothing

        ' An empty array is returned on failure so the caller's For Each runs zero times.
        If Not GDta.GGDta.ExecuteQueryWithResultNoNbr(query, result) Then
            If Not GDta.GGDta.IsConnected Then IsDtaConnected = False
            WriteTrace(SelraLia.TraceLevel.Error, GB.Error.ToString())
            Return {}
        End If

        While Not result.EOF
            Dim reservation As New Reservation
            reservation.OrderItemID = GBString.ConvertFromSQL(result.rdoColumns("OrderItemID").Value)
            reservation.ACPermissionSerialNumber = GBString.ConvertFromSQL(result.rdoColumns("ACPermissionSerialNumber").Value)
            reservation.ValidityStartDate = GBDate.ConvertDateFromSQL(result.rdoColumns("ValidityStartDate").Value)
            reservation.IsDepotTicket = GBBoolean.ConvertFromSQL(result.rdoColumns("IsDepotTicket").Value)

            'OrderItem.ProductIDstr as [CODETAR-CODEDROIT REF] 
            Dim tarafCodedroitref As String = GBString.ConvertFromSQL(result.rdoColumns("ProductID").Value)
            Dim tarafCodedroitrefSplited() As String = tarafCodedroitref.Split(New Char() {"-"c})
            ' ProductID is expected as two parts, for example "ABC-12" gives usage ("ABC", "12");
            ' otherwise TicketCodeUsage stays Nothing and GetTicket receives Nothing.
            If tarafCodedroitrefSplited.Length = 2 Then reservation.TicketCodeUsage = New GTicketCodeUsage(tarafCodedroitrefSplited(0), tarafCodedroitrefSplited(1))
            reservation.Ticket = GetTicket(reservation.TicketCodeUsage)
            If reservation.Ticket Is Nothing Then
                WriteTrace(SelraLia.TraceLevel.Error, "Invalid Product in reservation.  Id:{0} OrderItemID:{1} ProductID:{2} ", identification, reservation.OrderItemID, tarafCodedroitref)
            Else
                'OrderItem.PriceCategoryIDstr as [CATEGORIE TARIFAIRE-DOMAINE REF] 
                Dim categorieTarifaireDomaineRef As String = GBString.ConvertFromSQL(result.rdoColumns("PriceCategoryID").Value)
                Dim categorieTarifaireDomaineRefSplited() As String = categorieTarifaireDomaineRef.Split(New Char() {"-"c})
                ' The parts are swapped. For example, "5-ADULT" becomes GCodeAndCompany("ADULT",
                ' "5"), with the second part as code and the first as company.
                If categorieTarifaireDomaineRefSplited.Length = 2 Then reservation.PriceGroup = GetPriceGroup(New GCodeAndCompany(categorieTarifaireDomaineRefSplited(1), categorieTarifaireDomaineRefSplited(0)))
                If reservation.PriceGroup Is Nothing Then
                    WriteTrace(SelraLia.TraceLevel.Error, "Invalid PriceGroup in reservation.  Id:{0} OrderItemID:{1} PriceCategoryID:{2} ", identification, reservation.OrderItemID, categorieTarifaireDomaineRef)
                Else
                    ' Depot tickets keep ValidityEndDate unset.
                    If Not reservation.IsDepotTicket Then
                        Dim stopDate As New GBasic.GBDate
                        If reservation.Ticket.CalculateStopValidityDateInPG(reservation.PriceGroup, New GBasic.GBDate(reservation.ValidityStartDate), reservation.TicketCodeUsage.Usage, stopDate) Then
                            reservation.ValidityEndDate = stopDate.Value
                        Else
                            WriteTrace(SelraLia.TraceLevel.Error, "Error CalculateStopValidityDateInPG {0} {1} StartDate:{2} : {3}", reservation.PriceGroup.Code.Value, reservation.TicketCodeUsage, CType(reservation.ValidityStartDate, Object), GB.Error.ToString())
                            ' When the end date cannot be computed it equals the start date, so
                            ' the reservation counts as outdated from the day after it starts.
                            reservation.ValidityEndDate = reservation.ValidityStartDate
                        End If

                    End If
                End If
            End If

            ' Rows with an invalid product or price group are still returned, with ValidityEndDate
            ' left at its default.
            reservationList.Add(reservation)
            result.MoveNext()
        End While
        result.Close()

        Return reservationList.ToArray()
    End Function

End Class

''' <summary>
''' Data holder filled by GetReservations and filtered in GetPermissionFromReservations.
''' </summary>
Class Reservation

    Public OrderItemID As String
    Public ACPermissionSerialNumber As String
    Public IsDepotTicket As Boolean
    Public ValidityStartDate As DateTime
    Public TicketCodeUsage As GTicketCodeUsage
    Public Ticket As GTicket
    Public PriceGroup As GPriceGroup
    ''' <summary>
    ''' Stays DateTime.MinValue unless GetReservations computes it.
    ''' </summary>
    Public ValidityEndDate As DateTime

    ''' <summary>
    ''' The full description needs TicketCodeUsage; without it only OrderItemID is shown.
    ''' </summary>
    Public Overrides Function ToString() As String
        If TicketCodeUsage IsNot Nothing Then
            Return String.Format("{0} {1} IsDepot:{2} StartDate:{3:d} EndDate:{4:d}", ACPermissionSerialNumber, TicketCodeUsage, IsDepotTicket, ValidityStartDate, ValidityEndDate)
        End If
        Return OrderItemID
    End Function
End Class
