''' <summary>
''' Declares optional printer capabilities as separate interfaces, each of whose methods takes a
''' GRequest and returns either a GDeclaration.ERequestStatus or a Boolean.
''' </summary>
Public Interface IPrinterMonetic
  Function TreatMonetic(Request As GRequest) As GDeclaration.ERequestStatus
End Interface

''' <summary>
''' Unlike the other interfaces here, all three methods return a Boolean rather than a
''' GDeclaration.ERequestStatus.
''' </summary>
Public Interface IPrinterReadPermission
  Function GetSerialNumber(Request As GRequest) As Boolean
  Function ReadPermission(Request As GRequest) As Boolean
  Function EjectCard(Request As GRequest) As Boolean
End Interface

Public Interface IPrinterRecycle
  Function Recycle(Request As GRequest) As GDeclaration.ERequestStatus
End Interface

Public Interface IPrinterRental
  Function RentalWrite(Request As GRequest) As GDeclaration.ERequestStatus
  Function RentalRead(Request As GRequest) As GDeclaration.ERequestStatus
End Interface
