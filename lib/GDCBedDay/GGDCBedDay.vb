''' <summary>
''' The contract module GDCBedDay: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCBedDay
    Inherits GData.GAbstractGDCComponent

    Protected Overrides Function NewContract() As GData.GAbstractGContract
        Return New GContract(Me)
    End Function

    ''' <summary>
    ''' Reads the bed-day terms: the ticket billed per bed-day, whether Saturdays are billed in
    ''' full (SixDays) and the bed-days per day that the contract includes (NumberOfDay).
    ''' </summary>
    Protected Overrides Function FindContractDetail(ByVal Contract As GData.GAbstractGContract) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim C As GContract = Contract
        Dim OK As Boolean = MDB.ExecuteQueryWithResult("SELECT Ticket_Code,Ticket_MinUnit,SixDays,NumberOfDay FROM Contract WHERE CompanyCode=? AND Code=?", rs, Nbr, C.CompanyCode.Value, C.Code.Value)
        If OK And Nbr = 1 Then
            C.Ticket_Code.SQLToVB(rs.rdoColumns("Ticket_Code").Value)
            C.Ticket_minunit.SQLToVB(rs.rdoColumns("Ticket_MinUnit").Value)
            C.SixDays.SQLToVB(rs.rdoColumns("SixDays").Value)
            C.NumberOfDay = IIf(IsDBNull(rs.rdoColumns("NumberOfDay").Value), 0, rs.rdoColumns("NumberOfDay").Value)
        End If
        If rs IsNot Nothing Then rs.Close()
        Return OK
    End Function
End Class

''' <summary>
''' A bed-day contract: the bed-days sold each day beyond NumberOfDay are billed at the price of
''' the ticket Ticket_Code; on SixDays contracts Saturdays are billed in full.
''' </summary>
Public Class GContract
    Inherits GData.GDCContract

    Public Ticket_Code As New GBasic.GBString
    Public Ticket_minunit As New GBasic.GBInteger
    Public SixDays As New GBasic.GBBoolean
    Public NumberOfDay As Integer

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Public Sub New(ByVal Component As GData.GAbstractGDCComponent)
        MyBase.New(Component)
    End Sub
End Class
