' Reads, blocks and unblocks ticket permissions on data carriers through the global GGSDHS2
' handshake service. Three read entry points (RF carrier, 22-character barcode, carrier id string)
' each derive a UTID and coding and then share FindPermission. FindPermission must first load all
' permissions with GetAllPermissions and then walks them with
' GetFirstPermission/GetNextPermission, so the iteration state lives in the shared service. Each
' permission becomes a GPermissionHSH2 view enriched from ticket, company and credit lookups. The
' block and unblock methods convert a DataCarrierIdView to a UTID and coding and wrap the
' service's boolean in a ValidationView.
Imports GHandShake.GGlobal
Imports GSDControl
Imports GSDControl.GGlobal
Imports GData.GDeclaration
Imports GDevice.GDeclaration
Imports GBasic.GDeclaration


Friend Class GMPermission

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
    ''' Derives the UTID from the chip type and serial number and the coding from the chip type. It
    ''' passes control id 0, so the issuer label carries no control id.
    ''' </summary>
    Public Function ReadPermissionKC(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier) As PermissionResponseView
        Dim ChipType As EChipType
        Dim UTID As String
        Dim coding As EACHS2Coding

        ChipType = DataCarrier.Descriptor.ChipId
        UTID = MakeUTID(ChipType, DataCarrier.Descriptor.SerialNumber.ToString)
        coding = MakeCoding(ChipType)

        Return FindPermission(CompanyCode, 0, coding, UTID, New DataCarrierIdView(DataCarrier.Descriptor))

    End Function

    ''' <summary>
    ''' Starts from a failed status and returns it with no permissions when the data is not exactly
    ''' 22 characters or the issuer ID is not 6. SerialNumber is assigned only when both checks
    ''' pass.
    ''' </summary>
    Public Function ReadPermissionBarCode(ByVal CompanyCode As String, ByVal BarCodeData As String, ByRef SerialNumber As DataCarrierIdView) As PermissionResponseView
        Dim CodingBarCode As GKDLibCS.Coding.Handshake.bm_HS2
        Dim UTIDBarCode As String
        Dim Result As New PermissionResponseView

        Result.RequestStatus = New ValidationView(False)

        If (Len(BarCodeData) <> 22) Then
            Return Result
        End If

        CodingBarCode = GKDLibCS.Coding.Handshake.bm_HS2.FromBarcodeString(BarCodeData)
        If (CodingBarCode.IssuerID <> 6) Then
            Return Result
        End If

        ' The UTID and serial number both come from the barcode's cash-desk and ticket IDs. The
        ' barcode's company ID becomes the control id, which FindPermission appends to the issuer
        ' label.
        UTIDBarCode = MakeUTIDBarCode(CodingBarCode.CashDeskID, CodingBarCode.TicketID)
        SerialNumber = New DataCarrierIdView(EChipType.BARCODE, MakeSerialNumberBarCode(CodingBarCode.CashDeskID, CodingBarCode.TicketID))

        Return FindPermission(CompanyCode, CodingBarCode.CompanyID, MakeCodingBarCode, UTIDBarCode, SerialNumber)

    End Function

    Public Function GetPermissions(ByVal CompanyCode As String, ByVal datacarrierId As String) As PermissionResponseView
        Dim UTID As String
        Dim coding As EACHS2Coding

        UTID = MakeUTID(datacarrierId)
        coding = MakeCoding(datacarrierId)

        Return FindPermission(CompanyCode, 0, coding, UTID, New DataCarrierIdView(datacarrierId))

    End Function

    ''' <summary>
    ''' Blocks the whole carrier for the given period with an UNDEFINED reason. The result's Value
    ''' is the service's own success flag.
    ''' </summary>
    Public Function BlockDataCarrier(ByVal CompanyCode As String, _
                                     ByVal SerialNumber As DataCarrierIdView, _
                                     ByVal StartDate As DateTime, _
                                     ByVal EndDate As DateTime, _
                                     ByVal message As String) As GSDControl.ValidationView
        Dim UTID As String
        Dim coding As EACHS2Coding

        UTID = SerialNumber.ToHandshakeUTID
        coding = MakeCoding(SerialNumber.ChipType)

        Dim Result As New ValidationView()
        Result.Value = GGlobal.GGSDHS2.BlockTicket(CompanyCode, _
                                          coding, _
                                          UTID, _
                                          EACHS2BlockingReason.UNDEFINED, _
                                          message, _
                                          StartDate, _
                                          EndDate)

        Return Result

    End Function

    Public Function UnBlockDataCarrier(ByVal CompanyCode As String, _
                                       ByVal SerialNumber As DataCarrierIdView) As GSDControl.ValidationView
        Dim UTID As String
        Dim coding As EACHS2Coding

        UTID = SerialNumber.ToHandshakeUTID
        coding = MakeCoding(SerialNumber.ChipType)

        Dim Result As New ValidationView()
        Result.Value = GGlobal.GGSDHS2.UnBlockTicket(CompanyCode, _
                                            coding, _
                                            UTID)

        Return Result

    End Function

    ''' <summary>
    ''' A null or empty collection counts as success, and entries that are not GPermissionHSH2 are
    ''' skipped. The loop stops at the first failed block and reports failure. Permissions blocked
    ''' before that failure stay blocked.
    ''' </summary>
    Public Function BlockPermissions(ByVal CompanyCode As String, _
                                     ByVal Permissions As GPermissionCollection, _
                                     ByVal StartDate As DateTime, _
                                     ByVal EndDate As DateTime, _
                                     ByVal message As String) As GSDControl.ValidationView
        If (Permissions Is Nothing) OrElse (Permissions.Count = 0) Then Return New ValidationView(True)

        For Each view As PermissionView In Permissions
            Dim perm As GPermissionHSH2

            perm = TryCast(view, GPermissionHSH2)
            If (perm Is Nothing) Then Continue For

            If GGlobal.GGSDHS2.BlockPermission(CompanyCode, perm.coding, perm.UTID, perm.Id, EACHS2BlockingReason.UNDEFINED, _
                                      message, StartDate, EndDate) = False Then
                Return New ValidationView(False)
            End If
        Next

        Return New ValidationView(True)
    End Function

    ''' <summary>
    ''' Unblocks one permission, identified by carrier and permission id.
    ''' </summary>
    Public Function UnBlockPermission(ByVal CompanyCode As String, _
                                      ByVal SerialNumber As DataCarrierIdView, _
                                      ByVal PermissionId As String) As GSDControl.ValidationView
        Dim UTID As String
        Dim coding As EACHS2Coding

        UTID = SerialNumber.ToHandshakeUTID
        coding = MakeCoding(SerialNumber.ChipType)

        Dim Result As New ValidationView()
        Result.Value = GGlobal.GGSDHS2.UnBlockPermission(CompanyCode, _
                                          coding, _
                                          UTID, _
                                          PermissionId)

        Return Result

    End Function

