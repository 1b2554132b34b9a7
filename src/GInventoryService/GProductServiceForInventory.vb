' Inventory product service that first applies GProductService's rights and then checks the
' cashier behind the login. Every function requires the cashier's "SGDTicket" permission. Display
' options, object counts and all object functions also require "SGDTicketUpd". Refusals from the
' permission check use GetExceptionString, while other refusals use messages from domain 31.
Imports Torvozo.Services
Imports Torvozo.ConfiguratorServices

Public Class GProductServiceForInventory
    Inherits ProductService

    Private Enum LocalizationEnum
        NullLoginIsNotAllowed = 0
        NullProductIsNotAllowed = 1
        ObjectManagementFunctionNotAllowed = 3
    End Enum

    ''' <summary>
    ''' Messages for this class come from domain 31.
    ''' </summary>
    Private Const _cLocalizationDomain As Integer = 31
    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, localizationNumber)
    End Function

#Region "Constructor"

    Private Shared _myInstance As GProductServiceForInventory

    Public Shared ReadOnly Property MyInstance() As GProductServiceForInventory
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GProductServiceForInventory()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
    End Sub

#End Region

#Region "ProductService Members"

#Region "Ids"


#End Region
#Region "Logical Rights"

    ''' <summary>
    ''' Refusals from GProductService are returned unchanged. Limitation, refresh and filter
    ''' functions then need only "SGDTicket". For example, TotalObjectsNumberRequired also needs
    ''' "SGDTicketUpd", and otherwise it is refused with GetExceptionString.
    ''' </summary>
    Public Overrides Function GetObjectPadRight(login As LoginView, [function] As ObjectPadFunctionEnum) As ValidationView
        Dim validation As ValidationView = GProductService.MyInstance.GetObjectPadRight(login, [function])
        If Not validation Is Nothing AndAlso Not validation.Value Then
            Return validation
        End If
        If login Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        End If
        Dim currentCashier As GData.GCashier = GetGCashier(login.UserId)
        ' The cashier is found by the login's user id. A missing cashier, or one without
        ' "SGDTicket", is refused before the function is examined.
        If currentCashier Is Nothing OrElse Not currentCashier.Allow("SGDTicket") Then
            Return New ValidationView(False, GetExceptionString())
        End If
        Select Case [function]
            Case ObjectPadFunctionEnum.LimitationProvided, ObjectPadFunctionEnum.RefreshProvided, ObjectPadFunctionEnum.FilterSetProvided
                Return New ValidationView(True)
            Case ObjectPadFunctionEnum.DisplayOptionsSetProvided, ObjectPadFunctionEnum.FilteredObjectsNumberRequired, ObjectPadFunctionEnum.TotalObjectsNumberRequired
                If Not currentCashier.Allow("SGDTicketUpd") Then
                    Return New ValidationView(False, GetExceptionString())
                End If
                Return New ValidationView(True)
            Case Else
                Return New ValidationView(False, FindMessage(LocalizationEnum.ObjectManagementFunctionNotAllowed))
        End Select
    End Function

    ''' <summary>
    ''' Refusals from GProductService are returned unchanged. A login and a product are required,
    ''' and the cashier must hold both "SGDTicket" and "SGDTicketUpd". Only then are Display, Update
    ''' and Delete granted.
    ''' </summary>
    Public Overrides Function GetObjectRight(login As LoginView, shortObject As ShortView, [function] As ObjectFunctionEnum) As ValidationView
        Dim validation As ValidationView = GProductService.MyInstance.GetObjectRight(login, shortObject, [function])
        If Not validation Is Nothing AndAlso Not validation.Value Then
            Return validation
        End If
        If login Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullLoginIsNotAllowed))
        End If
        If shortObject Is Nothing Then
            Return New ValidationView(False, FindMessage(LocalizationEnum.NullProductIsNotAllowed))
        End If
        Dim currentCashier As GData.GCashier = GetGCashier(login.UserId)
        If currentCashier Is Nothing OrElse Not currentCashier.Allow("SGDTicket") OrElse Not currentCashier.Allow("SGDTicketUpd") Then
            Return New ValidationView(False, GetExceptionString())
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
