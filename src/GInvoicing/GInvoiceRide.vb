' Links an invoice line to a ride, identified by ride date, serial number and permission id, and
' stores or looks up that link through MInvoice. GInvoiceRide is filled by FindFromRide and saved
' by AddNew. GAdjInvoiceRide is a flat record with no behaviour that combines the same ride values
' with invoice-line values and a contract customer key.
Imports GBasic

Public Class GInvoiceRide

    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal vdata As GBString)
            mvarCompanyCode = vdata
        End Set
    End Property

    Public Property Invoice_Code() As GBString
        Get
            Invoice_Code = mvarInvoice_Code
        End Get
        Set(ByVal vdata As GBString)
            mvarInvoice_Code = vdata
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain Integer, so it is 0 rather than empty when never set.
    ''' </summary>
    Public Property InvoiceDetail_Num() As Integer
        Get
            InvoiceDetail_Num = mvarInvoiceDetail_Num
        End Get
        Set(ByVal vdata As Integer)
            mvarInvoiceDetail_Num = vdata
        End Set
    End Property

    Public Property RideDate() As GBDate
        Get
            RideDate = mvarRideDate
        End Get
        Set(ByVal vdata As GBDate)
            mvarRideDate = vdata
        End Set
    End Property

    Public Property SerialNumber() As GBString
        Get
            SerialNumber = mvarSerialNumber
        End Get
        Set(ByVal vdata As GBString)
            mvarSerialNumber = vdata
        End Set
    End Property

    Public Property PermissionId() As GBString
        Get
            PermissionId = mvarPermissionId
        End Get
        Set(ByVal vdata As GBString)
            mvarPermissionId = vdata
        End Set
    End Property

    ''' <summary>
    ''' GCommit is taken ByRef, unlike the ByVal flag of the other AddNew methods, and is passed on
    ''' as is; no field is validated before MInvoice.AddNewInvoiceRide is called.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = MInvoice.AddNewInvoiceRide(Me, GCommit)
    End Function

    ''' <summary>
    ''' The lookup uses the three arguments, not this object's own fields, with Me passed as the
    ''' target; the Boolean comes straight from MInvoice.FindInvoiceRideFromRide.
    ''' </summary>
    Public Function FindFromRide(ByVal RideDate As GBDate, ByVal SerialNumber As GBString, ByVal PermissionId As GBString) As Boolean
        FindFromRide = MInvoice.FindInvoiceRideFromRide(RideDate, SerialNumber, PermissionId, Me)
    End Function
    Private mvarCompanyCode As New GBString 'local copy
    Private mvarInvoice_Code As New GBString 'local copy
    Private mvarInvoiceDetail_Num As Integer 'local copy
    Private mvarRideDate As New GBDate 'local copy
    Private mvarSerialNumber As New GBString 'local copy
    Private mvarPermissionId As New GBString 'local copy

End Class


''' <summary>
''' Every wrapper field is created with New, so all are usable right after construction; IDType is
''' an enum and starts at its zero value.
''' </summary>
Public Class GAdjInvoiceRide
    Public CompanyCode As New GBString
    Public Invoice_Code As New GBString
    Public RideDate As New GBDate
    Public SerialNumber As New GBString
    Public PermissionId As New GBString
    Public IDType As EInvoiceDetailType
    Public AccountingDate As New GBDate
    Public OperationDate As New GBDate
    Public Reference As New GBString
    Public Label As New GBString
    Public Quantity As New GBDouble
    Public UnitPrice As New GBDouble
    Public TaxRate As New GBDouble
    Public Amount As New GBDouble
    Public Voucher As New GBString
    Public PriceGroup_CompanyCode As New GBString
    Public PriceGroup_Code As New GBString
    Public ContractCustomer_Code As New GBString
    Public ContractCustomer_CompanyCode As New GBString
End Class
