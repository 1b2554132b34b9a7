' Grants or refuses product object-pad functions and per-object functions for a login, answering
' each request with a ValidationView. Refusals that carry a reason take their text from message
' domain 29 through FindMessage. The single instance is created lazily through MyInstance, because
' the constructor is private. The other product services in this document call this instance
' first, before applying their own narrower rules.
Imports Torvozo.Services
Imports Torvozo.ConfiguratorServices

Public Class GProductService
    Inherits ProductService

    Private Enum LocalizationEnum
        NullLoginIsNotAllowed = 0
        NullProductIsNotAllowed = 1
        ObjectManagementFunctionNotAllowed = 3
    End Enum

    ''' <summary>
    ''' Every message lookup in this class uses this domain, and the LocalizationEnum values are the
    ''' message numbers within it.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 29
    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

#Region "Constructor"

    Private Shared _myInstance As GProductService

    Public Shared ReadOnly Property MyInstance() As GProductService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GProductService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
    End Sub

#End Region

#Region "ProductService Members"

#Region "Logical Rights"

    ''' <summary>
    ''' A null login is refused before the function is examined. After that, six pad functions are
    ''' granted. Print and export are refused with no message, and every other function is refused
    ''' with the not-allowed message. For example, PrintProvided gives ValidationView(False) with no
    ''' text.
    ''' </summary>
    Public Overrides Function GetObjectPadRight(login As LoginView, [function] As ObjectPadFunctionEnum) As ValidationView
        If login Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        End If
        Select Case [function]
            Case ObjectPadFunctionEnum.LimitationProvided, ObjectPadFunctionEnum.DisplayOptionsSetProvided, ObjectPadFunctionEnum.FilteredObjectsNumberRequired, ObjectPadFunctionEnum.TotalObjectsNumberRequired, ObjectPadFunctionEnum.FilterSetProvided, ObjectPadFunctionEnum.RefreshProvided
                Return New ValidationView(True)
            Case ObjectPadFunctionEnum.PrintProvided, ObjectPadFunctionEnum.ExportProvided
                Return New ValidationView(False)
            Case Else
                Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
        End Select
    End Function

    ''' <summary>
    ''' Both a login and a product are required, each refused with its own message. Only Display,
    ''' Update and Delete are granted for an existing product.
    ''' </summary>
    Public Overrides Function GetObjectRight(login As LoginView, shortObject As ShortView, [function] As ObjectFunctionEnum) As ValidationView
        If login Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        End If
        If shortObject Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullProductIsNotAllowed))
        End If
        Select Case [function]
            Case ObjectFunctionEnum.Display, ObjectFunctionEnum.Update, ObjectFunctionEnum.Delete
                Return New ValidationView(True)
            Case Else
                Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
        End Select
    End Function

#End Region
#End Region

End Class
