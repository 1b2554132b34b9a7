''' <summary>
''' Plain record of a reference criterion's code, data type and two flags, filled either by the
''' four-value constructor or by Find through GGlobal.MRefCriteria.
''' </summary>
Friend Class GRefCriteria
	Public Code As Short
	Public DataType As GDeclaration.EDataType
	Public Flag As Short
	Public ComparisonFlag As Short
	
	Public Sub New()
		MyBase.New()
	End Sub
	
	Public Sub New(ByVal Code As Short, ByVal DataType As GDeclaration.EDataType, ByVal Flag As Short, ByVal ComparisonFlag As Short)
		Me.Code = Code
		Me.DataType = DataType
		Me.Flag = Flag
		Me.ComparisonFlag = ComparisonFlag
	End Sub
	
	Public Function Find(ByRef Code As GDeclaration.ERefCriteria) As Boolean
		
		Find = GGlobal.MRefCriteria.Find(Code, Me)
		
	End Function
End Class
