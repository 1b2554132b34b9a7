' Static helpers that carry out device requests on an RF data carrier through a BLLDevice. Each
' public method reads the carrier, or only its directory, through the reading unit chosen by the
' external-antenna flag, and records the descriptor text on the request. It then encodes, cancels,
' recycles, or reads and writes loyalty and privilege layers. Device exceptions are copied onto
' the request by DevStatusAndInfo, and the method returns False or Nothing. Access-control work
' goes to GAccessControl.CurrentAccessControl. Loyalty layers are found by their application
' number and the company id from GetSDCompanyId, and DecodeLoyalty turns them into
' Request.PersoClient.
Imports GDevice.GDeclaration
Imports GSDControl
Imports GKDLibCS

Public Class GKDEncode
    ''' <summary>
    ''' Each member's value is the message id passed to FindMsg. ChipName, ChipManufacturer and
    ''' ChipSize take 0, 1 and 2, and Manufacturer is fixed at 7.
    ''' </summary>
    Private Enum ELabel
        ChipName
        ChipManufacturer
        ChipSize
        Manufacturer = 7
    End Enum

    ''' <summary>
    ''' Looks up display text in message group 3 of the global message table, keyed by the label's
    ''' numeric value.
    ''' </summary>
    Private Shared Function FindMsg(Label As ELabel) As String
        Return GGlobal.MMessage.FindMessage(3, Label)
    End Function


    ''' <summary>
    ''' Returns a response view in four ways: (True, False) at once for a duplicate request, before
    ''' the device is touched; Nothing when the read throws, with the exception stored on the
    ''' request; (False, False) on a card mismatch; (True) when no access control is current.
    ''' Otherwise the access control's EncodeKeycard gives the result. Callers must treat Nothing as
    ''' a separate outcome from a failure view.
    ''' </summary>
    Public Shared Function ACEncodeKeycard(bll As IDataCarrierUpdater, Request As GDevice.GRequest,
                                         AutoRecycle As Boolean, DeleteExpiredLevels As Boolean, ExtAntenna As Boolean, IsBatch As Boolean) As EncodeKeycardResponseView
        ' rem workaround : when detecting duplicate parcel the answer must be fast
        '                  like if it was completed as the evaluation time exceeded the TTL
        If Request.IsDuplicate Then Return New EncodeKeycardResponseView(True, False)

        Dim kcDir As RFDataCarrier
        Try
            kcDir = bll.ReadDataCarrier(GKDLibCS.BLLDevice.MakeReadingUnit(ExtAntenna),
                                       GSDControl.GAccessControl.GetBllReadFlags)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Request, ex)
            Return Nothing
        End Try
        ' The serial number is recorded before the check, so a wrong-card reply still names the
        ' card that was actually presented.
        Request.SerialNumber.Value = kcDir.Descriptor.ToString
        If Not CheckSerialNumber(Request, kcDir.Descriptor) Then
            Return New EncodeKeycardResponseView(False, False)
        End If
        Dim ac As GAccessControl = GAccessControl.CurrentAccessControl
        If ac Is Nothing Then
            Return New EncodeKeycardResponseView(True)
        End If

        Return ac.EncodeKeycard(bll, kcDir, Request, AutoRecycle, DeleteExpiredLevels, IsBatch)
    End Function

    ''' <summary>
    ''' Follows the same steps as ACCancelKeycard's encode counterpart but returns a Boolean. A
    ''' duplicate request or a missing access control counts as success, and a read error or card
    ''' mismatch counts as failure.
    ''' </summary>
    Public Shared Function ACCancelKeycard(bll As BLLDevice, Request As GDevice.GRequest,
                                         ExtAntenna As Boolean) As Boolean
        ' rem workaround : when detecting duplicate parcel the answer must be fast
        '                  like if it was completed as the evaluation time exceeded the TTL
        If Request.IsDuplicate Then Return True

        Dim kcDir As RFDataCarrier
        Try
            kcDir = bll.ReadDataCarrier(GKDLibCS.BLLDevice.MakeReadingUnit(ExtAntenna),
                                       GSDControl.GAccessControl.GetBllReadFlags)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Request, ex)
            Return False
        End Try
        Request.SerialNumber.Value = kcDir.Descriptor.ToString
        If Not CheckSerialNumber(Request, kcDir.Descriptor) Then
            Return False
        End If
        Dim ac As GAccessControl = GAccessControl.CurrentAccessControl
        If ac Is Nothing Then
            Return True
        End If

        Return ac.CancelKeycard(bll, kcDir, Request)
    End Function

    ''' <summary>
    ''' An empty or null SerialNumberToCheck means no card is expected, so any card passes.
    ''' Otherwise the card's id view and the id parsed from the expected string are compared, and a
    ''' mismatch sets ERSWrongKeycard.
    ''' </summary>
    Private Shared Function CheckSerialNumber(request As GDevice.GRequest,
                                              descriptor As RFDataCarrierDescriptor) As Boolean
        Dim serialNumber As New DataCarrierIdView(descriptor)
        If Not String.IsNullOrEmpty(request.SerialNumberToCheck.Value) AndAlso
            Not serialNumber.Equals(New DataCarrierIdView(request.SerialNumberToCheck.Value)) Then
            request.Status = ERequestStatus.ERSWrongKeycard
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stores the whole carrier on the request for later steps, then tries to decode the loyalty
    ''' layer. A decode exception is swallowed, so the method still returns True and PersoClient may
    ''' stay unset.
    ''' </summary>
    Public Shared Function ReadPermission(bll As GKDLibCS.BLLDevice, Request As GDevice.GRequest,
                                        ExtAntenna As Boolean) As Boolean
        Dim kcDir As GKDLibCS.RFDataCarrier
        Try
            kcDir = bll.ReadDataCarrier(GKDLibCS.BLLDevice.MakeReadingUnit(ExtAntenna),
                                       GSDControl.GAccessControl.GetBllReadFlags)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Request, ex)
            Return False
        End Try
        Request.RFDataCarrier = kcDir
        Request.SerialNumber.Value = kcDir.Descriptor.ToString

        ' GetSDCompanyId returns 0 when the company or its domain is not found, so the loyalty
        ' lookup only runs for a resolved company.
        Dim SDCompId = GetSDCompanyId(Request.CompanyCode.Value)
        If SDCompId > 0 Then
            Dim sdmlayer = kcDir.FindLayer(GKDLibCS.Coding.Loyalty.CodeLoyalty.ApplicationNumber, SDCompId)
            If sdmlayer IsNot Nothing Then
                Try
                    DecodeLoyalty(Request, sdmlayer)
                Catch
                End Try
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads only the directory, then repeats the serial check inline. With no permissions in
    ''' PermissionsRawData (nothing deserialised, a null list or an empty list), the whole card is
    ''' recycled. Otherwise each listed permission is deleted through the access control.
    ''' </summary>
    Public Shared Function Recycle(bll As GKDLibCS.BLLDevice, Request As GDevice.GRequest,
                                   ExtAntenna As Boolean) As Boolean

        Dim KcDir As GKDLibCS.Directory
        Try
            KcDir = bll.ReadDirectory(GKDLibCS.BLLDevice.MakeReadingUnit(ExtAntenna),
                                       GSDControl.GAccessControl.GetBllReadFlags)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Request, ex)
            Return False
        End Try
        Dim dc = New DataCarrierIdView(KcDir.Descriptor)
        If Not String.IsNullOrEmpty(Request.SerialNumberToCheck.Value) AndAlso
            Not dc.Equals(New DataCarrierIdView(Request.SerialNumberToCheck.Value)) Then
            Request.Status = ERequestStatus.ERSWrongKeycard
            Return False
        End If

        Dim permissions = GSDControl.PermissionResponseView.Deserialize(Request.PermissionsRawData)
        If permissions Is Nothing OrElse permissions.Permissions Is Nothing OrElse permissions.Permissions.Count = 0 Then
            ' The access control's recycle runs before DeleteAllLayers, so a refusal leaves every
            ' layer on the card untouched.
            If GSDControl.GAccessControl.CurrentAccessControl IsNot Nothing Then
                Dim blVal = GSDControl.GAccessControl.CurrentAccessControl.RecycleDataCarrier(Request.CompanyCode.Value, bll, KcDir)
                If Not blVal.Value Then
                    Request.Status = ERequestStatus.DataCarrierError
                    Request.StatusText = blVal.ErrorMessage
                    Return False
                End If
            End If
            Try
                bll.DeleteAllLayers(KcDir)
            Catch ex As Exception
                DevStatusAndInfo.UpdateRequestWithException(Request, ex)
                Return False
            End Try
            ' A serial is added to RRecycledKeycards only after the layers were actually deleted.
            Request.RRecycledKeycards.Add(dc.ToString)
        Else
            ' Without a current access control, listed permissions are left on the card and the
            ' call still reports success.
            If GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then Return True
            ' The loop stops at the first failed deletion, and deletions already done in earlier
            ' iterations stay on the card.
            For Each aPermission In permissions.Permissions
                Dim blVal = GSDControl.GAccessControl.CurrentAccessControl.DeletePermissionOnDataCarrier(Request.CompanyCode.Value, bll, KcDir, aPermission)
                If Not blVal.Value Then
                    Request.Status = ERequestStatus.DataCarrierError
                    Request.StatusText = blVal.ErrorMessage
                    Return False
                End If
            Next
        End If
        Return True
    End Function

    Public Shared Function ReadMonetic(bll As GKDLibCS.BLLDevice, Rq As GDevice.GRequest,
                                   bExternal As Boolean) As Boolean
        ' Both outputs are cleared first, so a failure never leaves values from an earlier request
        ' behind.
        Rq.MoneticData = ""
        Rq.MoneticSerialNumber = ""

        Dim moneticDir As GKDLibCS.Directory
        Try
            moneticDir = bll.ReadDirectory(GKDLibCS.BLLDevice.MakeReadingUnit(bExternal))
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try

        ' The serial is set before the entry lookup, so even an unsupported card reports its
        ' serial.
        Rq.MoneticSerialNumber = moneticDir.Descriptor.ToString

        ' The privilege layer is searched under the company given by MoneticCompId. No matching
        ' entry sets GDevStateInvalidSupportCard.
        Dim moneticDirEntry = moneticDir.FindEntry(GKDLibCS.Coding.Privilege.CodePrivilege.ApplicationNumber, CInt(Rq.MoneticCompId))
        If moneticDirEntry Is Nothing Then
            Rq.Status = ERequestStatus.GDevStateInvalidSupportCard
            Return False
        End If

        ' The directory is wrapped in an RFDataCarrier because ReadLayer works on a carrier plus a
        ' directory entry.
        Dim rfdata = New GKDLibCS.RFDataCarrier(moneticDir)
        Dim kclayer As GKDLibCS.RFLayer
        Try
            kclayer = bll.ReadLayer(rfdata, moneticDirEntry)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try

        Try
            Rq.MoneticData = GKDLibCS.Coding.Privilege.CodePrivilege.DecodeLayer(kclayer)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Uses MoneticSerialNumber, normally left by ReadMonetic, as the expected card. Empty accepts
    ''' any card, which then becomes the stored serial.
    ''' </summary>
    Public Shared Function WriteMonetic(bll As GKDLibCS.BLLDevice, Rq As GDevice.GRequest,
                                   bExternal As Boolean) As Boolean

        Dim Monetic As GKDLibCS.Directory
        Try
            Monetic = bll.ReadDirectory(GKDLibCS.BLLDevice.MakeReadingUnit(bExternal))
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try

        Dim newMoneticSerialNumber = Monetic.Descriptor.ToString
        ' On a mismatch, the expected serial is copied into SerialNumberToCheck so the wrong-card
        ' status reports which card was wanted.
        If Rq.MoneticSerialNumber <> "" AndAlso Rq.MoneticSerialNumber <> newMoneticSerialNumber Then
            Rq.SerialNumberToCheck.Value = Rq.MoneticSerialNumber
            Rq.Status = ERequestStatus.ERSWrongKeycard
            Return False
        End If
        Rq.MoneticSerialNumber = newMoneticSerialNumber

        ' The entry is found by the library's own privilege company number, not by the request's
        ' MoneticCompId.
        Dim moneticDirEntry = Monetic.FindEntry(GKDLibCS.Coding.Privilege.CodePrivilege.ApplicationNumber, GKDLibCS.Coding.Privilege.CodePrivilege.CompanyNumber)
        Dim rfdata = New GKDLibCS.RFDataCarrier(Monetic)

        ' An existing layer is updated in place, otherwise a new one is added to the wrapper.
        ' Either way nothing is written to the card until UpdateDataCarrier.
        If moneticDirEntry IsNot Nothing Then
            Dim kclayer As GKDLibCS.RFLayer
            Try
                kclayer = bll.ReadLayer(rfdata, moneticDirEntry)
            Catch ex As Exception
                DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
                Return False
            End Try
            GKDLibCS.Coding.Privilege.CodePrivilege.UpdateLayer(kclayer,
                      Rq.MoneticData)
        Else
            GKDLibCS.Coding.Privilege.CodePrivilege.MakeNewLayer(rfdata, False, Rq.MoneticData)
        End If

        Try
            bll.UpdateDataCarrier(rfdata)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try

        Return True
    End Function

    Public Shared Function ReadRental(bll As GKDLibCS.BLLDevice, request As GDevice.GRequest,
                                   bExternal As Boolean) As Boolean
        Return True
    End Function

    Public Shared Function RentalCode(bll As GKDLibCS.BLLDevice, iRequest As GDevice.GRequest,
                                    iExternalAntenna As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Two-step lookup: the company record by its code, then the domain by that company's code.
    ''' Either lookup failing yields 0, which callers treat as unknown.
    ''' </summary>
    Private Shared Function GetSDCompanyId(G7companyCode As String) As Integer
        Dim company As New GACSkiCompany
        Dim domain As New GACSkiDomain
        If company.Find(New GBasic.GBString(G7companyCode)) AndAlso domain.Find(company.SDCompanyCode) Then
            Return domain.SDCompanyID
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Reads only the directory and then just the loyalty layer. A read or decode error is reported
    ''' and returns False. An unknown company or a missing loyalty entry returns True with
    ''' PersoClient left Nothing.
    ''' </summary>
    Public Shared Function ReadPersoClient(bll As GKDLibCS.BLLDevice, Rq As GDevice.GRequest,
                                   bExternal As Boolean) As Boolean
        Rq.PersoClient = Nothing

        Dim kcDir As GKDLibCS.Directory
        Try
            kcDir = bll.ReadDirectory(GKDLibCS.BLLDevice.MakeReadingUnit(bExternal),
                                       GSDControl.GAccessControl.GetBllReadFlags)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try
        Rq.SerialNumber.Value = kcDir.Descriptor.ToString

        Dim SDCompId = GetSDCompanyId(Rq.CompanyCode.Value)
        If SDCompId > 0 Then
            Dim kcDirEntry As GKDLibCS.DirectoryEntry
            kcDirEntry = kcDir.FindEntry(GKDLibCS.Coding.Loyalty.CodeLoyalty.ApplicationNumber, SDCompId)
            If kcDirEntry IsNot Nothing Then
                Dim rfDataCarrier = New GKDLibCS.RFDataCarrier(kcDir)
                Dim kcLayer As GKDLibCS.RFLayer
                Try
                    kcLayer = bll.ReadLayer(rfDataCarrier, kcDirEntry)
                    DecodeLoyalty(Rq, kcLayer)
                Catch ex As Exception
                    DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
                    Return False
                End Try
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Replaces PersoClient only after DecodeLayer succeeds. The client code is zero-padded to
    ''' seven digits, for example 42 becomes "0000042". The expiry comes from the raw layer, not the
    ''' decoded record.
    ''' </summary>
    Private Shared Sub DecodeLoyalty(Rq As GDevice.GRequest, layer As GKDLibCS.RFLayer)
        Dim kclayer = GKDLibCS.Coding.Loyalty.CodeLoyalty.DecodeLayer(layer)
        Rq.PersoClient = New GDevice.GPersoClient
        With Rq.PersoClient
            .ClientCode = kclayer.nClientCode.ToString("0000000")
            .CardType = CType(kclayer.nCardType, Short)
            .ContractCode = kclayer.ContractCode
            .EndValidityDate = layer.ExpiryDate
        End With
    End Sub

    ''' <summary>
    ''' Checks the company first, so an unknown company fails with UnknownCompanyCode before any
    ''' device access. Rq.PersoClient must be set.
    ''' </summary>
    Public Shared Function WritePersoClient(bll As GKDLibCS.BLLDevice, Rq As GDevice.GRequest,
                                   bExternal As Boolean) As Boolean
        Dim sdCompId = GetSDCompanyId(Rq.CompanyCode.Value)
        If sdCompId <= 0 Then
            Rq.Status = ERequestStatus.UnknownCompanyCode
            Return False
        End If

        Dim kcdir As GKDLibCS.Directory
        Try
            kcdir = bll.ReadDirectory(GKDLibCS.BLLDevice.MakeReadingUnit(bExternal))
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try

        ' A single-layer carrier returns success without writing and without recording the serial
        ' number.
        If kcdir.Descriptor.IsSingleLayer Then Return True

        Rq.SerialNumber.Value = kcdir.Descriptor.ToString

        Dim lyPerso As New GKDLibCS.Coding.Loyalty.bm_client
        ' Val parses the leading digits, so "0000042" gives 42 and "12AB" gives 12, while an empty
        ' string gives 0.
        lyPerso.nClientCode = CInt(Val(Rq.PersoClient.ClientCode))
        lyPerso.nCardType = CType(Rq.PersoClient.CardType, Byte)
        lyPerso.ContractCode = Rq.PersoClient.ContractCode

        Dim datacarrier = New GKDLibCS.RFDataCarrier(kcdir)
        ' The new layer is built on the wrapper first. Any existing entry for the same application
        ' and company is then deleted, and the carrier is updated, leaving one loyalty layer for
        ' the company.
        Dim kclayer = GKDLibCS.Coding.Loyalty.CodeLoyalty.MakeNewLayer(datacarrier, sdCompId, False,
                                                                       lyPerso, Rq.PersoClient.EndValidityDate)
        Dim kcDirEntry = kcdir.FindEntry(GKDLibCS.Coding.Loyalty.CodeLoyalty.ApplicationNumber, sdCompId)
        Try
            If kcDirEntry IsNot Nothing Then
                bll.DeleteDirectoryEntry(kcDirEntry)
            End If
            bll.UpdateDataCarrier(datacarrier)
        Catch ex As Exception
            DevStatusAndInfo.UpdateRequestWithException(Rq, ex)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Derives the chip type from the directory's serial number and adds a labelled property only
    ''' for known facts: name, manufacturer, and size when it is above zero. An unknown chip gives
    ''' an empty array.
    ''' </summary>
    Public Shared Function GetSerialNumberInfo(kcdir As GKDLibCS.Directory) As DisplayProperty()
        Dim keyDirSerial = kcdir.SerialNumber.ToString
        Dim info = TorvoZo.CP.KeyProducts.ChipInfo.ChipTypeInformation(keyDirSerial)
        Dim props As New List(Of DisplayProperty)
        If Not String.IsNullOrEmpty(info.Name) Then
            props.Add(New DisplayProperty(FindMsg(ELabel.ChipName), info.Name))
        End If
        If Not String.IsNullOrEmpty(info.Manufacturer) Then
            props.Add(New DisplayProperty(FindMsg(ELabel.ChipManufacturer), info.Manufacturer))
        End If
        If info.SizeInBytes > 0 Then
            props.Add(New DisplayProperty(FindMsg(ELabel.ChipSize), info.SizeInBytes.ToString))
        End If
        Return props.ToArray
    End Function

End Class
