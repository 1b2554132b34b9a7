Public Module GDeclaration

    ''' <summary>
    ''' A product sold on a card, or the cancellation of one.
    ''' </summary>
    Public Enum ESoldProductType
        Sale
        Cancel
    End Enum

End Module
