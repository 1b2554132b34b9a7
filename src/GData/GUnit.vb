Option Strict Off
Option Explicit On

''' <summary>
''' A unit of use of a ticket (Unit): a number of reference units (days, hours, ...). Records are
''' stored through GGlobal.MTicket.
''' </summary>
Public Class GUnit

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public RefUnit As GDeclaration.ERefUnit
    Public NumberOfRefUnit As New GBasic.GBLong
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate
    Public ExternalRef As New GBasic.GBString

    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("Unit", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemListWithoutCode("Unit", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Label lookup order: the expected language, then the default language, then the unit's own
    ''' Label tagged with the default language. False when none of these is found.
    ''' </summary>
    Public Overloads Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim Unit As New GUnit
        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        ElseIf GGlobal.GDI.FindUnit(CompanyCode, Code, Unit) Then
            Label.Label = Unit.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function

    Public Overloads Shared Function FindBestLabel(ByVal Unit As GUnit, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        FindBestLabel = New GLabelView()
        If Not FindBestLocalizedLabel(Unit.CompanyCode, Unit.Code, ExpectedLanguage, FindBestLabel) Then
            FindBestLabel.Label = Unit.Label.Value
            FindBestLabel.Language = GGlobal.GDI.DefaultLanguage
        End If
    End Function

    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Return MLocalizedLabel.Find(CompanyCode, Code, 0, ExpectedLanguage, GDeclaration.ELocalizationObjectType.EUnit, Label) OrElse
            (ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso MLocalizedLabel.Find(CompanyCode, Code, 0, GGlobal.GDI.DefaultLanguage, GDeclaration.ELocalizationObjectType.EUnit, Label))
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GUnit)
        Return GGlobal.MTicket.FindUnitByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Both dates are stamped with the current time before the row is written.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        InsertDate.Value = Now
        UpdateDate.Value = InsertDate.Value
        Return GGlobal.MTicket.AddNewUnit(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        UpdateDate.Value = Now
        Return GGlobal.MTicket.UpdateUnit(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicket.DeleteUnit(Me, GCommit)
    End Function

    Public Function GetAllTickets() As GCollectionGTicket
        Return GGlobal.MTicket.GetAllTicketsFromCategory(Me)
    End Function

End Class
