''' <summary>
''' One value-to-translated-value pair of a translation, identified by company code,
''' Translation_Code and Val. GMTranslationItem fills it, and a translation's ItemList keys it by
''' Val. An item whose Val is &lt;DEFAULT&gt; serves as the fallback in Translate.
''' </summary>
Friend Class GTranslationItem
	Private mvarCompanyCode As New GBasic.GBString
	Private mvarTranslation_Code As New GBasic.GBString
	Private mvarVal As New GBasic.GBString
	Private mvarValTrans As New GBasic.GBString
	
	''' <summary>
	''' Replaces the field with the passed object, while the other three setters copy only the Value
	''' into their existing GBString.
	''' </summary>
	Public Property CompanyCode() As GBasic.GBString
		Get
			CompanyCode = mvarCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCompanyCode = Value
		End Set
	End Property
	
	Public Property Translation_Code() As GBasic.GBString
		Get
			Translation_Code = mvarTranslation_Code
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarTranslation_Code.Value = Value.Value
		End Set
	End Property
	
	Public Property Val() As GBasic.GBString
		Get
			Val = mvarVal
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarVal.Value = Value.Value
		End Set
	End Property
	
	Public Property ValTrans() As GBasic.GBString
		Get
			ValTrans = mvarValTrans
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarValTrans.Value = Value.Value
		End Set
	End Property
	
	Private Sub Class_Terminate_Renamed()
		mvarCompanyCode = Nothing
		mvarTranslation_Code = Nothing
		mvarVal = Nothing
		mvarValTrans = Nothing
	End Sub
End Class
