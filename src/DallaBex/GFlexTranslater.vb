' Holds one translation row keyed by DListType and DCode, with FCompanyCode, FListCode and FCode
' as the other side. Each data method forwards Me to the DTA2Flex routines of GGlobal.MSaleClient.
Option Strict Off
Option Explicit On

Public Class GFlexTranslater
	
	''' <summary>
	''' Setters store the caller's wrapper object itself, and the getters return that same object.
	''' </summary>
	Private _DListType As GBasic.GBString
	Private _DCode As GBasic.GBString
	Private _FCompanyCode As GBasic.GBString
	Private _FListCode As GBasic.GBString
	Private _FCode As GBasic.GBString
	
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
	
	''' <summary>
	''' Forwards Me with GCommit passed ByVal. No local validation runs first.
	''' </summary>
	Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = GGlobal.MSaleClient.AddNewDTA2FlexTranslation(Me, GCommit)
    End Function
	
	Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = GGlobal.MSaleClient.DeleteDTA2FlexTranslation(Me, GCommit)
    End Function
	
	Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = GGlobal.MSaleClient.UpdateDTA2FlexTranslation(Me, GCommit)
    End Function
	
	''' <summary>
	''' Looks up by the two D values, passing Me last so MSaleClient can fill this instance. The
	''' Boolean result comes from that call.
	''' </summary>
	Function Find(ByVal ListType As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        Find = GGlobal.MSaleClient.FindDTA2FlexTranslation(ListType, Code, Me)
    End Function

    ''' <summary>
    ''' Creates empty wrappers for the five fields, but sets no values.
    ''' </summary>
    Public Sub New()
        _DListType = New GBasic.GBString
        _DCode = New GBasic.GBString
        _FCompanyCode = New GBasic.GBString
        _FListCode = New GBasic.GBString
        _FCode = New GBasic.GBString
    End Sub
End Class
