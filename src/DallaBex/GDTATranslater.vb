' Holds one translation row whose F fields (FCompanyCode, FListCode, FCode) form the lookup key
' and whose D fields (DListType, DCode) are the other side. Every data method forwards Me to the
' Flex2DTA routines of GGlobal.MSaleClient.
Option Strict Off
Option Explicit On

Public Class GDTATranslater
	''' <summary>
	''' Setters store the caller's wrapper object itself.
	''' </summary>
	Private _FCompanyCode As GBasic.GBString
	Private _FListCode As GBasic.GBString
	Private _FCode As GBasic.GBString
	Private _DListType As GBasic.GBString
	Private _DCode As GBasic.GBString
	
	Public Property FCompanyCode() As GBasic.GBString
		Get
			FCompanyCode = _FCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			_FCompanyCode = Value
		End Set
	End Property
	
	Public Property FListCode() As GBasic.GBString
		Get
			FListCode = _FListCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			_FListCode = Value
		End Set
	End Property
	
	Public Property FCode() As GBasic.GBString
		Get
			FCode = _FCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			_FCode = Value
		End Set
	End Property
	
	Public Property DListType() As GBasic.GBString
		Get
			DListType = _DListType
		End Get
		Set(ByVal Value As GBasic.GBString)
			_DListType = Value
		End Set
	End Property
	
	Public Property DCode() As GBasic.GBString
		Get
			DCode = _DCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			_DCode = Value
		End Set
	End Property
	
	''' <summary>
	''' GCommit is passed ByVal here, unlike the ByRef GCommit in GClientSaleOperation. No
	''' validation runs before the insert.
	''' </summary>
	Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = GGlobal.MSaleClient.AddNewFlex2DTATranslation(Me, GCommit)
    End Function
	
	
	Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = GGlobal.MSaleClient.DeleteFlex2DTATranslation(Me, GCommit)
    End Function
	
	Function Update(ByVal GCommit As Boolean) As Boolean
        Update = GGlobal.MSaleClient.UpdateFlex2DTATranslation(Me, GCommit)
    End Function
	
	''' <summary>
	''' The key is passed as three separate arguments, and Me goes last, so MSaleClient can fill
	''' this instance's properties. The Boolean result comes from that call.
	''' </summary>
	Function Find(ByVal CompanyCode As GBasic.GBString, ByVal ListCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        Find = GGlobal.MSaleClient.FindFlex2DTATranslation(CompanyCode, ListCode, Code, Me)
    End Function
	
    ''' <summary>
    ''' Creates a fresh wrapper for each of the five fields, but sets no values.
    ''' </summary>
    Public Sub New()
        _FCompanyCode = New GBasic.GBString
        _FListCode = New GBasic.GBString
        _FCode = New GBasic.GBString
        _DListType = New GBasic.GBString
        _DCode = New GBasic.GBString
    End Sub
End Class
