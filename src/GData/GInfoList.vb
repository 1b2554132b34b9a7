Option Strict Off
Option Explicit On

''' <summary>
''' A list of values offered for a more-info (InfoList), whose items are GInfoListItem. Records are
''' stored through GGlobal.MMoreInfo.
''' </summary>
Public Class GInfoList

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public Type As GDeclaration.EInfoListType
    Public ExternalRef As New GBasic.GBString

    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("InfoList", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' The items of the system list of this type (GGData.GetSystemInfoList), of the company and its
    ''' configuration suppliers.
    ''' </summary>
    Public Shared Function MakeSystemItemList(ByVal Company As GCompany, ByVal Type As GDeclaration.EInfoListType) As GBasic.GItemList
        Dim SystemList As GBasic.GCodeAndCompany = GGlobal.GDI.GetSystemInfoList(Type)
        Return GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, Company.IsOtherConfigSuppliers, "InfoListItem", "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(True) & " AND InfoList_Code" & New GBasic.GBString(SystemList.Code).VBtoSQLEgal)
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GInfoList)
        Return GGlobal.MMoreInfo.FindInfoListByExternalRef(ExternalRef)
    End Function

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MMoreInfo.AddNewInfoList(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MMoreInfo.UpdateInfoList(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MMoreInfo.DeleteInfoList(Me, GCommit)
    End Function

    Public Function FindFirstInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean
        Return GGlobal.MMoreInfo.FindFirstInfoListItem(Me, InfoListItem)
    End Function

    Public Function FindNextInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean
        Return GGlobal.MMoreInfo.FindNextInfoListItem(InfoListItem)
    End Function

End Class
