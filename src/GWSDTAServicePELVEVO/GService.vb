' Service overrides for this partner that answer most requests without doing real work. Block and
' unblock calls return one NotSupportedFeature error per input item. Booking confirms every order
' item with OK, and cancellation reports no errors. The online check reports the partner as
' online, and the consumption check reports every identifier as Issued. The single and list
' permission queries log the unsupported message and return Nothing.
Imports GWSDTACommon
Imports GBasic
Imports GDta
Imports GDta.GDTAPersist
Imports GBasic.GMStr
Imports GBasic.GMDate
Imports GBasic.GMText
Imports GBasic.GMIO
Imports GWSDTAService

Public Class GService
    Inherits GWSDTAService.GService

    Public Sub New(session As GWSDTAService.GSession)
        MyBase.New(session)
    End Sub

    ''' <summary>
    ''' Builds one error per serial number, in input order, so the caller can match each error to
    ''' its request; an empty array gives an empty result.
    ''' </summary>
    Protected Overrides Function UnblockPermissions_Implementation(requestId As String, PermissionSerialNumbers() As String) As PermissionError()
        Dim permissionErrorList = New List(Of PermissionError)
        For Each errorItem In PermissionSerialNumbers
            permissionErrorList.Add(New PermissionError(errorItem, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature)))
        Next

        Return permissionErrorList.ToArray
    End Function

    ''' <summary>
    ''' Each error is keyed by the Identification inside the call item, not by the item itself.
    ''' </summary>
    Protected Overrides Function BlockIdentifications_Implementation(requestId As String, Identifications() As BlockIdentificationCallItem) As IdentificationError()
        Dim identificationErrors = New List(Of IdentificationError)
        For Each errorItem In Identifications
            identificationErrors.Add(New IdentificationError(errorItem.Identification, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature)))
        Next

        Return identificationErrors.ToArray
    End Function

    Protected Overrides Function BlockPermissions_Implementation(requestId As String, BlockPermissionCallItems() As BlockPermissionCallItem) As PermissionError()
        Dim permissionErrorList = New List(Of PermissionError)
        For Each errorItem In BlockPermissionCallItems
            permissionErrorList.Add(New PermissionError(errorItem.PermissionSerialNumber, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature)))
        Next

        Return permissionErrorList.ToArray
    End Function

    ''' <summary>
    ''' Every item receives an OK confirmation through SetConfirmations, so a booking never fails at
    ''' this level.
    ''' </summary>
    Protected Overrides Sub BookTicketOrderItems_Implementation(requestId As String, orderId As String, sellerId As String, orderItems As List(Of GDTAPersist.TicketOrderItem))
        For Each item In orderItems
            SetConfirmations(item, GetErrorInfo(ErrorCodeEnum.OK))
        Next
    End Sub

    Protected Overrides Function CancelTicketOrderItem_Implementation(requestId As String, ticketOrderItem As GDTAPersist.TicketOrderItem) As CancelationError()
        ' An empty array means the item is reported as cancelled with no errors.
        Return (New List(Of CancelationError)).ToArray
    End Function

    ''' <summary>
    ''' Returns exactly one location, named by the session partner's company code and flagged True
    ''' (online).
    ''' </summary>
    Protected Overrides Function CheckOnlineStatus_Implementation(requestId As String) As AccessLocationItem()
        Return New List(Of AccessLocationItem) From {
            New AccessLocationItem(session.partner.CompanyCode.Value, True)
        }.ToArray
    End Function

    ''' <summary>
    ''' Produces one item per identifier, in order, copying its ticket item id and reservation id.
    ''' </summary>
    Protected Overrides Function CheckIdentifiersConsumptionStatus_Implementation(requestId As String, identifiers As List(Of GDTAPersist.ConsumptionIdentifier)) As ConsumptionItem()
        Dim result As New List(Of ConsumptionItem)
        For Each identifierItem In identifiers
            ' The status is always Issued (0), whatever the identifier.
            result.Add(New ConsumptionItem(identifierItem.TicketItemId, identifierItem.ReservationId, PermissionStatusEnum.Issued))
        Next
        Return result.ToArray
    End Function

    ''' <summary>
    ''' Logs the NotSupportedFeature message as an Info audit entry; callers must handle a Nothing
    ''' permission.
    ''' </summary>
    Protected Overrides Function GetPermission_Implementation(requestId As String, PermissionSerialNumber As String) As Permission
        session.AddNewAuditLog(LogLevel.Info, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature).ErrorMessage)
        Return Nothing
    End Function
    ''' <summary>
    ''' The identification, date range and OnlyValidOnes arguments are ignored; the result is
    ''' Nothing, not an empty array.
    ''' </summary>
    Protected Overrides Function GetPermissions_Implementation(requestId As String, Identification As Identification, StartDate As Date, StartDateSpecified As Boolean, EndDate As Date, EndDateSpecified As Boolean, OnlyValidOnes As Boolean) As Permission()
        session.AddNewAuditLog(LogLevel.Info, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature).ErrorMessage)
        Return Nothing
    End Function

    ''' <summary>
    ''' The input elements are already Identification values, so each one is used directly as the
    ''' error key.
    ''' </summary>
    Protected Overrides Function UnblockIdentifications_Implementation(requestId As String, Identifications() As Identification) As IdentificationError()
        Dim identificationErrors = New List(Of IdentificationError)
        For Each errorItem In Identifications
            identificationErrors.Add(New IdentificationError(errorItem, GetErrorInfo(ErrorCodeEnum.NotSupportedFeature)))
        Next

        Return identificationErrors.ToArray
    End Function

End Class
