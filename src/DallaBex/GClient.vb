' Represents one client record held as wrapper-typed fields and passes it to the MClient module
' for inserts, updates, deletes, picture handling, card checks, sale and payment transfers and
' miles queries. Each write method runs a private validation step first and calls MClient only if
' that step returns True, so MClient receives only records that passed validation. Validation
' failures are recorded through GGCI.Error.Init with this class's domain and an Error_Renamed
' code, and the method returns False. Defaults are set once in the constructor.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports GBasic
Imports GBasic.GBString
Imports GBasic.GBInteger
Imports GBasic.GBDate
Imports GDeclaration.ECardQuantity

''' <summary>
''' The ProgId attribute gives COM callers a fixed program identifier for this class.
''' </summary>
<ProgId("GClient_NET.GClient")> Public Class GClient
	'local variable(s) to hold property value(s)
	Private mvarCompanyCode As New GBString 'local copy
	Private mvarCode As New GBString 'local copy
	Private mvarName As New GBString 'local copy
	Private mvarSurName As New GBString 'local copy
	Private mvarSex As New GBString 'local copy
	Private mvarBirthDate As New GBDate 'local copy
	Private mvarMailing As New GBBoolean
	Private mvarCommercialMailing As New GBBoolean
	Private mvarThirdPartMailing As New GBBoolean
	Private mvarAddress1 As New GBString 'local copy
	Private mvarAddress2 As New GBString 'local copy
	Private mvarAddress3 As New GBString 'local copy
	Private mvarAddress4 As New GBString 'local copy
	Private mvarPostCode As New GBString 'local copy
	Private mvarTown As New GBString 'local copy
	Private mvarCountry_ListCode As New GBString 'local copy
	Private mvarNationality_ListCode As New GBString 'local copy
	Private mvarTelephonNumber As New GBString 'local copy
	Private mvarMobilNumber As New GBString 'local copy
	Private mvarFaxNumber As New GBString 'local copy
	Private mvarMail As New GBString 'local copy
	Private mvarIdentity_ListCode As New GBString 'local copy
	Private mvarIdentityNum As New GBString 'local copy
	Private mvarComment As New GBString 'local copy
	Private mvarHeading_ListCode As New GBString 'local copy
	Private mvarContractCustomer_CompanyCode As New GBString 'local copy
	Private mvarContractCustomer_Code As New GBString 'local copy
	Private mvarValid As New GBBoolean
	Private mvarInsertDate As New GBDate 'local copy
	Private mvarUpdateDate As New GBDate 'local copy
	Private mvarClientType As New GBString 'local copy
	Private mvarCExternalRef As New GBString
	Private mvarNPAI As New GBBoolean
	''' <summary>
	''' An enum value type rather than a wrapper object, so it is copied on every get and set and
	''' defaults to ECQOneCard in the constructor.
	''' </summary>
	Private mvarCardQuantity As GDeclaration.ECardQuantity
	
	''' <summary>
	''' Stays Nothing until a caller assigns it. IsCardValid reads its NumBadge and returns False
	''' while it is unset.
	''' </summary>
	Public CurrentBadgeHisto As GBadgeHisto
	
	''' <summary>
	''' Validates the mandatory fields, stamps InsertDate with the current time and then asks
	''' MClient to insert the record. It returns False on a validation failure or when MClient
	''' reports failure. GCommit is passed ByRef, so MClient may change it.
	''' </summary>
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		Dim ok As Boolean
		AddNew = True
		
		ok = ValidateAddNew()
		' InsertDate is stamped even when validation has already failed, so a rejected object
		' still carries the new timestamp.
		InsertDate.Value = Now
		If ok Then ok = MClient.AddNewClient(Me, GCommit)
		AddNew = ok
	End Function
	
	''' <summary>
	''' Works like the other AddNew, but takes the insert date from InDate instead of the clock.
	''' </summary>
	Public Function AddNew(ByRef GCommit As Boolean, ByVal InDate As GBDate) As Boolean
		Dim Ok As Boolean
		AddNew = True
		
		Ok = ValidateAddNew
		' Copies only InDate.Value into the existing InsertDate object, so this client and the
		' caller's InDate do not share one instance.
		InsertDate.Value = InDate.Value
		If Ok Then Ok = MClient.AddNewClient(Me, GCommit)
		AddNew = Ok
	End Function
	
	''' <summary>
	''' Deletion is refused when ValidateDelete fails, and in that case MClient.DeleteClient is
	''' never called.
	''' </summary>
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		Dim ok As Boolean
		Delete = True
		
		ok = ValidateDelete()
		If ok Then ok = MClient.DeleteClient(Me, GCommit)
		Delete = ok
	End Function
	
	''' <summary>
	''' ValidateUpdate both checks the mandatory fields and refreshes UpdateDate, so the stored
	''' record gets the new time only when the update is attempted.
	''' </summary>
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		Dim ok As Boolean
		ok = True
		
		ok = ValidateUpdate()
		If ok Then ok = MClient.UpdateClient(Me, GCommit)
		Update = ok
	End Function
	
	''' <summary>
	''' Runs no validation and returns whatever MClient.AddNewPicture reports.
	''' </summary>
	Public Function AddNewPicture() As Boolean
		AddNewPicture = True
		
		AddNewPicture = MClient.AddNewPicture(Me)
	End Function
	
	''' <summary>
	''' Runs no validation. The GCommit flag is forwarded unchanged to MClient.
	''' </summary>
	Public Function DeletePicture(ByRef GCommit As Boolean) As Boolean
		DeletePicture = True
		
		DeletePicture = MClient.DeletePicture(Me, GCommit)
	End Function
	
	''' <summary>
	''' Uses only its two code arguments, not this object's fields, and returns an untyped Object
	''' straight from MClient.
	''' </summary>
	Public Function WhatIsFamily(ByRef CompanyCode As GBasic.GBString, ByRef ClientCode As GBasic.GBString) As Object
		WhatIsFamily = MClient.WhatIsFamily(CompanyCode, ClientCode)
	End Function
	
	''' <summary>
	''' Returns False without calling MClient when no badge history is attached, because an
	''' unassigned Boolean function result is False.
	''' </summary>
	Public Function IsCardValid() As Boolean
		If CurrentBadgeHisto Is Nothing Then
			Exit Function
		End If

		IsCardValid = MClient.IsValid(CompanyCode, Code, CurrentBadgeHisto.NumBadge)
	End Function
	
	Public Function IsPhotoExist() As Boolean
		IsPhotoExist = MClient.IsPhotoExist(Code)
	End Function
	
	''' <summary>
	''' Passes the field directly, which is the same instance that the Code property exposes.
	''' </summary>
	Public Function PhotoPath() As String
		PhotoPath = MClient.ClientPhotoPath(mvarCode)
	End Function
	
	''' <summary>
	''' Sends this client to MClient together with the archive date and the source and destination
	''' work tables for sales and payments. The enum arguments pick the tables the data moves
	''' between.
	''' </summary>
	Public Function TransferSaleAndPayment(ByRef ArchiveDate As GBDate, ByRef SaleSourceTable As GDeclaration.EOrderWorkTable, ByRef SaleDestinationTable As GDeclaration.EOrderWorkTable, ByRef PaymentSourceTable As GDeclaration.EPaymentOrderWorkTable, ByRef PaymentDestinationTable As GDeclaration.EPaymentOrderWorkTable, ByRef GCommit As Boolean) As Boolean
		TransferSaleAndPayment = MClient.TransferSaleAndPayment(Me, ArchiveDate, SaleSourceTable, SaleDestinationTable, PaymentSourceTable, PaymentDestinationTable, GCommit)
	End Function
	
	''' <summary>
	''' Every property below has the same form. Get returns the stored wrapper instance and Set
	''' swaps in the caller's instance, with no checks and no copying.
	''' </summary>
	Public Property CompanyCode() As GBasic.GBString
		Get 
			CompanyCode = mvarCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCompanyCode = Value
		End Set
	End Property
	
	Public Property Code() As GBasic.GBString
		Get 
			Code = mvarCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCode = Value
		End Set
	End Property
	
	Public Property Name() As GBasic.GBString
		Get 
			Name = mvarName
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarName = Value
		End Set
	End Property
	
	Public Property SurName() As GBasic.GBString
		Get 
			SurName = mvarSurName
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarSurName = Value
		End Set
	End Property
	
	Public Property Sex() As GBasic.GBString
		Get 
			Sex = mvarSex
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarSex = Value
		End Set
	End Property
	
	''' <summary>
	''' Defaults to the construction time, not to a null date, so an unset birth date cannot be told
	''' apart from a real one by looking for null.
	''' </summary>
	Public Property BirthDate() As GBasic.GBDate
		Get 
			BirthDate = mvarBirthDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarBirthDate = Value
		End Set
	End Property
	
	Public Property Mailing() As GBasic.GBBoolean
		Get 
			Mailing = mvarMailing
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			mvarMailing = Value
		End Set
	End Property


    Public Property CommercialMailing() As GBasic.GBBoolean
        Get
            CommercialMailing = mvarCommercialMailing
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCommercialMailing = Value
        End Set
    End Property


    Public Property ThirdPartMailing() As GBasic.GBBoolean
        Get
            ThirdPartMailing = mvarThirdPartMailing
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarThirdPartMailing = Value
        End Set
    End Property

    Public Property Address1() As GBasic.GBString
		Get 
			Address1 = mvarAddress1
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarAddress1 = Value
		End Set
	End Property
	
	Public Property Address2() As GBasic.GBString
		Get 
			Address2 = mvarAddress2
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarAddress2 = Value
		End Set
	End Property
	
	Public Property Address3() As GBasic.GBString
		Get 
			Address3 = mvarAddress3
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarAddress3 = Value
		End Set
	End Property
	
	Public Property Address4() As GBasic.GBString
		Get 
			Address4 = mvarAddress4
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarAddress4 = Value
		End Set
	End Property
	
	Public Property PostCode() As GBasic.GBString
		Get 
			PostCode = mvarPostCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarPostCode = Value
		End Set
	End Property
	
	Public Property Town() As GBasic.GBString
		Get 
			Town = mvarTown
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarTown = Value
		End Set
	End Property
	
	Public Property Country_ListCode() As GBasic.GBString
		Get 
			Country_ListCode = mvarCountry_ListCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCountry_ListCode = Value
		End Set
	End Property
	
	Public Property Nationality_ListCode() As GBasic.GBString
		Get 
			Nationality_ListCode = mvarNationality_ListCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarNationality_ListCode = Value
		End Set
	End Property
	
	Public Property TelephonNumber() As GBasic.GBString
		Get 
			TelephonNumber = mvarTelephonNumber
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarTelephonNumber = Value
		End Set
	End Property
	
	Public Property MobilNumber() As GBasic.GBString
		Get 
			MobilNumber = mvarMobilNumber
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarMobilNumber = Value
		End Set
	End Property
	
	Public Property FaxNumber() As GBasic.GBString
		Get 
			FaxNumber = mvarFaxNumber
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarFaxNumber = Value
		End Set
	End Property
	
	Public Property Mail() As GBasic.GBString
		Get 
			Mail = mvarMail
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarMail = Value
		End Set
	End Property
	
	Public Property Identity_ListCode() As GBasic.GBString
		Get 
			Identity_ListCode = mvarIdentity_ListCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarIdentity_ListCode = Value
		End Set
	End Property
	
	Public Property IdentityNum() As GBasic.GBString
		Get 
			IdentityNum = mvarIdentityNum
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarIdentityNum = Value
		End Set
	End Property
	
	Public Property Comment() As GBasic.GBString
		Get 
			Comment = mvarComment
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarComment = Value
		End Set
	End Property
	
	Public Property Heading_ListCode() As GBasic.GBString
		Get 
			Heading_ListCode = mvarHeading_ListCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarHeading_ListCode = Value
		End Set
	End Property
	
	Public Property ContractCustomer_Code() As GBasic.GBString
		Get 
			ContractCustomer_Code = mvarContractCustomer_Code
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarContractCustomer_Code = Value
		End Set
	End Property
	
	Public Property ContractCustomer_CompanyCode() As GBasic.GBString
		Get 
			ContractCustomer_CompanyCode = mvarContractCustomer_CompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarContractCustomer_CompanyCode = Value
		End Set
	End Property
	
	Public Property Valid() As GBasic.GBBoolean
		Get 
			Valid = mvarValid
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			mvarValid = Value
		End Set
	End Property
	
	Public Property UpdateDate() As GBasic.GBDate
		Get 
			UpdateDate = mvarUpdateDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarUpdateDate = Value
		End Set
	End Property
	
	Public Property InsertDate() As GBasic.GBDate
		Get 
			InsertDate = mvarInsertDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarInsertDate = Value
		End Set
	End Property
	
	Public Property ClientType() As GBasic.GBString
		Get 
			ClientType = mvarClientType
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarClientType = Value
		End Set
	End Property
	
	Public Property CExternalRef() As GBasic.GBString
		Get 
			CExternalRef = mvarCExternalRef
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCExternalRef = Value
		End Set
	End Property
	
	Public Property NPAI() As GBasic.GBBoolean
		Get 
			NPAI = mvarNPAI
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			mvarNPAI = Value
		End Set
	End Property
	
	Public Property CardQuantity() As GDeclaration.ECardQuantity
		Get 
			CardQuantity = mvarCardQuantity
		End Get
		Set(ByVal Value As GDeclaration.ECardQuantity)
			mvarCardQuantity = Value
		End Set
	End Property
	
	''' <summary>
	''' Error codes passed to GGCI.Error.Init. Only the first value is explicit, so they run 0 to 3
	''' in declaration order. For example, EMandatoryName is 2, and reordering the members would
	''' change the codes that get reported.
	''' </summary>
	Private Enum Error_Renamed
		EMandatoryCompanyCode = 0
		EMandatoryCode
		EMandatoryName
		EMilesOwnerCardUsedCannotBeDeleted
	End Enum
	
	''' <summary>
	''' Checks CompanyCode, Code and Name in that order for empty values. Because each test is
	''' guarded by ok, only the first empty field is reported. For example, with CompanyCode "" and
	''' Name "", only EMandatoryCompanyCode (0) is recorded.
	''' </summary>
	Private Function Mandatory() As Boolean
		Dim ok As Boolean
		ok = True
		
		If ok And (mvarCompanyCode.Value = "") Then
			GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GClient", "Mandatory", "", "", 0, "")
			ok = False
		End If
		If ok And (mvarCode.Value = "") Then
			GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMandatoryCode, EErrorLevel.ELError, "GClient", "Mandatory", "", "", 0, "")
			ok = False
		End If
		If ok And (mvarName.Value = "") Then
			GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMandatoryName, EErrorLevel.ELError, "GClient", "Mandatory", "", "", 0, "")
			ok = False
		End If
		Mandatory = ok
	End Function
	
	Private Function ValidateDelete() As Boolean
		Dim Ok As Boolean
		Ok = True

		' Ok is the negation of the MClient check, so deletion goes ahead only when that check
		' returns False. When it returns True, error code 3 is recorded and Delete stops.
		Ok = Not MClient.UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(CompanyCode, Code)
		If Not Ok Then
			GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMilesOwnerCardUsedCannotBeDeleted,
							EErrorLevel.ELError, "GClient", "ValidateDelete", "", "", 0, "")
		End If

		ValidateDelete = Ok
	End Function
	
	''' <summary>
	''' Used only by Update. Unlike ValidateAddNew, it also changes state as a side effect.
	''' </summary>
	Private Function ValidateUpdate() As Boolean
		Dim ok As Boolean
		ok = True
		
		ok = Mandatory
		If ok Then
			' UpdateDate is stamped only after the mandatory check passes, so a rejected update
			' leaves the previous timestamp in place.
			UpdateDate.Value = Now
		End If
		
		ValidateUpdate = ok
	End Function
	
	''' <summary>
	''' Only the mandatory fields are checked here. InsertDate is set by the calling AddNew, not by
	''' this method.
	''' </summary>
	Private Function ValidateAddNew() As Boolean
		Dim Ok As Boolean
		Ok = True
		
		Ok = Mandatory
		
		ValidateAddNew = Ok
	End Function

	''' <summary>
	''' Gives each field its starting value. Text fields start empty, so Mandatory fails until
	''' CompanyCode, Code and Name are filled in.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mvarCompanyCode.Value = ""
		mvarCode.Value = ""
		mvarName.Value = ""
		mvarSurName.Value = ""
		mvarSex.Value = ""
		' BirthDate, InsertDate and UpdateDate all start at the construction time.
		mvarBirthDate.Value = Now
		mvarMailing.Value = False
		mvarAddress1.Value = ""
		mvarAddress2.Value = ""
		mvarAddress3.Value = ""
		mvarAddress4.Value = ""
		mvarPostCode.Value = ""
		mvarTown.Value = ""
		mvarNationality_ListCode.Value = ""
		mvarCountry_ListCode.Value = ""
		mvarTelephonNumber.Value = ""
		mvarMobilNumber.Value = ""
		mvarFaxNumber.Value = ""
		mvarMail.Value = ""
		mvarIdentity_ListCode.Value = ""
		mvarIdentityNum.Value = ""
		mvarComment.Value = ""
		mvarHeading_ListCode.Value = ""
		mvarContractCustomer_Code.Value = ""
		mvarContractCustomer_CompanyCode.Value = ""
		' New clients start as valid, while the NPAI and mailing flags start False.
		mvarValid.Value = True
			
		mvarInsertDate.Value = Now
		mvarUpdateDate.Value = Now
		mvarCExternalRef.Value = ""
		mvarNPAI.Value = False
		mvarCardQuantity = GDeclaration.ECardQuantity.ECQOneCard
        mvarCommercialMailing.Value = False
        mvarThirdPartMailing.Value = False
    End Sub

	''' <summary>
	''' Runs the field defaults once when the object is created.
	''' </summary>
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub

    'Miles
    Public Function GetAllMiles() As List(Of GMileHisto)
        ' Each miles method below passes this client to MClient and returns its result unchanged.
        ' None of them runs any validation.
        GetAllMiles = MClient.GetAllMileHisto(Me)
    End Function

    Public Function GetMilesAmount() As Integer
        GetMilesAmount = MClient.GetMilesAmount(Me)
    End Function

    Public Function ExistAtLeastOneMileHisto() As Boolean
        ExistAtLeastOneMileHisto = MClient.ExistAtLeastOneMileHisto(Me)
    End Function

    Public Function ExistAtLeastOneMileCardOwner() As Boolean
        ExistAtLeastOneMileCardOwner = MClient.ExistAtLeastOneMileCardOwner(Me)
    End Function

    Public Function ExistAtLeastOneMileCardLinked() As Boolean
        ExistAtLeastOneMileCardLinked = MClient.ExistAtLeastOneMileCardLinked(Me)
    End Function

    ''' <summary>
    ''' The two contract codes are passed ByRef, so MClient can write the results back into the
    ''' caller's variables. The Boolean result comes from MClient.
    ''' </summary>
    Public Function GetOwnerMileCardContract(ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean
        GetOwnerMileCardContract = MClient.GetOwnerMileCardContract(Me, contractCompanyCode, contractCode)
    End Function

    ''' <summary>
    ''' Four ByRef strings that MClient may fill with the owner codes and the contract codes.
    ''' </summary>
    Public Function GetLinkedMileCardContract(ByRef ownerCompanyCode As String, ByRef ownerCode As String, ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean
        GetLinkedMileCardContract = MClient.GetLinkedMileCardContract(Me, ownerCompanyCode, ownerCode, contractCompanyCode, contractCode)
    End Function

    ''' <summary>
    ''' The caller's list variable is passed ByRef, so MClient may fill it or replace it.
    ''' </summary>
    Public Function FindAllLinkedMilesBadgeHisto(ByRef linkedMilesBadgeHisto As List(Of GBadgeHisto)) As Boolean
        FindAllLinkedMilesBadgeHisto = MClient.FindAllLinkedMilesBadgeHisto(Me, linkedMilesBadgeHisto)
    End Function

    ''' <summary>
    ''' minDate is passed on unchanged together with this client.
    ''' </summary>
    Public Function GetMilesAmountBeforeDate(minDate As GBasic.GBDate) As Integer
        GetMilesAmountBeforeDate = MClient.GetMilesAmountBeforeDate(Me, minDate)
    End Function

    ''' <summary>
    ''' Has no validation step, unlike Delete. GCommit is forwarded to MClient.
    ''' </summary>
    Public Function DeleteAllMilesHistoOfClient(ByRef GCommit As Boolean) As Boolean
        DeleteAllMilesHistoOfClient = MClient.DeleteAllMilesHistoOfClient(Me, GCommit)
    End Function
End Class
