''' <summary>
''' A family of ticket coders and the ranges of its heating settings (print and erase strobe,
''' pressure), as the heating screens of 031 and 044 read them. Only the shared instances below
''' exist; Value is the number stored in the CoderHeating table. The ranges are not given by the
''' code: strobes take 50 to 150 (default 100), the example in 031's comment; pressure 1 to 9.
''' </summary>
Public Class CoderFamily
    Public Shared ReadOnly Coder370TX As New CoderFamily(GDeclaration.CoderFamilyEnum.cf370TX, Nothing)
    Public Shared ReadOnly CoderUnlimited As New CoderFamily(GDeclaration.CoderFamilyEnum.cfLynx, New CoderSetting(1, 9, 5))

    Public ReadOnly Value As GDeclaration.CoderFamilyEnum
    Public ReadOnly PrintStrobe As New CoderSetting(50, 150, 100)
    Public ReadOnly FastPrintStrobe As New CoderSetting(50, 150, 100)
    Public ReadOnly EraseStrobe As New CoderSetting(50, 150, 100)
    Public ReadOnly FastEraseStrobe As New CoderSetting(50, 150, 100)
    ''' <summary>Nothing for a family without a pressure setting.</summary>
    Public ReadOnly Pressure As CoderSetting

    Private Sub New(ByVal value As GDeclaration.CoderFamilyEnum, ByVal pressure As CoderSetting)
        Me.Value = value
        Me.Pressure = pressure
    End Sub

    Public Function ToSQL() As String
        Return CStr(CInt(Value))
    End Function

    Public Shared Function FromSQL(ByVal value As Object) As CoderFamily
        If CInt(value) = GDeclaration.CoderFamilyEnum.cfLynx Then Return CoderUnlimited
        Return Coder370TX
    End Function

    Public Overrides Function ToString() As String
        Return Value.ToString()
    End Function
End Class

''' <summary>The range and default of one heating setting of a coder family.</summary>
Public Class CoderSetting
    Public ReadOnly MinValue As Integer
    Public ReadOnly MaxValue As Integer
    Public ReadOnly DefaultValue As Integer

    Public Sub New(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal defaultValue As Integer)
        Me.MinValue = minValue
        Me.MaxValue = maxValue
        Me.DefaultValue = defaultValue
    End Sub
End Class
