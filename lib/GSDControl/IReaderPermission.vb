''' <summary>
''' A reader driver that reads the key card (data carrier) of a permission; GGACPermission.ReadPermissions
''' drives it, and the caller ends each read with EndReadPermission.
''' </summary>
Public Interface IReaderPermission

    ''' <summary>
    ''' Reads the key card at PaperSource for the company.
    ''' </summary>
    Function ReadPermission(ByVal CompanyCode As String, ByVal PaperSource As GDevice.GDeclaration.EPaperSource) As ReadPermissionData

    ''' <summary>
    ''' Gives the card back at PaperSource and releases the device.
    ''' </summary>
    Sub EndReadPermission(ByVal PaperSource As GDevice.GDeclaration.EPaperSource)

    ''' <summary>
    ''' The result of a read: ReadedOk when a card was read (its carrier in RFDataCarrier);
    ''' ErrorStatus holds the device's error text, empty when there was none.
    ''' </summary>
    Class ReadPermissionData
        Public ReadedOk As Boolean
        Public ErrorStatus As String = ""
        Public RFDataCarrier As GKDLibCS.RFDataCarrier
    End Class

End Interface
