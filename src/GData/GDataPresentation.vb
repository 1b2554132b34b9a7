' Holds one per-company display setting for a data type: its representation and sort order.
' AddNew, Update and Delete validate the object, then pass it to GGlobal.MDataPresentation. After
' a successful Update or Delete, GDataProxy.ResetDataPresentation is called; this is the same
' proxy that GCustomerType.ToString reads through GetDataPresentation. Find loads the matching row
' into this instance and records an error when no match is found.
Option Strict Off
Option Explicit On

Imports GBasic

Public Class GDataPresentation

    Public Sub New()

    End Sub

    Const MyDomain As EGDDomain = GDeclaration.EGDDomain.EGDDGDataPresentation

    ''' <summary>
    ''' Members take the values 0, 1 and 2 in declaration order, and these are the codes Error.Init
    ''' receives.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryDataType
        ENotFound
    End Enum

    Private _companyCode As New GBasic.GBString
    Public Property CompanyCode() As GBString
        Get
            CompanyCode = _companyCode
        End Get
        Set(ByVal value As GBString)
            _companyCode = value
        End Set
    End Property

    Private _dataType As GDeclaration.EDataType
    Public Property DataType() As EDataType
        Get
            DataType = _dataType
        End Get
        Set(ByVal value As EDataType)
            _dataType = value
        End Set
    End Property


    Private _representation As GDeclaration.ERepresentation
    Public Property Representation() As ERepresentation
        Get
            Representation = _representation
        End Get
        Set(ByVal value As ERepresentation)
            _representation = value
        End Set
    End Property

    Private _sortOrder As GDeclaration.ESortOrder
    Public Property SortOrder() As ESortOrder
        Get
            SortOrder = _sortOrder
        End Get
        Set(ByVal value As ESortOrder)
            _sortOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike Update and Delete, a successful insert is not followed by a GDataProxy reset.
    ''' </summary>
    Public Function AddNew(ByVal commit As Boolean) As Boolean

        AddNew = True
        AddNew = Validate()
        If AddNew Then AddNew = GGlobal.MDataPresentation.AddNew(Me, commit)

    End Function

    Public Function Delete(ByVal commit As Boolean) As Boolean

        Delete = True
        Delete = Validate()
        If Delete Then Delete = GGlobal.MDataPresentation.Delete(Me, commit)
        ' The reset runs only after the validation and the delete both succeed, so a failed delete
        ' leaves GDataProxy untouched.
        If Delete Then GDataProxy.ResetDataPresentation()

    End Function

    Public Function Update(ByVal commit As Boolean) As Boolean

        Update = True
        Update = Validate()
        If Update Then Update = GGlobal.MDataPresentation.Update(Me, commit)
        If Update Then GDataProxy.ResetDataPresentation()

    End Function

    ''' <summary>
    ''' An empty or Nothing company code fails first, with EMandatoryCompanyCode. In each error, the
    ''' info text joins the company code and the data type name with ", ".
    ''' </summary>
    Private Function Validate() As Boolean

        If String.IsNullOrEmpty(CompanyCode.Value) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GDataPresentation", "Validate", CompanyCode.Value & ", " & DataType.ToString, "", 0, "")
            Validate = False
        ElseIf String.IsNullOrEmpty(CInt(DataType)) Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.EMandatoryDataType, GBasic.GDeclaration.EErrorLevel.ELError, "GDataPresentation", "Validate", CompanyCode.Value & ", " & DataType.ToString, "", 0, "")
            Validate = False
        Else
            Validate = True
        End If

    End Function

    ''' <summary>
    ''' The string company code is wrapped in a new GBString for the lookup. On failure, an
    ''' ENotFound error is recorded with "code, type" as its info.
    ''' </summary>
    Public Function Find(ByVal companyCode As String, ByVal dataType As EDataType) As Boolean

        Find = GGlobal.MDataPresentation.Find(New GBString(companyCode), dataType, Me)
        If Not Find Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, EError.ENotFound, GBasic.GDeclaration.EErrorLevel.ELError, "GDataPresentation", "Find", companyCode & ", " & dataType.ToString, "", 0, "")
        End If

    End Function

End Class
