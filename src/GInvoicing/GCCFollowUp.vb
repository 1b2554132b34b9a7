Option Strict Off
Option Explicit On
''' <summary>
''' The follow-up of a contract customer for one invoice type: the date up to which it is invoiced
''' (ContractCustomerFollowUp), and per group the same date (CCFollowUpGroup). Storage is done by
''' GGlobal.MFollowUp.
''' </summary>
Public Class GCCFollowUp
    Public CompanyCode As New GBasic.GBString
    Public ContractCustomerCompanyCode As New GBasic.GBString
    Public ContractCustomerCode As New GBasic.GBString
    Public IType As GDeclaration.EInvoiceType
    Public LastInvoiceDate As New GBasic.GBDate

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Return MFollowUp.AddNewCCFollowup(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Return MFollowUp.UpdateCCFollowup(Me, GCommit)
    End Function

    Public Function FindLastInvoiceDate(ByRef Group As GData.GGroup, ByRef LDate As GBasic.GBDate) As Boolean
        Return MFollowUp.FindLastInvoiceDate(Me, Group, LDate)
    End Function

    Public Function LinkGroup(ByRef Group As GData.GGroup, ByRef LDate As GBasic.GBDate, ByRef GCommit As Boolean) As Boolean
        Return MFollowUp.LinkGroup(Me, Group, LDate, GCommit)
    End Function

    Public Function UpdateLinkGroup(ByRef Group As GData.GGroup, ByRef LDate As GBasic.GBDate, ByRef GCommit As Boolean) As Boolean
        Return MFollowUp.UpdateLinkGroup(Me, Group, LDate, GCommit)
    End Function
End Class
