Public Class GDeclaration

    ''' <summary>
    ''' The kind of a reservation contract (column CType): resource bookings; any other value bills
    ''' group bookings.
    ''' </summary>
    Public Enum EContractType
        EContractTypeResource = 1
    End Enum

    ''' <summary>
    ''' The unit of a group contract's period (column DurationUnit), numbered as GData's ERefUnit so
    ''' that a ticket unit's RefUnit compares with it too.
    ''' </summary>
    Public Enum ERefUnit
        ERefUnitMinute = 2
        ERefUnitHour = 3
        ERefUnitDay = 5
        ERefUnitWeek = 6
        ERefUnitMonth = 7
        ERefUnitYear = 8
        ERefUnitQuarter = 9
        ERefUnitCentury = 10
    End Enum

End Class
