Public Module GDeclaration

    ''' <summary>
    ''' Kinds of cash desk: ReseauCentral is the central desk's bit of GData's ECashDeskType, the
    ''' other two are stored in CashDesk.AutomatType (0 is not an automat).
    ''' </summary>
    Public Enum ECashDeskType
        CaisseTraditionelle = 0
        ReseauCentral = 1
        DistributeurEnLigneAllemand = 2
    End Enum

End Module
