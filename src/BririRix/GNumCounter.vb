''' <summary>
''' Holds one numbered counter (company, code, label, current, end and step values, comment) and
''' hands persistence and value stepping to GGlobal.MNumCounter, passing itself. A new counter
''' starts at 1 with step 1 and a null end value, so IsExceeded returns False until an end value is
''' set. Show opens a modal form on this instance.
''' </summary>
Friend Class GNumCounter
	Private mvarCompanyCode As New GBasic.GBString
	Private mvarCode As New GBasic.GBString
	Private mvarLabel As New GBasic.GBString
	Private mvarCurrentValue As New GBasic.GBDouble
	Private mvarEndValue As New GBasic.GBDouble
	Private mvarStepValue As New GBasic.GBDouble
	Private mvarComment As New GBasic.GBString
	
	''' <summary>
	''' Replaces the field with the passed object, as do CurrentValue, EndValue, StepValue and
	''' Comment. Code and Label instead copy only the Value into their existing GBString.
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
	
	Public Property CurrentValue() As GBasic.GBDouble
		Get
			CurrentValue = mvarCurrentValue
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarCurrentValue = Value
		End Set
	End Property
	
	Public Property EndValue() As GBasic.GBDouble
		Get
			EndValue = mvarEndValue
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarEndValue = Value
		End Set
	End Property
	
	Public Property StepValue() As GBasic.GBDouble
		Get
			StepValue = mvarStepValue
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarStepValue = Value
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
	
	''' <summary>
	''' Gives the form this instance and RunningMode, then blocks until the dialog closes.
	''' </summary>
	Public Sub Show(Optional ByRef RunningMode As Boolean = False)
		Dim frmNumCounter As New frmNumCounter
		
		frmNumCounter.RunningMode = RunningMode
		frmNumCounter.NumCounter = Me
		frmNumCounter.ShowDialog()
	End Sub
	
	''' <summary>
	''' Defaults applied by the constructor: start at 1, advance by 1, with no end value.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mvarCurrentValue.Value = 1
		mvarEndValue.SetNull()
		mvarStepValue.Value = 1
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		mvarCompanyCode = Nothing
		mvarCode = Nothing
		mvarLabel = Nothing
		mvarCurrentValue = Nothing
		mvarEndValue = Nothing
		mvarStepValue = Nothing
		mvarComment = Nothing
	End Sub
	
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		
		AddNew = GGlobal.MNumCounter.AddNew(Me, GCommit)
		
	End Function
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		
		Update = GGlobal.MNumCounter.Update(Me, GCommit)
		
	End Function
	
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
		
		Find = GGlobal.MNumCounter.Find(CompanyCode, Code, Me)
		
	End Function
	
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		
		Delete = GGlobal.MNumCounter.Delete(Me, GCommit)
		
	End Function
	
	Public Function SetNextValue() As Boolean
		
		SetNextValue = GGlobal.MNumCounter.SetNextValue(Me)
		
	End Function
	
	Public Function GetCurrentValue(ByRef CurrentValue As String) As Boolean
		
		GetCurrentValue = GGlobal.MNumCounter.GetCurrentValue(Me, CurrentValue)
		
	End Function
	
	''' <summary>
	''' A null EndValue means no limit, so the result stays False and the module is not called.
	''' Otherwise the current, end and step values are compared by GGlobal.MNumCounter.
	''' </summary>
	Public Function IsExceeded() As Boolean
		
		If Not mvarEndValue.DoubleIsNull Then
			IsExceeded = GGlobal.MNumCounter.IsCurrentValueExceeded(mvarCurrentValue.Value, mvarEndValue.Value, mvarStepValue.Value)
		End If
		
	End Function
End Class
