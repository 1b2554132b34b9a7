' Carries a device request in a shape XmlSerializer can handle. The constructor that takes a
' GRequest flattens it into public fields, reading each wrapped code through .Value and copying
' its collections. ConvertToGRequest writes the same fields back into an existing GRequest. Both
' directions map the same set of fields, so a field added to one must also be added to the other,
' and declared here, to survive a round trip. CopyCollection is the helper both directions use to
' move list items.
Option Strict On
Option Explicit On
Imports GKDLibCS


''' <summary>
''' XmlSerializer writes this class under the XML type name "Request" rather than under the class
''' name.
''' </summary>
<System.Xml.Serialization.XmlType("Request")> _
Public Class GSerializeRequest

    Public Description As String
    Public CompanyCode As String
    Public Code As String
    Public CashDeskCode As String
    Public CashDeskModelCode As String
    Public UserCode As String
    Public PrintingFormatCode As String
    Public LocalPrinterCode As Short
    Public DistantPrinterCode As Short
    Public Quantity As Short
    Public NumberOfPrinted As Short
    ''' <summary>
    ''' Status, StatusText and LogMessage are read from and written to GRequest's
    ''' underscore-prefixed members, not to properties like the other fields.
    ''' </summary>
    Public Status As GDeclaration.ERequestStatus
    Public PaperSource As GDeclaration.EPaperSource
    Public Support As GBasic.GCodeAndCompany
    Public IsSpecimen As Boolean
    Public StartValidityDate As Date
    Public StopValidityDate As Date
    Public BatchNumOrder As Integer
    Public BatchQuantity As Integer
    Public SerialNumber As String
    Public ContractCustomerCode As String
    Public PriceGroupCode As String
    Public ClientCode As String
    Public IsDeposit As Boolean

    Public StatusText As String
    Public SerialNumberToCheck As String
    Public PrintingFormatXDim As Short
    Public PrintingFormatYDim As Short

    Public RequestType As GDeclaration.ERequestType
    Public TicketCode As String
    Public MoneticData As String
    Public MoneticFunction As GDeclaration.ERTRequestMoneticType
    Public MoneticCompId As Short
    Public MoneticSerialNumber As String
    Public MoneticWithEject As Boolean
    Public PersoClient As GPersoClient
    Public MainTicketCode As String
    Public LogMessage As String
    Public TraceRequest As Boolean
    Public TraceData As List(Of String)

    ''' <summary>
    ''' An ArrayList is untyped, so each XmlArrayItem attribute tells the serializer which element
    ''' type its items are written and read as.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItem(Type:=GetType(GRTicketCode))> _
    Public RTicketsCodes As New System.Collections.ArrayList
    <System.Xml.Serialization.XmlArrayItem(Type:=GetType(GRField))> _
    Public RFields As New System.Collections.ArrayList
    <System.Xml.Serialization.XmlArrayItem(Type:=GetType(GRBackground))> _
    Public RBackGrounds As New System.Collections.ArrayList
    ''' <summary>
    ''' RMoreInfos and TraceData are generic lists and need no item attribute; unlike the
    ''' ArrayLists, they stay Nothing until assigned.
    ''' </summary>
    Public RMoreInfos As List(Of GRMoreInfo)
    <System.Xml.Serialization.XmlArrayItem(Type:=GetType(GRRental))> _
    Public RRentals As New System.Collections.ArrayList
    ''' <summary>
    ''' Created empty with the object, so both conversion methods can add keycard strings to it
    ''' without a null check.
    ''' </summary>
    Public RRecycledKeycards As New System.Collections.Specialized.StringCollection
    Public PermissionsRawData As Byte()
    Public RFDataCarrier As RFDataCarrier
    Public BarcodeData As String
    Public NotifyNotSecure As GDeclaration.NotifyNotSecureEnum
    Public PermissionRental As GPermissionRental

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create the object before filling its
    ''' fields from XML.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads every wrapped value through .Value, so each of those members on re must be non-Nothing
    ''' or a NullReferenceException follows. The four ArrayLists are rebuilt as new lists holding
    ''' the same items, so adding to re's lists later does not change these. TraceData, RMoreInfos
    ''' and PermissionsRawData are assigned directly, so both objects share the same list and byte
    ''' array.
    ''' </summary>
    Public Sub New(ByVal re As GRequest)
        Status = re._Status
        StatusText = re._StatusText
        LogMessage = re._LogMessage
        Description = re.Description
        CompanyCode = re.CompanyCode.Value
        Code = re.Code.Value
        CashDeskCode = re.CashDeskCode.Value
        CashDeskModelCode = re.CashDeskModelCode.Value
        UserCode = re.UserCode.Value
        PrintingFormatCode = re.PrintingFormatCode.Value
        LocalPrinterCode = re.LocalPrinterCode
        DistantPrinterCode = re.DistantPrinterCode
        Quantity = re.Quantity
        NumberOfPrinted = re.NumberOfPrinted
        PaperSource = re.PaperSource
        Support = re.Support
        IsSpecimen = re.IsSpecimen
        StartValidityDate = re.StartValidityDate.Value
        StopValidityDate = re.StopValidityDate.Value
        BatchNumOrder = re.BatchNumOrder
        BatchQuantity = re.BatchQuantity
        SerialNumber = re.SerialNumber.Value
        ContractCustomerCode = re.ContractCustomerCode.Value
        PriceGroupCode = re.PriceGroupCode.Value
        ClientCode = re.ClientCode.Value
        IsDeposit = re.IsDeposit
        SerialNumberToCheck = re.SerialNumberToCheck.Value
        PrintingFormatXDim = re.PrintingFormatXDim
        PrintingFormatYDim = re.PrintingFormatYDim

        RequestType = re.RequestType
        TicketCode = re.TicketCode.Value
        MoneticData = re.MoneticData
        MoneticFunction = re.MoneticFunction
        MoneticCompId = re.MoneticCompId
        MoneticSerialNumber = re.MoneticSerialNumber
        MoneticWithEject = re.MoneticWithEject
        PersoClient = re.PersoClient
        MainTicketCode = re.MainTicketCode.Value
        TraceRequest = re.TraceRequest
        TraceData = re.TraceData

        RTicketsCodes = New System.Collections.ArrayList(re.RTicketsCodes)
        RFields = New System.Collections.ArrayList(re.RFields)
        RBackGrounds = New System.Collections.ArrayList(re.RBackGrounds)
        RRentals = New System.Collections.ArrayList(re.RRentals)
        PermissionsRawData = re.PermissionsRawData
        RFDataCarrier = re.RFDataCarrier
        NotifyNotSecure = re.NotifyNotSecure
        BarcodeData = re.BarcodeData
        PermissionRental = re.PermissionRental
        RMoreInfos = re.RMoreInfos
        ' Keeps the StringCollection created with the field and appends re's keycards to it; the
        ' collection is empty at this point, so it ends up with exactly re's items.
        CopyCollection(re.RRecycledKeycards, RRecycledKeycards)
    End Sub

    ''' <summary>
    ''' Adds each item of Source to Dest in enumeration order without clearing Dest, so existing
    ''' items and duplicates are kept; a Source of Nothing makes For Each throw.
    ''' </summary>
    Public Sub CopyCollection(ByVal Source As System.Collections.IEnumerable, ByVal Dest As System.Collections.IList)
        For Each v As Object In Source
            Dest.Add(v)
        Next
    End Sub

    ''' <summary>
    ''' Fills an existing GRequest instead of creating one, writing through its wrapped members'
    ''' .Value, so re and those wrappers must already exist. Scalar fields overwrite re's values,
    ''' but the collections are appended to. Calling this twice on the same re, or on one that
    ''' already holds tickets, fields, backgrounds, rentals or keycards, leaves duplicates.
    ''' </summary>
    Public Sub ConvertToGRequest(ByVal re As GRequest)
        re._Status = Status
        re._StatusText = StatusText
        re._LogMessage = LogMessage
        re.Description = Description
        With re
            .CompanyCode.Value = CompanyCode
            .Code.Value = Code
            .CashDeskCode.Value = CashDeskCode
            .CashDeskModelCode.Value = CashDeskModelCode
            .UserCode.Value = UserCode
            .PrintingFormatCode.Value = PrintingFormatCode
            .LocalPrinterCode = LocalPrinterCode
            .DistantPrinterCode = DistantPrinterCode
            .Quantity = Quantity
            .NumberOfPrinted = NumberOfPrinted
            .PaperSource = PaperSource
            .Support = Support
            .IsSpecimen = IsSpecimen
            .StartValidityDate.Value = StartValidityDate
            .StopValidityDate.Value = StopValidityDate
            .BatchNumOrder = BatchNumOrder
            .BatchQuantity = BatchQuantity
            .SerialNumber.Value = SerialNumber
            .ContractCustomerCode.Value = ContractCustomerCode
            .PriceGroupCode.Value = PriceGroupCode
            .ClientCode.Value = ClientCode
            .IsDeposit = IsDeposit
            .SerialNumberToCheck.Value = SerialNumberToCheck
            .PrintingFormatXDim = PrintingFormatXDim
            .PrintingFormatYDim = PrintingFormatYDim

            .RequestType = RequestType
            .TicketCode.Value = TicketCode
            .MoneticData = MoneticData
            .MoneticFunction = MoneticFunction
            .MoneticCompId = MoneticCompId
            .MoneticSerialNumber = MoneticSerialNumber
            .MoneticWithEject = MoneticWithEject
            .PersoClient = PersoClient
            .MainTicketCode.Value = MainTicketCode
            .TraceRequest = TraceRequest
            .TraceData = TraceData

            ' re's collections expose their inner IList through .Collection, and CopyCollection
            ' adds to it one item at a time.
            CopyCollection(RTicketsCodes, re.RTicketsCodes.Collection)
            CopyCollection(RFields, re.RFields.Collection)
            CopyCollection(RBackGrounds, re.RBackGrounds.Collection)
            CopyCollection(RRentals, re.RRentals.Collection)
            .PermissionsRawData = PermissionsRawData
            .RFDataCarrier = RFDataCarrier
            .NotifyNotSecure = NotifyNotSecure
            .BarcodeData = BarcodeData
            .PermissionRental = PermissionRental
            .RMoreInfos = RMoreInfos
            For Each v As String In RRecycledKeycards
                .RRecycledKeycards.Add(v)
            Next
        End With
    End Sub

End Class
