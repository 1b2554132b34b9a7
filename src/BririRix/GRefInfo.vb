''' <summary>
''' Record describing one reference-info entry, filled by the constructor or by Find through
''' GGlobal.MRefInfo.
''' </summary>
Friend Class GRefInfo
	
	Public Code As Short
	''' <summary>
	''' Stored as Byte although the constructor takes an EDataType, which is narrowed on assignment.
	''' </summary>
	Public DataType As Byte
	Public Flag As Short
	Public Translatable As Boolean
	Public Label As String
	
	
	Public Sub New()
		MyBase.New()
	End Sub
	
	Public Sub New(ByVal Code As GDeclaration.ERefInfoCode, ByVal DataType As GDeclaration.EDataType, ByVal Flag As Short, ByVal Translatable As Boolean, ByVal Label As String)
		Me.Code = Code
		Me.DataType = DataType
		Me.Flag = Flag
		Me.Translatable = Translatable
		Me.Label = Label
	End Sub
	
	''' <summary>
	''' Field-by-field copy built with the five-value constructor.
	''' </summary>
	Public Function Clone() As GRefInfo
		Dim RefInfo As GRefInfo
		
		RefInfo = New GRefInfo(Me.Code, Me.DataType, Me.Flag, Me.Translatable, Me.Label)
		
		Clone = RefInfo
	End Function
	
	Public Function Find(ByRef Code As GDeclaration.ERefInfoCode) As Boolean
		
		Find = GGlobal.MRefInfo.Find(Code, Me)
		
	End Function
	
	''' <summary>
	''' True only for the amount and numeric data types.
	''' </summary>
	Public Function IsNumeric() As Boolean
		
		IsNumeric = (DataType = GDeclaration.EDataType.EDTAmount Or DataType = GDeclaration.EDataType.EDTNum)
		
	End Function
	
End Class
