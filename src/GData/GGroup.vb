Option Strict Off
Option Explicit On

''' <summary>
''' A group of tickets of one group type (TGroup), with its ticket links (GroupTicket). Records are
''' stored through GGlobal.MTicketGroup.
''' </summary>
Public Class GGroup

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public GroupType_Code As New GBasic.GBString
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate
    Public ExternalRef As New GBasic.GBString

    ''' <summary>
    ''' The groups of one group type of the company (and of its suppliers when the company's
    ''' configuration includes them).
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal GroupType As GDeclaration.EGroupTypeCode) As GBasic.GItemList
        Dim Query As String = "SELECT Code, CompanyCode, Label FROM TGroup WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(True)
        Query = Query & " AND GroupType_Code" & GGlobal.GDI.GetGroupTypeCode(GroupType).VBtoSQLEgal
        Return GGData.MakeItemList(True, Company.IsOtherConfigSuppliers(), Query, "Code", "CompanyCode", "Label")
    End Function

    ''' <summary>
    ''' Both dates are stamped with the current time before the row is written.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        InsertDate.Value = Now
        UpdateDate.Value = InsertDate.Value
        Return GGlobal.MTicketGroup.AddNewGroup(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        UpdateDate.Value = Now
        Return GGlobal.MTicketGroup.UpdateGroup(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicketGroup.DeleteGroup(Me, GCommit)
    End Function

    Public Function LinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean, Optional ByVal CompanyCode As String = "") As Boolean
        Return GGlobal.MTicketGroup.LinkTicket(Me, Ticket, GCommit, CompanyCode)
    End Function

    Public Function UnLinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean, Optional ByVal CompanyCode As String = "") As Boolean
        Return GGlobal.MTicketGroup.UnLinkTicket(Me, Ticket, GCommit, CompanyCode)
    End Function

    Public Function DeleteAllLink(ByVal GCommit As Boolean, Optional ByVal CompanyCode As String = "") As Boolean
        Return GGlobal.MTicketGroup.DeleteAllLinkGroup(Me, GCommit, CompanyCode)
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GGroup)
        Return GGlobal.MTicketGroup.FindGroupByExternalRef(ExternalRef)
    End Function

    Public Function FindLinkTicket(ByVal Ticket As GTicket) As Boolean
        Return GGlobal.MTicketGroup.FindLinkTicket(Me, Ticket)
    End Function

End Class