#End Region 'Public methods

#Region "Private Methods"

    ''' <summary>
    ''' Builds the response for one carrier. RequestStatus reflects the read; Permissions holds one
    ''' view per permission found, or Nothing when there are none.
    ''' </summary>
    Private Function FindPermission(ByVal CompanyCode As String, _
                                    ByVal ControlId As Integer, _
                                    ByVal coding As EACHS2Coding, _
                                    ByVal UTID As String, _
                                    ByVal datacarrierid As DataCarrierIdView) As PermissionResponseView

        Dim Result As New PermissionResponseView()
        Dim Perm As GHandShake.GPermission
        Dim NewPermission As GPermissionHSH2
        Dim Finded As Boolean
        Dim Ticket As GData.GTicket
        Dim Company As GData.GCompany
        Dim BooleanResult As Boolean
        Dim tmpLabel As String
        Dim ReadCredit As Boolean
        Dim tProp() As GHandShake.GPermission.HS2MoreInfoProperty
        Dim newProp As PermissionView.MoreInfoProperty
        Dim tList As List(Of PermissionView.MoreInfoProperty)

        ' When the service cannot read the carrier, the response is returned with the failed
        ' status and Permissions left unset.
        Result.RequestStatus = GGlobal.GGSDHS2.GetAllPermissions(CompanyCode, coding, UTID)
        If (Result.RequestStatus.Value = False) Then
            Return Result 'Card read impossible
        End If

        Result.Permissions = New GPermissionCollection()

        Perm = Nothing
        ' GetFirstPermission and GetNextPermission fill Perm by reference from the list loaded
        ' just above, so they depend on that call's success.
        Finded = GGlobal.GGSDHS2.GetFirstPermission(Perm)
        While Finded = True

            ' A fresh view and a blank ticket are created for each permission so no data carries
            ' over from the previous one.
            NewPermission = New GPermissionHSH2(datacarrierid)
            Ticket = New GData.GTicket()
            With NewPermission
                .IsCapableLastUse = True
                .IsValidityDateAndHour = True
                .IsKnownStartValididityDate = True
                .IssuerG7CompanyCode = CompanyCode
                .IssuerControlId = ControlId
                .UTID = UTID
                .coding = coding
                .Id = Perm.UPId
                .AccessControlPermId = Perm.UPId
                .TicketNumber = Perm.GetG7TicketId
                .CashDeskCode = Perm.GetG7CashDeskCode
                Perm.GetG7Validity(.StartValididityDate, .EndValidityDate)
                .InfoDetail = "UPID:" + Perm.UPId
                ' Splits the stored code back into a 3-character ticket code and a numeric usage.
                ' For example, "ABC12" gives "ABC" and 12.
                Dim G7TicketCode As String = Perm.GetG7TicketCode
                If G7TicketCode <> "" Then
                    .TicketCode = G7TicketCode.Substring(0, 3)
                    .TicketUsage = Short.Parse(G7TicketCode.Substring(3))
                    .TicketCompanyCode = CompanyCode
                    ' If the ticket is not in local data, its fields are cleared and Ticket
                    ' becomes Nothing, which also skips the credit read below.
                    If (GGlobal.GD.FindTicketWithoutKey(New GBasic.GBString(.TicketCompanyCode), New GBasic.GBString(.TicketCode), .TicketUsage, Ticket) = True) Then
                        .Label = .TicketCode + .TicketUsage.ToString + " " + Ticket.Label.Value
                    Else
                        Ticket = Nothing
                        .TicketCode = Nothing
                        .TicketCompanyCode = Nothing
                        .TicketUsage = 0
                    End If
                End If
                .PriceGroupCode = Perm.GetG7PriceGroupCode
                If (.PriceGroupCode <> "") Then
                    .PriceGroupCompanyCode = CompanyCode
                End If
                ' The known flags come from the getters' return values. Customer company codes are
                ' set only when a customer code was returned.
                .IsKnownB2BCustomer = Perm.GetG7ContractCustomerCode(.B2BCustomerCode)
                If (.B2BCustomerCode <> "") Then
                    .B2BCustomerCompanyCode = CompanyCode
                End If
                .IsKnownB2CCustomer = Perm.GetG7B2CCustomerCode(.B2CCustomerCode)
                If (.B2CCustomerCode <> "") Then
                    .B2CCustomerCompanyCode = CompanyCode
                End If
                ' Usage is fetched from the service only when the permission does not already
                ' carry it.
                If (Perm.bKnownTicketUsage = False) Then
                    BooleanResult = GGlobal.GGSDHS2.GetPermissionUsage(CompanyCode, _
                                                              .coding, _
                                                              .UTID, _
                                                              Perm)
                End If
                .IsAlreadyUsed = Perm.PermissionUsed
                If (.IsAlreadyUsed = True) Then
                    .LastUseDate = Perm.LastDate.Value
                End If
                Company = New GData.GCompany()
                ' Builds a label such as "Name (C1)", or "Name (C1 / 6)" when a nonzero control id
                ' came from a barcode.
                If (GGlobal.GD.FindCompany(New GBasic.GBString(CompanyCode), Company)) Then
                    tmpLabel = Company.Name.Value + " (" + Company.Code.Value
                    If (.IssuerControlId <> 0) Then
                        tmpLabel += " / " + .IssuerControlId.ToString
                    End If
                    tmpLabel += ")"
                    .IssuerCompanyLabel = tmpLabel
                End If

                ' Ticket is Nothing only when a ticket code was present but not found. An empty
                ' ticket code leaves the blank GTicket created above.
                If Ticket IsNot Nothing Then
                    .SetPermissionType(Ticket.PermissionType)
                    ' we read the number of units used for all kind of permission... afterwards.
                    ' this will allow to implement new pointoftickets without 
                    ' code changes. This will avoid new delivery
                    Select Case Ticket.PermissionType
                        ' Purchased and used credit are read only for days, points and hour
                        ' tickets.
                        Case ETicketPermissionType.ETPTDays, _
                             ETicketPermissionType.ETPTPoints, _
                             ETicketPermissionType.ETPTHour
                            ReadCredit = GGlobal.GGSDHS2.GetCredit(CompanyCode,
                                                          .coding,
                                                          .UTID,
                                                          .Id,
                                                          Ticket.PermissionType,
                                                          .CreditPurchased,
                                                          .CreditUsed)
                    End Select
                End If

                ' The issuer's extra properties are copied field by field into view-side objects
                ' and stored as an array.
                If (Not String.IsNullOrEmpty(.IssuerG7CompanyCode)) Then
                    tProp = Perm.GetMoreInfoProperties(.IssuerG7CompanyCode)
                    If tProp IsNot Nothing Then
                        tList = New List(Of PermissionView.MoreInfoProperty)
                        For i As Integer = 0 To tProp.Length - 1
                            newProp = New PermissionView.MoreInfoProperty()
                            newProp.Code = tProp(i).Code
                            newProp.CompanyCode = tProp(i).CompanyCode
                            newProp.Value = tProp(i).Value
                            tList.Add(newProp)
                        Next
                        .MoreInfoProperties = tList.ToArray()
                    End If
                End If
            End With
            Result.Permissions.Add(NewPermission)
            Finded = GGlobal.GGSDHS2.GetNextPermission(Perm)
        End While
        ' An empty list is returned as Nothing, so callers must check both RequestStatus and
        ' Permissions.
        If (Result.Permissions.Count = 0) Then
            Result.Permissions = Nothing
        End If


        Return Result


    End Function

#End Region 'Private Methods

End Class 'GMPermission
