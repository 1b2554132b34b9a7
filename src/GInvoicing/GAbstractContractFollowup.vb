Option Strict Off
Option Explicit On
''' <summary>
''' The follow-up of one contract customer, the base of each contract type's follow-up (the
''' GContractFollowup of GICBedDay, GICReservation, GICRide). GGInvoicing.Generate fills the totals
''' and details below (they only grow, so a follow-up is generated once); the contract type builds,
''' calculates and validates its invoices.
''' </summary>
Public MustInherit Class GAbstractContractFollowup
    Public ContractCustomer As New GData.GContractCustomer
    ''' <summary>
    ''' The invoice groups of the company that the contract customer is not linked to, keyed by code.
    ''' </summary>
    Public GroupOut As New GBasic.GCollectionGBString
    Public TurnOver As New GBasic.GBDouble
    Public TurnOverEUR As New GBasic.GBDouble
    Public TurnOverInvoice As New GBasic.GBDouble
    Public TurnOverDetails As New GCollectionGTurnOverDetail
    Public SalePayment As New GBasic.GBDouble
    Public SalePaymentEUR As New GBasic.GBDouble
    Public SalePaymentInvoice As New GBasic.GBDouble
    Public PaymentDetails As New GCollectionGPaymentDetail
    Public TermPayment As New GBasic.GBDouble
    Public TermPaymentEUR As New GBasic.GBDouble
    Public TermPaymentDetails As New GCollectionGPaymentDetail
    Public InvoiceRest As New GBasic.GBDouble
    Public InvoiceRestEUR As New GBasic.GBDouble

    Public MustOverride Function Generate() As Boolean
    Public MustOverride Function AddNewInvoice(ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Inv As GBasic.GBDate, ByRef Group As GData.GGroup, ByRef InvoiceVouchers As GBasic.GCollectionGBString, ByRef IDateMode As GDeclaration.EIDateMode, ByRef NbInvoice As Short) As Boolean
    Public MustOverride Function CalculateInvoice(ByRef Invoice As GInvoice, ByRef WithPersist As Boolean, ByRef IGlobal As Boolean) As Boolean
    Public MustOverride Function CalculateMoreInvoiceDetail(ByRef Invoice As GInvoice, ByRef n As Short) As Boolean
    Public MustOverride Function ValidateInvoice(ByRef Invoice As GInvoice, ByRef GCommit As Boolean) As Boolean

    ''' <summary>
    ''' Fills GroupOut from the contract customer's company: its invoice groups that the customer
    ''' is not linked to.
    ''' </summary>
    Public Function GetGroupOut() As Boolean
        Dim Codes As String() = ContractCustomer.GetInvoiceGroups()
        If Codes Is Nothing Then Return False
        GroupOut = New GBasic.GCollectionGBString
        For Each Code As String In Codes
            If Not GroupOut.ExistItem(Code) Then GroupOut.Add(New GBasic.GBString(Code), Code)
        Next
        Return True
    End Function
End Class
