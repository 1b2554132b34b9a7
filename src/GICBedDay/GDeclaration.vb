' Declares the domain enumeration, with contract follow-up as its only value.
Option Strict On
Option Explicit On

Public Class GDeclaration

    Public Enum EGICBDDomain As Integer
        EGICBDContractFollowup = 0
    End Enum

End Class
