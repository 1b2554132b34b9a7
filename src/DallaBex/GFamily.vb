' Represents a family record whose persistence is handled by GGlobal.MFamily, with this class
' passing itself as Me. AddNew and Update first run Mandatory, which needs a company code and a
' code. After a successful insert, AddNew also asks MFamily to set up the Members and Clients
' collections. Update stamps UpdateDate with the current time before the store is called. Delete
' is always forwarded, together with its All flag.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId attribute registers this class for COM clients under the given identifier.
''' </summary>
<ProgId("GFamily_NET.GFamily")> Public Class GFamily
	
	Private mvarCompanyCode As GBasic.GBString 'local copy
	Private mvarCode As GBasic.GBString 'local copy
	Private mvarLabel As GBasic.GBString 'local copy
	Private mvarFamilyType_ListCode As GBasic.GBString 'local copy
	Private mvarMailing As GBasic.GBBoolean 'local copy
	Private mvarCommercialMailing As GBasic.GBBoolean 'local copy
	Private mvarThirdPartMailing As GBasic.GBBoolean 'local copy
	Private mvarFExternalRef As GBasic.GBString 'local copy
	Private mvarInsertDate As GBasic.GBDate 'local copy
	Private mvarUpdateDate As GBasic.GBDate 'local copy
	Private mvarEmpty As GBasic.GBBoolean 'local copy
	''' <summary>
	''' Members and Clients are public fields that the constructor leaves as Nothing. In the code
	''' shown, only the MFamily call in AddNew receives Me to work on them.
	''' </summary>
	Public Members As Collection
	Public Clients As Collection
	
	''' <summary>
	''' No local checks are done. Me and the Codes collection are handed to MFamily.ControlLink, and
	''' its result is returned.
	''' </summary>
	Function ControlLink(ByVal Codes As GBasic.GCollectionString) As Boolean
		Dim Result As Boolean
		Result = True
		If Result = True Then
			Result = GGlobal.MFamily.ControlLink(Me, Codes)
		End If
		ControlLink = Result
	End Function
	
	''' <summary>
	''' The calls run in a fixed order: validate, insert, then initMemberAndClientCollection. Each
	''' step runs only if the one before it succeeded. Example: an empty Code makes ValidateAddNew
	''' return False, so neither MFamily call is made.
	''' </summary>
	Function AddNew(ByRef GCommit As Boolean) As Boolean
		Dim Result As Boolean
		Result = True
		Result = ValidateAddNew
		If Result = True Then
			Result = GGlobal.MFamily.AddNewFamily(Me, GCommit)
		End If
		If Result = True Then
			Result = GGlobal.MFamily.initMemberAndClientCollection(Me)
		End If
		AddNew = Result
	End Function
	
	''' <summary>
	''' ValidateDelete always returns True, so every call reaches DeleteFamily with both ByRef
	''' flags.
	''' </summary>
	Function Delete(ByRef All As Boolean, ByRef GCommit As Boolean) As Boolean
		Dim Result As Boolean
		Result = True
		Result = ValidateDelete
		If Result = True Then
			Result = GGlobal.MFamily.DeleteFamily(Me, All, GCommit)
		End If
		Delete = Result
	End Function
	
	Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Result As Boolean = True
        Result = ValidateUpdate()
        If Result = True Then
            Result = GGlobal.MFamily.UpdateFamily(Me, GCommit)
        End If
        Update = Result
    End Function
	
	Private Function ValidateAddNew() As Boolean
        Dim Result As Boolean = True
        Result = Mandatory()
        ValidateAddNew = Result
    End Function
	
	Private Function ValidateDelete() As Boolean
        Dim Result As Boolean = True
        ValidateDelete = Result
    End Function
	
	''' <summary>
	''' UpdateDate is set to Now on this object before UpdateFamily runs, so it keeps the new time
	''' even if the store then fails.
	''' </summary>
	Private Function ValidateUpdate() As Boolean
        Dim Result As Boolean = True
        Result = Mandatory()
        If Result Then
            Me.UpdateDate.Value = Now
        End If
        ValidateUpdate = Result
    End Function
	
	''' <summary>
	''' CompanyCode is checked before Code, and only the first missing one is reported, because the
	''' second test also needs Result = True.
	''' </summary>
	Private Function Mandatory() As Boolean
        Dim Result As Boolean = True
        If Result = True And mvarCompanyCode.Value = "" Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGFamily, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GFamily", "Mandatory")
            Result = False
        End If
        If Result = True And mvarCode.Value = "" Then
            Call GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGFamily, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GFamily", "Mandatory")
            Result = False
        End If
        Mandatory = Result
    End Function
	
	''' <summary>
	''' Error codes for the EGGCGFamily domain. They count up from 0 as 0, 1 and 2.
	''' </summary>
	Private Enum Error_Renamed
		EMandatoryCompanyCode = 0
		EMandatoryCode
		EMandatoryLabel
	End Enum
	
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
	
	Public Property Label() As GBasic.GBString
		Get
			Label = mvarLabel
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarLabel = Value
		End Set
	End Property
	
	
	Public Property FamilyType_ListCode() As GBasic.GBString
		Get
			FamilyType_ListCode = mvarFamilyType_ListCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarFamilyType_ListCode = Value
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
	
	
	
	Public Property FExternalRef() As GBasic.GBString
		Get
			FExternalRef = mvarFExternalRef
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarFExternalRef = Value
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
	
	Public Property UpdateDate() As GBasic.GBDate
		Get
			UpdateDate = mvarUpdateDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarUpdateDate = Value
		End Set
	End Property
	
	
	
	Public Property Empty() As GBasic.GBBoolean
		Get
			Empty = mvarEmpty
		End Get
		Set(ByVal Value As GBasic.GBBoolean)
			mvarEmpty = Value
		End Set
	End Property
	
	''' <summary>
	''' A new family starts with empty text, all three mailing flags False, both dates set to the
	''' time of construction, and Empty True.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mvarCompanyCode.Value = ""
		mvarCode.Value = ""
		mvarLabel.Value = ""
		mvarFamilyType_ListCode.Value = ""
		mvarMailing.Value = False
		mvarCommercialMailing.Value = False
		mvarThirdPartMailing.Value = False
		mvarFExternalRef.Value = ""
		mvarInsertDate.Value = Now
		mvarUpdateDate.Value = Now
		mvarEmpty.Value = True
	End Sub

    ''' <summary>
    ''' Each wrapper is created before Class_Initialize_Renamed sets values on it.
    ''' </summary>
    Public Sub New()
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarFamilyType_ListCode = New GBasic.GBString
        mvarMailing = New GBasic.GBBoolean
        mvarCommercialMailing = New GBasic.GBBoolean
        mvarThirdPartMailing = New GBasic.GBBoolean
        mvarFExternalRef = New GBasic.GBString
        mvarInsertDate = New GBasic.GBDate
        mvarUpdateDate = New GBasic.GBDate
        mvarEmpty = New GBasic.GBBoolean
        Class_Initialize_Renamed()
    End Sub
	Private Sub Class_Terminate_Renamed()
		mvarCompanyCode =  Nothing
		mvarCode =  Nothing
		mvarLabel =  Nothing
		mvarFamilyType_ListCode =  Nothing
		mvarMailing =  Nothing
		mvarFExternalRef =  Nothing
		mvarInsertDate =  Nothing
		mvarUpdateDate =  Nothing
		mvarEmpty =  Nothing
		Members = Nothing
		Clients = Nothing
	End Sub
End Class
