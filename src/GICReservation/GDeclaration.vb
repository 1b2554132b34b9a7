''' <summary>
''' Holds the domain enumeration, whose single member is EGICRContractFollowup.
''' </summary>
Public Class GDeclaration

  Public Enum EGICRDDomain
    EGICRContractFollowup
  End Enum

End Class
