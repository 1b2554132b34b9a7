''' <summary>
''' Nests the EGICRDomain enumeration, which lists three domain values for this component.
''' </summary>
Public Class GDeclaration

  Public Enum EGICRDomain

    EGICRDContractFollowup
    EGICRDfrmConfig
    EGICRDfrmTicketList
  End Enum

End Class
