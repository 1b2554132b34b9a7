''' <summary>
''' The contract module GDCReservation: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCReservation
    Inherits GData.GAbstractGDCComponent

    Protected Overrides Function NewContract() As GData.GAbstractGContract
        Return New GContract(Me)
    End Function

    ''' <summary>
    ''' Reads the reservation terms: the kind of contract (resources or groups), the invoicing
    ''' price group of resource bookings, and the price, period and tax code of group bookings.
    ''' </summary>
    Protected Overrides Function FindContractDetail(ByVal Contract As GData.GAbstractGContract) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim C As GContract = Contract
        Dim OK As Boolean = MDB.ExecuteQueryWithResult("SELECT CType,IPriceGroup_CompanyCode,IPriceGroup_Code,Price,Duration,DurationUnit,TaxCode FROM Contract WHERE CompanyCode=? AND Code=?", rs, Nbr, C.CompanyCode.Value, C.Code.Value)
        If OK And Nbr = 1 Then
            If Not IsDBNull(rs.rdoColumns("CType").Value) Then C.CTYPE_Renamed = rs.rdoColumns("CType").Value
            C.IPriceGroup_CompanyCode.SQLToVB(rs.rdoColumns("IPriceGroup_CompanyCode").Value)
            C.IPriceGroup_Code.SQLToVB(rs.rdoColumns("IPriceGroup_Code").Value)
            C.Price.SQLToVB(rs.rdoColumns("Price").Value)
            C.Duration.SQLToVB(rs.rdoColumns("Duration").Value)
            If Not IsDBNull(rs.rdoColumns("DurationUnit").Value) Then C.DurationUnit = rs.rdoColumns("DurationUnit").Value
            C.TaxCode.SQLToVB(rs.rdoColumns("TaxCode").Value)
        End If
        If rs IsNot Nothing Then rs.Close()
        Return OK
    End Function
End Class

''' <summary>
''' A reservation contract: resource bookings are billed at the prices of the invoicing price group
''' (IPriceGroup), group bookings at Price per Duration DurationUnit with the tax TaxCode.
''' </summary>
Public Class GContract
    Inherits GData.GDCContract

    Public CTYPE_Renamed As GDeclaration.EContractType
    Public IPriceGroup_CompanyCode As New GBasic.GBString
    Public IPriceGroup_Code As New GBasic.GBString
    Public Price As New GBasic.GBDouble
    Public Duration As New GBasic.GBInteger
    Public DurationUnit As GDeclaration.ERefUnit
    Public TaxCode As New GBasic.GBString

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Public Sub New(ByVal Component As GData.GAbstractGDCComponent)
        MyBase.New(Component)
    End Sub
End Class
