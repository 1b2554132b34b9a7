Option Explicit On
Option Strict On

''' <summary>
''' Key cards at the cash desk: they are read on the readers of GDevice that read permissions
''' (a printer's key-card reader, through its driver), and the permissions on a card are those the
''' current access control finds for it, shown under one application, the access control's.
''' </summary>
Public Class GDataCarrierService
    Inherits DataCarrierService

    Private Const _cReadingMediumId As String = "Reader"

    ' The cards read, by their id.
    Private ReadOnly _dataCarriers As New Dictionary(Of String, GKDLibCS.RFDataCarrier)()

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
            Return ReadDataCarrierExView.MakeUnsuccessfulReadWithErrorMessage(GetExceptionString(), True)
        End If
        reader.ReaderDriver = New GDrvPReader.GGDrvPReader()
        If Not reader.ReaderDriver.Init(reader) Then
            Return ReadDataCarrierExView.MakeUnsuccessfulReadWithErrorMessage(reader.ReaderName, True)
        End If
        Dim readerPermission As GSDControl.IReaderPermission = CType(reader.ReaderDriver, GSDControl.IReaderPermission)
        Dim data As GSDControl.IReaderPermission.ReadPermissionData = readerPermission.ReadPermission(login.CompanyId, GDevice.GDeclaration.EPaperSource.RFReader)
        readerPermission.EndReadPermission(GDevice.GDeclaration.EPaperSource.RFReader)
        If Not data.ReadedOk Then
            Return ReadDataCarrierExView.MakeUnsuccessfulReadWithErrorMessage(data.ErrorStatus, True)
        End If
        Dim id As String = data.RFDataCarrier.Descriptor.ToStringWithLuhnNumber()
        _dataCarriers(id) = data.RFDataCarrier
        Return New ReadDataCarrierExView(New DataCarrierView(id, id))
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
End Class
