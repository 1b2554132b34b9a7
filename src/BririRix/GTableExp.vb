''' <summary>
''' Describes one table export and its settings, and passes running, persistence and lookup to
''' GGlobal.MTableExp with itself as argument. The settings cover export type, working-date mode,
''' offset, line and limit codes, section tags and head-line type. WorkingDate starts at EWDNone, so
''' NeedDates is False until another mode is set. Trace writes a line tagged with the export's code
''' to the trace file, and Show opens the editing form modally.
''' </summary>
Public Class GTableExp
	Private mvarCompanyCode As New GBasic.GBString
	Private mvarCode As New GBasic.GBString
	Private mvarLabel As New GBasic.GBString
	Private mvarTypeExp As GDeclaration.EExportType
	Private mvarWorkingDate As GDeclaration.EWorkingDate
	Private mvarOffset As Short
	Private mvarLine_Code As New GBasic.GBString
	Private mvarLimit_Code As New GBasic.GBString
	Private mvarStartSectionTag As New GBasic.GBString
	Private mvarEndSectionTag As New GBasic.GBString
	''' <summary>
	''' Held as a Byte but exposed by HeadLineType as GDeclaration.EHeadLineType, so assigned values
	''' are narrowed to a byte.
	''' </summary>
	Private mvarHeadLineType As Byte
	
	Public NumOrder As Short
	
	''' <summary>
	''' Replaces the field with the passed object, as do Line_Code, Limit_Code and both section
	''' tags. Code and Label instead copy only the Value into their existing GBString.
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
	
	Public Property TypeExp() As GDeclaration.EExportType
		Get
			TypeExp = mvarTypeExp
		End Get
		Set(ByVal Value As GDeclaration.EExportType)
			mvarTypeExp = Value
		End Set
	End Property
	
	Public Property WorkingDate() As GDeclaration.EWorkingDate
		Get
			WorkingDate = mvarWorkingDate
		End Get
		Set(ByVal Value As GDeclaration.EWorkingDate)
			mvarWorkingDate = Value
		End Set
	End Property
	
	Public Property Offset() As Short
		Get
			Offset = mvarOffset
		End Get
		Set(ByVal Value As Short)
			mvarOffset = Value
		End Set
	End Property
	
	Public Property Line_Code() As GBasic.GBString
		Get
			Line_Code = mvarLine_Code
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarLine_Code = Value
		End Set
	End Property
	
	Public Property Limit_Code() As GBasic.GBString
		Get
			Limit_Code = mvarLimit_Code
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarLimit_Code = Value
		End Set
	End Property
	
	Public Property StartSectionTag() As GBasic.GBString
		Get
			StartSectionTag = mvarStartSectionTag
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarStartSectionTag = Value
		End Set
	End Property
	
	Public Property EndSectionTag() As GBasic.GBString
		Get
			EndSectionTag = mvarEndSectionTag
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarEndSectionTag = Value
		End Set
	End Property
	
	Public Property HeadLineType() As GDeclaration.EHeadLineType
		Get
			HeadLineType = mvarHeadLineType
		End Get
		Set(ByVal Value As GDeclaration.EHeadLineType)
			mvarHeadLineType = Value
		End Set
	End Property
	
	
	Public Function Run() As Boolean
		
		Run = GGlobal.MTableExp.Run(Me)
		
	End Function
	
	''' <summary>
	''' The trace line is indented two spaces and holds a localized object name, the code and s. It
	''' is written at the ETLTableExp trace level.
	''' </summary>
	Public Sub Trace(ByRef s As String)
		
		GGlobal.TraceFile.TraceLine("  " & GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, 2) & " " & mvarCode.Value & " - " & s, GDeclaration.ETraceLevel.ETLTableExp)
		
	End Sub

	Public Sub Show()
        Dim frmTableExp As frmTableExp
        frmTableExp = New frmTableExp
		frmTableExp.TableExp = Me
		frmTableExp.ShowDialog()
	End Sub

	''' <summary>
	''' Moves frmMain to Top -500000 while the modal form is open, then restores the saved Top. For
	''' example, a main form at Top 120 returns to 120 after the dialog closes.
	''' </summary>
	Public Sub Show(ByVal frmMain As System.Windows.Forms.Form)
		Dim j As Integer
		
		j = frmMain.Top
		frmMain.Top = -500000
		Show()
		frmMain.Top = j
	End Sub
	
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		
		AddNew = GGlobal.MTableExp.AddNew(Me, GCommit)
		
	End Function
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		
		Update = GGlobal.MTableExp.Update(Me, GCommit)
		
	End Function
	
	Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
		
		Find = GGlobal.MTableExp.Find(CompanyCode, Code, Me)
		
	End Function
	
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		
		Delete = GGlobal.MTableExp.Delete(Me, GCommit)
		
	End Function
	
	''' <summary>
	''' True for every working-date mode except EWDNone.
	''' </summary>
	Public Function NeedDates() As Boolean
		
		NeedDates = (mvarWorkingDate <> GDeclaration.EWorkingDate.EWDNone)
		
	End Function
	
	Private Sub Class_Initialize_Renamed()
		mvarWorkingDate = GDeclaration.EWorkingDate.EWDNone
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class
