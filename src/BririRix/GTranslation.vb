''' <summary>
''' Holds one translation's company, code, label and reference-info code plus its item list. It
''' forwards lookup, translation and persistence to GGlobal.MTranslation and
''' GGlobal.MTranslationItem with itself as argument. ItemList stays Nothing until FindAllItem runs,
''' which Translate triggers on first use. Show opens the editing form modally.
''' </summary>
Friend Class GTranslation
	Private mvarCompanyCode As New GBasic.GBString
	Private mvarCode As New GBasic.GBString
	Private mvarLabel As New GBasic.GBString
	Private mvarRefInfo_Code As Short
	
	''' <summary>
	''' Nothing means not yet loaded. GMTranslation.Translate checks this to decide whether to load,
	''' and reuses the list once it is set.
	''' </summary>
	Public ItemList As GCollectionGTranslationItem
	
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
			mvarCode.Value = Value.Value
		End Set
	End Property
	
	Public Property Label() As GBasic.GBString
		Get
			Label = mvarLabel
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarLabel.Value = Value.Value
		End Set
	End Property
	
	''' <summary>
	''' Stored as Short in mvarRefInfo_Code and exposed as ERefInfoCode.
	''' </summary>
	Public Property RefInfo_Code() As GDeclaration.ERefInfoCode
		Get
			RefInfo_Code = mvarRefInfo_Code
		End Get
		Set(ByVal Value As GDeclaration.ERefInfoCode)
			mvarRefInfo_Code = Value
		End Set
	End Property
	
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
		
		Find = GGlobal.MTranslation.Find(CompanyCode, Code, Me)
		
	End Function
	
	Public Function Translate(ByRef Val As String, ByRef ValTrans As String, ByVal WithDefaultValue As Boolean) As Boolean
		
		Translate = GGlobal.MTranslation.Translate(Me, Val, ValTrans, WithDefaultValue)
		
	End Function
	
	''' <summary>
	''' Creates the list only when it is absent, then appends the translation's items from the
	''' database, keyed by Val.
	''' </summary>
	Public Function FindAllItem() As Boolean
		If ItemList Is Nothing Then
			ItemList = New GCollectionGTranslationItem
		End If
		FindAllItem = GGlobal.MTranslationItem.GetAllItemFromTranslation(Me, ItemList)
	End Function
	
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		
		AddNew = GGlobal.MTranslation.AddNew(Me, GCommit)
		
	End Function
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		
		Update = GGlobal.MTranslation.Update(Me, GCommit)
		
	End Function
	
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		
		Delete = GGlobal.MTranslation.Delete(Me, GCommit)
		
	End Function
	
	Public Sub Show()
        Dim frmTranslation As frmTranslation
        frmTranslation = New frmTranslation
		frmTranslation.Translation = Me
		frmTranslation.ShowDialog()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		mvarCompanyCode = Nothing
		mvarCode = Nothing
		mvarLabel = Nothing
		ItemList = Nothing
	End Sub
	
End Class
