''' <summary>
''' The contract module GDCRide: its contracts are rows of the table Contract of its own database
''' (GData.GAbstractGDCComponent).
''' </summary>
Public Class GGDCRide
    Inherits GData.GAbstractGDCComponent

    Protected Overrides Function NewContract() As GData.GAbstractGContract
        Return New GContract(Me)
    End Function

    ''' <summary>
    ''' Reads the ride terms: how rides are counted (InvoiceMode) and, from ContractPriceGroupLink,
    ''' the invoicing price group (IPriceGroup) that values each sale price group (RPriceGroup).
    ''' </summary>
    Protected Overrides Function FindContractDetail(ByVal Contract As GData.GAbstractGContract) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim C As GContract = Contract
        Dim OK As Boolean = MDB.ExecuteQueryWithResult("SELECT InvoiceMode FROM Contract WHERE CompanyCode=? AND Code=?", rs, Nbr, C.CompanyCode.Value, C.Code.Value)
        If OK And Nbr = 1 Then
            If Not IsDBNull(rs.rdoColumns("InvoiceMode").Value) Then C.InvoiceMode = rs.rdoColumns("InvoiceMode").Value
        End If
        If rs IsNot Nothing Then rs.Close()
        If OK Then OK = MDB.ExecuteQueryWithResult("SELECT IPriceGroup_CompanyCode,IPriceGroup_Code,RPriceGroup_CompanyCode,RPriceGroup_Code FROM ContractPriceGroupLink WHERE CompanyCode=? AND Contract_Code=?", rs, Nbr, C.CompanyCode.Value, C.Code.Value)
        If OK Then
            C.Links.Clear()
            Do While Not rs.EOF
                Dim Link As New GBasic.GCodeAndCompany
                Link.CompanyCode = Trim(rs.rdoColumns("IPriceGroup_CompanyCode").Value & "")
                Link.Code = Trim(rs.rdoColumns("IPriceGroup_Code").Value & "")
                C.Links.Add(Link, Trim(rs.rdoColumns("RPriceGroup_CompanyCode").Value & "") & vbTab & Trim(rs.rdoColumns("RPriceGroup_Code").Value & ""))
                rs.MoveNext()
            Loop
            rs.Close()
        End If
        Return OK
    End Function

    ''' <summary>
    ''' The sale price groups of the contract (ContractPriceGroup).
    ''' </summary>
    Friend Function GetSalePriceGroupeList(ByVal Contract As GContract, ByRef PGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        PGList = New GBasic.GCollectionGCodeAndCompany
        Dim OK As Boolean = MDB.ExecuteQueryWithResult("SELECT PriceGroup_CompanyCode,PriceGroup_Code FROM ContractPriceGroup WHERE CompanyCode=? AND Contract_Code=?", rs, Nbr, Contract.CompanyCode.Value, Contract.Code.Value)
        If OK Then
            Do While Not rs.EOF
                Dim PG As New GBasic.GCodeAndCompany
                PG.CompanyCode = Trim(rs.rdoColumns("PriceGroup_CompanyCode").Value & "")
                PG.Code = Trim(rs.rdoColumns("PriceGroup_Code").Value & "")
                PGList.Add(PG)
                rs.MoveNext()
            Loop
            rs.Close()
        End If
        Return OK
    End Function
End Class

''' <summary>
''' A ride contract: rides sold in its sale price groups are billed at the prices of the invoicing
''' (valorisation) price group linked to each of them.
''' </summary>
Public Class GContract
    Inherits GData.GDCContract

    Public InvoiceMode As GSDControl.IRide.RideForInvoicingModeEnum
    ' The invoicing price group of each sale price group, keyed by "company<Tab>code" of the sale group.
    Friend Links As New Microsoft.VisualBasic.Collection

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Public Sub New(ByVal Component As GData.GAbstractGDCComponent)
        MyBase.New(Component)
    End Sub

    Public Overrides Function GetSalePriceGroupeList(ByRef PGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        Return CType(Component, GGDCRide).GetSalePriceGroupeList(Me, PGList)
    End Function

    ''' <summary>
    ''' The invoicing price groups of the contract.
    ''' </summary>
    Public Function ValPriceGroup() As GBasic.GCollectionGCodeAndCompany
        ValPriceGroup = New GBasic.GCollectionGCodeAndCompany
        For Each Link As GBasic.GCodeAndCompany In Links
            ValPriceGroup.Add(Link)
        Next
    End Function

    ''' <summary>
    ''' The invoicing price group of a sale price group, Nothing when it has none.
    ''' </summary>
    Public Function ValorisationPriceGroup(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GBasic.GCodeAndCompany
        Dim Key As String = Trim(CompanyCode.Value) & vbTab & Trim(Code.Value)
        If Links.Contains(Key) Then Return Links(Key)
        Return Nothing
    End Function
End Class
