Option Strict Off
Option Explicit On

''' <summary>
''' A kind of ticket group (GroupType). Group types have no company and are shared by all
''' companies; an exclusive type lets a ticket be in one group of that type only.
''' </summary>
Public Class GGroupType

    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public Exclusive As New GBasic.GBBoolean

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicketGroup.AddNewGroupType(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicketGroup.UpdateGroupType(Me, GCommit)
    End Function

End Class
