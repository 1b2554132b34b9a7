' Registers ski-pass style permissions with a handshake control service for keycards and for
' barcode vouchers, and withdraws them on cancellation. The public entry points (EncodeKeycard,
' CreateBarcodePermissions, AddBarcodePermissions) each build a carrier identifier and a coding,
' then call IsHandshake2Control_. That method turns each ticket of the request into a GPermission
' through FindOrCheckControlData, packs them into one white-list record and sends it.
' FindOrCheckControlData numbers new permissions with the shared counter iNumPermissionForRequest,
' which IsHandshake2Control_ resets before each request. CancelKeycard reuses the same matching
' rules in check-only mode through CheckControlData.
Option Strict On
Imports GSDControl
Imports GDevice
Imports GData
Imports GBasic
Imports GKDLibCS
Imports GKDLibCS.Coding.Handshake
Imports GHandShake
Imports GHandShake.GGlobal
Public Class GMEncodeCancel
    Private m_AC As GAccessControlHSH2
    ''' <summary>
    ''' Suffix of the permission UPIDs built for the current request. It is Shared, so every
    ''' instance uses one counter; IsHandshake2Control_ sets it to 0 and each new permission raises
    ''' it by one before use, giving suffixes 1, 2, 3 in ticket order.
    ''' </summary>
    Private Shared iNumPermissionForRequest As Long
    Sub New(ByVal AccessControl As GAccessControlHSH2)
        m_AC = AccessControl
    End Sub

#Region "Encode & Cancel"

    ''' <summary>
    ''' Sends the request's permissions for an RFID keycard and, when the carrier has no handshake
    ''' layer yet, writes one. A True view also covers the case where nothing qualified for control,
    ''' because IsHandshake2Control_ then returns False and the method stops early with True.
    ''' </summary>
    Public Function EncodeKeycard(ByVal bll As IDataCarrierUpdater, ByVal dc As RFDataCarrier, _
                ByVal Request As GDevice.GRequest, ByVal AutoRecycle As Boolean, ByVal DeleteExpiredLevels As Boolean, ByVal IsBatch As Boolean) As EncodeKeycardResponseView
        Dim bIsHS2Layer As Boolean
        Dim bmHS2 As New bm_HS2
        Dim bControlNeeded As Boolean
        Dim bNeverControlDevice As Boolean
        Dim Coding As GHandShake.GGlobal.EACHS2Coding
        Dim FirstTicketHS2 As GRTicketCode

        ' Without a handshake configuration the company number stays 0, so only a layer with
        ' company 0 would count as existing.
        Dim HSConf As GACHS2G7Config = GSDControl.GGSDHS2.GetHandshakeConfig(Request.CompanyCode.Value)
        Dim CompanyNumber As Integer = 0
        If HSConf IsNot Nothing Then CompanyNumber = HSConf.HS2CompanyID

        bIsHS2Layer = False
        ' A layer counts as the handshake layer only when both its application number and its
        ' company number match; the first match ends the scan.
        For Each L As RFLayer In dc.Layers
            If L.ApplicationNumber = CodeHandshake.ApplicationNumber And L.CompanyNumber = CompanyNumber Then
                bIsHS2Layer = True
                Exit For
            End If
        Next
        FirstTicketHS2 = Nothing
        Dim DataCarrierID As String = MakeUTID(Request.SerialNumber.Value)
        Coding = MakeCoding(Request.SerialNumber.Value)

        ' ID-card and CR80 printers set the readAllPermissions argument to True; every other paper
        ' source passes False.
        Select Case Request.PaperSource
            Case GDevice.GDeclaration.EPaperSource.IDCARD_PRINTER, GDevice.GDeclaration.EPaperSource.CR80Printer
                bNeverControlDevice = True
            Case Else
                bNeverControlDevice = False
        End Select
        ' False here means no config or no ticket produced a permission, which counts as nothing
        ' to do. bControlNeeded then holds whether the service accepted the record.
        If Not IsHandshake2Control_(bNeverControlDevice, Request, Coding, DataCarrierID, bControlNeeded, bmHS2, FirstTicketHS2) Then Return New EncodeKeycardResponseView(True)
        If Not bControlNeeded Then Return New EncodeKeycardResponseView(False)

        If Not bIsHS2Layer Then
            ' The layer's end validity comes from the first ticket that produced a permission;
            ' FirstTicketHS2 is set whenever IsHandshake2Control_ returned True.
            CodeHandshake.MakeNewLayer(dc, CompanyNumber, False, bmHS2, FirstTicketHS2.EndValidity)
            ' A failed carrier write gives False, although the whitelist record is already sent.
            Try
                bll.UpdateDataCarrier(dc)
            Catch ex As Exception
                Request.Status = GDevice.GDeclaration.ERequestStatus.HS2_CONTROL_DEVICE__ERROR
                Request.StatusText = ex.Message
                Return New EncodeKeycardResponseView(False)
            End Try
        End If
        Return New EncodeKeycardResponseView(True)
    End Function

    'Barcode voucher per HandShake 2.0
    Public Function CreateBarcodePermissions(ByVal request As GDevice.GRequest) As CreateBarcodePermissionsView

        ' Barcode permissions are only attempted when barcodes are enabled and the request is a
        ' real, non-duplicate sale with a ticket code and at least one ticket line.
        If GGlobal.GGSDC.CommonConfig.UseBarCode AndAlso _
            Not (request.IsSpecimen OrElse request.IsDuplicate() OrElse _
            String.IsNullOrEmpty(request.TicketCode.Value) OrElse _
            request.RTicketsCodes Is Nothing OrElse request.RTicketsCodes.Count = 0) Then

            Dim bControlNeeded As Boolean
            Dim figuraBarCode As New GRField
            Dim barcodeData As String = String.Empty

            ' The three outcomes map as: no permission or no config gives NOT_PERFORMED, a record
            ' refused by the service gives FAILED, and an accepted record gives SUCCESS.
            If Not IsHandshake2ControlBCNew(request, bControlNeeded, figuraBarCode, barcodeData) Then
                Return New CreateBarcodePermissionsView(CreateBarcodePermissionsStatusEnum.NOT_PERFORMED)
            End If

            If Not bControlNeeded Then
                Return New CreateBarcodePermissionsView(CreateBarcodePermissionsStatusEnum.FAILED)
            End If

            ' Only a field with Style 1 keeps the barcode data and is switched to Style 2; for any
            ' other style the returned data is emptied.
            If figuraBarCode.Style = 1 Then
                figuraBarCode.Style = 2
            Else
                barcodeData = String.Empty
            End If

            Return New CreateBarcodePermissionsView(CreateBarcodePermissionsStatusEnum.SUCCESS, figuraBarCode, barcodeData)
        End If
        Return New CreateBarcodePermissionsView(CreateBarcodePermissionsStatusEnum.NOT_PERFORMED)
    End Function

    ''' <summary>
    ''' Adds the request's permissions to a barcode that was already issued. The barcode is found
    ''' either by SerialNumberToCheck or by decoding barcodeData.
    ''' </summary>
    Public Function AddBarcodePermissions(ByVal request As GDevice.GRequest, ByVal barcodeData As String) As CreateBarcodePermissionsStatusEnum
        Dim bControlNeeded As Boolean
        Dim bmHS2 As bm_HS2

        ' When a serial number to check is given, barcodeData is ignored; note that this path
        ' overwrites Request.SerialNumber with it.
        If request.SerialNumberToCheck IsNot Nothing AndAlso request.SerialNumberToCheck.Value <> "" Then
            If IsHandshake2ControlBCAdd(request, bControlNeeded, request.SerialNumberToCheck.Value) Then
                If bControlNeeded Then Return CreateBarcodePermissionsStatusEnum.SUCCESS
                Return CreateBarcodePermissionsStatusEnum.FAILED
            Else
                Return CreateBarcodePermissionsStatusEnum.NOT_PERFORMED
            End If
        End If

        Try
            ' A barcode string that cannot be decoded is stored in StatusText so the operator sees
            ' the raw input next to the read-error status.
            bmHS2 = bm_HS2.FromBarcodeString(barcodeData)
        Catch ex As Exception
            request.StatusText = barcodeData
            request.Status = GDevice.GDeclaration.ERequestStatus.HS2_CONTROL_DEVICE__READ_BARCODE_ERROR
            Return CreateBarcodePermissionsStatusEnum.FAILED
        End Try
        ' CType to Byte raises an OverflowException for cash desk IDs above 255, and that
        ' exception is not caught here.
        Dim CD As Byte = CType(bmHS2.CashDeskID, Byte)
        Dim TID As Integer = bmHS2.TicketID
        If Not IsHandshake2ControlBCAdd(request, CD, TID, bControlNeeded) Then
            Return CreateBarcodePermissionsStatusEnum.NOT_PERFORMED
        End If

        If Not bControlNeeded Then
            Return CreateBarcodePermissionsStatusEnum.FAILED
        End If

        Return CreateBarcodePermissionsStatusEnum.SUCCESS
    End Function

    ''' <summary>
    ''' Returns False when there is no handshake config or no ticket yields a permission. Otherwise
    ''' it returns True and reports through bSentOK whether the service took the record. On success
    ''' it also fills bm from the config, the request and the first matching ticket.
    ''' </summary>
    Private Function IsHandshake2Control_(ByVal readAllPermissions As Boolean, ByVal Request As GDevice.GRequest, ByVal coding As GHandShake.GGlobal.EACHS2Coding, _
                                        ByVal UTID As String, ByRef bSentOK As Boolean, ByRef bm As bm_HS2, ByRef FirstTicketHS2 As GRTicketCode) As Boolean
        Dim bFound As Boolean
        Dim bFoundWithUPID As Boolean
        Dim PermissionWithUPID As GPermission = Nothing
        Dim ocw As New GWhiteListRecord
        Dim bPreviousPermissionWithUPID As Boolean = False
        Dim HSConf As GACHS2G7Config = GSDControl.GGSDHS2.GetHandshakeConfig(Request.CompanyCode.Value)
        If HSConf Is Nothing Then Return False
        ' The counter is reset before the ticket loop so the UPID suffixes of this request start
        ' at 1.
        iNumPermissionForRequest = 0
        FirstTicketHS2 = Nothing

        Dim p0 As GPermission = Nothing

        For Each Ticket As GRTicketCode In Request.RTicketsCodes
            ' Read before FindControlData, because a newly built permission writes its UPID back
            ' into the ticket; this keeps tickets that already had a UPID apart from ones that got
            ' it just now.
            Dim bHasUPID As Boolean = (Ticket.PermissionUPID <> "")
            bFoundWithUPID = FindControlData(Request, Ticket, p0, PermissionWithUPID)
            If bFoundWithUPID Then
                ' p0 keeps the first permission found and is passed into later lookups.
                If p0 Is Nothing Then p0 = PermissionWithUPID
                If FirstTicketHS2 Is Nothing Then FirstTicketHS2 = Ticket
                If bHasUPID Then
                    bPreviousPermissionWithUPID = True
                End If
                ocw.AddPermission(PermissionWithUPID)
                bFound = True
            End If
        Next
        If Not bFound Then Return False
        ' One ticket that already had a UPID is enough to turn the whole record into a DECREASE;
        ' only records made entirely of new permissions use INCREASE.
        If bPreviousPermissionWithUPID Then
            ocw.Action = EACHS2Action.DECREASE_PERMISSION
        Else
            ocw.Action = EACHS2Action.INCREASE_PERMISSION
        End If

        ' Determiniamo la data di scadenza più alta tra quelle desiderate dalle varie TIMETICKETPERIOD
        ' perchè se una di queste permission è splittata il valore delle quantità è su più permessi, ma la scadenza no.
        ' Tale data di scadenza minima è portata a +1 anno+1 giorno da oggi, o alla fine della stagione se successiva.
        ' Infine impostiamo l'Expire così calcolato sul White List Record
        Dim NewExpire As Date
        Dim DToday As Date = Date.Today

        ' Base expiry is one year and one day from today, raised to the end of the season's last
        ' day if that is later. For example, if the season ends two years from now, the season end
        ' wins.
        NewExpire = DToday.AddYears(1).AddDays(1)
        If NewExpire < GGlobal.GD.GDConfig.EndDate.EndOfDay() Then
            NewExpire = GGlobal.GD.GDConfig.EndDate.EndOfDay()
        End If

        Dim lp As New List(Of GPermission)(ocw.Permissions)

        ' Only permissions built from scratch carry a VALIDITY property; the UPID path adds just a
        ' quantity, so those permissions cannot move the expiry.
        For Each P As GPermission In ocw.Permissions
            For Each TSP As GTSProperty In P.TSPropertyList
                If TSP.TType = "VALIDITY" Then
                    If (Not TSP.TTo Is Nothing) Then
                        If (TSP.TTo.Value > NewExpire) Then
                            NewExpire = TSP.TTo.Value
                        End If
                    End If
                End If
            Next
        Next

        ocw.Expire.Value = NewExpire
        Dim Req As New GSDControl.GHS2Request(Request.CompanyCode.Value)
        ocw.SetCodingAndUTID(coding, UTID)
        Req.AddWhitelistRecord(ocw)
        ' The record is sent with the coding and UTID set on it first, because SetCodingAndUTID
        ' must run before AddWhitelistRecord takes the record.
        Dim rv As GResponseView = Req.Send(True)

        ' Only these two statuses count as refusals. Any other status is treated as accepted and
        ' sets bSentOK True.
        If rv.Status = GResponseView.StatusEnum.HS2_ISSUERID_ERROR Or _
                rv.Status = GResponseView.StatusEnum.HS2_WRITEERROR Then
            Request.Status = GDevice.GDeclaration.ERequestStatus.HS2_CONTROL_DEVICE__ERROR
            If rv.GBError IsNot Nothing Then
                Request.StatusText = rv.GBError.message.Message
            End If
            bSentOK = False
            ' True with bSentOK False tells callers that control was attempted but refused, which
            ' differs from the plain False of "nothing to control".
            Return True
        End If

        bm.CompanyID = CShort(HSConf.HS2CompanyID)
        bm.CashDeskID = CByte(Request.CashDeskCode.Value)
        bm.TicketID = Request.GetControlNumber
        bm.IssuerID = 6
        ' The barcode fields come from the first ticket code's characters. For a code "ABC07",
        ' ProductCategory=65, PersonCategory=66, ValidityType=67 and ValidityTypeNumber=7; Val
        ' gives 0 when characters 4 and 5 are not digits.
        bm.ProductCategory = CByte(Asc(Mid(FirstTicketHS2.TicketCode, 1, 1)))
        bm.PersonCategory = CByte(Asc(Mid(FirstTicketHS2.TicketCode, 2, 1)))
        bm.ValidityType = CByte(Asc(Mid(FirstTicketHS2.TicketCode, 3, 1)))
        bm.ValidityTypeNumber = CByte(Val(Mid(FirstTicketHS2.TicketCode, 4, 2)))
        bSentOK = True
        Return True
    End Function

    ''' <summary>
    ''' Targets a barcode identified by cash desk and ticket number. It passes True for
    ''' readAllPermissions and discards the barcode model and first ticket.
    ''' </summary>
    Private Function IsHandshake2ControlBCAdd(ByVal Request As GDevice.GRequest, ByVal CashDeskID As Integer, ByVal TicketID As Integer, ByRef bSentOK As Boolean) As Boolean
        Dim bmHS2 As New bm_HS2
        Dim Ticket As GRTicketCode = Nothing
        Dim DataCarrierID As String = MakeUTIDBarCode(CashDeskID, TicketID)

        Return IsHandshake2Control_(True, Request, MakeCodingBarCode(), DataCarrierID, bSentOK, bmHS2, Ticket)
    End Function

    ''' <summary>
    ''' Targets a carrier identified by serial number, which becomes the request's serial number as
    ''' a side effect.
    ''' </summary>
    Private Function IsHandshake2ControlBCAdd(ByVal Request As GDevice.GRequest, ByRef bSentOK As Boolean, ByVal SerialNumber As String) As Boolean
        Dim bmHS2 As New bm_HS2
        Dim Ticket As GRTicketCode = Nothing
        Dim DataCarrierID As String = MakeUTID(SerialNumber)

        Request.SerialNumber.Value = SerialNumber

        Return IsHandshake2Control_(True, Request, MakeCodingBarCode(), DataCarrierID, bSentOK, bmHS2, Ticket)
    End Function

    ''' <summary>
    ''' Creates a new barcode permission set, or handles a reprint when SerialNumberToCheck is
    ''' present. The return value is inverted for the reprint path: an accepted reprint returns
    ''' False so the caller reports NOT_PERFORMED, and a refused one returns True with bSentOK
    ''' False.
    ''' </summary>
    Private Function IsHandshake2ControlBCNew(ByVal Request As GDevice.GRequest, ByRef bSentOK As Boolean, ByVal Field As GRField, ByRef UTID As String) As Boolean

        Dim bmHS2 As New bm_HS2
        Dim Ticket As GRTicketCode = Nothing

        'if the request contains SerialNumberToCheck then this barcode data should be added to previous permissions (HS 2.0 CONTROL WILL BE NOT PERFORMED.)
        If Request.SerialNumberToCheck IsNot Nothing AndAlso Request.SerialNumberToCheck.Value <> "" Then
            ' If the reprint lookup finds no permission at all, control falls through and a new
            ' barcode is issued.
            If IsHandshake2ControlBCAdd(Request, bSentOK, Request.SerialNumberToCheck.Value) Then
                If bSentOK Then
                    'reprint accepted by HS 2.0 CONTROL
                    Return False
                Else
                    'reprint refused by HS2 control
                    Return True
                End If
            End If
        End If

        ' Paper requests need a barcode position on the layout; SDBCPosition fills Field, and
        ' without one nothing is sent.
        If Request.IsPaper AndAlso Not GGSDControl.SDBCPosition(Request, Field) Then Return False
        UTID = MakeUTIDBarCode(CType(Request.CashDeskCode.Value, Integer), Request.GetControlNumber)

        ' The barcode identifier is returned to the caller through UTID, which
        ' CreateBarcodePermissions passes on as barcodeData.
        If Not IsHandshake2Control_(False, Request, MakeCodingBarCode(), UTID, bSentOK, bmHS2, Ticket) Then Return False
        ' The barcode field is only filled for paper requests whose record the service accepted.
        If Request.IsPaper AndAlso bSentOK Then
            With Field
                .FieldType = GDevice.GDeclaration.EFieldType.BarCode
                .Format = 10 ' CODE 128
                .AutoIncr = GDevice.GDeclaration.EAutoIncrStatus.UNDEFINED
                .Info = bmHS2.ToBarcodeString

            End With
        End If
        ' The serial number is rewritten even when the service refused the record.
        Request.SerialNumber.Value = "12" & "-" & MakeSerialNumberBarCode(CType(Request.CashDeskCode.Value, Integer), Request.GetControlNumber)
        Return True

    End Function

    ''' <summary>
    ''' Withdraws the control permission of every ticket that passes the check-only rules. It stops
    ''' at the first error and records it on the request; cancellations already done for earlier
    ''' tickets stay done.
    ''' </summary>
    Public Function CancelKeycard(ByVal bll As BLLDevice, ByVal dc As RFDataCarrier, ByVal Request As GDevice.GRequest) As Boolean
        Dim ErrCode As GDevice.GDeclaration.ERequestStatus
        For Each Ticket As GRTicketCode In Request.RTicketsCodes
            If CheckControlData(Request, Ticket) Then
                ErrCode = GGlobal.GGSDHS2.CancelHandshake2Control(Request.CompanyCode.Value, Request.SerialNumber.Value, Ticket)
                If ErrCode <> GDevice.GDeclaration.ERequestStatus.UNDEFINED Then
                    Request.Status = ErrCode
                    Return False
                End If

            End If
        Next
        Return True
    End Function

    'This function prepare an element of a white list. The element would be add to a white list but the request to the control device
    Private Function FindControlData(ByVal Request As GDevice.GRequest, ByVal Ticket As GRTicketCode, ByVal FirstPermission As GPermission, ByRef Permission As GPermission) As Boolean
        ' Full lookup mode: builds the permission instead of stopping at the first rule match.
        Return FindOrCheckControlData(Request, Ticket, False, FirstPermission, Permission)
    End Function

