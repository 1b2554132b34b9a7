' Declares the one entry point an application offers: a start call given configurations, a
' database handle and a log maker.
Imports System.Collections.Generic

Imports GDta
Imports GDta.GDTAPersist
Imports GBasic

Public Interface IApplication

    Sub Start(configs As IEnumerable(Of Config), mdb As GMDB, logMaker As GLogMaker)

End Interface
