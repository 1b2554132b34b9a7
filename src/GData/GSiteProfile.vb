Option Strict Off
Option Explicit On

''' <summary>
''' A site profile (SiteProfile): the shared data folder, the CRM photo folder and, per database,
''' the server that the cash desks of the site use (SiteProfileItem).
''' </summary>
Public Class GSiteProfile

    Public Code As String = ""
    Public Label As String = ""
    Public CRMPhotoPath As String = ""
    Public SharedDataPath As String = ""
    Public Items As New List(Of GSiteProfileItem)

    Private Shared ReadOnly Manager As New GMSiteProfile

    ''' <summary>
    ''' Returns Nothing when no profile has this code.
    ''' </summary>
    Public Shared Function Find(ByVal Code As String) As GSiteProfile
        Return Manager.FindSiteProfile(Code)
    End Function

    ''' <summary>
    ''' The profile named by the cash desk of this machine (found by its lock key), or Nothing when
    ''' the cash desk is unknown or names no profile.
    ''' </summary>
    Public Shared Function FindProfileOfCurrentCashDesk() As GSiteProfile
        Dim CashDesk As New GCashDesk
        If Not GGlobal.GDI.FindMyLocalCashDesk(GGlobal.GDI.CompanyCode, CashDesk) Then Return Nothing
        If CashDesk.SiteProfileCode.Value = "" Then Return Nothing
        Return Find(CashDesk.SiteProfileCode.Value)
    End Function

    ''' <summary>
    ''' Every site profile, by code.
    ''' </summary>
    Public Shared Function MakeItemList() As GBasic.GItemList
        Return GBasic.GItemList.MakeListCodeOnly(GGlobal.MDB, "SELECT Code, Label FROM SiteProfile ORDER BY Code", "Code", "Label", 5)
    End Function

    Public Function FindItem(ByVal ItemType As GDeclaration.EDatabaseDescriptor) As GSiteProfileItem
        For Each Item As GSiteProfileItem In Items
            If Item.ItemType = ItemType Then Return Item
        Next
        Return Nothing
    End Function

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return Manager.AddNewSiteProfile(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return Manager.UpdateSiteProfile(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return Manager.DeleteSiteProfile(Me, GCommit)
    End Function

End Class

''' <summary>
''' One database of a site profile: where it is served and whether it is used.
''' </summary>
Public Class GSiteProfileItem
    Public ItemType As GDeclaration.EDatabaseDescriptor
    Public Enabled As Boolean
    Public DatabaseType As GDeclaration.EProfileItemDatabaseType
    Public ServerName As String = ""
End Class
