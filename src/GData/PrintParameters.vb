''' <summary>
''' The heating settings of one coding on a Coder Unlimited (see GDevice.CoderFamily for their
''' ranges): print strobe (HeatingTime), erase strobe, fast erase strobe, head pressure and erase
''' length, and whether the ticket is metamorphosed (printed and erased in one pass).
''' </summary>
Public Class PrintParameters
    Public ReadOnly Metamorphosis As Boolean
    Public ReadOnly HeatingTime As Integer
    Public ReadOnly EraseTime As Integer
    Public ReadOnly FastEraseTime As Integer
    Public ReadOnly Pressure As Integer
    Public ReadOnly EraseLength As Integer

    Public Sub New(ByVal Metamorphosis As Boolean, ByVal HeatingTime As Integer, ByVal EraseTime As Integer, ByVal FastEraseTime As Integer, ByVal Pressure As Integer, ByVal EraseLength As Integer)
        Me.Metamorphosis = Metamorphosis
        Me.HeatingTime = HeatingTime
        Me.EraseTime = EraseTime
        Me.FastEraseTime = FastEraseTime
        Me.Pressure = Pressure
        Me.EraseLength = EraseLength
    End Sub
End Class
