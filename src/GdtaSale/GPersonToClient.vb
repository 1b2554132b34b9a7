''' <summary>
''' Turns a B2C contact into a client record and saves it. It first picks the client code: the
''' contact's own client code, a G7CRMCODE attribute, a client found by EXTERNALREF or by the
''' contact's DTA id, or a new code made from the first two characters of the ContactID and a
''' seven-digit counter. It then copies the name, gender, phones, mail, last address, country and
''' client type onto the client. Whether a matching client was found decides between Update and
''' AddNew. Afterwards it writes the photo file and stores the resolved code back on the contact.
''' Lookups, configuration, error reporting and tracing all go through the shared GGlobal objects.
''' </summary>
Public Class GPersonToClient

    Public Shared Function person2Client(ByVal Contact As GDta.GB2CContact, ByRef Cli As DallaBex.GClient, OrderDate As GBasic.GBDate) As Boolean
        Dim Rep1 As Boolean
        Dim i As Integer
        Dim OldClient = False
        Dim Rep As Boolean
        Dim ContactAttribute As GDta.GContactAttribute
        Dim Address As New GDta.GAddress
        Dim RegionToUse As Boolean = False
        Dim FlexContactInUse As Boolean = False

        ' Cli always gets a fresh object, so whatever the caller passed in is dropped; the
        ' FindClient calls below fill this new instance.
        Cli = New DallaBex.GClient

        If Not String.IsNullOrEmpty(Contact.ClientCode.Value) Then
            ' Contact has a clientcode : it is an update , or a new customer with an assigned flex code
            If Not Contact.UpdateNeeded.Value Then
                ' First call , Client Code from a Flex file

                Rep = GGlobal.GGC.FindClient(Contact.CompanyCode, Contact.ClientCode, Cli)

                ' On a first call, an existing client ends the method at once with True: no fields
                ' are copied, nothing is saved, and the contact is not updated.
                If Rep Then
                    person2Client = True
                    Exit Function
                Else
                    OldClient = False
                    ' The client is not in the DB, so the contact's code is kept and OldClient
                    ' stays False, which leads to AddNew further down.
                    Cli.Code.Value = Contact.ClientCode.Value
                End If

            Else
                ' Ios , update, get the Flexiblecode from DB and update , creation for Android
                OldClient = GGlobal.GGC.FindClient(Contact.CompanyCode, Contact.ClientCode, Cli)
                ' On update calls OldClient only chooses between Update and AddNew; the code comes
                ' from the contact either way.
                Cli.Code.Value = Contact.ClientCode.Value
            End If
        Else
            ContactAttribute = New GDta.GContactAttribute
            Rep = ContactAttribute.Find(Contact, New GBasic.GBString("G7CRMCODE"))

            If Rep Then
                ' A usable code must be exactly nine characters and numeric; "Or" checks both
                ' sides, so a short and non-numeric value is also rejected.
                If ContactAttribute.StringValue.Value.Length <> 9 Or Not IsNumeric(ContactAttribute.StringValue) Then
                    ' WRONG FLEXIBLE CODE GIVEN ...
                    GGlobal.Error.Class = "Person2Client"
                    GGlobal.Error.Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                    GGlobal.Error.Info = ContactAttribute.StringValue.Value
                    GGlobal.Error.message.Message = "Wrong Flexible client code:" & ContactAttribute.StringValue.Value
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.ELError
                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message)
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)


                    ' WORKAROUND 
                    GGlobal.GGC.FindLastClientCodeInDB(New GBasic.GBString(Contact.ContactID.Value.Substring(0, 2)), i)
                    ' The counter from FindLastClientCodeInDB is moved one past the last code used
                    ' for this two-character prefix.
                    i += 1

                    ' Example: ContactID "AB…" and last counter 41 give i = 42 and the code
                    ' "AB0000042", nine characters like a valid code. A ContactID shorter than two
                    ' characters makes Substring throw.
                    Cli.Code.Value = Contact.ContactID.Value.Substring(0, 2) & i.ToString("0000000")
                    OldClient = False
                Else
                    ' Contact has a clientcode : it is an update , or a new customer with an assigned flex code
                    OldClient = GGlobal.GGC.FindClient(Contact.CompanyCode, ContactAttribute.StringValue, Cli)

                    ' The attribute value becomes the code even when FindClient found nothing; in
                    ' that case the client is added under this code.
                    Cli.Code.Value = ContactAttribute.StringValue.Value
                End If
            Else
                ' No Flex code given in a B2C contact 
                ' Try find a flex client from the Externalref
                Rep1 = ContactAttribute.Find(Contact, New GBasic.GBString("EXTERNALREF"))
                If Rep1 Then
                    ' Marks that EXTERNALREF has already been read, so the second EXTERNALREF
                    ' lookup further down is skipped.
                    FlexContactInUse = True
                    OldClient = GGlobal.GGC.FindClientFromRef(Contact.CompanyCode, ContactAttribute.StringValue, Cli)
                    If Not OldClient Then
                        ' We create a new client and attach him our b2c contact attributeValue
                        GGlobal.GGC.FindLastClientCodeInDB(New GBasic.GBString(Contact.ContactID.Value.Substring(0, 2)), i)
                        i += 1
                        Cli.Code.Value = Contact.ContactID.Value.Substring(0, 2) & i.ToString("0000000")
                        ' The new client keeps the external reference, so a later call can find it
                        ' through FindClientFromRef instead of creating another client.
                        Cli.CExternalRef.Value = ContactAttribute.StringValue.Value
                    End If
                Else
                    ' Neither FLEXIBLECODE, NOR EXTERNALREF

                    ' OK TRY TO FIND A FLEXIBLE CODE FROM THE our DTAREF
                    OldClient = GGlobal.GGC.FindClientFromRef(Contact.CompanyCode, Contact.DTAContactID, Cli)

                    ' The DTA id lookup matches clients saved earlier, because a client without
                    ' its own external reference gets DTAContactID written into CExternalRef
                    ' below.
                    If Not OldClient Then
                        ' Neither B2c contact have an assigned FlexibleCode, nor a related flexible contact
                        ' WE CREATE A NEW CLIENT
                        GGlobal.GGC.FindLastClientCodeInDB(New GBasic.GBString(Contact.ContactID.Value.Substring(0, 2)), i)
                        i += 1

                        Cli.Code.Value = Contact.ContactID.Value.Substring(0, 2) & i.ToString("0000000")
                        Cli.CExternalRef.Value = ContactAttribute.StringValue.Value
                    End If
                End If
            End If
        End If

        ' Card quantity comes from the global configuration, not from the contact.
        Cli.CardQuantity = GGlobal.GGC.CConfig.CardQuantity

        Cli.CompanyCode.Value = Contact.CompanyCode.Value
        ' The contact's first name goes into SurName and the last name into Name.
        Cli.SurName.Value = Contact.FirstName.Value
        Cli.Name.Value = Contact.LastName.Value

        If String.IsNullOrEmpty(Cli.Name.Value) Then
            ' An empty last name is replaced by "." so that Name is never saved empty.
            Cli.Name.Value = "."
        End If


        ' Any gender other than Female, including unset, is stored as "M".
        Cli.Sex.Value = IIf(Contact.Gender = GDta.GDeclaration.EGender.Female, "F", "M")
        ' Numbers longer than 20 characters are cut to 20 (for example, 25 becomes 20). The
        ' contact itself is changed too, and Contact.Update later saves the shortened value.
        If Not String.IsNullOrEmpty(Contact.MobilePhone.Value) AndAlso Contact.MobilePhone.Value.Length > 19 Then
            Contact.MobilePhone.Value = Contact.MobilePhone.Value.Substring(0, 20)
        End If
        Cli.MobilNumber.Value = Contact.MobilePhone.Value


        Cli.Mail.Value = Contact.EMail.Value
        Cli.Mailing.Value = Contact.AcceptsMailing.Value
        Cli.BirthDate.Value = Contact.BirthDate.Value

        If Not String.IsNullOrEmpty(Contact.Phone.Value) AndAlso Contact.Phone.Value.Length > 19 Then
            Contact.Phone.Value = Contact.Phone.Value.Substring(0, 20)
        End If
        Cli.TelephonNumber.Value = Contact.Phone.Value


        ' NPAI is reset to False on every call, for both new and existing clients.
        Cli.NPAI.Value = False

        If Not FlexContactInUse Then
            ContactAttribute = New GDta.GContactAttribute
            Rep1 = ContactAttribute.Find(Contact, New GBasic.GBString("EXTERNALREF"))

            If Rep1 Then
                Cli.CExternalRef.Value = ContactAttribute.StringValue.Value
            End If
        End If
        'Here we must rewrite ExternalRef in B2C if not from flex
        If String.IsNullOrEmpty(Cli.CExternalRef.Value) Then
            ' Fallback reference: a client with no external reference is given the contact's DTA
            ' id. This is what the DTA id lookup above matches on later calls.
            Cli.CExternalRef.Value = Contact.DTAContactID.Value
        End If

        ' Only the contact's last address is used. Without one, the client's address fields keep
        ' the values they already had.
        Rep = Contact.FindLastAddress(Address)
        If Rep Then

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' PROVISIONAL STUFF : SHORTEN THE DELIVERY ADDRESSES TO THE 
            ' field limits ...
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            RegionToUse = String.IsNullOrEmpty(Address.Region.Value)

            ' RegionToUse is True when the region is empty, so there is nothing to place. A
            ' non-empty region fills the first free slot among Address3 and Address4. For example,
            ' with third empty, fourth "X" and region "R", the result is Address3 = "R" and
            ' Address4 = "X". If both slots are taken, the region is dropped.
            Cli.Address1.Value = Address.FirstAddress.Value

            If Not String.IsNullOrEmpty(Address.SecondAddress.Value) Then
                Cli.Address2.Value = Address.SecondAddress.Value
            End If
            'TEMP FIX for avoiding the doublon
            If Not String.IsNullOrEmpty(Address.ThirdAddress.Value) Then
                Cli.Address3.Value = Address.ThirdAddress.Value
            ElseIf Not RegionToUse Then
                Cli.Address3.Value = Address.Region.Value
                RegionToUse = True
            End If

            If Not String.IsNullOrEmpty(Address.FourthAddress.Value) Then
                Cli.Address4.Value = Address.FourthAddress.Value
            ElseIf Not RegionToUse Then
                Cli.Address4.Value = Address.Region.Value
                RegionToUse = True
            End If

            If Not String.IsNullOrEmpty(Address.City.Value) Then
                Cli.Town.Value = Address.City.Value
            End If
            ' The postal code is copied even when empty, unlike Town, which keeps its old value.
            Cli.PostCode.Value = Address.PostalCode.Value

            If Not String.IsNullOrEmpty(Address.Country.Value) Then
                Dim FCountry As New DallaBex.GFlexTranslater

                ' The DTA country code is translated through the "COUNT" table. If no match is
                ' found, the error is logged and saving continues without setting the country.
                Rep1 = FCountry.Find(New GBasic.GBString("COUNT"), Address.Country)

                If Rep1 Then
                    Cli.Country_ListCode.Value = FCountry.FCode.Value

                Else
                    ' WRONG FLEXIBLE COUNTRY CODE
                    GGlobal.Error.Class = "Person2Client"
                    GGlobal.Error.Method = System.Reflection.MethodBase.GetCurrentMethod.Name
                    GGlobal.Error.Info = Address.Country.Value
                    GGlobal.Error.message.Message = "No corresponding Flexible code to DTA Country code:" & Address.Country.Value
                    GGlobal.Error.Level = GBasic.GDeclaration.EErrorLevel.ELError
                    GGlobal.HistoryLog.Log(GGlobal.Error.message.Message)
                    GGlobal.trace.Print(SelraLia.TraceLevel.Error, GGlobal.Error.message.Message)
                End If
            End If

        End If

        ContactAttribute = New GDta.GContactAttribute
        Rep1 = ContactAttribute.Find(Contact, New GBasic.GBString("G7CLIENTTYPE"))
        ' The client type is set only if the attribute value exists in the company's "CTYPE" info
        ' list; otherwise the client's type is left as it is.
        If (Rep1) AndAlso (Not String.IsNullOrEmpty(ContactAttribute.StringValue.Value)) Then
            Dim clientTypeItem As New GData.GInfoListItem()
            Dim find = GGlobal.GD.FindInfoListItem(Cli.CompanyCode, New GBasic.GBString("CTYPE"), ContactAttribute.StringValue, clientTypeItem)
            If (find) Then Cli.ClientType.Value = ContactAttribute.StringValue.Value
        End If

        ' OldClient, set during code resolution, decides the save path; only AddNew receives the
        ' order date.
        If OldClient Then
            Rep = Cli.Update(False)
        Else
            Rep = Cli.AddNew(False, OrderDate)
        End If


        '#####################################################################################################################################
        If Rep And Contact.Photo IsNot Nothing AndAlso Contact.Photo.Length > 0 Then
            Try
                ' The photo is saved as <client code>.jpg in PathPhoto. Any failure is logged only
                ' as a warning and does not change Rep or the method's result.
                Dim path As String = GGlobal.GGC.PathPhoto & "\" & Cli.Code.Value & ".jpg"
                Using bm = SelraLia.Tool.BitmapFromByteArray(Contact.Photo)
                    bm.Save(path, System.Drawing.Imaging.ImageFormat.Jpeg)
                End Using
            Catch ex As Exception
                GGlobal.trace.Print(SelraLia.TraceLevel.Warning, ex.ToString)
            End Try
        Else
            ' These checks are independent, so a failed save together with a null photo logs two
            ' messages.
            If Not Rep Then
                GGlobal.trace.Print(SelraLia.TraceLevel.Error, "Photo not saved error on client save")
            End If
            If Contact.Photo Is Nothing Then
                GGlobal.trace.Print(SelraLia.TraceLevel.Error, "Photo not saved (contact.photo is null)")
            End If
            If (Contact.Photo IsNot Nothing) AndAlso (Contact.Photo.Length = 0) Then
                GGlobal.trace.Print(SelraLia.TraceLevel.Error, "Photo not saved (file length = 0)")
            End If
        End If
        '############################################################################################################################################################

        'VERY IMPORTANT. DO NOT DELETE. MANAGE THE CASE 
        If Not Contact.UpdateNeeded.Value Then  ' WhichMode For the First calls To this Function
            ' On a first call the contact gets the resolved code even if the client save failed,
            ' but the contact is written to the DB only when the save succeeded.
            Contact.ClientCode.Value = Cli.Code.Value

            If Rep Then
                Rep = Contact.Update(True)
            End If
        Else  ' for other calls : Case Of Update Calls from WebService
            ' UpdateNeeded is cleared in memory in every case; the change is stored only when the
            ' client save succeeded and Contact.Update runs.
            Contact.UpdateNeeded.Value = False
            If Rep Then
                Rep = Contact.Update(True)
            End If
        End If
        ' The result reflects the client save and then the contact update; problems with the photo
        ' or the country never make it False.
        person2Client = Rep
    End Function

End Class
