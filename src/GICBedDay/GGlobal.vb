' Holds the state shared by all GGICBedDay instances: the setup flag, configuration, messages and
' the most recently constructed instance.
Option Strict Off
Option Explicit On

Module GGlobal
    Public InitOK As Boolean
    Public MMessage As GBasic.GMMessage
    Public Config As GBasic.GConfig
    Public Const CONTROL As Short = 1
    Public GICBDI As GGICBedDay

End Module
