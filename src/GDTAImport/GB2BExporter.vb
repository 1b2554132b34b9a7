' Pushes a local contract customer to the remote contact service as a B2B contact, creating it on
' first export and updating it afterwards. TransfertAndUpdate picks the path from the customer's
' ExternalRef, which holds the remote contact id once creation succeeds. Both paths map the
' customer through Transfert and BuildAddress. Creation posts the address before the contact so
' its id can be linked, while updating fetches the remote contact and address, compares them field
' by field and sends only what differs or is new. Each caught service failure is recorded in
' GGlobal.GDTAI.Error, traced and raised through ErrorEvent, and the failing method returns False
' or Nothing.
Imports GACDTA
Imports System.Reflection
Imports GBasic
Imports GData


Public Class GB2BExporter

    Public Event MessageEvent(ByVal message As String)
    Public Event ErrorEvent(ByVal err As GError)

    ''' <summary>
    ''' Values are message ids looked up with GGlobal.MMessage.FindMessage to build the info trace
    ''' line written after each successful remote call.
    ''' </summary>
    Private Enum GB2BExporter_Text As Integer
        LblTransfertB2B = 1
        LblUpdateB2B = 2
        LblUpdateAddress = 3
    End Enum

    ''' <summary>
    ''' An empty or Nothing ExternalRef means the customer has never been exported, so a contact is
    ''' created; otherwise the stored id is used to update it. Returns False when a remote call
    ''' fails.
    ''' </summary>
    Public Function TransfertAndUpdate(ByVal B2B As GData.GContractCustomer) As Boolean
        If String.IsNullOrEmpty(B2B.ExternalRef.Value) Then
            Return TransfertNew(B2B)
        Else
            Return Update(B2B)
        End If
    End Function

    ''' <summary>
    ''' The address is created first, so its id can go into the new contact.
    ''' </summary>
    Private Function TransfertNew(ByVal B2B As GData.GContractCustomer) As Boolean
        Dim MyB2B As GWSDTACommon.B2BContact = Transfert(B2B)
        ' AddressIds is Nothing when the customer has no address data or when address creation
        ' fails; in the failure case ErrorEvent has already been raised, yet the contact is still
        ' created without an address.
        MyB2B.AddressIds = TransfertAddress(B2B)
        Dim Request As New ContactService.CreateContactRequest()
        Request.Contact = MyB2B
        Dim Response As ContactService.CreateContactResponse
        Try
            Response = GGlobal.ContactServ.CreateContact(Request)
        Catch ex As Exception
            GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, MethodInfo.GetCurrentMethod().Name, "", "", 0, "")
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End Try
        GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(2, GB2BExporter_Text.LblTransfertB2B) & " " & B2B.Name.Value)
        ' Writing the returned id into ExternalRef makes the next TransfertAndUpdate call take the
        ' update path; B2B.Update(False) saves it locally and its result becomes this method's
        ' result.
        B2B.ExternalRef.Value = Response.ContactId
        Return B2B.Update(False)
    End Function

    Private Function Update(ByVal B2B As GData.GContractCustomer) As Boolean
        Dim NeedToUpdate As Boolean = False
        Dim RequestForGet As New ContactService.GetContactRequest
        RequestForGet.ContactId = B2B.ExternalRef.Value
        Dim ResponseForGet As ContactService.GetContactResponse
        Try
            ResponseForGet = GGlobal.ContactServ.GetContact(RequestForGet)
        Catch ex As Exception
            GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, MethodInfo.GetCurrentMethod().Name, "", "", 0, "")
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End Try
        Dim MyB2B As GWSDTACommon.B2BContact = Transfert(B2B)
        ' A remote contact of another type ends the update with False without raising ErrorEvent.
        If Not TypeOf ResponseForGet.Contact Is GWSDTACommon.B2BContact Then
            Return False
        End If
        Dim ContactResponse As GWSDTACommon.B2BContact = ResponseForGet.Contact
        ' Only the first linked address id is compared and updated.
        If ContactResponse.AddressIds IsNot Nothing Then
            ' CompareAddress also returns False when fetching the remote address fails, so a fetch
            ' error leads to an attempted overwrite here after ErrorEvent was raised.
            If Not CompareAddress(B2B, ContactResponse.AddressIds(0)) Then
                Dim RequestForUpdAdress As New ContactService.UpdateContactAddressRequest
                RequestForUpdAdress.Address = BuildAddress(B2B)
                ' Reusing the remote id makes the service overwrite the existing address instead
                ' of adding another one.
                RequestForUpdAdress.Address.Id = ContactResponse.AddressIds(0)
                Dim ResponseForUpdAdress As ContactService.UpdateContactAddressResponse
                Try
                    ResponseForUpdAdress = GGlobal.ContactServ.UpdateContactAddress(RequestForUpdAdress)
                Catch ex As Exception
                    GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, MethodInfo.GetCurrentMethod().Name, "", "", 0, "")
                    GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
                    RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                    Return False
                End Try
                GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(2, GB2BExporter_Text.LblUpdateAddress) & " " & B2B.Name.Value)
            End If
        Else
            ' The remote contact has no address: one is created only if the customer has address
            ' data, and NeedToUpdate forces the contact update below so the new id gets linked.
            Dim MyAddress As GWSDTACommon.Address = BuildAddress(B2B)
            If MyAddress IsNot Nothing Then
                ContactResponse.AddressIds = TransfertAddress(B2B)
                NeedToUpdate = True
            End If
        End If
        ' Or evaluates both sides, so CompareContact always runs; the contact is resent when any
        ' of the six compared fields differs or a new address was just created.
        If Not CompareContact(MyB2B, ContactResponse) Or NeedToUpdate Then
            Dim RequestForUpdContact As New ContactService.UpdateContactRequest
            ' Transfert fills neither Id nor AddressIds, so both are set here; the remote address
            ' list is kept, including any id created above.
            MyB2B.Id = B2B.ExternalRef.Value
            MyB2B.AddressIds = ContactResponse.AddressIds
            RequestForUpdContact.Contact = MyB2B
            Dim ResponseForUpdContact As ContactService.UpdateContactResponse
            Try
                ResponseForUpdContact = GGlobal.ContactServ.UpdateContact(RequestForUpdContact)
            Catch ex As Exception
                GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, MethodInfo.GetCurrentMethod().Name, "", "", 0, "")
                GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
                RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
                Return False
            End Try
            GGlobal.Trace.Print(SelraLia.TraceLevel.Info, GGlobal.MMessage.FindMessage(2, GB2BExporter_Text.LblUpdateB2B) & " " & B2B.Name.Value)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Optional fields left empty locally stay unassigned on the contact. Id and AddressIds are
    ''' left to the callers.
    ''' </summary>
    Private Function Transfert(ByVal B2B As GData.GContractCustomer) As GWSDTACommon.B2BContact
        Dim MyB2B As New GWSDTACommon.B2BContact
        MyB2B.Abbreviation = B2B.Code.Value
        If Not String.IsNullOrEmpty(B2B.Mail.Value) Then
            MyB2B.Email = B2B.Mail.Value
        End If
        If Not String.IsNullOrEmpty(B2B.FaxNumber.Value) Then
            MyB2B.Fax = B2B.FaxNumber.Value
        End If
        ' The IBAN needs both account codes; if FindAccount finds no account, Iban stays
        ' unassigned.
        If Not String.IsNullOrEmpty(B2B.AccountCode.Value) AndAlso Not String.IsNullOrEmpty(B2B.AccountCompanyCode.Value) Then
            Dim Account As New GAccount
            If GGlobal.MyGdata.GD.FindAccount(B2B.AccountCompanyCode, B2B.AccountCode, Account) Then
                MyB2B.Iban = Account.Num.Value
            End If
        End If

        MyB2B.Name = B2B.Name.Value
        If Not String.IsNullOrEmpty(B2B.TelephonNumber.Value) Then
            MyB2B.Phone = B2B.TelephonNumber.Value
        End If
        MyB2B.Attributes = MakeAttributes(B2B.Code.Value)
        Return MyB2B
    End Function

    ''' <summary>
    ''' Returns True when the six scalar fields match; Attributes, Id and AddressIds are not
    ''' compared. VB string comparison treats Nothing and "" as equal, so a field Transfert left
    ''' unassigned matches an empty remote value.
    ''' </summary>
    Private Function CompareContact(ByVal NewOne As GWSDTACommon.B2BContact, ByVal OldOne As GWSDTACommon.B2BContact) As Boolean
        If NewOne.Abbreviation <> OldOne.Abbreviation Then
            Return False
        End If
        If NewOne.Email <> OldOne.Email Then
            Return False
        End If
        If NewOne.Fax <> OldOne.Fax Then
            Return False
        End If
        If NewOne.Iban <> OldOne.Iban Then
            Return False
        End If
        If NewOne.Name <> OldOne.Name Then
            Return False
        End If
        If NewOne.Phone <> OldOne.Phone Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Attaches the local customer code to the contact under a fixed attribute key, in the first
    ''' array slot.
    ''' </summary>
    Private Function MakeAttributes(ByVal Code As String) As GWSDTACommon.ContactAttribute()
        Dim MyAttributes(1) As GWSDTACommon.ContactAttribute
        Dim MyAttribute As New GWSDTACommon.ContactAttribute
        MyAttribute.AttributeKey = "G7B2BCODE"
        MyAttribute.AttributeValue = Code
        MyAttributes(0) = MyAttribute
        Return MyAttributes
    End Function

    ''' <summary>
    ''' Returns Nothing when the customer has no address data or when creation fails; otherwise the
    ''' first element holds the new address id.
    ''' </summary>
    Private Function TransfertAddress(ByVal B2B As GData.GContractCustomer) As String()
        Dim Addresses(1) As String
        Dim MyAdress As GWSDTACommon.Address = BuildAddress(B2B)
        If MyAdress Is Nothing Then
            Return Nothing
        End If
        Dim RequestForCreateAddress As New ContactService.CreateContactAddressRequest()
        RequestForCreateAddress.Address = MyAdress
        Dim ResponseForCreateAddress As ContactService.CreateContactAddressResponse
        Try
            ResponseForCreateAddress = GGlobal.ContactServ.CreateContactAddress(RequestForCreateAddress)

        Catch ex As Exception
            GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, MethodInfo.GetCurrentMethod().Name, "", "", 0, "")
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return Nothing
        End Try
        Addresses(0) = ResponseForCreateAddress.AddressId
        Return Addresses
    End Function

    ''' <summary>
    ''' Returns True when the remote address matches what BuildAddress would send now. Example: no
    ''' local address fields and an empty id gives True; local address data with an empty id gives
    ''' False.
    ''' </summary>
    Private Function CompareAddress(ByVal B2B As GData.GContractCustomer, ByVal AddressId As String) As Boolean

        Dim Builded As GWSDTACommon.Address = BuildAddress(B2B)
        If Builded Is Nothing And String.IsNullOrEmpty(AddressId) Then
            Return True
        End If
        If String.IsNullOrEmpty(AddressId) Then
            Return False
        End If
        Dim Request As New ContactService.GetContactAddressRequest
        Request.AddressId = AddressId
        Dim Response As ContactService.GetContactAddressResponse
        Try
            Response = GGlobal.ContactServ.GetContactAddress(Request)
        Catch ex As Exception
            GGlobal.GDTAI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ELError, Me.GetType.Name, MethodInfo.GetCurrentMethod().Name, "", "", 0, "")
            GGlobal.Trace.Print(SelraLia.TraceLevel.Error, ex.ToString())
            RaiseEvent ErrorEvent(GGlobal.GDTAI.Error)
            Return False
        End Try

        ' Uses non-short-circuit And and Or, so both sides are evaluated; the field checks below
        ' run only when both addresses exist.
        If Response.Address Is Nothing And Builded Is Nothing Then
            Return True
        End If
        If Response.Address Is Nothing Or Builded Is Nothing Then
            Return False
        End If
        ' Builded's first line is "." when Address1 is empty, matching what was sent, so an
        ' unchanged customer without a first line still compares equal.
        If Response.Address.Address1stLine <> Builded.Address1stLine Then
            Return False
        End If
        If Response.Address.Address2ndLine <> Builded.Address2ndLine Then
            Return False
        End If
        If Response.Address.Address3rdLine <> Builded.Address3rdLine Then
            Return False
        End If
        If Response.Address.City <> Builded.City Then
            Return False
        End If
        If Response.Address.ZipCode <> Builded.ZipCode Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when all five address fields are empty. Example: only Town set to "Lyon"
    ''' yields City "Lyon" and Address1stLine "." with the other lines unassigned.
    ''' </summary>
    Private Function BuildAddress(ByVal B2B As GData.GContractCustomer) As GWSDTACommon.Address
        Dim NeedToSet As Boolean = False
        Dim MyAdress As New GWSDTACommon.Address
        If Not String.IsNullOrEmpty(B2B.Address1.Value) Then
            MyAdress.Address1stLine = B2B.Address1.Value
            NeedToSet = True
        End If
        If Not String.IsNullOrEmpty(B2B.Address2.Value) Then
            MyAdress.Address2ndLine = B2B.Address2.Value
            NeedToSet = True
        End If
        If Not String.IsNullOrEmpty(B2B.Address3.Value) Then
            MyAdress.Address3rdLine = B2B.Address3.Value
            NeedToSet = True
        End If
        If Not String.IsNullOrEmpty(B2B.Town.Value) Then
            MyAdress.City = B2B.Town.Value
            NeedToSet = True
        End If
        If Not String.IsNullOrEmpty(B2B.PostCode.Value) Then
            MyAdress.ZipCode = B2B.PostCode.Value
            NeedToSet = True
        End If
        If Not NeedToSet Then
            Return Nothing
        End If
        ' Ensures that any address returned has a non-empty first line.
        If String.IsNullOrEmpty(B2B.Address1.Value) Then
            MyAdress.Address1stLine = "."
        End If

        Return MyAdress

    End Function


End Class
