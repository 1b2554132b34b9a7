' Defines the operations a contractor service offers: reading its product catalog and contractor
' data, booking orders, cancelling order and ticket items, blocking and unblocking identifications
' and permissions, checking consumption and online status, and reading permissions and the
' version. Batch operations take an array of request items and return an array of confirmations or
' error records.
Imports GDta
Imports GWSDTACommon
Public Interface IContractorService

    Function GetProductCatalog() As Catalog

    Function GetContractorData() As Contractor

    Function BookOrders(ByVal OrderInformations As OrderInformation()) As OrderConfirmation()

    Function CancelItems(ByVal ItemIdentifiers As ItemIdentifier()) As CancelationError()

    Function CancelTicketItems(ByVal TicketItemIdentifiers As TicketItemIdentifier()) As CancelationError()

    Function BlockIdentifications(ByVal BlockIdentificationCallItems As BlockIdentificationCallItem()) As IdentificationError()

    Function UnblockIdentifications(ByVal Identifications As Identification()) As IdentificationError()

    Function CheckOrderConsumptionStatus(ByVal ConsumptionIdentifierList As ConsumptionIdentifier()) As ConsumptionItem()

    Function CheckOnlineStatus() As AccessLocationItem()

    Function GetPermission(ByVal PermissionSerialNumber As String) As Permission

    ''' <summary>
    ''' Each date comes with its own Boolean flag because Date is a value type and cannot be
    ''' Nothing, so the flag carries whether that bound was given.
    ''' </summary>
    Function GetPermissions(ByVal Identification As Identification, ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As Permission()

    Function BlockPermissions(ByVal BlockPermissionCallItems As BlockPermissionCallItem()) As PermissionError()

    Function UnblockPermissions(ByVal PermissionSerialNumbers As String()) As PermissionError()

    Function GetVersion() As GWSDTACommon.Version
End Interface
