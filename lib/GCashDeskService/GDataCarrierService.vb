Option Explicit On
Option Strict On

''' <summary>
''' Key cards at the cash desk: they are read on the readers of GDevice that read permissions
''' (a printer's key-card reader, through its driver), and the permissions on a card are those the
''' current access control finds for it, shown under one application, the access control's. A card
''' is recycled on its reader's coder; the access control blocks and unblocks it and cancels its
''' permissions.
''' </summary>
Public Class GDataCarrierService
    Inherits DataCarrierService

    Private Enum LocalizationEnum As Integer
        Recycle
        Block
        Unblock
        Cancel
    End Enum

    Private Const _cLocalizationDomain As Integer = 15

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    Private Const _cReadingMediumId As String = "Reader"

    ' The cards read, by their id, and the reader each was read on.
    Private ReadOnly _dataCarriers As New Dictionary(Of String, GKDLibCS.RFDataCarrier)()
    Private ReadOnly _readers As New Dictionary(Of String, Integer)()

    Private Shared _myInstance As GDataCarrierService
    Public Shared ReadOnly Property MyInstance() As GDataCarrierService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GDataCarrierService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The readers of the machine that read permissions, by their reader code.
    ''' </summary>
    Public Overrides Function GetReadingMedia(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.ListAttributeTypeView
        Dim media As New List(Of Torvozo.Services.ListItemView)()
        If GGlobal.MyGDevice.Init() Then
            For Each reader As GDevice.GReader In GDevice.GReader.GetAllReaders()
                If reader.ReaderType.Code = GDevice.GDeclaration.EReaderType.ERDPrinter Then
                    media.Add(New Torvozo.Services.ListItemView(CStr(reader.ReaderCode), reader.ReaderName))
                End If
            Next
        End If
        Return New Torvozo.Services.ListAttributeTypeView(_cReadingMediumId, _cReadingMediumId, Nothing, Torvozo.Services.AttributeValueRestrictionsEnum.Mandatory, media.ToArray(), False, False, Nothing)
    End Function

    ''' <summary>
    ''' Reads the card on the chosen reader and gives it back; the card is known by its number with
    ''' check digit.
    ''' </summary>
    Public Overrides Function ReadDataCarrier(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, medium As Torvozo.Services.AttributeView) As ReadDataCarrierExView
        Dim item As Torvozo.Services.ListItemView = Nothing
        If medium IsNot Nothing Then
            item = TryCast(medium.Value, Torvozo.Services.ListItemView)
        End If
        Dim reader As GDevice.GReader = Nothing
        If item IsNot Nothing AndAlso GGlobal.MyGDevice.Init() Then
            reader = GDevice.GReader.GetReader(CInt(item.Id))
        End If
        If reader Is Nothing Then
            ' With no reader at the desk no device failed: the sales screen says that no card was read.
            Return ReadDataCarrierExView.MakeUnsuccessfulReadWithErrorMessage(If(item Is Nothing, String.Empty, GetExceptionString()), True)
        End If
        reader.ReaderDriver = New GDrvPReader.GGDrvPReader()
        If Not reader.ReaderDriver.Init(reader) Then
            Return ReadDataCarrierExView.MakeUnsuccessfulReadWithErrorMessage(String.Empty, True)
        End If
        Dim readerPermission As GSDControl.IReaderPermission = CType(reader.ReaderDriver, GSDControl.IReaderPermission)
        Dim data As GSDControl.IReaderPermission.ReadPermissionData = readerPermission.ReadPermission(login.CompanyId, GDevice.GDeclaration.EPaperSource.RFReader)
        readerPermission.EndReadPermission(GDevice.GDeclaration.EPaperSource.RFReader)
        If Not data.ReadedOk Then
            Return ReadDataCarrierExView.MakeUnsuccessfulReadWithErrorMessage(data.ErrorStatus, True)
        End If
        Dim id As String = data.RFDataCarrier.Descriptor.ToStringWithLuhnNumber()
        _dataCarriers(id) = data.RFDataCarrier
        _readers(id) = reader.ReaderCode
        Return New ReadDataCarrierExView(New DataCarrierView(id, id))
    End Function

    ''' <summary>
    ''' The card read at the desk is the sale's key card.
    ''' </summary>
    Public Overrides Function UpdateTransactionFromDataCarrier(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView) As Torvozo.Services.ValidationView
        transaction.DataCarrierId = dataCarrier.Id
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The card read at the desk is the current line's: its tickets are sold on it (the sale's
    ''' key card, CTNUM, once written). Without a card (the preferences applied again) the line
    ''' takes the sale's card: the one read in this sale, none in the next sale.
    ''' </summary>
    Public Overrides Function UpdateProductOperationFromDataCarrier(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView) As Torvozo.Services.ValidationView
        productOperation.DataCarrierId = If(dataCarrier Is Nothing, transaction.DataCarrierId, dataCarrier.Id)
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The access control of the cash desk, when it is one that reads permissions from cards.
    ''' </summary>
    Public Overrides Function GetApplications(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView) As DataCarrierApplicationView()
        If Not _dataCarriers.ContainsKey(dataCarrier.Id) OrElse GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            Return Nothing
        End If
        Dim accessControlType As GSDControl.GAccessControl.AccessControlTypeEnum = GSDControl.GAccessControl.CurrentAccessControlType
        Return New DataCarrierApplicationView() {New DataCarrierApplicationView(CStr(CInt(accessControlType)), accessControlType.ToString())}
    End Function

    ''' <summary>
    ''' The permissions the access control finds on the card, each by its id and label.
    ''' </summary>
    Public Overrides Function GetPermissions(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView, application As DataCarrierApplicationView) As DataCarrierPermissionView()
        Dim card As GKDLibCS.RFDataCarrier = Nothing
        If Not _dataCarriers.TryGetValue(dataCarrier.Id, card) OrElse GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            Return Nothing
        End If
        Dim response As GSDControl.PermissionResponseView = GSDControl.GAccessControl.CurrentAccessControl.GetKeycardPermissions(login.CompanyId, card)
        If response Is Nothing OrElse response.Permissions Is Nothing Then
            Return Nothing
        End If
        Dim permissions As New List(Of DataCarrierPermissionView)()
        For Each permission As GSDControl.PermissionView In response.Permissions
            permissions.Add(New DataCarrierPermissionView(permission.Id, permission.Label))
        Next
        Return permissions.ToArray()
    End Function

    ''' <summary>
    ''' The cards are recycled on the readers they are read on.
    ''' </summary>
    Public Overrides Function GetRecyclingMedia(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As Torvozo.Services.ListAttributeTypeView
        Return GetReadingMedia(login, shift, transaction, productOperation)
    End Function

    ''' <summary>
    ''' The card on the reader chosen is recycled by the coder of the reader's printer: the access
    ''' control recycles it, then its layers are deleted. The answer names the cards recycled.
    ''' </summary>
    Public Overrides Function RecycleDataCarriers(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, medium As Torvozo.Services.AttributeView) As Torvozo.Services.ValidationView
        Dim item As Torvozo.Services.ListItemView = Nothing
        If medium IsNot Nothing Then
            item = TryCast(medium.Value, Torvozo.Services.ListItemView)
        End If
        Return Recycle(login.CompanyId, If(item Is Nothing, 0, CInt(item.Id)))
    End Function

    Private Shared Function Recycle(companyCode As String, readerCode As Integer) As Torvozo.Services.ValidationView
        Dim reader As GDevice.GReader = Nothing
        If GGlobal.MyGDevice.Init() Then
            reader = GDevice.GReader.GetReader(readerCode)
        End If
        If reader Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Dim driver As New GDrvPReader.GGDrvPReader()
        If Not driver.Init(reader) Then
            Return New Torvozo.Services.ValidationView(False, reader.ReaderName)
        End If
        Try
            Dim request As GDevice.GRequest = driver.Recycle(companyCode, GDevice.GDeclaration.EPaperSource.RFReader)
            If request.Status <> GDevice.GDeclaration.ERequestStatus.ERSSuccess Then
                Return New Torvozo.Services.ValidationView(False, request.StatusText)
            End If
            Return New Torvozo.Services.ValidationView(True, String.Join(", ", request.RRecycledKeycards.ToArray()))
        Finally
            driver.Dispose()
        End Try
    End Function

    Private Shared Function ToValidationView(validation As GSDControl.ValidationView) As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(validation.Value, validation.ErrorMessage)
    End Function

    ''' <summary>
    ''' A card read here can be recycled.
    ''' </summary>
    Public Overrides Function GetDataCarrierActions(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView) As DataCarrierActionView()
        If Not _readers.ContainsKey(dataCarrier.Id) Then
            Return Nothing
        End If
        Return New DataCarrierActionView() {New DataCarrierActionView(LocalizationEnum.Recycle.ToString(), FindMessage(LocalizationEnum.Recycle), DataCarrierActionTypeEnum.NoOperation)}
    End Function

    Public Overrides Function PerformDataCarrierAction(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView, action As DataCarrierActionView, attributes As Torvozo.Services.AttributeView()) As Torvozo.Services.ValidationView
        Dim readerCode As Integer
        If action.Id <> LocalizationEnum.Recycle.ToString() OrElse Not _readers.TryGetValue(dataCarrier.Id, readerCode) Then
            Return Nothing
        End If
        Return Recycle(login.CompanyId, readerCode)
    End Function

    ''' <summary>
    ''' The access control blocks the card until the season's end, or unblocks a blocked one.
    ''' </summary>
    Public Overrides Function GetApplicationActions(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView, application As DataCarrierApplicationView) As DataCarrierActionView()
        Dim card As GKDLibCS.RFDataCarrier = Nothing
        If Not _dataCarriers.TryGetValue(dataCarrier.Id, card) OrElse GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            Return Nothing
        End If
        Dim action As LocalizationEnum = LocalizationEnum.Block
        If GSDControl.GAccessControl.CurrentAccessControl.IsDataCarrierBlocked(login.CompanyId, New GSDControl.DataCarrierIdView(card.Descriptor)) = GSDControl.DataCarrierStatusEnum.Blocked Then
            action = LocalizationEnum.Unblock
        End If
        Return New DataCarrierActionView() {New DataCarrierActionView(action.ToString(), FindMessage(action), DataCarrierActionTypeEnum.NoOperation)}
    End Function

    Public Overrides Function PerformApplicationAction(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView, application As DataCarrierApplicationView, action As DataCarrierActionView, attributes As Torvozo.Services.AttributeView()) As Torvozo.Services.ValidationView
        Dim card As GKDLibCS.RFDataCarrier = Nothing
        If Not _dataCarriers.TryGetValue(dataCarrier.Id, card) OrElse GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            Return Nothing
        End If
        Dim id As New GSDControl.DataCarrierIdView(card.Descriptor)
        Select Case action.Id
            Case LocalizationEnum.Block.ToString()
                Return ToValidationView(GSDControl.GAccessControl.CurrentAccessControl.BlockDataCarrier(login.CompanyId, id, Date.Today, CDate(GGlobal.MyGData.GDConfig.EndDate.Value), action.StringRepresentation))
            Case LocalizationEnum.Unblock.ToString()
                Return ToValidationView(GSDControl.GAccessControl.CurrentAccessControl.UnblockDataCarrier(login.CompanyId, id))
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' A permission on the card is cancelled at the access control from today.
    ''' </summary>
    Public Overrides Function GetPermissionActions(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView, application As DataCarrierApplicationView, permission As DataCarrierPermissionView) As DataCarrierActionView()
        If Not _dataCarriers.ContainsKey(dataCarrier.Id) Then
            Return Nothing
        End If
        Return New DataCarrierActionView() {New DataCarrierActionView(LocalizationEnum.Cancel.ToString(), FindMessage(LocalizationEnum.Cancel), DataCarrierActionTypeEnum.NoOperation)}
    End Function

    Public Overrides Function PerformPermissionAction(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, dataCarrier As DataCarrierView, application As DataCarrierApplicationView, permission As DataCarrierPermissionView, action As DataCarrierActionView, attributes As Torvozo.Services.AttributeView()) As Torvozo.Services.ValidationView
        Dim card As GKDLibCS.RFDataCarrier = Nothing
        If action.Id <> LocalizationEnum.Cancel.ToString() OrElse Not _dataCarriers.TryGetValue(dataCarrier.Id, card) OrElse GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
            Return Nothing
        End If
        Return ToValidationView(GSDControl.GAccessControl.CurrentAccessControl.CancelPermissionById(login.CompanyId, New GSDControl.DataCarrierIdView(card.Descriptor), permission.Id, Date.Today))
    End Function
End Class
