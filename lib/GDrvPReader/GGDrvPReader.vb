''' <summary>
''' The driver of a printer-type reader: the key-card reader of the reader's printer. It works
''' through that printer's driver (IPrinterReadPermission), made by the printer factory found by
''' name in the program folder, as the print task makes it.
''' </summary>
Public Class GGDrvPReader
    Inherits GReaderDriver
    Implements GSDControl.IReaderPermission

    Private mReader As GReader
    Private mPrinterDriver As GPrinterDriver

    ''' <summary>
    ''' Starts the driver of the reader's printer; False when the reader has no printer or its
    ''' driver can't read key cards or doesn't start.
    ''' </summary>
    Public Overrides Function Init(ByVal Reader As GReader) As Boolean
        mReader = Reader
        If Reader.Printer Is Nothing Then Return False
        Dim factory = Type.GetType("GPrinterFactory.GGPrinterFactory, GPrinterFactory", True)
        mPrinterDriver = CType(factory.GetMethod("CreatePrinterDriver").Invoke(Nothing, New Object() {Reader.Printer}), GPrinterDriver)
        If Not TypeOf mPrinterDriver Is IPrinterReadPermission Then
            Dispose()
            Return False
        End If
        Dim errorMsg As String = ""
        If mPrinterDriver.Init(False, errorMsg) Then Return True
        Dispose()
        Return False
    End Function

    ''' <summary>
    ''' A request of the reader's printer for the company at PaperSource.
    ''' </summary>
    Private Function NewRequest(ByVal CompanyCode As String, ByVal PaperSource As EPaperSource) As GRequest
        Dim Request As New GRequest
        Request.CompanyCode.Value = CompanyCode
        Request.LocalPrinterCode = mReader.Printer.LocalPrinterCode
        Request.PaperSource = PaperSource
        Return Request
    End Function

    ''' <summary>
    ''' The device's error text of a request: its status text, else the name of a status that is
    ''' no success.
    ''' </summary>
    Private Shared Function ErrorText(ByVal Request As GRequest) As String
        If Not String.IsNullOrEmpty(Request.StatusText) Then Return Request.StatusText
        If Request.Status = ERequestStatus.ERSSuccess Then Return ""
        Return Request.Status.ToString()
    End Function

    Public Function ReadPermission(ByVal CompanyCode As String, ByVal PaperSource As EPaperSource) As GSDControl.IReaderPermission.ReadPermissionData Implements GSDControl.IReaderPermission.ReadPermission
        Dim Request As GRequest = NewRequest(CompanyCode, PaperSource)
        Dim Data As New GSDControl.IReaderPermission.ReadPermissionData
        Data.ReadedOk = CType(mPrinterDriver, IPrinterReadPermission).ReadPermission(Request) AndAlso Request.RFDataCarrier IsNot Nothing
        Data.RFDataCarrier = Request.RFDataCarrier
        Data.ErrorStatus = ErrorText(Request)
        Return Data
    End Function

    ''' <summary>
    ''' Recycles the card at PaperSource through the printer's driver, when it recycles key cards
    ''' (IPrinterRecycle); the request tells the status and lists the cards recycled.
    ''' </summary>
    Public Function Recycle(ByVal CompanyCode As String, ByVal PaperSource As EPaperSource) As GRequest
        Dim Request As GRequest = NewRequest(CompanyCode, PaperSource)
        If TypeOf mPrinterDriver Is IPrinterRecycle Then
            CType(mPrinterDriver, IPrinterRecycle).Recycle(Request)
        Else
            Request.Status = ERequestStatus.GDevStateWrongParameter
        End If
        Request.StatusText = ErrorText(Request)
        Return Request
    End Function

    Public Sub EndReadPermission(ByVal PaperSource As EPaperSource) Implements GSDControl.IReaderPermission.EndReadPermission
        EjectCard(PaperSource)
        Dispose()
    End Sub

    Public Overrides Function EjectCard(ByVal PaperSource As EPaperSource) As Boolean
        If mPrinterDriver Is Nothing Then Return False
        Return CType(mPrinterDriver, IPrinterReadPermission).EjectCard(NewRequest("", PaperSource))
    End Function

    ''' <summary>
    ''' The serial number of the card at PaperSource; the printer's reader gives no other data.
    ''' </summary>
    Public Overrides Function ReadCard(ByVal PaperSource As EPaperSource, ByRef strData As String, ByRef SerialNumber As String, ByVal bWithEject As Boolean) As Boolean
        Dim Request As GRequest = NewRequest("", PaperSource)
        strData = ""
        Dim OK As Boolean = CType(mPrinterDriver, IPrinterReadPermission).GetSerialNumber(Request)
        SerialNumber = Request.SerialNumber.Value
        If bWithEject Then EjectCard(PaperSource)
        Return OK
    End Function

    ' The printer's reader takes the card from its own stack: nothing to insert or follow, and it
    ' has no keypad or display and writes nothing of its own.
    Public Overrides Function InsertCard(ByVal PaperSource As EPaperSource) As Boolean
        Return True
    End Function

    Public Overrides Function FollowEjectCard(ByVal PaperSource As EPaperSource) As Boolean
        Return True
    End Function

    Public Overrides Function WriteCard(ByVal PaperSource As EPaperSource, ByVal strData As String, ByRef SerialNumber As String, ByVal bWithEject As Boolean) As Boolean
        Return False
    End Function

    Public Overrides Function InputReader(ByVal Messages As Collection, ByRef value As String) As Boolean
        Return False
    End Function

    Public Overrides Function DisplayReader(ByVal Messages As Collection) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The reader is the printer's: configuring and testing it is the printer driver's.
    ''' </summary>
    Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
        Return mPrinterDriver.ConfigureAndTest(allowConfig)
    End Function

    Public Overrides Sub Dispose()
        If mPrinterDriver IsNot Nothing Then mPrinterDriver.Dispose()
        mPrinterDriver = Nothing
    End Sub

End Class