#End Region

    ''' <summary>
    ''' Check-only mode returns True as soon as a ticket has a UPID or any matching rule exists,
    ''' without building a permission or using the UPID counter.
    ''' </summary>
    Friend Shared Function CheckControlData(ByVal Request As GDevice.GRequest, ByVal Ticket As GRTicketCode) As Boolean
        Dim P As GPermission = Nothing

        Return FindOrCheckControlData(Request, Ticket, True, Nothing, P)
    End Function

    ''' <summary>
    ''' Decides whether a ticket falls under handshake control and, unless bCheckOnly, builds its
    ''' GPermission. Rules are searched from the most general field to the most specific one, and
    ''' each field first tries the exact value and then the "*" wildcard. The first field that
    ''' matches ends the search.
    ''' </summary>
    Private Shared Function FindOrCheckControlData(ByVal Request As GDevice.GRequest, ByVal Ticket As GRTicketCode, ByVal bCheckOnly As Boolean, ByVal FirstPermission As GPermission, ByRef Permission As GPermission) As Boolean

        Dim bRet As Boolean
        Dim bFound As Boolean
        Dim TicketData As GData.GTicket
        Dim gid2 As New GSDControl.GACHS2G7Data
        Dim NumberOfUnits As Integer
        Dim FieldName As String
        Dim FieldID As String
        Dim TSP As GTSProperty

        ' Duplicates and requests without a ticket code never produce control data.
        If Request.IsDuplicate() Then Return False

        If Request.TicketCode.Value = "" Then Return False

        ' A ticket that already has a UPID only gets a quantity delta. If its permission type is
        ' None it falls through and is built again with a new UPID.
        If Ticket.PermissionUPID <> "" Then
            If bCheckOnly Then Return True
            If Ticket.PermissionType <> GData.GDeclaration.ETicketPermissionType.ETPTNone Then
                Return FindControlDataWithUPID(Request, Ticket, Permission)
            End If
        End If

        Dim bFound1 As Boolean = False

        Dim HSConf As GACHS2G7Config = GSDControl.GGSDHS2.GetHandshakeConfig(Request.CompanyCode.Value)
        If HSConf Is Nothing Then Return False

        ' The usage code is appended to unit codes below, so Validity_Type and Product_Type keys
        ' differ by usage.
        Dim UsageCode As Short = (New GTicketCodeUsage("", Ticket.TicketCode)).Usage
        TicketData = GetTicketData(Request, Ticket)
        If TicketData Is Nothing Then Return False
        ' Permission is replaced even when no rule matches later, so callers must rely on the
        ' return value rather than on Permission being Nothing.
        Permission = New GPermission

        '-----------------------------------
        FieldName = "Product_Category"
        FieldID = TicketData.ProductType_Code.Value
        bFound = gid2.Find(Request.CompanyCode, FieldName, FieldID)
        If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
        If bFound Then
            bFound1 = True
            If bCheckOnly Then Return True
        End If
        '-----------------------------------

        If Not bFound1 Then
            FieldName = "Validity_Type"
            FieldID = TicketData.Unit_Code.Value & UsageCode
            ' Validity_Type tries three keys in order: unit plus usage, unit alone, then "*".
            bFound = gid2.Find(Request.CompanyCode, FieldName, FieldID)
            If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, TicketData.Unit_Code.Value)
            If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
            If bFound Then
                bFound1 = True
                If bCheckOnly Then Return True
            End If
        End If

        '-----------------------------------
        If Not bFound1 Then
            FieldName = "Validity_Category"
            FieldID = TicketData.Unit_Code.Value
            bFound = gid2.Find(Request.CompanyCode, FieldName, FieldID)
            If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
            If bFound Then
                bFound1 = True
                If bCheckOnly Then Return True
            End If
        End If
        '-----------------------------------

        If Not bFound1 Then
            FieldName = "Product_Type"
            FieldID = TicketData.ProductType_Code.Value & TicketData.Unit_Code.Value & UsageCode
            bFound = gid2.Find(Request.CompanyCode, FieldName, FieldID)
            If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
            If bFound Then
                bFound1 = True
                If bCheckOnly Then Return True
            End If

        End If

        '------------------------------------------------
        If Not bFound1 Then
            FieldName = "Product"
            FieldID = Ticket.TicketCode
            bFound = gid2.Find(Request.CompanyCode, FieldName, FieldID)
            If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
            If bFound Then
                bFound1 = True
                If bCheckOnly Then Return True
            End If
        End If

        If Not bFound1 Then Return False

        ' Once any rule matched, all five classification properties are attached, not just the one
        ' that matched.
        Permission.AddTSProperty(New GTSProperty("Product_Category", TicketData.ProductType_Code.Value))
        Permission.AddTSProperty(New GTSProperty("Validity_Type", TicketData.Unit_Code.Value & UsageCode))
        Permission.AddTSProperty(New GTSProperty("Validity_Category", TicketData.Unit_Code.Value))
        Permission.AddTSProperty(New GTSProperty("Product_Type", TicketData.ProductType_Code.Value & TicketData.Unit_Code.Value & UsageCode))
        Permission.AddTSProperty(New GTSProperty("Product", Ticket.TicketCode))

        Permission.AddTSProperty(New GTSProperty("Person_Category", TicketData.CustomerType_Code.Value))

        FieldName = "Price_Group"
        FieldID = Request.PriceGroupCode.Value
        bFound = gid2.Find(Request.CompanyCode, FieldName, FieldID)
        If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
        If bFound Then
            Permission.AddTSProperty(New GTSProperty("Price_Group", Request.PriceGroupCode.Value))
        End If

        FieldName = "B2B_Customer"
        FieldID = Request.ContractCustomerCode.Value
        bFound = gid2.Find(Request.CompanyCode, FieldName, FieldID)
        If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
        If bFound Then
            TSP = New GTSProperty
            TSP.TType = FieldName
            ' An empty code is sent as "_NONE_" so the property still carries an identifier.
            If FieldID = "" Then FieldID = "_NONE_"
            TSP.Id = FieldID
            Permission.AddTSProperty(TSP)
        End If

        FieldName = "B2C_Customer"
        FieldID = Request.ClientCode.Value
        ' B2C customers are matched by the wildcard only, so either every client code is attached
        ' or none is.
        bFound = gid2.Find(Request.CompanyCode, FieldName, "*")
        If bFound Then
            TSP = New GTSProperty
            TSP.TType = FieldName
            If FieldID = "" Then FieldID = "_NONE_"
            TSP.Id = FieldID
            Permission.AddTSProperty(TSP)
        End If

        'Cambiata implementazione Additional Attribute
        'DIVENTANO una proprietà vera e propria per ogni additional attribute
        'questo nuovo parametro permette a GESTORE DI DEFINIRE QUALI SIANO GLI ADDITIONALT ATTRIBUTE RILEVANTI PER
        'LA DEFINIZIONE DEL PERMIT CHE DEVE ESSERE AGGIUNTO ALLA WHITE LIST, I RIMANENTI non vengono inseriti

        For Each MI As GRMoreInfo In Request.RMoreInfos
            FieldName = "Additional_Attribute-" & MI.Code
            ' An attribute is kept when its code is configured as a whole, or when its specific
            ' value is configured under the per-code field. For example, code "X" with value "Y"
            ' becomes the property Additional_Attribute-X with Id "Y".
            bFound = gid2.Find(Request.CompanyCode, "Additional_Attribute", MI.Code)
            If Not bFound Then bFound = gid2.Find(Request.CompanyCode, FieldName, MI.Value)
            If bFound Then
                TSP = New GTSProperty
                TSP.TType = FieldName
                TSP.Id = MI.Value
                Permission.AddTSProperty(TSP)
            End If
        Next

        ' The UPID joins season, company, cash desk, control number and counter. For example,
        ' season 5, company "01", cash desk "3", control number 120 and the second permission give
        ' "5-01-3-120-2".
        iNumPermissionForRequest = iNumPermissionForRequest + 1
        Permission.UPId = CStr(GGlobal.GB.ActiveSeasonCode) & "-" & Trim(Request.CompanyCode.Value) & "-" & _
            Trim(Request.CashDeskCode.Value) & "-" & Request.GetControlNumber.ToString & "-" & iNumPermissionForRequest.ToString
        ' Writing the UPID back to the ticket is what sends a later lookup of the same ticket into
        ' the UPID path.
        Ticket.PermissionUPID = Permission.UPId
        Ticket.PermissionSerialNumber = Permission.UPId

        bRet = True
        TSP = New GTSProperty

        Select Case TicketData.PermissionType
            Case GData.GDeclaration.ETicketPermissionType.ETPTDays
                TSP.TType = "DAYS"
            Case GData.GDeclaration.ETicketPermissionType.ETPTPoints
                TSP.TType = "POINTS"
            Case GData.GDeclaration.ETicketPermissionType.ETPTHour
                TSP.TType = "TIMETICKETPERIOD"
            Case Else
                bRet = False
        End Select

        ' The quantity comes from the ticket's own unit count when it is non-zero, otherwise from
        ' the ticket definition. With neither, or with an unknown permission type, no quantity
        ' property is added, yet the method still returns True.
        If bRet Then
            If Ticket.NumberOfUnit <> 0 Then
                NumberOfUnits = Ticket.NumberOfUnit
            ElseIf TicketData.PermissionNumberOfUnits.LongIsNull() Then
                bRet = False
            Else
                NumberOfUnits = TicketData.PermissionNumberOfUnits.Value
            End If
        End If
        If bRet Then
            TSP.Id = NumberOfUnits.ToString
            Permission.AddTSProperty(TSP)
        End If

        TSP = New GTSProperty
        TSP.TType = "VALIDITY"

        ' A start at midnight is moved to the configured day change. A day change before noon
        ' falls on the same day (05:00 gives that day at 05:00); a later one falls on the previous
        ' day (22:00 gives the evening before at 22:00).
        If Ticket.StartValidity = GBDate.StartOfDay(Ticket.StartValidity) Then
            If (HSConf.DayChange.Value < #12:00:00 PM#) Then
                TSP.From.Value = GBDate.AddTime(Ticket.StartValidity, HSConf.DayChange.Value)
            Else
                TSP.From.Value = GBDate.AddTime(Ticket.StartValidity, HSConf.DayChange.Value).AddDays(-1)
            End If
        Else
            TSP.From.Value = Ticket.StartValidity
        End If
        ' Deposit tickets stay valid until the end of the season's last day, whatever their own
        ' end date.
        If Request.IsDeposit Then
            TSP.TTo.Value = GGlobal.GD.GDConfig.EndDate.EndOfDay()
        Else

            'per la scadenza dei biglietti vale lo stesso principio del change dell'inizio giorno
            'quindi la scadenza è quella definita sul biglietto con alle ore il change del giorno.

            If Ticket.EndValidity = GBDate.StartOfDay(Ticket.EndValidity) Then
                If (HSConf.DayChange.Value < #12:00:00 PM#) Then
                    ' With a 05:00 day change, an end date at midnight becomes 04:59:59 of the
                    ' following day.
                    TSP.TTo.Value = GBDate.AddTime(Ticket.EndValidity, HSConf.DayChange.Value).AddDays(1).AddSeconds(-1)
                Else
                    ' With a 22:00 day change, an end date at midnight becomes 21:59:59 of that
                    ' same day.
                    TSP.TTo.Value = GBDate.AddTime(Ticket.EndValidity, HSConf.DayChange.Value).AddSeconds(-1)
                End If
            Else
                TSP.TTo.Value = Ticket.EndValidity
            End If
        End If
        Permission.AddTSProperty(TSP)

        Call SendPhoto(Request, Permission)

        Return True
    End Function

    ''' <summary>
    ''' Attaches at most one photo to the permission: the first photo-type info whose code equals
    ''' the configured photo code, or any photo info when no code is configured.
    ''' </summary>
    Private Shared Sub SendPhoto(ByVal request As GDevice.GRequest, ByVal permission As GPermission)

        Dim sGRMI As GRMoreInfo
        Dim sGMI As GMoreInfo
        For Each sGRMI In request.RMoreInfos
            sGMI = New GMoreInfo
            If GGlobal.GD.FindMoreInfo(request.CompanyCode, New GBString(sGRMI.Code), sGMI) Then

                If sGMI.MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto And _
                    (sGRMI.Code = GGlobal.GGSDC.MoreInfoPhotoControl Or _
                         GGlobal.GGSDC.MoreInfoPhotoControl = "") Then
                    Dim sPhotoFileName As String = sGRMI.Value
                    ' A name without a dot gets ".JPG" appended, so "1234" becomes "1234.JPG"
                    ' under the local PRINT\PHOTO folder.
                    If InStr(sPhotoFileName, ".") = 0 Then
                        sPhotoFileName = sPhotoFileName & ".JPG"
                    End If

                    sPhotoFileName = GGlobal.GB.GLocalPath & "\PRINT\PHOTO\" & sPhotoFileName

                    ' The photo is keyed by the permission's UPID, so it must run after UPId has
                    ' been set.
                    permission.AddTSPropertyPhoto(permission.UPId, sPhotoFileName)

                    Exit For
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a quantity-only permission for a ticket that already has a UPID, reusing that UPID.
    ''' </summary>
    Private Shared Function FindControlDataWithUPID(ByVal Request As GDevice.GRequest, ByVal Ticket As GRTicketCode, ByRef Permission As GPermission) As Boolean
        Dim TicketData As GData.GTicket
        Dim TSP As GTSProperty
        Dim PermissionName As String

        ' A zero unit count is filled in from the ticket definition and written back into the
        ' ticket; if the definition has none, the count stays 0.
        If Ticket.NumberOfUnit = 0 Then
            TicketData = GetTicketData(Request, Ticket)
            If TicketData.PermissionNumberOfUnits.LongIsNull() Then
            Else
                Ticket.NumberOfUnit = TicketData.PermissionNumberOfUnits.Value
            End If
        End If

        PermissionName = Nothing

        ' The type comes from the ticket line, not from the ticket definition; any other type
        ' yields no permission.
        Select Case Ticket.PermissionType
            Case GData.GDeclaration.ETicketPermissionType.ETPTDays
                PermissionName = "DAYS"
            Case GData.GDeclaration.ETicketPermissionType.ETPTPoints
                PermissionName = "POINTS"
            Case GData.GDeclaration.ETicketPermissionType.ETPTHour
                PermissionName = "TIMETICKETPERIOD"
        End Select

        If String.IsNullOrEmpty(PermissionName) Then
            Return False
        End If

        Permission = New GPermission
        Permission.UPId = Ticket.PermissionUPID
        TSP = New GTSProperty
        TSP.TType = PermissionName
        ' The count is sent with an explicit sign: 3 gives "+3", -2 gives "-2" and 0 gives "+0".
        TSP.Id = Ticket.NumberOfUnit.ToString("+0;-0")
        Permission.AddTSProperty(TSP)

        Return True
    End Function

    Private Shared Function GetTicketData(ByVal Request As GDevice.GRequest, ByVal Ticket As GRTicketCode) As GData.GTicket
        ' The ticket definition is looked up by price group and company together with the ticket
        ' code, so the same code can resolve differently per price group.
        Return GData.GDataProxy.GetTicket(New GCodeAndCompany(Request.PriceGroupCode.Value, Request.CompanyCode.Value), New GTicketCodeUsage(Request.CompanyCode.Value, Ticket.TicketCode))
    End Function


End Class
