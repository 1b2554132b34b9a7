' Builds a fixed catalogue of application services and writes it into the Service and
' ProfileService tables. GetAllServices creates one GServiceDef per service; each carries a code,
' a flag string, a label number and a bit mask that selects cash-desk profile codes. The shared
' methods AddAllServices and Repair both work from that catalogue. For each entry, AddService
' either inserts a Service row and then one ProfileService row per set bit, or rewrites only the
' stored label. Repair brings the database in line with the catalogue, and failures of its
' database calls come back as a False result.
Imports GSafe.GSGlobal
Imports GSafe.GGSafe

''' <summary>
''' Each instance is one immutable catalogue entry. Because the constructor is private, instances
''' only come from GetAllServices. The instance methods that touch the database are private too, so
''' outside code reaches them only through AddAllServices and Repair.
''' </summary>
Friend Class GServiceDef


    ''' <summary>
    ''' Selects what AddService does for an entry. Callers outside the class pass it to
    ''' AddAllServices; Repair always uses AddNew for the entries it finds missing.
    ''' </summary>
    Friend Enum CreateServiceModeEnum
        ''' <summary>
        ''' Inserts a new Service row and then its ProfileService links. If a row with the same code
        ''' may already exist, the result depends on GService.AddNew; AddService returns False when
        ''' that call fails.
        ''' </summary>
        AddNew
        ''' <summary>
        ''' Only rewrites the label of an existing Service row through GService.Update. No
        ''' ProfileService rows are touched, so links stay exactly as they are in the database.
        ''' </summary>
        UpdateLabelOnly
    End Enum
    ''' <summary>
    ''' Service code, used as the Service row key and as the Service_Code value in every
    ''' ProfileService row written for this entry. Repair also keys its dictionary on it, so codes
    ''' must be unique within GetAllServices.
    ''' </summary>
    Private _code As String
    ''' <summary>
    ''' Flag string copied unchanged into the Service row's Flag field. Nothing in this class parses
    ''' or compares it.
    ''' </summary>
    Private _flag As String
    Public ReadOnly Property Code As String
        Get
            Return _code
        End Get
    End Property
    Public ReadOnly Property Flag As String
        Get
            Return _flag
        End Get
    End Property


    ''' <summary>
    ''' Label number, never shown directly. AddService converts it to Integer and uses it as the
    ''' message number for the text stored as the service label.
    ''' </summary>
    Private _numLabel As EServiceLabel
    Private ReadOnly Property NumLabel As EServiceLabel
        Get
            Return _numLabel
        End Get
    End Property

    ''' <summary>
    ''' Bit mask of cash-desk profile codes. AddAllCashDeskTypeProfileServices tests bits 1, 2, 4,
    ''' 8, 16 and 32; any higher bits are ignored. A value of 0 makes the service get no
    ''' ProfileService rows at all.
    ''' </summary>
    Private _cdtauthorization As Integer
    Public ReadOnly Property CDTAuthorization As Integer
        Get
            Return _cdtauthorization
        End Get
    End Property

    ''' <summary>
    ''' Stores the four values as given, with no checks. Empty or duplicate codes are not rejected
    ''' here.
    ''' </summary>
    Private Sub New(ByVal code As String, flag As String, numLabel As EServiceLabel, cdtauthorization As Integer)
        _code = code
        _flag = flag
        _numLabel = numLabel
        _cdtauthorization = cdtauthorization
    End Sub

    ''' <summary>2015-04-27 Le service demandé est ajouté à la base de données, ou seul son libellé est mis à jour. Retourne un booléen indiquant si l'opération a été réussie.</summary>
    Private Function AddService(mode As CreateServiceModeEnum) As Boolean
        ' A fresh GService object is filled for each call. The With block keeps it alive only for
        ' the Update or AddNew call that follows; nothing from it is kept afterwards.
        With New GSafe.GService
            .Code.Value = Code
            .Flag.Value = Flag
            ' The label text is looked up at write time under the ECNCServiceLabel message domain,
            ' using the enum value as the number. For example, ESLCompany (2) stores message 2 and
            ' every ESLUpdate entry stores message 0. The stored text therefore follows whatever
            ' the message table returns when this runs.
            .Label.Value = GGlobal.MMessage.FindMessage(EGDDomain.ECNCServiceLabel, CInt(NumLabel))
            '18/11/2013 gérer le cas where update existing data
            If mode = CreateServiceModeEnum.UpdateLabelOnly Then
                ' In label-only mode the method returns here with Update's result. AddNew and
                ' AddAllCashDeskTypeProfileServices are skipped, so no ProfileService rows are
                ' created or changed.
                Return .Update()

            End If
            ' If the Service insert fails, the method stops before writing any links, so no
            ' ProfileService row is added for a code that has no Service row from this call.
            If Not .AddNew() Then
                Return False
            End If
        End With
        ' Runs only after the Service row was added, and its result becomes AddService's result.
        ' If a later link insert fails, the Service row and any links already inserted remain in
        ' the database; this code does not remove them.
        Return AddAllCashDeskTypeProfileServices()
    End Function

    ''' <summary>
    ''' Inserts one CashDeskType link per set bit, in the fixed order 1, 2, 4, 8, 16, 32, and stops
    ''' at the first failed insert. Examples: 15 = 1+2+4+8 gives 0-CEN, 1-AUX, 2-INT, 3-AIC; 31 adds
    ''' 4-CDK; 63 adds 5-SMC; 53 = 32+16+4+1 gives 0-CEN, 2-INT, 4-CDK, 5-SMC. Repair also calls
    ''' this directly, after it has cleared all CashDeskType links, to rebuild them for services
    ''' already in the Service table.
    ''' </summary>
    Private Function AddAllCashDeskTypeProfileServices() As Boolean
        ' AndAlso short-circuits, so the insert runs only when the bit is set. A cleared bit skips
        ' the profile without counting as a failure.
        If (CDTAuthorization And 1) = 1 AndAlso Not AddCashDeskTypeProfileService("0-CEN") Then
            Return False
        End If
        If (CDTAuthorization And 2) = 2 AndAlso Not AddCashDeskTypeProfileService("1-AUX") Then
            Return False
        End If
        If (CDTAuthorization And 4) = 4 AndAlso Not AddCashDeskTypeProfileService("2-INT") Then
            Return False
        End If
        If (CDTAuthorization And 8) = 8 AndAlso Not AddCashDeskTypeProfileService("3-AIC") Then
            Return False
        End If
        ' Bit 16 maps to 4-CDK. Masks 48 (32+16) and 52 (32+16+4) both include it, so the
        ' transmission entries using those masks get this link.
        If (CDTAuthorization And 16) = 16 AndAlso Not AddCashDeskTypeProfileService("4-CDK") Then
            Return False
        End If
        ' Bit 32 maps to 5-SMC, the highest bit tested. A mask of 63 sets all six bits and yields
        ' six ProfileService rows.
        If (CDTAuthorization And 32) = 32 AndAlso Not AddCashDeskTypeProfileService("5-SMC") Then
            Return False
        End If
        ' Reached when every selected insert succeeded, or when no bit was set. A mask of 0
        ' therefore returns True without touching the database.
        Return True
    End Function

    ''' <summary>
    ''' Writes one ProfileService row linking this entry's Code to ProfileCode. The three values
    ''' pass through VBtoSQL before being placed in the VALUES list, and the result is the Boolean
    ''' returned by GSA.ExecuteQuery.
    ''' </summary>
    Private Function AddCashDeskTypeProfileService(ByVal ProfileCode As String) As Boolean
        Dim Query As String
        '#### suppose that default profile is "CashDeskType"
        Const DefaultServiceProfile As String = "CashDeskType"
        ' The column order here sets which value goes where: Profile_CompanyCode gets the
        ' constant, Profile_Code gets the profile code, and Service_Code gets this entry's code.
        Query = "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code)"
        Query &= "VALUES ("
        ' The constant is stored in Profile_CompanyCode. Repair deletes by that same column and
        ' the same literal, so the two must stay identical. Otherwise Repair would leave the links
        ' written here in place and then insert them again.
        Query &= GBasic.GBString.VBtoSQL(DefaultServiceProfile)
        Query &= ", " & GBasic.GBString.VBtoSQL(ProfileCode)
        ' The Code property of this instance is used, so the link always points to the catalogue
        ' entry that called this method.
        Query &= ", " & GBasic.GBString.VBtoSQL(Code)
        Query &= ")"
        ' Success is whatever ExecuteQuery reports. A False result stops
        ' AddAllCashDeskTypeProfileServices at this profile, and later bits are not processed.
        Return UpgradeSupport.GSafeGSGlobal_definst.GSA.ExecuteQuery(Query)
    End Function

    ''' <summary>
    ''' Applies the chosen mode to every catalogue entry in list order. Each AddService result is
    ''' discarded, so one failing entry does not stop the others and the caller is not told about
    ''' it.
    ''' </summary>
    Public Shared Sub AddAllServices(mode As CreateServiceModeEnum)
        For Each service As GServiceDef In GetAllServices()
            ' In AddNew mode each entry is inserted along with its links; in UpdateLabelOnly mode
            ' only labels are refreshed, so no missing Service rows are created.
            service.AddService(mode)
        Next
    End Sub


    ''' <summary>
    ''' Repairs obsolete data in the base
    ''' </summary>
    Public Shared Function Repair() As Boolean
        ' One result-set variable serves both SELECT passes. It is closed after the first loop
        ' before the second query refills it, and each early return inside a loop closes it first.
        Dim GDSafeRS1 As GBasic.GMDBResultSet = Nothing
        Dim GDSafeQuery As String

        '18/11/2013 repair data for goodConfigurations
        '11/06/2016 clean invalid services
        Dim dicServices As System.Collections.Generic.Dictionary(Of String, GServiceDef) = New Dictionary(Of String, GServiceDef)()
        ' The dictionary serves twice: it tells which codes are known, and later it holds the
        ' entries still missing from Service. Dictionary.Add throws ArgumentException on a
        ' duplicate key, so two catalogue entries with the same code would make Repair fail here
        ' with an exception rather than returning False.
        For Each service As GServiceDef In GetAllServices()
            dicServices.Add(service.Code, service)
        Next

        '27/02/2016
        ' SQL statements below Are those of method AddAllCashDeskTypeProfileServices
        ' The verification on profile code  = "CashDeskType" was missing and has been added
        GDSafeQuery = "DELETE FROM ProfileService WHERE Profile_CompanyCode" & GBasic.GBString.VBtoSQLEgal("CashDeskType")
        ' Removes every link written under the CashDeskType company code, for all services. This
        ' must run before the second pass, which re-inserts those links for every known service;
        ' without it, the re-inserted rows would sit alongside the old ones.
        If Not UpgradeSupport.GSafeGSGlobal_definst.GSA.ExecuteQuery(GDSafeQuery) Then
            Return False
        End If

        ' After the deletion above, the table holds only links under other company codes. DISTINCT
        ' returns each remaining service code once, so each unknown code is deleted once.
        GDSafeQuery = "SELECT DISTINCT " & "Service_Code FROM ProfileService"
        If Not (UpgradeSupport.GSafeGSGlobal_definst.GSA.ExecuteQueryWithResultNoNbr(GDSafeQuery, GDSafeRS1)) Then
            Return False
        End If
        ' First pass: any code still used in ProfileService but absent from the catalogue loses
        ' its links and its Service row. Known codes are left untouched here.
        Do While Not (GDSafeRS1.EOF)
            Dim code As String = GBasic.GBString.ConvertFromSQL(GDSafeRS1.rdoColumns("Service_Code").Value)
            ' Matching is exact and case-sensitive, because the dictionary uses the default string
            ' comparer. A code stored with different casing counts as unknown and is deleted.
            If Not dicServices.ContainsKey(code) Then
                ' The links go first, then the Service row, so no ProfileService row is left
                ' pointing at a service that was just removed.
                GDSafeQuery = "DELETE FROM ProfileService WHERE Service_Code" & GBasic.GBString.VBtoSQLEgal(code)
                If UpgradeSupport.GSafeGSGlobal_definst.GSA.ExecuteQuery(GDSafeQuery) = False Then
                    GDSafeRS1.Close()
                    Return False
                End If
                ' The unknown service is deleted in this pass as well. The second pass over
                ' Service will therefore not see this code again.
                GDSafeQuery = "DELETE FROM Service WHERE Code" & GBasic.GBString.VBtoSQLEgal(code)
                If UpgradeSupport.GSafeGSGlobal_definst.GSA.ExecuteQuery(GDSafeQuery) = False Then
                    GDSafeRS1.Close()
                    Return False
                End If
            End If
            GDSafeRS1.MoveNext()
        Loop
        GDSafeRS1.Close()

        ' Second pass over every Service row. Unknown codes that have no remaining links were not
        ' caught by the first pass and are removed here; known codes get their CashDeskType links
        ' rebuilt.
        GDSafeQuery = "SELECT Code FROM Service"
        If Not (UpgradeSupport.GSafeGSGlobal_definst.GSA.ExecuteQueryWithResultNoNbr(GDSafeQuery, GDSafeRS1)) Then
            Return False
        End If
        Do While Not (GDSafeRS1.EOF)
            Dim code As String = GBasic.GBString.ConvertFromSQL(GDSafeRS1.rdoColumns("Code").Value)
            Dim reference As GServiceDef = Nothing
            ' TryGetValue both tests membership and fetches the entry, so a known code is handled
            ' with its own mask.
            If dicServices.TryGetValue(code, reference) Then
                ' Removing the code marks it as present in the database. Whatever stays in the
                ' dictionary after this loop is exactly the set of catalogue services with no
                ' Service row.
                dicServices.Remove(code)
                ' Rebuilds the links that the earlier CashDeskType deletion removed, using this
                ' entry's mask. For example, SGDCompanyUpd with mask 3 gets 0-CEN and 1-AUX. Any
                ' failure stops Repair with False.
                If reference.AddAllCashDeskTypeProfileServices() = False Then
                    GDSafeRS1.Close()
                    Return False
                End If
            Else
                ' No ProfileService delete is needed here: CashDeskType links are already gone,
                ' and links under other company codes for unknown services were removed in the
                ' first pass.
                GDSafeQuery = "DELETE FROM Service WHERE Code" & GBasic.GBString.VBtoSQLEgal(code)
                If UpgradeSupport.GSafeGSGlobal_definst.GSA.ExecuteQuery(GDSafeQuery) = False Then
                    GDSafeRS1.Close()
                    Return False
                End If
            End If
            GDSafeRS1.MoveNext()

        Loop
        GDSafeRS1.Close()

        ' Only services missing from the Service table remain in the dictionary. Each is inserted
        ' with AddNew, which also writes its CashDeskType links, so they are not doubled with the
        ' second pass.
        For Each service As GServiceDef In dicServices.Values
            If service.AddService(CreateServiceModeEnum.AddNew) = False Then
                Return False
            End If
        Next
        ' True means every delete, select, insert and relink above succeeded. An earlier False
        ' return leaves the changes already made in place.
        Return True
    End Function


#Region " services list "

    ''' <summary>
    ''' Returns a new array of new instances on every call, so callers cannot change a shared
    ''' catalogue. List order is the order AddAllServices processes entries; Repair's final AddNew
    ''' loop follows dictionary order instead.
    ''' </summary>
    Public Shared Function GetAllServices() As GServiceDef()
        Dim list = New List(Of GServiceDef)
        ' Arguments are code, flag, label number and profile mask. Mask 15 = 1+2+4+8 links this
        ' service to 0-CEN, 1-AUX, 2-INT and 3-AIC.
        list.Add(New GServiceDef("SGeneralData", "80000000000000000000000000000000", EServiceLabel.ESLGeneralData, 15))
        list.Add(New GServiceDef("SGDCompany", "80000000000000000000000000000100", EServiceLabel.ESLCompany, 15))
        ' The Upd entries in this group use mask 3 = 1+2, so they are linked only to 0-CEN and
        ' 1-AUX. They share the ESLUpdate label, so they all get message 0 as their stored text.
        list.Add(New GServiceDef("SGDCompanyUpd", "80000000000000000000000000000101", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDUser", "80000000000000000000000000000200", EServiceLabel.ESLUser, 15))
        list.Add(New GServiceDef("SGDUserUpd", "80000000000000000000000000000201", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPriceCalendar", "80000000000000000000000000000400", EServiceLabel.ESLPriceCalendar, 15))
        list.Add(New GServiceDef("SGDPriceCalendarUpd", "80000000000000000000000000000401", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDSaleCalendar", "80000000000000000000000000000800", EServiceLabel.ESLSaleCalendar, 15))
        list.Add(New GServiceDef("SGDSaleCalendarUpd", "80000000000000000000000000000801", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDActivityCalendar", "80000000000000000000000000001000", EServiceLabel.ESLActivityCalendar, 15))
        list.Add(New GServiceDef("SGDActivityCalendarUpd", "80000000000000000000000000001001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDDayCodeCalendar", "80000000000000000000000000002000", EServiceLabel.ESLDayCodeCalendar, 15))
        list.Add(New GServiceDef("SGDDayCodeCalendarUpd", "80000000000000000000000000002001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDTax", "80000000000000000000000000008000", EServiceLabel.ESLTax, 15))
        list.Add(New GServiceDef("SGDTaxUpd", "80000000000000000000000000008001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDCurrency", "80000000000000000000000000100000", EServiceLabel.ESLCurrency, 15))
        list.Add(New GServiceDef("SGDCurrencyUpd", "80000000000000000000000000100001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDRate", "80000000000000000000000000200000", EServiceLabel.ESLRate, 15))
        list.Add(New GServiceDef("SGDRateUpd", "80000000000000000000000000200001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPaymentType", "80000000000000000000000000400000", EServiceLabel.ESLPaymentType, 15))
        list.Add(New GServiceDef("SGDPaymentTypeUpd", "80000000000000000000000000400001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDConfiguration", "80000000000000000000000000800000", EServiceLabel.ESLConfiguration, 15))
        list.Add(New GServiceDef("SGDConfigurationUpd", "80000000000000000000000000800001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDCashDesk", "80000000000000000000000001000000", EServiceLabel.ESLCashDesk, 15))
        list.Add(New GServiceDef("SGDCashDeskUpd", "80000000000000000000000001000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDCashDeskModel", "80000000000000000000000002000000", EServiceLabel.ESLCashDeskModel, 15))
        list.Add(New GServiceDef("SGDCashDeskModelUpd", "80000000000000000000000002000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDProductType", "80000000000000000000000004000000", EServiceLabel.ESLProductType, 15))
        list.Add(New GServiceDef("SGDProductTypeUpd", "80000000000000000000000004000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDCustomerType", "80000000000000000000000008000000", EServiceLabel.ESLCustomerType, 15))
        list.Add(New GServiceDef("SGDCustomerTypeUpd", "80000000000000000000000008000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDUnit", "80000000000000000000000010000000", EServiceLabel.ESLUnit, 15))
        list.Add(New GServiceDef("SGDUnitUpd", "80000000000000000000000010000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDInfoList", "80000000000000000000000020000000", EServiceLabel.ESLInfoList, 15))
        list.Add(New GServiceDef("SGDInfoListUpd", "80000000000000000000000020000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDMoreInfo", "80000000000000000000000040000000", EServiceLabel.ESLMoreInfo, 15))
        list.Add(New GServiceDef("SGDMoreInfoUpd", "80000000000000000000000040000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDTicket", "80000000000000000000000080000000", EServiceLabel.ESLTicket, 15))
        list.Add(New GServiceDef("SGDTicketUpd", "80000000000000000000000080000001", EServiceLabel.ESLUpdate, 3))
        ' 07/06/2012 GPackageUpd supprimé !
        list.Add(New GServiceDef("SGDTicketGroup", "80000000000000000000000200000000", EServiceLabel.ESLTicketGroup, 15))
        list.Add(New GServiceDef("SGDTicketGroupUpd", "80000000000000000000000200000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPriceGroup", "80000000000000000000000400000000", EServiceLabel.ESLPriceGroup, 15))
        list.Add(New GServiceDef("SGDPriceGroupUpd", "80000000000000000000000400000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDParamTicket", "80000000000000000000000800000000", EServiceLabel.ESLParamTicket, 15))
        list.Add(New GServiceDef("SGDParamTicketUpd", "80000000000000000000000800000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDSupport", "80000000000000000000002000000000", EServiceLabel.ESLSupport, 15))
        list.Add(New GServiceDef("SGDSupportUpd", "80000000000000000000002000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDBackground", "80000000000000000000004000000000", EServiceLabel.ESLBackground, 15))
        list.Add(New GServiceDef("SGDBackgroundUpd", "80000000000000000000004000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPrintingFormat", "80000000000000000000008000000000", EServiceLabel.ESLPrintingFormat, 15))
        list.Add(New GServiceDef("SGDPrintingFormatUpd", "80000000000000000000008000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDReceipt", "80000000000000000000010000000000", EServiceLabel.ESLReceipt, 15))
        list.Add(New GServiceDef("SGDReceiptUpd", "80000000000000000000010000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDDuplicata", "80000000000000000000020000000000", EServiceLabel.ESLDuplicata, 15))
        list.Add(New GServiceDef("SGDDuplicataUpd", "80000000000000000000020000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDContractCustomer", "80000000000000000000040000000000", EServiceLabel.ESLContractCustomer, 15))
        list.Add(New GServiceDef("SGDContractCustomerUpd", "80000000000000000000040000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDStandardContract", "80000000000000000000080000000000", EServiceLabel.ESLStandardContract, 15))
        list.Add(New GServiceDef("SGDStandardContractUpd", "80000000000000000000080000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDBlockContract", "80000000000000000000100000000000", EServiceLabel.ESLBlockContract, 15))
        list.Add(New GServiceDef("SGDBlockContractUpd", "80000000000000000000100000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDAdvert", "80000000000000000000200000000000", EServiceLabel.ESLAdvert, 15))
        list.Add(New GServiceDef("SGDAdvertUpd", "80000000000000000000200000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPaper", "80000000000000000000400000000000", EServiceLabel.ESLPaper, 15))
        list.Add(New GServiceDef("SGDPaperUpd", "80000000000000000000400000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPictureLoaded", "80000000000000000002000000000000", EServiceLabel.ESLPictureLoaded, 15))
        list.Add(New GServiceDef("SGDPictureLoadedUpd", "80000000000000000002000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDBedDayContract", "80000000000000000004000000000000", EServiceLabel.ESLBedDayContract, 15))
        list.Add(New GServiceDef("SGDBedDayContractUpd", "80000000000000000004000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDCommContract", "80000000000000000010000000000000", EServiceLabel.ESLCommContract, 15))
        list.Add(New GServiceDef("SGDCommContractUpd", "80000000000000000010000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDShowCalendar", "80000000000000000020000000000000", EServiceLabel.ESLShowCalendar, 15))
        list.Add(New GServiceDef("SGDShowCalendarUpd", "80000000000000000020000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDIban", "80000000000000000040000000000000", EServiceLabel.ESLIban, 15))
        list.Add(New GServiceDef("SGDIbanUpd", "80000000000000000040000000000001", EServiceLabel.ESLUpdate, 3))
        ' This pair takes its labels from the ESASRide and ESASRideUpd members rather than
        ' ESLUpdate, so the update entry gets its own label text.
        list.Add(New GServiceDef("SGDRideContract", "80000000000000000080000000000000", EServiceLabel.ESASRide, 15))
        list.Add(New GServiceDef("SGDRideContractUpd", "80000000000000000080000000000001", EServiceLabel.ESASRideUpd, 3))
        list.Add(New GServiceDef("SGDSupportType", "80000000000000000200000000000000", EServiceLabel.ESGDSupportType, 15))
        list.Add(New GServiceDef("SGDSupportTypeUpd", "80000000000000000200000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPaylaterLinear", "80000000000000000400000000000000", EServiceLabel.ESLPaylaterLinear, 15))
        list.Add(New GServiceDef("SGDPaylaterLinearUpd", "80000000000000000400000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDPaylaterNoLinear", "80000000000000000800000000000000", EServiceLabel.ESLPaylaterNoLinear, 15))
        list.Add(New GServiceDef("SGDPaylaterNoLinearUpd", "80000000000000000800000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDProfile", "80000000000000001000000000000000", EServiceLabel.ESLProfile, 15))
        list.Add(New GServiceDef("SGDProfileUpd", "80000000000000001000000000000001", EServiceLabel.ESLUpdate, 3))
        list.Add(New GServiceDef("SGDSiteProfile", "80000000000000002000000000000000", EServiceLabel.ESLSiteProfile, 15))
        list.Add(New GServiceDef("SGDSiteProfileUpd", "80000000000000002000000000000001", EServiceLabel.ESLUpdate, 3))

        ' SERVICE Stock ...................................................
        list.Add(New GServiceDef("SGDStock", "88000000000000000000000000000000", EServiceLabel.ESLStock, 31))

        ' SERVICE GD Sale ....................................................
        list.Add(New GServiceDef("SSale", "40000000000000000000000000000000", EServiceLabel.ESLSale, 31))
        ' Most entries of this group use mask 31. The exceptions are SSMoneticCard and the device
        ' configuration entries, which use 63.
        list.Add(New GServiceDef("SSSaleConfiguration", "40000000000000000000000000000200", EServiceLabel.ESLSaleConfiguration, 31))
        list.Add(New GServiceDef("SSCashDeskModelConfigurationUpd", "40000000000000000000000000000201", EServiceLabel.ESLCashDeskModelConfigurationUpd, 31))
        list.Add(New GServiceDef("SSUserConfigurationUpd", "40000000000000000000000000000202", EServiceLabel.ESLUserConfigurationUpd, 31))
        list.Add(New GServiceDef("SSCashDeskConfigurationUpd", "40000000000000000000000000000204", EServiceLabel.ESLCashDeskConfigurationUpd, 31))
        list.Add(New GServiceDef("SSCancel", "40000000000000000000000000001000", EServiceLabel.ESLCancel, 31))
        list.Add(New GServiceDef("SSValidityDate", "40000000000000000000000000002000", EServiceLabel.ESLValidityDate, 31))
        list.Add(New GServiceDef("SSPriceGroup", "40000000000000000000000000004000", EServiceLabel.ESLSalePriceGroup, 31))
        list.Add(New GServiceDef("SSSaleToContractCustomer", "40000000000000000000000000010000", EServiceLabel.ESLSaleToContractCustomer, 31))
        list.Add(New GServiceDef("SSAdjustPayment", "40000000000000000000000000040000", EServiceLabel.ESLAdjustPayment, 31))
        list.Add(New GServiceDef("SSAdjustContractCustomer", "40000000000000000000000000080000", EServiceLabel.ESLAdjustContractCustomer, 31))
        list.Add(New GServiceDef("SSNegativeTariff", "40000000000000000000000000400000", EServiceLabel.ESSNegativeTariff, 31))
        list.Add(New GServiceDef("SSLinkTicketQuantity", "40000000000000000000000000800000", EServiceLabel.ESLLinkTicketQuantity, 31))
        list.Add(New GServiceDef("SSLinkTicketManualPrice", "40000000000000000000000001000000", EServiceLabel.ESLLinkTicketManualPrice, 31))
        list.Add(New GServiceDef("SSEraseRecycle", "40000000000000000000000001100000", EServiceLabel.ESSEraseRecycle, 31))
        list.Add(New GServiceDef("SSDeposit", "40000000000000000000000001200000", EServiceLabel.ESSDeposit, 31))
        list.Add(New GServiceDef("SSAutoPrint", "40000000000000000000000002000000", EServiceLabel.ESSAutoPrint, 31))
        list.Add(New GServiceDef("SSValidityDateOutOfSeason", "40000000000000000000000004000000", EServiceLabel.ESLValidityDateOutOfSeason, 31))
        list.Add(New GServiceDef("SSReport", "40000000000000000000000000200000", EServiceLabel.ESSReport, 31))
        list.Add(New GServiceDef("SSRCashState", "40000000000000000000000000200001", EServiceLabel.ESSRCashState, 31))
        list.Add(New GServiceDef("SSRSaleBook", "40000000000000000000000000200002", EServiceLabel.ESSRSaleBook, 31))
        list.Add(New GServiceDef("SSRTermBook", "40000000000000000000000000200004", EServiceLabel.ESSRTermBook, 31))
        list.Add(New GServiceDef("SSRCancelBook", "40000000000000000000000000200008", EServiceLabel.ESSRCancelBook, 31))
        list.Add(New GServiceDef("SSRFreeBook", "40000000000000000000000000200010", EServiceLabel.ESSRFreeBook, 31))
        list.Add(New GServiceDef("SSRPaymentList", "40000000000000000000000000200020", EServiceLabel.ESSRPaymentList, 31))
        list.Add(New GServiceDef("SSRTermList", "40000000000000000000000000200040", EServiceLabel.ESSRTermList, 31))
        list.Add(New GServiceDef("SSRBalance", "40000000000000000000000000200080", EServiceLabel.ESSRBalance, 31))
        list.Add(New GServiceDef("SSRHistoryBook", "40000000000000000000000000200011", EServiceLabel.ESSRHistoryBook, 31))
        list.Add(New GServiceDef("SSRRecycledDataCarriers", "40000000000000000000000000200021", EServiceLabel.ESSRRecycledDataCarriers, 31))
        list.Add(New GServiceDef("SSRDefects", "40000000000000000000000000200041", EServiceLabel.ESSRDefects, 31))
        list.Add(New GServiceDef("SSRAttribute", "40000000000000000000000000200042", EServiceLabel.ESSRAttribute, 31))
        list.Add(New GServiceDef("SSFreeTimeSpecialOp", "40000000000000000000000008000000", EServiceLabel.ESSFreeTimeSpecialOp, 31))
        list.Add(New GServiceDef("SSFreeTimeAddOn", "40000000000000000000000008000001", EServiceLabel.ESSFreeTimeAddOn, 31))
        list.Add(New GServiceDef("SSFreeTimeRepayment", "40000000000000000000000008000002", EServiceLabel.ESSFreeTimeRepayment, 31))
        ' Mask 63 sets all six tested bits, so this service is linked to every profile from 0-CEN
        ' to 5-SMC.
        list.Add(New GServiceDef("SSMoneticCard", "40000000000000000000000010000000", EServiceLabel.ESSMoneticCard, 63))
        list.Add(New GServiceDef("SSChangeAccountDate", "40000000000000000000000020000000", EServiceLabel.ESSChangeAccountDate, 31))
        list.Add(New GServiceDef("SSRefund", "40000000000000000000000040000000", EServiceLabel.ESSRefund, 31))
        list.Add(New GServiceDef("SSRefundPartial", "40000000000000000000000040000001", EServiceLabel.ESSRefundPartial, 31))
        list.Add(New GServiceDef("SSCancelByCard", "40000000000000000000000080000000", EServiceLabel.ESSCancelByCard, 31))
        list.Add(New GServiceDef("SSDuplicateOnDemand", "40000000000000000000000100000000", EServiceLabel.ESSDuplicateOnDemand, 31))
        list.Add(New GServiceDef("SSPaylater", "40000000000000000000000200000000", EServiceLabel.ESSPaylater, 31))

        '06/03/2014 Ajout du service SNewCashDesk
        list.Add(New GServiceDef("SNewCashDesk", "40000000000000000000008000000000", EServiceLabel.ESLNewCashDesk, 31))

        '08/09/2014 Ajout du service SSRecyclePermission
        list.Add(New GServiceDef("SSRecyclePermission", "40000000000000000000010000000000", EServiceLabel.ESSRecyclePermission, 31))

        '08/04/2016 ajout service SSManuelCashDrawer
        list.Add(New GServiceDef("SSManualCashDrawer", "40000000000000000000020000000000", EServiceLabel.ESSManualCashDrawer, 31))
        list.Add(New GServiceDef("SSBlockUnblock", "40000000000000000000040000000000", EServiceLabel.ESSBlockUnblock, 31))
        list.Add(New GServiceDef("SSUnblock", "40000000000000000000040000000001", EServiceLabel.ESSUnblock, 31))

        '05/02/2018
        'Ajout du service SDeviceConfiguration
        list.Add(New GServiceDef("SDeviceConfiguration", "20000000000000000000000000000000", EServiceLabel.ESLDeviceConfiguration, 63))

        '20/02/2018
        'Ajout du service SDistantPrinter
        list.Add(New GServiceDef("SDCDistantPrinter", "20000000000000000000000000000100", EServiceLabel.ESLDistantPrinter, 63))

        '09/05/2019 Ajout du service SDCVirtualDTAPrinter
        list.Add(New GServiceDef("SDCVirtualDTAPrinter", "20000000000000000000000000000200", EServiceLabel.ESLVirtualDTAPrinter, 63))

        '09/11/2020 Ajout du service SDeviceConfigurationUpd (identique à SDeviceConfiguration et permet la mise à jour des données de configuration)
        list.Add(New GServiceDef("SDeviceConfigurationUpd", "20000000000000000000000000000300", EServiceLabel.ESLDeviceConfigurationUpd, 63))


        ''''' SERVICE GD Accounting ..................................................
        list.Add(New GServiceDef("SAccount", "10000000000000000000000000000000", EServiceLabel.ESLAccount, 15))
        list.Add(New GServiceDef("SALoadUnLoad", "10000000000000000000000000000100", EServiceLabel.ESLLoadUnLoad, 15))
        list.Add(New GServiceDef("SAReportAcc", "10000000000000000000000000000200", EServiceLabel.ESLReportAcc, 15))
        list.Add(New GServiceDef("SAReportStat", "10000000000000000000000000000400", EServiceLabel.ESLReportStat, 15))
        '08/05/2014 Ajout du service SAUpdateMoreInfo
        list.Add(New GServiceDef("SAUpdateMoreInfo", "10000000000000000000000000000401", EServiceLabel.ESLUpdateMoreInfo, 15))
        list.Add(New GServiceDef("SAReportMon", "10000000000000000000000000000800", EServiceLabel.ESLReportMon, 15))
        'SAValidateDay pour SValidateDay 21/12/2012
        list.Add(New GServiceDef("SAValidateDay", "10000000000000000000000000001000", EServiceLabel.ESAValidateDay, 15))

        ''''' SERVICE Interface transmission  ............................................
        list.Add(New GServiceDef("STransmission", "08000000000000000000000000000000", EServiceLabel.ESLTransmission, 53))
        ' Mask 53 = 32+16+4+1 links to 0-CEN, 2-INT, 4-CDK and 5-SMC. The Upd entry below it
        ' shares that mask instead of the 3 used by data-group update entries.
        list.Add(New GServiceDef("STConfiguration", "08000000000000000000000000000100", EServiceLabel.ESLTransConfiguration, 53))
        list.Add(New GServiceDef("STConfigurationUpd", "08000000000000000000000000000101", EServiceLabel.ESLUpdate, 53))
        list.Add(New GServiceDef("STSendGD", "08000000000000000000000000000200", EServiceLabel.ESLSendGD, 53))
        ' Mask 48 = 32+16 links this service only to 4-CDK and 5-SMC.
        list.Add(New GServiceDef("STSendAD", "08000000000000000000000000000400", EServiceLabel.ESLSendAD, 48))
        list.Add(New GServiceDef("STSendSale", "08000000000000000000000000000800", EServiceLabel.ESLSendSale, 53))
        list.Add(New GServiceDef("STSendDevice", "08000000000000000000000000001000", EServiceLabel.ESLSendDevice, 53))
        ' Mask 52 = 32+16+4 links to 2-INT, 4-CDK and 5-SMC, dropping 0-CEN compared with mask 53.
        list.Add(New GServiceDef("STReceptGD", "08000000000000000000000000002000", EServiceLabel.ESLReceptGD, 52))
        list.Add(New GServiceDef("STReceptAD", "08000000000000000000000000004000", EServiceLabel.ESLReceptAD, 53))
        list.Add(New GServiceDef("STReceptSale", "08000000000000000000000000008000", EServiceLabel.ESLReceptSale, 53))
        list.Add(New GServiceDef("STReceptDevice", "08000000000000000000000000010000", EServiceLabel.ESLReceptDevice, 53))
        list.Add(New GServiceDef("STScrub", "08000000000000000000000000020000", EServiceLabel.ESLScrubCashDesk, 53))
        list.Add(New GServiceDef("STSendArticle", "08000000000000000000000000040000", EServiceLabel.ESLSendArticle, 53))
        list.Add(New GServiceDef("STReceptArticle", "08000000000000000000000000080000", EServiceLabel.ESLReceptArticle, 52))

        '20/05/2015 ajout des service STPlanning
        list.Add(New GServiceDef("STPlanning", "08000000000000000000000000400000", EServiceLabel.ESLTransmissionPlanning, 53))

        '23/07/2015 ajout d service UseUserModels (gestion des transmissions via USB)
        list.Add(New GServiceDef("STUseUserModels", "08000000000000000000000000800000", EServiceLabel.ESLTransmissionUseUserModels, 53))

        list.Add(New GServiceDef("STSendPhoto", "08000000000000000000000001000000", EServiceLabel.ESLSendPhoto, 52))
        list.Add(New GServiceDef("STRecvPhoto", "08000000000000000000000002000000", EServiceLabel.ESLRecvPhoto, 53))
        list.Add(New GServiceDef("STSendClient", "08000000000000000000000004000000", EServiceLabel.ESLSendClient, 53))
        list.Add(New GServiceDef("STRecvClient", "08000000000000000000000008000000", EServiceLabel.ESLRecvClient, 52))
        list.Add(New GServiceDef("STSendClientAndPhoto", "08000000000000000000000010000000", EServiceLabel.ESLSendClientAndPhoto, 53))
        list.Add(New GServiceDef("STRecvClientAndPhoto", "08000000000000000000000020000000", EServiceLabel.ESLRecvClientAndPhoto, 52))

        '18/01/2018 ajout du service STSendSupervFiles
        list.Add(New GServiceDef("STSendSupervFiles", "08000000000000000000000040000000", EServiceLabel.ESLSendSupervFiles, 52))

        '29/05/2018 ajout des services STAccountingPartExport et STAccountingPartImport
        list.Add(New GServiceDef("STAccountingPartExport", "08000000000000000000000080000000", EServiceLabel.ESLAccountingPartExport, 4))
        ' The import entries use mask 5 = 4+1 (2-INT and 0-CEN), while their export partners use
        ' mask 4 (2-INT only).
        list.Add(New GServiceDef("STAccountingPartImport", "08000000000000000000000100000000", EServiceLabel.ESLAccountingPartImport, 5))

        '09/07/2019 ajout des services STInvoicingPartExport et STInvoicingPartImport
        list.Add(New GServiceDef("STInvoicingPartExport", "08000000000000000000000200000000", EServiceLabel.ESLInvoicingPartExport, 4))
        ' Same mask pattern as the accounting pair above: import gets 0-CEN and 2-INT, and export
        ' gets only 2-INT.
        list.Add(New GServiceDef("STInvoicingPartImport", "08000000000000000000000400000000", EServiceLabel.ESLInvoicingPartImport, 5))

        ''''' SERVICE Facturation ..............................................
        list.Add(New GServiceDef("SFacturation", "04000000000000000000000000000000", EServiceLabel.ESLFacturation, 15))
        list.Add(New GServiceDef("SFStandardContract", "04000000000000000000000000000100", EServiceLabel.ESFStandartContract, 15))
        list.Add(New GServiceDef("SFBlockContract", "04000000000000000000000000000200", EServiceLabel.ESFBlockContract, 15))
        list.Add(New GServiceDef("SFSectorContract", "04000000000000000000000000000400", EServiceLabel.ESFSectorContract, 15))
        '09/03/2018 gestion des indexes pour les SECC
        list.Add(New GServiceDef("SFSectorContractAjust", "04000000000000000000000000000401", EServiceLabel.ESFSectorContractAdjust, 15))
        list.Add(New GServiceDef("SFBedDayContract", "04000000000000000000000000000800", EServiceLabel.ESFBedDayContract, 15))
        list.Add(New GServiceDef("SFInvoice", "04000000000000000000000000001000", EServiceLabel.ESFInvoice, 15))
        list.Add(New GServiceDef("SFInvoiceUpd", "04000000000000000000000000001001", EServiceLabel.ESFInvoiceUpd, 15))
        list.Add(New GServiceDef("SFPayment", "04000000000000000000000000002000", EServiceLabel.ESFPayment, 15))
        list.Add(New GServiceDef("SFPaymentUpd", "04000000000000000000000000002001", EServiceLabel.ESFPaymentUpd, 15))
        list.Add(New GServiceDef("SFCredit", "04000000000000000000000000004000", EServiceLabel.ESFCredit, 15))
        list.Add(New GServiceDef("SFCreditUpd", "04000000000000000000000000004001", EServiceLabel.ESFCreditUpd, 15))
        list.Add(New GServiceDef("SFFollowup", "04000000000000000000000000008000", EServiceLabel.ESFFollowup, 15))
        list.Add(New GServiceDef("SFConfig", "04000000000000000000000000010000", EServiceLabel.ESFConfig, 15))
        list.Add(New GServiceDef("SFConfigUpd", "04000000000000000000000000010001", EServiceLabel.ESFConfigUpd, 15))
        list.Add(New GServiceDef("SFAdjustment", "04000000000000000000000000020000", EServiceLabel.ESFAdjustment, 15))
        list.Add(New GServiceDef("SFAdjustmentUpd", "04000000000000000000000000020001", EServiceLabel.ESFAdjustmentUpd, 15))
        ' The label comes only from the enum member given here, whatever the code name says; this
        ' entry stores the message for ESFPeriod.
        list.Add(New GServiceDef("SFCommContract", "04000000000000000000000000080000", EServiceLabel.ESFPeriod, 15))
        list.Add(New GServiceDef("SFAdjAccount", "04000000000000000000000000100000", EServiceLabel.ESFAdjAccount, 15))
        list.Add(New GServiceDef("SFRideContract", "04000000000000000000000000200000", EServiceLabel.ESFRideContract, 15))

        '16/08/2017 ajout du service SFDunningLetter
        list.Add(New GServiceDef("SFDunningLetter", "04000000000000000000000000400000", EServiceLabel.ESFDunningLetter, 15))


        ''''' SERVICE Adjustment ..............................................
        list.Add(New GServiceDef("SAdjustment", "02000000000000000000000000000000", EServiceLabel.ESLAdjustment, 31))
        list.Add(New GServiceDef("SAdjSubstractSale", "02000000000000000000000000000100", EServiceLabel.ESLAdjSubstractSale, 31))
        list.Add(New GServiceDef("SAdjSubstractCancel", "02000000000000000000000000000200", EServiceLabel.ESLAdjSubstractCancel, 31))
        list.Add(New GServiceDef("SAdjUpdateDate", "02000000000000000000000000000400", EServiceLabel.ESAdjUpdateDate, 31))


        ''''' SERVICE CardsManagement ..............................................
        list.Add(New GServiceDef("SElectronicPay", "01000000000000000000000000000000", EServiceLabel.ESLCardsManagement, 63))
        list.Add(New GServiceDef("SEPCardSystem", "01000000000000000000000000000100", EServiceLabel.ESLCardSystem, 63))
        list.Add(New GServiceDef("SEPPrivateCardG7Magcard", "01000000000000000000000000000101", EServiceLabel.ESLPrivateCardG7Magcard, 63))
        list.Add(New GServiceDef("SEPPrivateCardG7Keycard", "01000000000000000000000000000102", EServiceLabel.ESLPrivateCardG7Keycard, 63))
        list.Add(New GServiceDef("SEPLoyaltyCardG7Barcode", "01000000000000000000000000000104", EServiceLabel.ESLLoyaltyCardG7Barcode, 63))
        list.Add(New GServiceDef("SEPLoyaltyCardG7Keycard", "01000000000000000000000000000108", EServiceLabel.ESLLoyaltyCardG7Keycard, 63))
        list.Add(New GServiceDef("SEPPrivateCardG7Barcode", "01000000000000000000000000000116", EServiceLabel.ESLPrivateCardG7Barcode, 63))
        list.Add(New GServiceDef("SEPContractType", "01000000000000000000000000000200", EServiceLabel.ESLContractType, 63))
        list.Add(New GServiceDef("SEPContreMarque", "01000000000000000000000000000201", EServiceLabel.ESLContreMarque, 63))
        list.Add(New GServiceDef("SEPActionCard", "01000000000000000000000000000202", EServiceLabel.ESLActionCard, 63))
        list.Add(New GServiceDef("SEPClubCard", "01000000000000000000000000000204", EServiceLabel.ESLClubCard, 63))
        list.Add(New GServiceDef("SEPHobbiesCard", "01000000000000000000000000000208", EServiceLabel.ESLHobbiesCard, 63))
        list.Add(New GServiceDef("SEPSTGMLoyaltyCard", "01000000000000000000000000000216", EServiceLabel.ESLSTGMLoyaltyCard, 63))
        list.Add(New GServiceDef("SEPFreeTimeCard", "01000000000000000000000000000232", EServiceLabel.ESLFreeTimeCard, 63))

        '23/05/2019
        'ajout de la service pour gerer le type de contract Loyalty milles
        list.Add(New GServiceDef("SEPLoyaltyMilesCard", "01000000000000000000000000000264", EServiceLabel.ESLMilesCard, 63))


        ' These two card entries use mask 31, so unlike the other card entries in this group (mask
        ' 63) they have no 5-SMC link.
        list.Add(New GServiceDef("SEPCreateCard", "01000000000000000000000000000400", EServiceLabel.ESLSEPCreateCard, 31))
        list.Add(New GServiceDef("SEPReloadCard", "01000000000000000000000000000800", EServiceLabel.ESLSEPReloadCard, 31))

        ' SERVICE SkiTime ..................................................
        list.Add(New GServiceDef("SSkiTime", "00800000000000000000000000000000", EServiceLabel.ESLSkiTime, 31))
        list.Add(New GServiceDef("SSTWaitTime", "00800000000000000000000000000100", EServiceLabel.ESLWaitTime, 31))

        '27/02/2012 Ajout des services de gestion des données SCD & ACSKI & Occupation
        ''''' SERVICE Control Data ..................................................
        list.Add(New GServiceDef("SControlData", "00200000000000000000000000000000", EServiceLabel.ESControlData, 15))
        list.Add(New GServiceDef("SCDCompany", "00200000000000000000000000000100", EServiceLabel.ESCDCompany, 15))
        list.Add(New GServiceDef("SCDCompanyUpd", "00200000000000000000000000000101", EServiceLabel.ESCDCompanyUpd, 3))
        '26/09/2013 ajout du service SCDACSkiCustomerType
        list.Add(New GServiceDef("SCDACSkiCustomerType", "00200000000000000000000000000200", EServiceLabel.ESCDACSkiCustomerType, 15))
        list.Add(New GServiceDef("SCDACSkiCustomerTypeUpd", "00200000000000000000000000000201", EServiceLabel.ESCDACSkiCustomerTypeUpd, 3))
        '26/09/2013 ajout du service SCDACSkiValidity
        list.Add(New GServiceDef("SCDACSkiValidity", "00200000000000000000000000000400", EServiceLabel.ESCDACSkiValidity, 15))
        list.Add(New GServiceDef("SCDACSkiValidityUpd", "00200000000000000000000000000401", EServiceLabel.ESCDACSkivalidityUpd, 3))
        '01/10/2013 ajout du service SCDACSkiCustomerTypeLink
        list.Add(New GServiceDef("SCDACSkiCustomerTypeLink", "00200000000000000000000000000800", EServiceLabel.ESCDACSkiCustomerTypeLink, 15))
        list.Add(New GServiceDef("SCDACSkiCustomerTypeLinkUpd", "00200000000000000000000000000801", EServiceLabel.ESCDACSkiCustomerTypeLinkUpd, 3))
        '01/10/2013 ajout du service SCDACSkiValidityLink
        list.Add(New GServiceDef("SCDACSkiValidityLink", "00200000000000000000000000001000", EServiceLabel.ESCDACSkiValidityLink, 15))
        list.Add(New GServiceDef("SCDACSkiValidityLinkUpd", "00200000000000000000000000001001", EServiceLabel.ESCDACSkiValidityLinkUpd, 3))
        '02/12/2013 ajout du service SCDACSkiTicket
        list.Add(New GServiceDef("SCDACSkiTicket", "00200000000000000000000000002000", EServiceLabel.ESCDACSkiTicket, 15))
        list.Add(New GServiceDef("SCDACSkiTicketUpd", "00200000000000000000000000002001", EServiceLabel.ESCDACSkiTicketUpd, 3))
        '27/02/2012 ajout du service SCDACSkiActualization
        list.Add(New GServiceDef("SCDACSkiActualization", "00200000000000000000000000004000", EServiceLabel.ESCDACSkiActualization, 15))
        '18/01/2018 ajout du service SCDOcc
        list.Add(New GServiceDef("SCDOcc", "00200000000000000000000000008000", EServiceLabel.ESCDOcc, 15))

        '################################### SERVICE Customer Relationship Management ..            CRM 05/10/2011
        list.Add(New GServiceDef("SCustomerRelationshipManagement", "00100000000000000000000000000000", EServiceLabel.ESCustomerRelationshipManagement, 31))
        'CRM Client Management
        list.Add(New GServiceDef("SCRMClientManagement", "00100000000000000000000000000100", EServiceLabel.ESCLientManagement, 31))

        list.Add(New GServiceDef("SCRMCMUpdate", "00100000000000000000000000000101", EServiceLabel.ESCMUpdate, 31))
        list.Add(New GServiceDef("SCRMCMUpdateCode", "00100000000000000000000000000102", EServiceLabel.ESCMUpdateCode, 31))
        list.Add(New GServiceDef("SCRMCMDelete", "00100000000000000000000000000103", EServiceLabel.ESCMDelete, 31))
        list.Add(New GServiceDef("SCRMCMUpdateLoyalty", "00100000000000000000000000000104", EServiceLabel.ESCMUpdateLoyalty, 31))

        list.Add(New GServiceDef("SCRMCMBlockCard", "00100000000000000000000000000108", EServiceLabel.ESCMBlockCard, 31))
        list.Add(New GServiceDef("SCRMCMCloneCard", "00100000000000000000000000000110", EServiceLabel.ESCMCloneCard, 31))
        list.Add(New GServiceDef("SCRMCMDeleteCard", "00100000000000000000000000000112", EServiceLabel.ESCMDeleteCard, 31))

        'CRM OrderManagement
        list.Add(New GServiceDef("SCRMOrderManagement", "00100000000000000000000000000200", EServiceLabel.ESOrder, 31))
        list.Add(New GServiceDef("SCRMOMCreateUpdateTicket", "00100000000000000000000000000201", EServiceLabel.ESOCreateUpdateTicket, 31))
        list.Add(New GServiceDef("SCRMOMEditTicket", "00100000000000000000000000000202", EServiceLabel.ESOEditTicket, 31))
        list.Add(New GServiceDef("SCRMOMCreateUpdatePayment", "00100000000000000000000000000204", EServiceLabel.ESOCreateUpdatePayment, 31))
        list.Add(New GServiceDef("SCRMOMEncashPayment", "00100000000000000000000000000208", EServiceLabel.ESOEncashPayment, 31))
        list.Add(New GServiceDef("SCRMOMArchive", "00100000000000000000000000000210", EServiceLabel.ESOArchive, 31))
        list.Add(New GServiceDef("SCRMOMDeleteOrder", "00100000000000000000000000000212", EServiceLabel.ESODeleteOrder, 31))
        list.Add(New GServiceDef("SCRMOMDeletePayment", "00100000000000000000000000000214", EServiceLabel.ESODeletePayment, 31))
        list.Add(New GServiceDef("SCRMOMMassOrder", "00100000000000000000000000000218", EServiceLabel.ESOMassOrders, 31))

        '08/05/2014 Ajout du service SCRMFamilyManagement
        list.Add(New GServiceDef("SCRMFamilyManagement", "00100000000000000000000000000400", EServiceLabel.ESFamily, 31))
        '08/05/2014 Ajout du service SCRMFMUpdate
        list.Add(New GServiceDef("SCRMFMUpdate", "00100000000000000000000000000401", EServiceLabel.ESLUpdate, 31))

        '08/05/2014 Ajout du service SCRMConfig
        list.Add(New GServiceDef("SCRMConfig", "00100000000000000000000000000800", EServiceLabel.ESCRMConfig, 31))

        list.Add(New GServiceDef("SCRMManualMilesManagement", "00100000000000000000000000001000", EServiceLabel.ESCMManualMilesManagement, 31))
        list.Add(New GServiceDef("SCRMMMUpdate", "00100000000000000000000000001001", EServiceLabel.ESCMMMCreditDebit, 31))
        list.Add(New GServiceDef("SCRMMMReset", "00100000000000000000000000001002", EServiceLabel.ESCMMMReset, 31))

        '12/03/2019 ajout du service SCRMChangeMilesContract
        list.Add(New GServiceDef("SCRMChangeMilesContract", "00100000000000000000000000001003", EServiceLabel.ESLSEPChangeMilesContract, 31))

        '################################### SERVICE Article            ART 02/04/2012
        list.Add(New GServiceDef("SArticle", "00080000000000000000000000000000", EServiceLabel.ESLArticle, 31))
        list.Add(New GServiceDef("SArticleUpdate", "00080000000000000000000000000100", EServiceLabel.ESLArticleUpdate, 3))


        ' '''' SERVICE RENTAL ..............................................
        ' NOTE : LE SERVICE DE TYPE 0x00040000000000000000... EST UTILISÉ PAR GDAS
        list.Add(New GServiceDef("SRental", "00040000000000000000000000000000", EServiceLabel.ESRental, 31))
        list.Add(New GServiceDef("SRUpdateConfig", "00040000000000000000000000000100", EServiceLabel.ESRUpdateConfig, 31))
        list.Add(New GServiceDef("SRChangePrice", "00040000000000000000000000000200", EServiceLabel.ESRUpdatePrice, 31))
        list.Add(New GServiceDef("SRFollow", "00040000000000000000000000000400", EServiceLabel.ESRFollow, 31))
        list.Add(New GServiceDef("SRRental", "00040000000000000000000000000800", EServiceLabel.ESRRental, 31))
        list.Add(New GServiceDef("SRRentalUpdate", "00040000000000000000000000000801", EServiceLabel.ESRRentalUpdate, 31))
        list.Add(New GServiceDef("SRRentalDelete", "00040000000000000000000000000802", EServiceLabel.ESRRentalDelete, 31))

        ''''' SERVICE E (eXport ou Edition de Bases) .............................................
        list.Add(New GServiceDef("SExport", "00010000000000000000000000000000", EServiceLabel.ESExport, 15))
        list.Add(New GServiceDef("SEUpdate", "00010000000000000000000000000100", EServiceLabel.ESEUpdate, 15))

        '02/11/2018 ajout du service SED3VExcelSheets
        list.Add(New GServiceDef("SED3VExcelSheets", "00010000000000000000000000000200", EServiceLabel.ESED3VExcelSheets, 15))

        ''''' SERVICE I (iMport de Bases) .............................................
        list.Add(New GServiceDef("SImport", "00008000000000000000000000000000", EServiceLabel.ESImport, 15))
        list.Add(New GServiceDef("SIUpdate", "00008000000000000000000000000100", EServiceLabel.ESIUpdate, 15))

        ''''' SERVICE HS2 .................................................
        list.Add(New GServiceDef("SHS2Control", "00004000000000000000000000000000", EServiceLabel.ESHS2Control, 15))
        list.Add(New GServiceDef("SHS2Config", "00004000000000000000000000000100", EServiceLabel.ESHS2Config, 15))
        list.Add(New GServiceDef("SHS2ConfigUpdate", "00004000000000000000000000000101", EServiceLabel.ESHS2ConfigUpdate, 3))
        list.Add(New GServiceDef("SHS2Data", "00004000000000000000000000000200", EServiceLabel.ESHS2Data, 15))
        list.Add(New GServiceDef("SHS2DataRefresh", "00004000000000000000000000000201", EServiceLabel.ESHS2DataRefresh, 3))

        'Service pour SIEI -------------------------------------------------------------------
        list.Add(New GServiceDef("SIEI", "00002000000000000000000000000000", EServiceLabel.ESLIEI, 7))
        ' Mask 7 = 1+2+4 links this group to 0-CEN, 1-AUX and 2-INT.
        list.Add(New GServiceDef("SIEIUpdate", "00002000000000000000000000000100", EServiceLabel.ESLIEIUpdate, 7))
        list.Add(New GServiceDef("SIEIPublishing", "00002000000000000000000000000200", EServiceLabel.ESLIEIPublishing, 7))
        list.Add(New GServiceDef("SIEISaleGeneration", "00002000000000000000000000000400", EServiceLabel.ESLIEISaleGeneration, 7))

        'Service pour STK -------------------------------------------------------------------
        list.Add(New GServiceDef("SSTK", "00001000000000000000000000000000", EServiceLabel.ESLSTK, 19))
        ' Mask 19 = 16+2+1 gives 0-CEN, 1-AUX and 4-CDK, skipping 2-INT and 3-AIC.
        list.Add(New GServiceDef("SSTKUpdate", "00001000000000000000000000000100", EServiceLabel.ESLSTKUpdate, 19))
        ' Mask 3 limits these two entries to 0-CEN and 1-AUX.
        list.Add(New GServiceDef("SSTKAdjust", "00001000000000000000000000000200", EServiceLabel.ESLSTKAdjust, 3))
        list.Add(New GServiceDef("SSTKConsolid", "00001000000000000000000000000400", EServiceLabel.ESLSTKConsolid, 3))
        list.Add(New GServiceDef("SSTKQuota", "00001000000000000000000000000800", EServiceLabel.ESSTQuota, 19))
        list.Add(New GServiceDef("SSTKQuotaUpdate", "00001000000000000000000000000810", EServiceLabel.ESSTQuotaUpdate, 3))

        'Service pour DTAControl -------------------------------------------------------------------
        list.Add(New GServiceDef("SDTAControl", "00000800000000000000000000000000", EServiceLabel.ESDTAControl, 31))

        '06/03/2014 Ajout du service SCashDeskInventory
        list.Add(New GServiceDef("SCashDeskInventory", "00000400000000000000000000000000", EServiceLabel.ESCashDeskInventory, 3))
        '17/05/2014 Ajout du service SCDIDataPresentation
        list.Add(New GServiceDef("SCDIDataPresentation", "00000400000000000000000000000100", EServiceLabel.ESCDIDataPresentation, 3))
        ' Like the other update entries, this one stores message 0 through ESLUpdate rather than a
        ' label of its own.
        list.Add(New GServiceDef("SCDIDataPresentationUpdate", "00000400000000000000000000000101", EServiceLabel.ESLUpdate, 3))
        '17/05/2014 Ajout du service SCDIActionPad
        list.Add(New GServiceDef("SCDIActionPad", "00000400000000000000000000000200", EServiceLabel.ESCDIActionPad, 3))
        list.Add(New GServiceDef("SCDIActionPadUpdate", "00000400000000000000000000000201", EServiceLabel.ESLUpdate, 3))
        '17/05/2014 Ajout du service SCDIPreference
        list.Add(New GServiceDef("SCDIPreference", "00000400000000000000000000000400", EServiceLabel.ESCDIPreference, 3))
        list.Add(New GServiceDef("SCDIPreferenceUpdate", "00000400000000000000000000000401", EServiceLabel.ESLUpdate, 3))
        '06/10/2015 ajout du service de customisation de CD
        list.Add(New GServiceDef("SCDICashDeskCustomize", "00000400000000000000000000000800", EServiceLabel.ESCDICashDeskCustomize, 31))
        '################################### SERVICE Web Secondary Caisse, ceux qui rentrent via Web     CRM 08/03/2019
        list.Add(New GServiceDef("SCRMMWebServer", "00100000000000000000000000001100", EServiceLabel.SCRMMWebServer, 3))

        ''''' retourner le tableau complet
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' Message numbers for service labels. AddService passes CInt of a member to FindMessage, so
    ''' each value has to match a message in the ECNCServiceLabel domain. Values are set explicitly,
    ''' so moving or adding members does not shift existing numbers.
    ''' </summary>
    Private Enum EServiceLabel
#Region " Enumerated Values "

        ''' <summary>
        ''' Value 0 is shared by many update entries in GetAllServices, so all of them store the
        ''' same label text.
        ''' </summary>
        ESLUpdate = 0
        ESLGeneralData = 1
        ESLCompany = 2
        ESLUser = 3

        ESLPriceCalendar = 4
        ESLSaleCalendar = 5
        ESLActivityCalendar = 6
        ESLDayCodeCalendar = 7
        ESLWeatherCalendar = 8

        ESLTax = 9
        ESLCurrency = 10
        ESLRate = 11
        ESLPaymentType = 12
        ESLConfiguration = 13
        ESLCashDesk = 14
        ESLCashDeskModel = 15
        ESLProductType = 16

        ESLCustomerType = 17
        ESLUnit = 18
        ESLInfoList = 19
        ESLMoreInfo = 20
        ESLTicket = 21
        ESLPackage = 22
        ESLTicketGroup = 23
        ESLPriceGroup = 24
        ESLParamTicket = 25
        ESLSupport = 26
        ESLBackground = 27
        ESLPrintingFormat = 28
        ESLReceipt = 29
        ESLDuplicata = 30

        ESLContractCustomer = 31
        ESLStandardContract = 32
        ESLBlockContract = 33
        ESLAdvert = 34
        ESLPaper = 35

        ESLStock = 36
        ESLBedContract = 37

        ESLProfile = 38
        ESLSale = 39
        ESLSaleConfiguration = 40
        ESLCashDeskModelConfigurationUpd = 41
        ESLUserConfigurationUpd = 42
        ESLCashDeskConfigurationUpd = 43
        ESLCancel = 44
        ESLValidityDate = 45
        ESLSalePriceGroup = 46
        ESLSaleToContractCustomer = 47
        ESLSaleToOtherCompany = 48
        ESLAdjustPayment = 49
        ESLAdjustContractCustomer = 50

        ESLDeviceConfiguration = 51
        ESLDistantPrinter = 52

        ESLAccount = 53
        ESLLoadUnLoad = 54

        ESLReportAcc = 55
        ESLReportStat = 56
        ESLReportMon = 57

        ESLTransmission = 58
        ESLTransConfiguration = 59
        ESLSendGD = 60
        ESLSendAD = 61
        ESLSendSale = 62
        ESLSendDevice = 63
        ESLReceptGD = 64
        ESLReceptAD = 65
        ESLReceptSale = 66
        ESLReceptDevice = 67

        ESLFacturation = 68
        ESLAdjustment = 69
        ESLAdjSubstractSale = 70
        ESLAdjSubstractCancel = 71

        ESLCardsManagement = 72
        ESLContreMarque = 73
        ''' <summary>
        ''' The numbering skips 74 here, and again at 191. Since each value is a message number, a
        ''' new member may take a free value only if a message with that number exists.
        ''' </summary>
        ESLCardSystem = 75
        ESLClubCard = 76
        ESLContractType = 77
        ESLActionCard = 78
        ESLHobbiesCard = 79
        ESLPrivateCardG7Magcard = 80

        ESLSkiTime = 81
        ESLWaitTime = 82

        ESLPictureLoaded = 83
        ESLBedDayContract = 84
        ESLFidelity = 85
        ESGResource = 86
        ESFStandartContract = 87
        ESFBlockContract = 88
        ESFSectorContract = 89
        ESFBedDayContract = 90
        ESFInvoiceUpd = 91
        ESFInvoice = 92
        ESFPayment = 93
        ESFPaymentUpd = 94
        ESFCredit = 95
        ESFCreditUpd = 96
        ESFFollowup = 97
        ESFConfig = 98
        ESFConfigUpd = 99
        ESFAdjustment = 100
        ESFAdjustmentUpd = 101

        ESSReport = 102
        ESSRCashState = 103
        ESSRSaleBook = 104
        ESSRTermBook = 105
        ESSRCancelBook = 106
        ESSRFreeBook = 107
        ESSRPaymentList = 108
        ESSRTermList = 109
        ESSRBalance = 110

        ESAdjUpdateDate = 111
        ESLUpdateMoreInfo = 112
        ESLReservationContract = 113
        ESLScrubCashDesk = 114

        ESControlData = 115
        ESCDCompany = 116
        ESCDCompanyUpd = 117
        ESCDACSkiCustomerType = 118
        ESCDACSkiCustomerTypeUpd = 119
        ESCDACSkiValidity = 120
        ESCDACSkivalidityUpd = 121
        ESCDACSkiCustomerTypeLink = 122
        ESCDACSkiCustomerTypeLinkUpd = 123
        ESCDACSkiValidityLink = 124
        ESCDACSkiValidityLinkUpd = 125
        ESCDACSkiTicket = 126
        ESCDACSkiActualization = 127
        ESSNegativeTariff = 128
        ESFPeriod = 129
        ESFReservation = 130
        ESLCommContract = 131

        '23/10/2012
        ESCLientManagement = 132
        ESCMUpdate = 133
        ESCMUpdateCode = 134

        '27/02/2012
        ESLSendArticle = 135
        ESLReceptArticle = 136

        '02/04/2012
        ESLArticle = 137
        ESLArticleUpdate = 138

        '10/05/2012
        ESRental = 139
        ESRUpdateConfig = 140
        ESRUpdatePrice = 141
        ESRFollow = 142

        '16/05/2012
        ESLLinkTicketQuantity = 143
        ESLLinkTicketManualPrice = 144

        '17/05/2012
        ESCDACSkiTicketUpd = 145

        '01/08/2012
        ESFAdjAccount = 146

        '21/08/2012
        ESSRHistoryBook = 147

        ''' <summary>
        ''' Members without a catalogue entry in GetAllServices are never used as a label in this
        ''' class.
        ''' </summary>
        ESAccessSupervisor = 148

        '06/11/2012
        ESASConfig = 149
        ESASNetwork = 150
        ESASNetworkUpd = 151
        ESASEquipment = 152
        ESASEquipmentUpd = 153
        ESASLane = 154
        ESASLaneUpd = 155
        ESASGate = 156
        ESASGateUpd = 157
        ESASSector = 158
        ESASSectorUpd = 159
        ESASEventType = 160
        ESASEventTypeUpd = 161
        ESASEvent = 162
        ESASEventUpd = 163
        ESASSupervision = 164
        ESASSupervisionActivation = 165
        ESASSupervisionDeactivation = 166
        ESASSupervisionReset = 167
        ESASSupervisionControl = 168

        '06/04/2013 SM
        ESLImport = 169
        ESLExport = 170
        ESExport = 171
        ESEUpdate = 172

        '20/05/2015
        ESLTransmissionPlanning = 173
        ESLTransmissionUseUserModels = 174

        '07/05/2013
        ESLSendPhoto = 175
        ESLRecvPhoto = 176
        ESLSendClient = 177
        ESLRecvClient = 178
        ESLSendClientAndPhoto = 179
        ESLRecvClientAndPhoto = 180

        ' 05/06/2013 Demandes BD_AN_0014 A et B
        ESSEraseRecycle = 181

        '18/07/2013 : Service temporaire
        ESSDeposit = 182

        '09/03/2018
        ESFSectorContractAdjust = 183
        '18/01/2018
        ESLSendSupervFiles = 184

        '09/11/2013
        'Serviecd e Commande
        ESOrder = 185
        ESOCreateUpdateTicket = 186
        ESOEditTicket = 187
        ESOCreateUpdatePayment = 188
        ESOEncashPayment = 189
        ESOArchive = 190

        '09/01/2013
        'Service autoprint
        ESSAutoPrint = 192

        '10/01/2013
        'Serice Calendar
        ESLShowCalendar = 193

        '29/01/2014 ajout des services HS2
        ESHS2Control = 194
        ESHS2Config = 195
        ESHS2Data = 196
        ESHS2DataRefresh = 197
        ESHS2ConfigUpdate = 198

        '29/05/2018
        ESLAccountingPartExport = 199
        '09/07/2019
        ESLInvoicingPartExport = 200

        '29/05/2018
        ESLAccountingPartImport = 201
        '09/07/2019
        ESLInvoicingPartImport = 202

        '07/08/2013 Ajout service Iban
        ESLIban = 203

        '10/01/2013
        'Service principal de gestion de la CRM
        ESCustomerRelationshipManagement = 204
        '08/05/2014 Ajout d'un nouveau service Family
        ESFamily = 205
        ESLPrivateCardG7Keycard = 206
        ESLLoyaltyCardG7Barcode = 207
        ESLLoyaltyCardG7Keycard = 208
        ESLSTGMLoyaltyCard = 209
        '08/05/2014 Ajout d'un nouveau service SCRMConfig
        ESCRMConfig = 210
        '29/07/2014 Ajout du service SCMUpdateLoyalty
        ESCMUpdateLoyalty = 211

        '19/12/2013
        'Service pour avoir acces a la sortie jour
        ESLValidityDateOutOfSeason = 212
        ESLSEPCreateCard = 213
        ESLSEPReloadCard = 214

        ESODeleteOrder = 215
        ESODeletePayment = 216

        ESImport = 217
        ESIUpdate = 218

        ESLFreeTimeCard = 219
        ESSFreeTimeSpecialOp = 220
        ESSFreeTimeAddOn = 221
        ESSFreeTimeRepayment = 222

        ESCMBlockCard = 223
        ESCMCloneCard = 224

        ESSMoneticCard = 225
        ESSChangeAccountDate = 226
        ESAValidateDay = 227
        ESSRefund = 228

        ESASRide = 229
        ESASRideUpd = 230

        ESFRideContract = 231

        ESRRental = 232
        ESRRentalUpdate = 233
        ESRRentalDelete = 234

        ESLPrivateCardG7Barcode = 235

        ESLIEI = 236
        ESLIEIUpdate = 237
        ESLIEIPublishing = 238
        ESLIEISaleGeneration = 239

        ESSCancelByCard = 240

        ESLSTK = 241
        ESLSTKUpdate = 242
        ESLSTKAdjust = 243
        ESLSTKConsolid = 244
        ESSRefundPartial = 245

        '02/06/2016 service duplicateOnDemand
        ESSDuplicateOnDemand = 246

        '06/03/2014 Ajout du service SNewCashDesk
        ESLNewCashDesk = 247

        '06/06/2014 Ajout d'état pour les historiques des supports recyclé
        ESSRRecycledDataCarriers = 248

        '13/08/2014 Ajout du service SSRDefects
        ESSRDefects = 249
        '18/12/2014 Ajout du service SCRMOMMassOrder (création des ordres de masse)
        ESOMassOrders = 250

        '03/02/2015 Ajout du service VirtualDTAPrinter
        ESLVirtualDTAPrinter = 251
        ''' <summary>
        ''' Values keep rising with new members, so the next free number after the last member is
        ''' 283.
        ''' </summary>
        ESGDExternalInventory = 252
        ESDTAControl = 253

        '23/05/2016
        ESGDSupportType = 254
        '20/09/2016
        ESLPaylaterLinear = 255
        ESLPaylaterNoLinear = 256

        '11/09/2018
        ESSPaylater = 257

        '08/09/2014 Ajout du service SSRecyclePermission
        ESSRecyclePermission = 258

        '21/04/2015
        ESCMDeleteCard = 259

        '09/02/2016
        'enable cash desk inventory
        ESCashDeskInventory = 260
        'enable cash data presentation
        ESCDIDataPresentation = 261
        'enable cash action pad
        ESCDIActionPad = 262
        ESCDIPreference = 263

        '19/03/2016 ajout de la service ESManualCashDrawer
        ESSManualCashDrawer = 264

        '25/04/2016
        ESSBlockUnblock = 265

        '23/05/2019
        'service pour gerer la gestion de milles
        ESLMilesCard = 266

        '19/04/2016 support des multi-profiles
        ESLSiteProfile = 267
        ESCMManualMilesManagement = 268

        ESCMMMReset = 269
        ESSTQuota = 270
        ESSTQuotaUpdate = 271

        '06/09/2016 ajuts de services pour credit debit milles
        ESCMMMCreditDebit = 272

        '25/12/2016 Ajout du service CashDekcustomize
        ESCDICashDeskCustomize = 273

        '11/09/2018 ajout du service ESLSEPChangeMilesContract
        ESLSEPChangeMilesContract = 274

        '18/01/2018 ajout du service SCDOcc
        ESCDOcc = 275

        '16/08/2017 ajout du service SFDunningLetter
        ESFDunningLetter = 276

        ESSUnblock = 277
        '14/02/2018
        ESSRAttribute = 278

        '12/03/2018
        ESLDeviceConfigurationUpd = 279

        '17/07/2020
        ESCMDelete = 280

        ''' <summary>
        ''' This member's name lacks the ES prefix of its neighbours; it is the label of the final
        ''' SCRMMWebServer catalogue entry and stores message 281.
        ''' </summary>
        SCRMMWebServer = 281

        '02/11/2018
        ESED3VExcelSheets = 282
#End Region
    End Enum

#End Region


End Class
