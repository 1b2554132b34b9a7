Option Strict Off
Option Explicit On

''' <summary>
''' A validity category of tickets (Validity), per usage. Records are stored through GGlobal.MTicket;
''' labels in other languages live in MLocalizedLabel under the company, code and usage.
''' </summary>
Public Class GValidity

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public Usage As Integer
    Public SortOrder As Long
    Public RefUnit As GDeclaration.ERefUnit
    Public NumberOfRefUnit As New GBasic.GBLong
    Public ExternalRef As New GBasic.GBString

    ''' <summary>
    ''' Label lookup order: the expected language, then the default language, then the validity's
    ''' own Label tagged with the default language. False when none of these is found.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Integer, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim Validity As New GValidity
        If MLocalizedLabel.Find(CompanyCode, Code, Usage, ExpectedLanguage, GDeclaration.ELocalizationObjectType.EValidity, Label) Then
            Return True
        ElseIf ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso MLocalizedLabel.Find(CompanyCode, Code, Usage, GGlobal.GDI.DefaultLanguage, GDeclaration.ELocalizationObjectType.EValidity, Label) Then
            Return True
        ElseIf GGlobal.GDI.FindValidity(CompanyCode, Code, Usage, Validity) Then
            Label.Label = Validity.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The label in the expected language, else in the default language, else the validity's own
    ''' Label tagged with the default language.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal Validity As GValidity, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        FindBestLabel = New GLabelView()
        If Not MLocalizedLabel.Find(Validity.CompanyCode, Validity.Code, Validity.Usage, ExpectedLanguage, GDeclaration.ELocalizationObjectType.EValidity, FindBestLabel) AndAlso
           Not (ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso MLocalizedLabel.Find(Validity.CompanyCode, Validity.Code, Validity.Usage, GGlobal.GDI.DefaultLanguage, GDeclaration.ELocalizationObjectType.EValidity, FindBestLabel)) Then
            FindBestLabel.Label = Validity.Label.Value
            FindBestLabel.Language = GGlobal.GDI.DefaultLanguage
        End If
    End Function

    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Usage As Integer) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, Code, Usage, GDeclaration.ELocalizationObjectType.EValidity)
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GValidity)
        Return GGlobal.MTicket.FindValidityByExternalRef(ExternalRef)
    End Function

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicket.AddNewValidity(Me, GCommit)
    End Function

    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicket.UpdateValidity(Me, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Return GGlobal.MTicket.DeleteValidity(Me, GCommit)
    End Function

    Public Function GetAllTickets() As GCollectionGTicket
        Return GGlobal.MTicket.GetAllTicketsFromCategory(Me)
    End Function

    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(CompanyCode, Code, Usage, GDeclaration.ELocalizationObjectType.EValidity, GCommit)
    End Function

    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(CompanyCode, Code, Usage, GDeclaration.ELocalizationObjectType.EValidity, Language, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(CompanyCode, Code, Usage, LabelView, GDeclaration.ELocalizationObjectType.EValidity, GCommit)
    End Function

End Class
