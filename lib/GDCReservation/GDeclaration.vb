Public Class GDeclaration

    ''' <summary>
    ''' The kind of a reservation contract (column CType): resource bookings; any other value bills
    ''' group bookings.
    ''' </summary>
    Public Enum EContractType
        EContractTypeResource = 1
    End Enum

    ''' <summary>
    ''' The unit of a group contract's period (column DurationUnit).
    ''' </summary>
    Public Enum ERefUnit
        ERefUnitMinute = 0
        ERefUnitHour
        ERefUnitDay
        ERefUnitWeek
        ERefUnitMonth
        ERefUnitQuarter
        ERefUnitYear
        ERefUnitCentury
    End Enum

End Class
