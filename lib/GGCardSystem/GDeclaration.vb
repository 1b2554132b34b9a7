Public Module GDeclaration

    ''' <summary>
    ''' The card system of a badge or of a card read at the desk; stored as its number
    ''' (CardSystemCode). ECS_NONE and ecCSNone are the one value "no card system".
    ''' </summary>
    Public Enum ECardSystem
        ECS_NONE = 0
        ecCSNone = 0
        ECS_MAG_CARD = 1
        ECS_KEY_CARD = 2
    End Enum

End Module
