' Describes a support type with plain string fields, a media kind and an erase length. Every
' method forwards directly to GGlobal.MPrinting without local validation. Add and update send the
' coder heating array together with the type. The two Find overloads differ by their second
' parameter: a code returns one type, while a MediaKind returns a collection.
Option Strict Off
Option Explicit On

Imports GDevice

Public Class GSupportType
    Public CompanyCode As String
    Public Code As String
    Public Label As String
    Public Kind As GDevice.MediaKind
    Public EraseLength As Integer

    ''' <summary>
    ''' Unlike GSupport, nothing is checked here; the result is exactly what AddNewSupportType
    ''' returns.
    ''' </summary>
    Public Function AddNew(ByVal coderHeatings() As GCoderHeating, ByVal GCommit As Boolean) As Boolean
        AddNew = GGlobal.MPrinting.AddNewSupportType(Me, coderHeatings, GCommit)
    End Function

    Public Function Update(ByVal coderHeatings() As GCoderHeating, ByVal GCommit As Boolean) As Boolean
        Update = GGlobal.MPrinting.UpdateSupportType(Me, coderHeatings, GCommit)
    End Function

    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = GGlobal.MPrinting.DeleteSupportType(Me, GCommit)
    End Function

    Public Function FindAllCoderHeatings() As GCoderHeating()
        FindAllCoderHeatings = GGlobal.MPrinting.FindAllCoderHeating(CompanyCode, Code)
    End Function

    ''' <summary>
    ''' Builds the key from this type's own Code and CompanyCode, in that order, and passes the
    ''' caller's family and cash desk alongside it.
    ''' </summary>
    Public Function FindCoderHeating(ByVal CoderFamily As CoderFamily, ByVal cashDesk As GBasic.GCodeAndCompany) As GCoderHeating
        FindCoderHeating = GGlobal.MPrinting.FindCoderHeating(New GBasic.GCodeAndCompany(Code, CompanyCode), CoderFamily, cashDesk)
    End Function

    ''' <summary>
    ''' A String second argument selects this overload, which GSupport.MediaKind uses; passing a
    ''' MediaKind selects the collection overload below.
    ''' </summary>
    Public Shared Function Find(ByVal CompanyCode As String, ByVal Code As String) As GSupportType
        Find = GGlobal.MPrinting.FindSupportType(CompanyCode, Code)
    End Function

    Public Shared Function Find(ByVal CompanyCode As String, ByVal Kind As MediaKind) As GBasic.GGenericCollection(Of GSupportType)
        Find = GGlobal.MPrinting.FindSupportTypeByKind(CompanyCode, Kind)
    End Function

    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("SupportType", Company, WithSuppliers)
    End Function
End Class
