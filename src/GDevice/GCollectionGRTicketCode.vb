' Typed collection of GRTicketCode entries; all behaviour comes from GGenericCollection.
Imports GBasic

Public Class GCollectionGRTicketCode
    Inherits GGenericCollection(Of GRTicketCode)

End Class
